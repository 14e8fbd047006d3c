Imports System.Data.SqlClient

Namespace Global.Brinofen.Data

''' <summary>
''' Back-office data access: each member runs the stored procedure it is named after (less
''' _Reader/_Scalar) with the call's arguments as parameters.
''' </summary>
Public Module ProjectionItemTrackerData

    Public Function qryRENVATECProjectionItemTracker_GetByItemAndType(ByVal itemID As Object, ByVal typeValue As Object, ByVal toInterval As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECProjectionItemTracker_GetByItemAndType", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@ItemID", itemID), DataUtility.Parameter("@Type", typeValue), DataUtility.Parameter("@ToInterval", toInterval))
    End Function

    Public Function qryRENVATECProjectionItemTracker_GetOnHand(ByVal itemID As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECProjectionItemTracker_GetOnHand", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@ItemID", itemID))
    End Function

    ''' <summary>
    ''' Same single input as GetOnHand; only the procedure differs.
    ''' </summary>
    Public Function qryRENVATECProjectionItemTracker_GetOnHandDetails(ByVal itemID As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECProjectionItemTracker_GetOnHandDetails", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@ItemID", itemID))
    End Function

    Public Function qryRENVATECProjectionItemTracker_Insert(ByVal itemID As Object, ByVal quantity As Object, ByVal expiry As Object, ByVal transactionTime As Object, ByVal typeValue As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECProjectionItemTracker_Insert", transaction, timeout, DataUtility.Parameter("@ItemID", itemID), DataUtility.Parameter("@Quantity", quantity), DataUtility.Parameter("@Expiry", expiry), DataUtility.Parameter("@TransactionTime", transactionTime), DataUtility.Parameter("@Type", typeValue))
    End Function

    ''' <summary>
    ''' Parameterless reader, returned open for the caller to dispose.
    ''' </summary>
    Public Function qryRENVATECProjectionItemTracker_OldestBackorder_Reader(Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECProjectionItemTracker_OldestBackorder", transaction)
    End Function

    ''' <summary>
    ''' Sends no procedure parameters, only the fill options.
    ''' </summary>
    Public Function qryRENVATECProjectionItemTracker_ReportFresh(Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECProjectionItemTracker_ReportFresh", tableName, dataSet, transaction, timeout, fillPrimaryKey)
    End Function

    ''' <summary>
    ''' Another parameterless report fill; only the procedure name separates it from its neighbours.
    ''' </summary>
    Public Function qryRENVATECProjectionItemTracker_ReportFreshAllPercentage(Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECProjectionItemTracker_ReportFreshAllPercentage", tableName, dataSet, transaction, timeout, fillPrimaryKey)
    End Function

    ''' <summary>
    ''' Parameterless like the other report fills.
    ''' </summary>
    Public Function qryRENVATECProjectionItemTracker_ReportFreshPercentage(Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECProjectionItemTracker_ReportFreshPercentage", tableName, dataSet, transaction, timeout, fillPrimaryKey)
    End Function

    Public Function qryRENVATECProjectionItemTracker_Reset(ByVal value1 As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECProjectionItemTracker_Reset", transaction, timeout, DataUtility.Parameter("@Value1", value1))
    End Function

    Public Function qryRENVATECProjectionItemTracker_TotalByType_Scalar(ByVal dmpcItemTrackerType As Object, Optional ByVal transaction As SqlTransaction = Nothing) As Object
        Return DataUtility.ExecuteScalar("qryRENVATECProjectionItemTracker_TotalByType", transaction, DataUtility.Parameter("@DmpcItemTrackerType", dmpcItemTrackerType))
    End Function

    Public Function qryRENVATECProjectionItemTracker_Update(ByVal itemID As Object, ByVal quantity As Object, ByVal isBackorder As Object, ByRef numberUpdated As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        ' Kept in a local so the parameter instance passed to the command is the same one read
        ' afterwards.
        Dim numberUpdatedParameter As SqlParameter = DataUtility.OutputParameter("@NumberUpdated", numberUpdated)
        Dim executed As Integer = DataUtility.ExecuteNonQuery("qryRENVATECProjectionItemTracker_Update", transaction, timeout, DataUtility.Parameter("@ItemID", itemID), DataUtility.Parameter("@Quantity", quantity), DataUtility.Parameter("@IsBackorder", isBackorder), numberUpdatedParameter)
        ' Placed after execution because output values are available only once the command has
        ' run.
        DataUtility.ReadOutput(numberUpdatedParameter, numberUpdated)
        Return executed
    End Function

    Public Function qryRENVATECProjectionItemTracker_WasteExpired(ByVal itemID As Object, ByVal currentTime As Object, ByVal value3 As Object, ByRef returnVal As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        ' Same pattern as the other output wrappers: the value is built from returnVal's current
        ' value and kept for reading after execution.
        Dim returnValParameter As SqlParameter = DataUtility.OutputParameter("@ReturnVal", returnVal)
        Dim executed As Integer = DataUtility.ExecuteNonQuery("qryRENVATECProjectionItemTracker_WasteExpired", transaction, timeout, DataUtility.Parameter("@ItemID", itemID), DataUtility.Parameter("@CurrentTime", currentTime), DataUtility.Parameter("@Value3", value3), returnValParameter)
        ' Must follow ExecuteNonQuery so the procedure's @ReturnVal has been set before it is
        ' copied out.
        DataUtility.ReadOutput(returnValParameter, returnVal)
        Return executed
    End Function

End Module

End Namespace
