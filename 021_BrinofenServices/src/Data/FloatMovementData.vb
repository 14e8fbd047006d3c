Imports System.Data.SqlClient

Namespace Global.Brinofen.Data

''' <summary>
''' Back-office data access: each member runs the stored procedure it is named after (less
''' _Reader/_Scalar) with the call's arguments as parameters.
''' </summary>
Public Module FloatMovementData

    ''' <summary>
    ''' Records one float movement by running qryRENVATECFloatMovement_Add, inside the caller's
    ''' transaction when one is given. All fourteen values are typed Object, so nothing is converted
    ''' or checked here: whatever the caller passes goes to DataUtility.Parameter unchanged. The
    ''' Integer returned is the value DataUtility.ExecuteNonQuery reports, passed straight back.
    ''' </summary>
    Public Function qryRENVATECFloatMovement_Add(ByVal entityID As Object, ByVal storeTime As Object, ByVal tradingDay As Object, ByVal floatMovementTypeID As Object, ByVal adjustmentAmount As Object, ByVal expectedAmount As Object, ByVal runningTotal As Object, ByVal managerID As Object, ByVal teamMemberID As Object, ByVal witnessName As Object, ByVal variance As Object, ByVal referenceID As Object, ByVal active As Object, ByVal tradingDay2 As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        ' Parameters are listed in the same order as the method's arguments. tradingDay and
        ' tradingDay2 are separate inputs bound to @TradingDay and @TradingDay2, so a caller must
        ' supply both, even when they carry the same day.
        Return DataUtility.ExecuteNonQuery("qryRENVATECFloatMovement_Add", transaction, timeout, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@StoreTime", storeTime), DataUtility.Parameter("@TradingDay", tradingDay), DataUtility.Parameter("@FloatMovementTypeID", floatMovementTypeID), DataUtility.Parameter("@AdjustmentAmount", adjustmentAmount), DataUtility.Parameter("@ExpectedAmount", expectedAmount), DataUtility.Parameter("@RunningTotal", runningTotal), DataUtility.Parameter("@ManagerID", managerID), DataUtility.Parameter("@TeamMemberID", teamMemberID), DataUtility.Parameter("@WitnessName", witnessName), DataUtility.Parameter("@Variance", variance), DataUtility.Parameter("@ReferenceID", referenceID), DataUtility.Parameter("@Active", active), DataUtility.Parameter("@TradingDay2", tradingDay2))
    End Function

    ''' <summary>
    ''' Lists float movements filtered by entity, calendar day and movement type. The reader comes
    ''' back unread, so the caller must iterate it and dispose it.
    ''' </summary>
    Public Function qryRENVATECFloatMovement_ListByEntityDateType_Reader(ByVal entityID As Object, ByVal calendarDay As Object, ByVal floatMovementTypeID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        ' Unlike the insert, this method takes no timeout argument. DataUtility.ExecuteReader
        ' receives only the procedure name, the transaction and the three filter parameters.
        Return DataUtility.ExecuteReader("qryRENVATECFloatMovement_ListByEntityDateType", transaction, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@CalendarDay", calendarDay), DataUtility.Parameter("@FloatMovementTypeID", floatMovementTypeID))
    End Function

End Module

End Namespace
