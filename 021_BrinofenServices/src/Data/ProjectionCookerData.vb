Imports System.Data.SqlClient

Namespace Global.Brinofen.Data

''' <summary>
''' Back-office data access: each member runs the stored procedure it is named after (less
''' _Reader/_Scalar) with the call's arguments as parameters.
''' </summary>
Public Module ProjectionCookerData

    Public Function qryRENVATECProjectionCookerTime_Select_Reader(ByVal itemid As Object, ByVal cookerId As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECProjectionCookerTime_Select", transaction, DataUtility.Parameter("@Itemid", itemid), DataUtility.Parameter("@CookerId", cookerId))
    End Function

    ''' <summary>
    ''' Sends no parameters and returns the open reader over the whole result, which the caller must
    ''' dispose.
    ''' </summary>
    Public Function qryRENVATECProjectionCookerTimes_SelectAll_Reader(Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECProjectionCookerTimes_SelectAll", transaction)
    End Function

    ''' <summary>
    ''' The DataSet wrappers in this module pass tableName (default table0), an optional existing
    ''' DataSet, the transaction, the timeout and fillPrimaryKey unchanged to
    ''' DataUtility.FillDataSet and return its DataSet. This one sends no procedure parameters.
    ''' </summary>
    Public Function qryRENVATECProjectionCooker_GetAll(Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECProjectionCooker_GetAll", tableName, dataSet, transaction, timeout, fillPrimaryKey)
    End Function

    ''' <summary>
    ''' The three filters come before the fill options. requiredTime and currentTime are both
    ''' Object, so passing them in the wrong order compiles without complaint.
    ''' </summary>
    Public Function qryRENVATECProjectionCooker_GetAvailableByItem(ByVal itemID As Object, ByVal requiredTime As Object, ByVal currentTime As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECProjectionCooker_GetAvailableByItem", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@ItemID", itemID), DataUtility.Parameter("@RequiredTime", requiredTime), DataUtility.Parameter("@CurrentTime", currentTime))
    End Function

    ''' <summary>
    ''' Parameterless fill like GetAll; only the procedure run differs.
    ''' </summary>
    Public Function qryRENVATECProjectionCooker_GetFlavours(Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECProjectionCooker_GetFlavours", tableName, dataSet, transaction, timeout, fillPrimaryKey)
    End Function

    Public Function qryRENVATECProjectionCooker_GetLastUseTime(ByVal cookerID As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECProjectionCooker_GetLastUseTime", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@CookerID", cookerID))
    End Function

    Public Function qryRENVATECProjectionCooker_IncreaseUseCount(ByVal cookerID As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECProjectionCooker_IncreaseUseCount", transaction, timeout, DataUtility.Parameter("@CookerID", cookerID))
    End Function

    ''' <summary>
    ''' Sends no parameters, unlike IncreaseUseCount, so no cooker key passed from here limits which
    ''' rows the procedure touches.
    ''' </summary>
    Public Function qryRENVATECProjectionCooker_ResetUseCount(Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECProjectionCooker_ResetUseCount", transaction, timeout)
    End Function

    Public Function qryRENVATECProjectionCooker_SetInUse(ByVal cookerID As Object, ByVal inuse As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECProjectionCooker_SetInUse", transaction, timeout, DataUtility.Parameter("@CookerID", cookerID), DataUtility.Parameter("@Inuse", inuse))
    End Function

    ''' <summary>
    ''' Status and flavour always travel together in one call, so a caller changing only one of them
    ''' must still supply a value for the other.
    ''' </summary>
    Public Function qryRENVATECProjectionCooker_SetStatus(ByVal cookerID As Object, ByVal status As Object, ByVal flavour As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECProjectionCooker_SetStatus", transaction, timeout, DataUtility.Parameter("@CookerID", cookerID), DataUtility.Parameter("@Status", status), DataUtility.Parameter("@Flavour", flavour))
    End Function

End Module

End Namespace
