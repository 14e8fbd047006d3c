Imports System.Data.SqlClient

Namespace Global.Brinofen.Data

''' <summary>
''' Back-office data access: each member runs the stored procedure it is named after (less
''' _Reader/_Scalar) with the call's arguments as parameters.
''' </summary>
Public Module ProjectionActionData

    Public Function qryRENVATECProjectionAction_Delete(ByVal actionID As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECProjectionAction_Delete", transaction, timeout, DataUtility.Parameter("@ActionID", actionID))
    End Function

    ''' <summary>
    ''' Takes no key, so the procedure gets no parameters. Only the transaction and timeout affect
    ''' the call.
    ''' </summary>
    Public Function qryRENVATECProjectionAction_DeleteAll(Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECProjectionAction_DeleteAll", transaction, timeout)
    End Function

    Public Function qryRENVATECProjectionAction_DeleteIncomplete(ByVal itemID As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECProjectionAction_DeleteIncomplete", transaction, timeout, DataUtility.Parameter("@ItemID", itemID))
    End Function

    Public Function qryRENVATECProjectionAction_DeleteIncompleteByTime(ByVal itemID As Object, ByVal time As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECProjectionAction_DeleteIncompleteByTime", transaction, timeout, DataUtility.Parameter("@ItemID", itemID), DataUtility.Parameter("@Time", time))
    End Function

    ''' <summary>
    ''' Returns the reader from DataUtility.ExecuteReader without reading or closing it, so the
    ''' caller owns it and must dispose it. Reader wrappers here accept no timeout.
    ''' </summary>
    Public Function qryRENVATECProjectionAction_GetById_Reader(ByVal actionId As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECProjectionAction_GetById", transaction, DataUtility.Parameter("@ActionId", actionId))
    End Function

    ''' <summary>
    ''' Sends four filters in the order item, action, complete, end time. The two GetLastAction
    ''' readers below put the item last.
    ''' </summary>
    Public Function qryRENVATECProjectionAction_GetByItemAndType_Reader(ByVal itemId As Object, ByVal action As Object, ByVal complete As Object, ByVal endTime As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECProjectionAction_GetByItemAndType", transaction, DataUtility.Parameter("@ItemId", itemId), DataUtility.Parameter("@Action", action), DataUtility.Parameter("@Complete", complete), DataUtility.Parameter("@EndTime", endTime))
    End Function

    ''' <summary>
    ''' Arguments run start, end, action type, item, with the item last. Callers adapting a
    ''' GetByItemAndType call must reorder them, and nothing type-checks this because every argument
    ''' is Object.
    ''' </summary>
    Public Function qryRENVATECProjectionAction_GetLastActionInTimeRange_Reader(ByVal startTime As Object, ByVal endTime As Object, ByVal actionType As Object, ByVal itemId As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECProjectionAction_GetLastActionInTimeRange", transaction, DataUtility.Parameter("@StartTime", startTime), DataUtility.Parameter("@EndTime", endTime), DataUtility.Parameter("@ActionType", actionType), DataUtility.Parameter("@ItemId", itemId))
    End Function

    Public Function qryRENVATECProjectionAction_GetLastAction_Reader(ByVal currentTime As Object, ByVal actionType As Object, ByVal itemId As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECProjectionAction_GetLastAction", transaction, DataUtility.Parameter("@CurrentTime", currentTime), DataUtility.Parameter("@ActionType", actionType), DataUtility.Parameter("@ItemId", itemId))
    End Function

    Public Function qryRENVATECProjectionAction_Insert(ByVal itemID As Object, ByVal action As Object, ByVal actionTime As Object, ByVal quantity As Object, ByVal adjustedQuantity As Object, ByVal cookerCapacity As Object, ByVal complete As Object, ByVal cookerID As Object, ByVal actualTime As Object, ByRef actionID As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        ' The output parameter is kept in a local so the same SqlParameter instance handed to the
        ' command can be read after it runs. A newly built parameter would not hold the
        ' procedure's value.
        Dim actionIDParameter As SqlParameter = DataUtility.OutputParameter("@ActionID", actionID)
        Dim executed As Integer = DataUtility.ExecuteNonQuery("qryRENVATECProjectionAction_Insert", transaction, timeout, DataUtility.Parameter("@ItemID", itemID), DataUtility.Parameter("@Action", action), DataUtility.Parameter("@ActionTime", actionTime), DataUtility.Parameter("@Quantity", quantity), DataUtility.Parameter("@AdjustedQuantity", adjustedQuantity), DataUtility.Parameter("@CookerCapacity", cookerCapacity), DataUtility.Parameter("@Complete", complete), DataUtility.Parameter("@CookerID", cookerID), DataUtility.Parameter("@ActualTime", actualTime), actionIDParameter)
        ' Must come after ExecuteNonQuery, because ADO.NET fills output parameter values only once
        ' the command has executed.
        DataUtility.ReadOutput(actionIDParameter, actionID)
        Return executed
    End Function

    Public Function qryRENVATECProjectionAction_SelectByTime_Reader(ByVal currentTime As Object, ByVal endTime As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECProjectionAction_SelectByTime", transaction, DataUtility.Parameter("@CurrentTime", currentTime), DataUtility.Parameter("@EndTime", endTime))
    End Function

    ''' <summary>
    ''' Sends the same columns as Insert, but actionID is a plain input listed first that identifies
    ''' the row rather than receiving a new key. All ten values are sent on every call, so callers
    ''' must supply current values even for fields they are not changing.
    ''' </summary>
    Public Function qryRENVATECProjectionAction_Update(ByVal actionID As Object, ByVal itemID As Object, ByVal action As Object, ByVal actionTime As Object, ByVal quantity As Object, ByVal adjustedQuantity As Object, ByVal cookerCapacity As Object, ByVal complete As Object, ByVal cookerID As Object, ByVal actualTime As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECProjectionAction_Update", transaction, timeout, DataUtility.Parameter("@ActionID", actionID), DataUtility.Parameter("@ItemID", itemID), DataUtility.Parameter("@Action", action), DataUtility.Parameter("@ActionTime", actionTime), DataUtility.Parameter("@Quantity", quantity), DataUtility.Parameter("@AdjustedQuantity", adjustedQuantity), DataUtility.Parameter("@CookerCapacity", cookerCapacity), DataUtility.Parameter("@Complete", complete), DataUtility.Parameter("@CookerID", cookerID), DataUtility.Parameter("@ActualTime", actualTime))
    End Function

End Module

End Namespace
