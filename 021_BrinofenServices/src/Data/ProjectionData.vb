' Runs the projection stored procedures: one fills a DataSet with the projections for a date, and
' three each set one field of a projection found by its ID, returning the count ExecuteNonQuery
' reports.
Imports System.Data.SqlClient

Namespace Global.Brinofen.Data

''' <summary>
''' Back-office data access: each member runs the stored procedure it is named after (less
''' _Reader/_Scalar) with the call's arguments as parameters.
''' </summary>
Public Module ProjectionData

    ''' <summary>
    ''' The rows land in the table named by tableName, so callers should read that table ("table0"
    ''' unless given); a DataSet passed in gets the rows added to it.
    ''' </summary>
    Public Function qryRENVATECProjection_GetByProjectionDate(ByVal projectionDate As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECProjection_GetByProjectionDate", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@ProjectionDate", projectionDate))
    End Function

    ''' <summary>
    ''' Every argument goes through DataUtility.Parameter, so a Nothing reaches the procedure as SQL
    ''' NULL.
    ''' </summary>
    Public Function qryRENVATECProjection_SaveLastSold(ByVal lastSoldID As Object, ByVal projectionID As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECProjection_SaveLastSold", transaction, timeout, DataUtility.Parameter("@LastSoldID", lastSoldID), DataUtility.Parameter("@ProjectionID", projectionID))
    End Function

    ''' <summary>
    ''' Pass the caller's transaction to keep this write in the same unit of work as the other
    ''' projection updates.
    ''' </summary>
    Public Function qryRENVATECProjection_SaveLastUpdate(ByVal lastUpdate As Object, ByVal projectionID As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECProjection_SaveLastUpdate", transaction, timeout, DataUtility.Parameter("@LastUpdate", lastUpdate), DataUtility.Parameter("@ProjectionID", projectionID))
    End Function

    ''' <summary>
    ''' A Boolean isNew is sent unchanged, while an enum value is sent as its underlying number.
    ''' </summary>
    Public Function qryRENVATECProjection_UpdateIsNew(ByVal projectionID As Object, ByVal isNew As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECProjection_UpdateIsNew", transaction, timeout, DataUtility.Parameter("@ProjectionID", projectionID), DataUtility.Parameter("@IsNew", isNew))
    End Function

End Module

End Namespace
