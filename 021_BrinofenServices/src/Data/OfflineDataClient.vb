Imports System.Data.SqlClient

Namespace Global.Brinofen.Data

''' <summary>
''' Back-office data access: each member runs the stored procedure it is named after (less
''' _Reader/_Scalar) with the call's arguments as parameters.
''' </summary>
Public Module OfflineDataClient

    Public Function qryRENVATECOffline_ClearBankingDepositRecords(ByVal _clearInterval As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECOffline_ClearBankingDepositRecords", transaction, timeout, DataUtility.Parameter("@_clearInterval", _clearInterval))
    End Function

    ''' <summary>
    ''' Nothing here runs the clears as a set. A caller clearing several record kinds calls each one
    ''' and may pass one SqlTransaction to all of them.
    ''' </summary>
    Public Function qryRENVATECOffline_ClearBankingFloatCounts(ByVal _clearInterval As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECOffline_ClearBankingFloatCounts", transaction, timeout, DataUtility.Parameter("@_clearInterval", _clearInterval))
    End Function

    Public Function qryRENVATECOffline_ClearBankingRecords(ByVal _clearInterval As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECOffline_ClearBankingRecords", transaction, timeout, DataUtility.Parameter("@_clearInterval", _clearInterval))
    End Function

    Public Function qryRENVATECOffline_ClearCashCounts(ByVal _clearInterval As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECOffline_ClearCashCounts", transaction, timeout, DataUtility.Parameter("@_clearInterval", _clearInterval))
    End Function

    Public Function qryRENVATECOffline_ClearCashDepositRecords(ByVal _clearInterval As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECOffline_ClearCashDepositRecords", transaction, timeout, DataUtility.Parameter("@_clearInterval", _clearInterval))
    End Function

    Public Function qryRENVATECOffline_ClearFloatMovements(ByVal _clearInterval As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECOffline_ClearFloatMovements", transaction, timeout, DataUtility.Parameter("@_clearInterval", _clearInterval))
    End Function

    Public Function qryRENVATECOffline_ClearRegisterFloatMovements(ByVal _clearInterval As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECOffline_ClearRegisterFloatMovements", transaction, timeout, DataUtility.Parameter("@_clearInterval", _clearInterval))
    End Function

    ''' <summary>
    ''' Looks up a float for one clerk between openDate and closeDate. The Object result is returned
    ''' without conversion, so Nothing or DBNull reach the caller as they are.
    ''' </summary>
    Public Function qryRENVATECOffline_GetFloatFromControlInfo_Scalar(ByVal entityId As Object, ByVal openDate As Object, ByVal closeDate As Object, ByVal clerkName As Object, Optional ByVal transaction As SqlTransaction = Nothing) As Object
        Return DataUtility.ExecuteScalar("qryRENVATECOffline_GetFloatFromControlInfo", transaction, DataUtility.Parameter("@EntityId", entityId), DataUtility.Parameter("@OpenDate", openDate), DataUtility.Parameter("@CloseDate", closeDate), DataUtility.Parameter("@ClerkName", clerkName))
    End Function

    ''' <summary>
    ''' registerFloatCheck is the only input; the answer is an untyped Object for the caller to
    ''' interpret.
    ''' </summary>
    Public Function qryRENVATECOffline_IsBaseDataAvailable_Scalar(ByVal registerFloatCheck As Object, Optional ByVal transaction As SqlTransaction = Nothing) As Object
        Return DataUtility.ExecuteScalar("qryRENVATECOffline_IsBaseDataAvailable", transaction, DataUtility.Parameter("@RegisterFloatCheck", registerFloatCheck))
    End Function

    ''' <summary>
    ''' Takes five filters: entity, open and close dates, register number and clerk name. tableName
    ''' defaults to table0 and goes with dataSet, timeout and fillPrimaryKey straight to
    ''' FillDataSet.
    ''' </summary>
    Public Function qryRENVATECTransactionControlInfo_ListByRegisterNumberForCashup(ByVal entityID As Object, ByVal openDate As Object, ByVal closeDate As Object, ByVal registerNumber As Object, ByVal clerkName As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECTransactionControlInfo_ListByRegisterNumberForCashup", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@EntityID", entityID), DataUtility.Parameter("@OpenDate", openDate), DataUtility.Parameter("@CloseDate", closeDate), DataUtility.Parameter("@RegisterNumber", registerNumber), DataUtility.Parameter("@ClerkName", clerkName))
    End Function

    Public Function qryRENVATECTransactionSummary_GetTransactionCountByClerkName(ByVal transactionDate As Object, ByVal entityId As Object, ByVal clerkname As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECTransactionSummary_GetTransactionCountByClerkName", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@TransactionDate", transactionDate), DataUtility.Parameter("@EntityId", entityId), DataUtility.Parameter("@Clerkname", clerkname))
    End Function

End Module

End Namespace
