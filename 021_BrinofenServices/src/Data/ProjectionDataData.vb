Imports System.Data.SqlClient

Namespace Global.Brinofen.Data

''' <summary>
''' Back-office data access: each member runs the stored procedure it is named after (less
''' _Reader/_Scalar) with the call's arguments as parameters.
''' </summary>
Public Module ProjectionDataData

    Public Function qryRENVATECProjectionData_Adjust(ByVal itemId As Object, ByVal startInterval As Object, ByVal endInterval As Object, ByVal adjustment As Object, ByVal simulate As Object, ByRef adjusted As Double, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        ' Built from the current value of adjusted and kept in a local, so the same instance given
        ' to the command is the one read afterwards.
        Dim adjustedParameter As SqlParameter = DataUtility.OutputParameter("@Adjusted", adjusted)
        Dim executed As Integer = DataUtility.ExecuteNonQuery("qryRENVATECProjectionData_Adjust", transaction, timeout, DataUtility.Parameter("@ItemId", itemId), DataUtility.Parameter("@StartInterval", startInterval), DataUtility.Parameter("@EndInterval", endInterval), DataUtility.Parameter("@Adjustment", adjustment), DataUtility.Parameter("@Simulate", simulate), adjustedParameter)
        ' Runs only after ExecuteNonQuery, because output parameter values are available once the
        ' command has executed.
        DataUtility.ReadOutput(adjustedParameter, adjusted)
        Return executed
    End Function

    Public Function qryRENVATECProjectionData_GetByInterval(ByVal itemID As Object, ByVal interval As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECProjectionData_GetByInterval", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@ItemID", itemID), DataUtility.Parameter("@Interval", interval))
    End Function

    Public Function qryRENVATECProjectionData_GetProjectionTotalByInterval(ByVal itemID As Object, ByVal interval As Object, ByVal original As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECProjectionData_GetProjectionTotalByInterval", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@ItemID", itemID), DataUtility.Parameter("@Interval", interval), DataUtility.Parameter("@Original", original))
    End Function

    ''' <summary>
    ''' Takes no key, so nothing passed from here narrows which rows the procedure resets.
    ''' </summary>
    Public Function qryRENVATECProjectionData_ResetAdjustedQuantity(Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECProjectionData_ResetAdjustedQuantity", transaction, timeout)
    End Function

End Module

End Namespace
