''' <summary>
''' Checks the services make on the data sets the data layer hands back.
''' </summary>
Public Module ServicesUtility

    ''' <summary>
    ''' A data set that holds at least one table.
    ''' </summary>
    Public Function DataSetValid(ByVal ds As DataSet) As Boolean
        Return ds IsNot Nothing AndAlso ds.Tables.Count > 0
    End Function

    ''' <summary>
    ''' A valid data set whose first table holds at least one row.
    ''' </summary>
    Public Function DataSetHasRows(ByVal ds As DataSet) As Boolean
        Return DataSetValid(ds) AndAlso ds.Tables(0).Rows.Count > 0
    End Function

    ''' <summary>
    ''' The first row of the first table, or Nothing.
    ''' </summary>
    Public Function GetFirstRow(ByVal ds As DataSet) As DataRow
        Return If(DataSetHasRows(ds), ds.Tables(0).Rows(0), Nothing)
    End Function

    ''' <summary>
    ''' The value, or defaultValue for a database NULL or Nothing.
    ''' </summary>
    Public Function ConvertDBNull(ByVal value As Object, ByVal defaultValue As Object) As Object
        Return If(value Is Nothing OrElse IsDBNull(value), defaultValue, value)
    End Function

End Module
