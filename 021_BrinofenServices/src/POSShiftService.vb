Imports System.Data.SqlClient
Imports Brinofen.Data

Public NotInheritable Class POSShiftService

    Private Sub New()
    End Sub

    ''' <summary>
    ''' The cashier's latest shift in the POS day (its OpenDate among the columns), or Nothing.
    ''' </summary>
    Public Shared Function GetPreviousShiftByCashierForCurrentDay(ByVal entityID As Long, ByVal clerkName As String, ByVal clerkID As Integer, ByVal dayNumber As Long,
                                                                  Optional ByVal transaction As SqlTransaction = Nothing) As DataRow
        Return ServicesUtility.GetFirstRow(POSSessionData.qryRENVATECPOSShift_GetPreviousShiftByCashierForCurrentDay(entityID, clerkName, clerkID, dayNumber, "table0", Nothing, transaction))
    End Function

    ''' <summary>
    ''' Records a POS shift and returns its id (0 when nothing was stored).
    ''' </summary>
    Public Shared Function Insert(ByVal posType As String, ByVal entityID As Long, ByVal registerID As Integer, ByVal clerkID As Integer, ByVal clerkName As String,
                                  ByVal openDate As DateTime, ByVal closeDate As DateTime, ByVal dayNumber As Integer, ByVal shiftNumber As Integer,
                                  Optional ByVal transaction As SqlTransaction = Nothing) As Long
        Dim posShiftID As Long = 0
        POSSessionData.qryRENVATECPOSShift_Insert(posType, entityID, registerID, clerkID, clerkName, openDate, closeDate, dayNumber, shiftNumber, posShiftID, transaction)
        Return posShiftID
    End Function

End Class
