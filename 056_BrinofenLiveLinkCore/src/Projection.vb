Imports Brinofen.POS.Common

Public Class Projection

    Public Shared Function UpdateProjections(ByVal ds As DataSet, ByVal projectionDate As Date) As Boolean
        If Not BulkTableInsert(ds) Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' For each incoming table, empties the database table with the same name, reloads it, merges
    ''' the rows and writes them back. A failed step is logged and processing moves on to the next
    ''' table.
    ''' </summary>
    Public Shared Function BulkTableInsert(ByVal ds As DataSet) As Boolean
        Dim errMsg As String = String.Empty
        Dim fullDataSet As DataSet = Nothing
        Dim sqlCommand As String = String.Empty
        Dim errorOccurred As Boolean = False

        ' Loop through all the tables returned in the dataset
        For Each table As DataTable In ds.Tables

            ' Each table has its own Try, so an exception on one table does not stop the others.
            Try
                ' Truncate the table
                sqlCommand = String.Format("TRUNCATE TABLE {0}", table.TableName)
                If Not RENVATECGeneric_Execute(sqlCommand, errMsg) Then
                    errorOccurred = True
                    LogEvent(String.Format("Error updating projection.{2}{2}Query: {0}{2}{2}Error: {1}", sqlCommand, errMsg, vbCrLf), EventLogEntryType.Error, 0)
                    Continue For
                End If

                ' Get the existing data in the table and store in a dataset
                sqlCommand = String.Format("SELECT * FROM {0}", table.TableName)
                If Not RENVATECGeneric_ListAll(sqlCommand, table.TableName, fullDataSet, errMsg) Then
                    errorOccurred = True
                    LogEvent(String.Format("Error updating projection.{2}{2}Query: {0}{2}{2}Error: {1}", sqlCommand, errMsg, vbCrLf), EventLogEntryType.Error, 0)
                End If

                ' Merge the dataset of rows to add with the dataset of table values. This adds the rows into our dataset
                fullDataSet.Merge(ds)

                ' Update the dataset with the new values
                If Not RENVATECGeneric_Update(sqlCommand, table.TableName, fullDataSet, errMsg) Then
                    errorOccurred = True
                    ' The suffix separates update failures from SELECT failures, because both log
                    ' the same query text.
                    LogEvent(String.Format("Error updating projection.{2}{2}Query: {0}{2}{2}Error: {1}", sqlCommand & " (UPDATE)", errMsg, vbCrLf), EventLogEntryType.Error, 0)
                End If
            Catch ex As Exception
                errorOccurred = True
                LogEvent(String.Format("Error updating projection.{2}{2}Query: {0}{2}{2}Error: {1}", sqlCommand, ex.ToString, vbCrLf), EventLogEntryType.Error, 0)
            End Try
        Next

        ' True only if no step on any table logged an error.
        Return Not errorOccurred
    End Function

End Class
