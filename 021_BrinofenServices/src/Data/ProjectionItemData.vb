Imports System.Data.SqlClient

Namespace Global.Brinofen.Data

''' <summary>
''' Back-office data access: each member runs the stored procedure it is named after (less
''' _Reader/_Scalar) with the call's arguments as parameters.
''' </summary>
Public Module ProjectionItemData

    ''' <summary>
    ''' Parameterless reader. The caller owns the returned open reader and must dispose it.
    ''' </summary>
    Public Function qryRENVATECProjectionItem_GetAllWithCounters_Reader(Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECProjectionItem_GetAllWithCounters", transaction)
    End Function

    ''' <summary>
    ''' Same parameterless reader pattern as the counters variant; only the procedure name differs.
    ''' </summary>
    Public Function qryRENVATECProjectionItem_GetAll_Reader(Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECProjectionItem_GetAll", transaction)
    End Function

    Public Function qryRENVATECProjectionItem_GetByID_Reader(ByVal itemID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECProjectionItem_GetByID", transaction, DataUtility.Parameter("@ItemID", itemID))
    End Function

    ''' <summary>
    ''' Runs the same procedure with the same two parameters as GetCookTime_Reader below. This form
    ''' returns a filled, disconnected DataSet, while the other returns a live reader.
    ''' </summary>
    Public Function qryRENVATECProjectionItem_GetCookTime(ByVal itemID As Object, ByVal quantity As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECProjectionItem_GetCookTime", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@ItemID", itemID), DataUtility.Parameter("@Quantity", quantity))
    End Function

    ''' <summary>
    ''' Reader form of GetCookTime. If the procedure's parameters change, both wrappers need the
    ''' same change.
    ''' </summary>
    Public Function qryRENVATECProjectionItem_GetCookTime_Reader(ByVal itemID As Object, ByVal quantity As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECProjectionItem_GetCookTime", transaction, DataUtility.Parameter("@ItemID", itemID), DataUtility.Parameter("@Quantity", quantity))
    End Function

    Public Function qryRENVATECProjectionItem_GetPLUCodeMappings(ByVal itemID As Object, ByVal entityID As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECProjectionItem_GetPLUCodeMappings", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@ItemID", itemID), DataUtility.Parameter("@EntityID", entityID))
    End Function

    Public Function qryRENVATECProjectionItem_GetSalesAndMappings(ByVal lastSalesID As Object, ByVal startDate As Object, ByVal endDate As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECProjectionItem_GetSalesAndMappings", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@LastSalesID", lastSalesID), DataUtility.Parameter("@StartDate", startDate), DataUtility.Parameter("@EndDate", endDate))
    End Function

    Public Function qryRENVATECProjectionItem_InsertWaste(ByVal itemID As Object, ByVal pollDate As Object, ByVal quantity As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECProjectionItem_InsertWaste", transaction, timeout, DataUtility.Parameter("@ItemID", itemID), DataUtility.Parameter("@PollDate", pollDate), DataUtility.Parameter("@Quantity", quantity))
    End Function

End Module

End Namespace
