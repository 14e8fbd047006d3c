Imports System.Data.SqlClient
Imports Brinofen.Common.Data

Namespace Global.Brinofen.Data

''' <summary>
''' Connections, transactions and stored procedure calls for the back-office data classes, over
''' Brinofen.Common's DataHelper (connection string from MxAppSettings.ConnectionString). A call
''' given a transaction runs on that transaction's connection; otherwise it opens its own.
''' </summary>
Public Module DataUtility

    Public Function CreateSqlConnection() As SqlConnection
        Return DataHelper.CreateSqlConnection()
    End Function

    Public Function BeginTransaction(Optional ByVal transactionName As String = "", Optional ByVal isolationLevel As IsolationLevel = IsolationLevel.ReadCommitted) As SqlTransaction
        Return DataHelper.BeginTransaction(transactionName, isolationLevel)
    End Function

    Public Sub CommitTransaction(ByVal transaction As SqlTransaction)
        DataHelper.CommitTransaction(transaction)
    End Sub

    Public Sub RollbackTransaction(ByVal transaction As SqlTransaction)
        DataHelper.RollbackTransaction(transaction)
    End Sub

    ''' <summary>
    ''' An input parameter. Nothing, and the MinValue / DATE_NULL markers DataHelper.ParameterDbValue
    ''' treats as null, go as SQL NULL; an enum goes as its number.
    ''' </summary>
    Public Function Parameter(ByVal name As String, ByVal value As Object) As SqlParameter
        Return New SqlParameter(name, DbValue(value))
    End Function

    ''' <summary>
    ''' An output parameter (its type and size from value, which is not sent); ReadOutput hands its
    ''' returned value back to the caller's variable.
    ''' </summary>
    Public Function OutputParameter(ByVal name As String, ByVal value As Object) As SqlParameter
        Dim p As New SqlParameter(name, value)
        p.Direction = ParameterDirection.Output
        If value Is Nothing OrElse TypeOf value Is String Then p.Size = 4000
        Return p
    End Function

    ''' <summary>
    ''' Copies an output parameter's value into target; a NULL leaves target as it was.
    ''' </summary>
    Public Sub ReadOutput(ByVal p As SqlParameter, ByRef target As Object)
        If p.Value IsNot Nothing AndAlso Not IsDBNull(p.Value) Then target = p.Value
    End Sub

    ''' <summary>
    ''' One input parameter per entry of a business object's Items whose value is a simple value
    ''' (numbers, text, dates, flags, Guids, enums, Nothing); lists and nested objects are left out.
    ''' </summary>
    Public Function ItemParameters(ByVal items As IDictionary(Of String, Object)) As SqlParameter()
        Dim result As New List(Of SqlParameter)
        For Each item As KeyValuePair(Of String, Object) In items
            Dim value As Object = item.Value
            If value Is Nothing OrElse value.GetType().IsPrimitive OrElse TypeOf value Is String OrElse TypeOf value Is Decimal _
               OrElse TypeOf value Is DateTime OrElse TypeOf value Is Guid OrElse TypeOf value Is [Enum] Then
                result.Add(Parameter("@" & item.Key, value))
            End If
        Next
        Return result.ToArray()
    End Function

    Private Function DbValue(ByVal value As Object) As Object
        If value Is Nothing Then Return DBNull.Value
        If TypeOf value Is [Enum] Then Return Convert.ChangeType(value, [Enum].GetUnderlyingType(value.GetType()))
        Select Case Type.GetTypeCode(value.GetType())
            Case TypeCode.Int16 : Return DataHelper.ParameterDbValue(CShort(value))
            Case TypeCode.Int32 : Return DataHelper.ParameterDbValue(CInt(value))
            Case TypeCode.Int64 : Return DataHelper.ParameterDbValue(CLng(value))
            Case TypeCode.Double : Return DataHelper.ParameterDbValue(CDbl(value))
            Case TypeCode.Decimal : Return DataHelper.ParameterDbValue(CDec(value))
            Case TypeCode.DateTime : Return DataHelper.ParameterDbValue(CDate(value))
        End Select
        Return value
    End Function

    Private Function CreateCommand(ByVal procedure As String, ByVal connection As SqlConnection, ByVal transaction As SqlTransaction, ByVal timeout As Integer, ByVal parameters As SqlParameter()) As SqlCommand
        Dim command As SqlCommand = DataHelper.CreateCommand(procedure, connection, CommandType.StoredProcedure, transaction, timeout)
        command.Parameters.AddRange(parameters)
        Return command
    End Function

    Public Function ExecuteNonQuery(ByVal procedure As String, ByVal transaction As SqlTransaction, ByVal timeout As Integer, ByVal ParamArray parameters As SqlParameter()) As Integer
        If transaction IsNot Nothing Then
            Using command As SqlCommand = CreateCommand(procedure, transaction.Connection, transaction, timeout, parameters)
                Return command.ExecuteNonQuery()
            End Using
        End If
        Using connection As SqlConnection = DataHelper.CreateSqlConnection()
            connection.Open()
            Using command As SqlCommand = CreateCommand(procedure, connection, Nothing, timeout, parameters)
                Return command.ExecuteNonQuery()
            End Using
        End Using
    End Function

    Public Function ExecuteScalar(ByVal procedure As String, ByVal transaction As SqlTransaction, ByVal ParamArray parameters As SqlParameter()) As Object
        If transaction IsNot Nothing Then
            Using command As SqlCommand = CreateCommand(procedure, transaction.Connection, transaction, 0, parameters)
                Return command.ExecuteScalar()
            End Using
        End If
        Using connection As SqlConnection = DataHelper.CreateSqlConnection()
            connection.Open()
            Using command As SqlCommand = CreateCommand(procedure, connection, Nothing, 0, parameters)
                Return command.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Without a transaction the reader owns its connection and closes it when it is closed.
    ''' </summary>
    Public Function ExecuteReader(ByVal procedure As String, ByVal transaction As SqlTransaction, ByVal ParamArray parameters As SqlParameter()) As IDataReader
        If transaction IsNot Nothing Then
            Return CreateCommand(procedure, transaction.Connection, transaction, 0, parameters).ExecuteReader()
        End If
        Dim connection As SqlConnection = DataHelper.CreateSqlConnection()
        connection.Open()
        Try
            Return CreateCommand(procedure, connection, Nothing, 0, parameters).ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            connection.Close()
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Fills the procedure's rows into tableName of dataSet (a new one when Nothing) and returns it.
    ''' </summary>
    Public Function FillDataSet(ByVal procedure As String, ByVal tableName As String, ByVal dataSet As DataSet, ByVal transaction As SqlTransaction, ByVal timeout As Integer, ByVal fillPrimaryKey As Boolean, ByVal ParamArray parameters As SqlParameter()) As DataSet
        If transaction IsNot Nothing Then
            Using command As SqlCommand = CreateCommand(procedure, transaction.Connection, transaction, timeout, parameters)
                DataHelper.FillDataset(dataSet, command, tableName, fillPrimaryKey)
            End Using
            Return dataSet
        End If
        Using connection As SqlConnection = DataHelper.CreateSqlConnection()
            connection.Open()
            Using command As SqlCommand = CreateCommand(procedure, connection, Nothing, timeout, parameters)
                DataHelper.FillDataset(dataSet, command, tableName, fillPrimaryKey)
            End Using
        End Using
        Return dataSet
    End Function

    ''' <summary>
    ''' Writes the edits made to the rows of dataSet's table (filled by a select procedure) back to
    ''' sqlTable: each modified row updates its changed columns, found by keyColumn. Returns the
    ''' number of rows updated.
    ''' </summary>
    Public Function UpdateDataSet(ByVal dataSet As DataSet, ByVal tableName As String, ByVal sqlTable As String, ByVal keyColumn As String, ByVal transaction As SqlTransaction) As Integer
        Dim table As DataTable = If(dataSet.Tables.Contains(tableName), dataSet.Tables(tableName), dataSet.Tables(0))
        Dim updated As Integer = 0
        Dim connection As SqlConnection = If(transaction IsNot Nothing, transaction.Connection, DataHelper.CreateSqlConnection())
        If transaction Is Nothing Then connection.Open()
        Try
            For Each row As DataRow In table.Rows
                If row.RowState <> DataRowState.Modified Then Continue For
                Dim sets As New List(Of String)
                Using command As New SqlCommand() With {.Connection = connection, .Transaction = transaction}
                    For Each column As DataColumn In table.Columns
                        If String.Equals(column.ColumnName, keyColumn, StringComparison.OrdinalIgnoreCase) Then Continue For
                        If Object.Equals(row(column, DataRowVersion.Original), row(column, DataRowVersion.Current)) Then Continue For
                        Dim name As String = "@p" & command.Parameters.Count
                        sets.Add("[" & column.ColumnName & "] = " & name)
                        command.Parameters.AddWithValue(name, row(column))
                    Next
                    If sets.Count = 0 Then Continue For
                    command.CommandText = "UPDATE [" & sqlTable & "] SET " & String.Join(", ", sets) & " WHERE [" & keyColumn & "] = @key"
                    command.Parameters.AddWithValue("@key", row(keyColumn, DataRowVersion.Original))
                    updated += command.ExecuteNonQuery()
                End Using
            Next
            table.AcceptChanges()
        Finally
            If transaction Is Nothing Then connection.Close()
        End Try
        Return updated
    End Function

End Module

End Namespace
