Imports System.Data.SqlClient
Imports Brinofen.Data

Public NotInheritable Class POSDayService

    Private Sub New()
    End Sub

    ''' <summary>
    ''' The entity's POS day with this number (its OpenDate among the columns), or Nothing.
    ''' </summary>
    Public Shared Function GetByCurrentDay(ByVal entityID As Long, ByVal dayNumber As Long, Optional ByVal transaction As SqlTransaction = Nothing) As DataRow
        Return ServicesUtility.GetFirstRow(POSSessionData.qryRENVATECPOSDay_GetByCurrentDay(entityID, dayNumber, "table0", Nothing, transaction))
    End Function

End Class
