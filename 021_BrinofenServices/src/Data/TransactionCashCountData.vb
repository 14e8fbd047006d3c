Imports System.Data.SqlClient

Namespace Global.Brinofen.Data

''' <summary>
''' Back-office data access: each member runs the stored procedure it is named after (less
''' _Reader/_Scalar) with the call's arguments as parameters.
''' </summary>
Public Module TransactionCashCountData

    Public Function qryRENVATECTransactionCashCountDetail_Select_Reader(ByVal countId As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECTransactionCashCountDetail_Select", transaction, DataUtility.Parameter("@CountId", countId))
    End Function

    ''' <summary>
    ''' Returns the raw scalar unconverted. The count is looked up by entity, store date and clerk
    ''' name, with no user id.
    ''' </summary>
    Public Function qryRENVATECTransactionCashCount_CheckCashCountExists_Scalar(ByVal entityId As Object, ByVal storeDate As Object, ByVal clerkName As Object, Optional ByVal transaction As SqlTransaction = Nothing) As Object
        Return DataUtility.ExecuteScalar("qryRENVATECTransactionCashCount_CheckCashCountExists", transaction, DataUtility.Parameter("@EntityId", entityId), DataUtility.Parameter("@StoreDate", storeDate), DataUtility.Parameter("@ClerkName", clerkName))
    End Function

    ''' <summary>
    ''' Here timeout goes straight to ExecuteNonQuery, whereas the detail calls in the other part of
    ''' this module always pass 0.
    ''' </summary>
    Public Function qryRENVATECTransactionCashCount_Delete(ByVal transactionCashCountID As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECTransactionCashCount_Delete", transaction, timeout, DataUtility.Parameter("@TransactionCashCountID", transactionCashCountID))
    End Function

    ''' <summary>
    ''' This is the DataSet form of the starting-float lookup by user. The caller may pass an
    ''' existing DataSet and table name to fill, plus timeout and fillPrimaryKey, which the reader
    ''' form next does not expose.
    ''' </summary>
    Public Function qryRENVATECTransactionCashCount_GetLastStartingFloatForUser(ByVal entityId As Object, ByVal storeDate As Object, ByVal userId As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECTransactionCashCount_GetLastStartingFloatForUser", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityId", entityId), DataUtility.Parameter("@StoreDate", storeDate), DataUtility.Parameter("@UserId", userId))
    End Function

    ''' <summary>
    ''' Runs the same procedure with the same three parameters as the DataSet form above, but
    ''' returns an open reader for the caller to dispose.
    ''' </summary>
    Public Function qryRENVATECTransactionCashCount_GetLastStartingFloatForUser_Reader(ByVal entityId As Object, ByVal storeDate As Object, ByVal userId As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECTransactionCashCount_GetLastStartingFloatForUser", transaction, DataUtility.Parameter("@EntityId", entityId), DataUtility.Parameter("@StoreDate", storeDate), DataUtility.Parameter("@UserId", userId))
    End Function

    Public Function qryRENVATECTransactionCashCount_GetStartingFloat(ByVal entityId As Object, ByVal storeDate As Object, ByVal clerkName As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECTransactionCashCount_GetStartingFloat", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityId", entityId), DataUtility.Parameter("@StoreDate", storeDate), DataUtility.Parameter("@ClerkName", clerkName))
    End Function

    ''' <summary>
    ''' Omits clerk and user, so the lookup covers a whole entity and store date. The reader form
    ''' next calls the same procedure.
    ''' </summary>
    Public Function qryRENVATECTransactionCashCount_GetStartingFloats(ByVal entityId As Object, ByVal storeDate As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECTransactionCashCount_GetStartingFloats", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityId", entityId), DataUtility.Parameter("@StoreDate", storeDate))
    End Function

    ''' <summary>
    ''' Reader counterpart of the call above, with no timeout or fillPrimaryKey choice.
    ''' </summary>
    Public Function qryRENVATECTransactionCashCount_GetStartingFloats_Reader(ByVal entityId As Object, ByVal storeDate As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECTransactionCashCount_GetStartingFloats", transaction, DataUtility.Parameter("@EntityId", entityId), DataUtility.Parameter("@StoreDate", storeDate))
    End Function

    Public Function qryRENVATECTransactionCashCount_Insert(ByVal entityID As Object, ByVal total As Object, ByVal amountToCompare As Object, ByVal variance As Object, ByVal registers As Object, ByVal custom1 As Object, ByVal custom2 As Object, ByVal custom3 As Object, ByVal custom4 As Object, ByVal custom5 As Object, ByVal custom6 As Object, ByVal custom7 As Object, ByVal timeStamp As Object, ByVal clerkName As Object, ByVal used As Object, ByVal userID As Object, ByVal managerID As Object, ByVal managerAuthorisationOverride As Object, ByVal varianceReason As Object, ByVal custom8 As Object, ByVal excludeTotalCustom1 As Object, ByRef transactionCashCountID As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        ' The ByRef id's current value seeds the output parameter. After the insert, ReadOutput
        ' writes the value the procedure set back into transactionCashCountID, which is how the
        ' caller learns the new row's id.
        Dim transactionCashCountIDParameter As SqlParameter = DataUtility.OutputParameter("@TransactionCashCountID", transactionCashCountID)
        Dim executed As Integer = DataUtility.ExecuteNonQuery("qryRENVATECTransactionCashCount_Insert", transaction, timeout, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@Total", total), DataUtility.Parameter("@AmountToCompare", amountToCompare), DataUtility.Parameter("@Variance", variance), DataUtility.Parameter("@Registers", registers), DataUtility.Parameter("@Custom1", custom1), DataUtility.Parameter("@Custom2", custom2), DataUtility.Parameter("@Custom3", custom3), DataUtility.Parameter("@Custom4", custom4), DataUtility.Parameter("@Custom5", custom5), DataUtility.Parameter("@Custom6", custom6), DataUtility.Parameter("@Custom7", custom7), DataUtility.Parameter("@TimeStamp", timeStamp), DataUtility.Parameter("@ClerkName", clerkName), DataUtility.Parameter("@Used", used), DataUtility.Parameter("@UserID", userID), DataUtility.Parameter("@ManagerID", managerID), DataUtility.Parameter("@ManagerAuthorisationOverride", managerAuthorisationOverride), DataUtility.Parameter("@VarianceReason", varianceReason), DataUtility.Parameter("@Custom8", custom8), DataUtility.Parameter("@ExcludeTotalCustom1", excludeTotalCustom1), transactionCashCountIDParameter)
        DataUtility.ReadOutput(transactionCashCountIDParameter, transactionCashCountID)
        ' The return is ExecuteNonQuery's result. If execution throws, ReadOutput is skipped and
        ' the ByRef id stays as passed in.
        Return executed
    End Function

    ''' <summary>
    ''' The raw scalar is returned with no conversion; check it for DBNull and Nothing before
    ''' casting.
    ''' </summary>
    Public Function qryRENVATECTransactionCashCount_IsUsed_Scalar(ByVal transactionCashCountId As Object, Optional ByVal transaction As SqlTransaction = Nothing) As Object
        Return DataUtility.ExecuteScalar("qryRENVATECTransactionCashCount_IsUsed", transaction, DataUtility.Parameter("@TransactionCashCountId", transactionCashCountId))
    End Function

    ''' <summary>
    ''' MarkCountAsNotUsed and MarkCountAsUsed (next) each send only the id. Which state results is
    ''' fixed by the procedure called, not by an argument.
    ''' </summary>
    Public Function qryRENVATECTransactionCashCount_MarkCountAsNotUsed(ByVal transactionCashCountID As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECTransactionCashCount_MarkCountAsNotUsed", transaction, timeout, DataUtility.Parameter("@TransactionCashCountID", transactionCashCountID))
    End Function

    Public Function qryRENVATECTransactionCashCount_MarkCountAsUsed(ByVal transactionCashCountID As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECTransactionCashCount_MarkCountAsUsed", transaction, timeout, DataUtility.Parameter("@TransactionCashCountID", transactionCashCountID))
    End Function

    ''' <summary>
    ''' DataSet form: the caller may pass a DataSet and table name to fill, plus timeout and
    ''' fillPrimaryKey.
    ''' </summary>
    Public Function qryRENVATECTransactionCashCount_Select(ByVal transactionCashCountID As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECTransactionCashCount_Select", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@TransactionCashCountID", transactionCashCountID))
    End Function

    ''' <summary>
    ''' Reader form: the reader is returned open for the caller to dispose, and it takes no timeout.
    ''' </summary>
    Public Function qryRENVATECTransactionCashCount_Select_Reader(ByVal countId As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECTransactionCashCount_Select", transaction, DataUtility.Parameter("@CountId", countId))
    End Function

    ''' <summary>
    ''' Update takes no clerk, user, manager, used flag or variance reason, so those columns are
    ''' left to the procedure. The id to update is the last parameter and is sent as input, not
    ''' output.
    ''' </summary>
    Public Function qryRENVATECTransactionCashCount_Update(ByVal entityID As Object, ByVal total As Object, ByVal amountToCompare As Object, ByVal variance As Object, ByVal registers As Object, ByVal custom1 As Object, ByVal custom2 As Object, ByVal custom3 As Object, ByVal custom4 As Object, ByVal custom5 As Object, ByVal custom6 As Object, ByVal custom7 As Object, ByVal custom8 As Object, ByVal excludeTotalCustom1 As Object, ByVal timeStamp As Object, ByVal transactionCashCountID As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECTransactionCashCount_Update", transaction, timeout, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@Total", total), DataUtility.Parameter("@AmountToCompare", amountToCompare), DataUtility.Parameter("@Variance", variance), DataUtility.Parameter("@Registers", registers), DataUtility.Parameter("@Custom1", custom1), DataUtility.Parameter("@Custom2", custom2), DataUtility.Parameter("@Custom3", custom3), DataUtility.Parameter("@Custom4", custom4), DataUtility.Parameter("@Custom5", custom5), DataUtility.Parameter("@Custom6", custom6), DataUtility.Parameter("@Custom7", custom7), DataUtility.Parameter("@Custom8", custom8), DataUtility.Parameter("@ExcludeTotalCustom1", excludeTotalCustom1), DataUtility.Parameter("@TimeStamp", timeStamp), DataUtility.Parameter("@TransactionCashCountID", transactionCashCountID))
    End Function

    ''' <summary>
    ''' The offline update adds clerkName, used, userID and managerID to Update's set but not
    ''' managerAuthorisationOverride or varianceReason. It also orders values differently again:
    ''' timeStamp follows custom2, and custom3 to custom8 follow managerID. Keep each caller's
    ''' argument order matched to this signature.
    ''' </summary>
    Public Function qryRENVATECTransactionCashCount_UpdateForOffline(ByVal entityID As Object, ByVal total As Object, ByVal amountToCompare As Object, ByVal variance As Object, ByVal registers As Object, ByVal custom1 As Object, ByVal custom2 As Object, ByVal timeStamp As Object, ByVal clerkName As Object, ByVal used As Object, ByVal userID As Object, ByVal managerID As Object, ByVal custom3 As Object, ByVal custom4 As Object, ByVal custom5 As Object, ByVal custom6 As Object, ByVal custom7 As Object, ByVal custom8 As Object, ByVal excludeTotalCustom1 As Object, ByVal transactionCashCountID As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECTransactionCashCount_UpdateForOffline", transaction, timeout, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@Total", total), DataUtility.Parameter("@AmountToCompare", amountToCompare), DataUtility.Parameter("@Variance", variance), DataUtility.Parameter("@Registers", registers), DataUtility.Parameter("@Custom1", custom1), DataUtility.Parameter("@Custom2", custom2), DataUtility.Parameter("@TimeStamp", timeStamp), DataUtility.Parameter("@ClerkName", clerkName), DataUtility.Parameter("@Used", used), DataUtility.Parameter("@UserID", userID), DataUtility.Parameter("@ManagerID", managerID), DataUtility.Parameter("@Custom3", custom3), DataUtility.Parameter("@Custom4", custom4), DataUtility.Parameter("@Custom5", custom5), DataUtility.Parameter("@Custom6", custom6), DataUtility.Parameter("@Custom7", custom7), DataUtility.Parameter("@Custom8", custom8), DataUtility.Parameter("@ExcludeTotalCustom1", excludeTotalCustom1), DataUtility.Parameter("@TransactionCashCountID", transactionCashCountID))
    End Function

End Module

End Namespace
