Imports System.Data.SqlClient
Imports Brinofen.Data

''' <summary>
''' Per-entity counters that number POS days and shifts.
''' </summary>
Public NotInheritable Class TakeANumberService

    Private Sub New()
    End Sub

    Public Enum TakeANumberType
        Day
        Shift
    End Enum

    ''' <summary>
    ''' The counter's current number, left as it is; 0 when the entity has none.
    ''' </summary>
    Public Shared Function GetNextNumber(ByVal entityID As Long, ByVal numberType As TakeANumberType, Optional ByVal transaction As SqlTransaction = Nothing) As Long
        Return ToNumber(POSSessionData.qryRENVATECTakeANumber_GetNextNumber_Scalar(entityID, numberType.ToString(), transaction))
    End Function

    ''' <summary>
    ''' Moves the counter on by one and hands back the number taken.
    ''' </summary>
    Public Shared Function UpdateAndTakeANumber(ByVal entityID As Long, ByVal numberType As TakeANumberType, Optional ByVal transaction As SqlTransaction = Nothing) As Long
        Return ToNumber(POSSessionData.qryRENVATECTakeANumber_UpdateAndTakeANumber_Scalar(entityID, numberType.ToString(), transaction))
    End Function

    Private Shared Function ToNumber(ByVal value As Object) As Long
        Return If(value Is Nothing OrElse IsDBNull(value), 0, Convert.ToInt64(value))
    End Function

End Class
