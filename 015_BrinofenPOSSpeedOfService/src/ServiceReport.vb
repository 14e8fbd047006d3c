' Runs an external speed-of-service script through cscript, reads its standard output, and stores
' the first two comma-separated fields as a timestamp and a decimal value in tbSalesMain.
' GetServiceTimes starts the process and parses the output, then hands the values to
' AddServiceTime. AddServiceTime opens a connection, asks GetServiceVersion for the next version
' under the fixed TransactionID, and writes a header row and an AverageServiceTime row through
' AddRowDB inside one transaction. Both rows of a run share the same TransactionID and version, so
' each run forms a new version group. Failures are logged and reported as False.
Imports System.Text
Imports System.IO
Imports System.Data.SqlClient
Imports Brinofen.POS.Common

Public Class ServiceReport
    ''' <summary>
    ''' Every row written here uses this TransactionID, and GetServiceVersion searches only under
    ''' it, so separate runs are told apart by TransactionVersion alone.
    ''' </summary>
    Private Const _serviceTransactionID As Long = 1000000000000 'Hard-coded value
    Private Const _expectedDataLength As Integer = 2 'The speed of service report returns a comma-separated values file. The first 2 field should be the Time and the Total Value

    ''' <summary>
    ''' Returns True only when the script exits within the timeout, its output parses, and both rows
    ''' are committed. Each failure path logs and returns False instead of throwing.
    ''' </summary>
    Public Shared Function GetServiceTimes(ByVal entityId As Integer) As Boolean
        Dim returnValue As Boolean = True

        Try
            Dim reportProcess As New Process
            reportProcess.StartInfo.FileName = "cscript"
            ' The /nologo switch keeps the cscript banner out of the output that is parsed below.
            reportProcess.StartInfo.Arguments = String.Format(" /nologo {0}", LiveLinkConfiguration.ServiceReportScript)
            ' Standard output can only be redirected when UseShellExecute is False.
            reportProcess.StartInfo.UseShellExecute = False
            reportProcess.StartInfo.CreateNoWindow = True
            reportProcess.StartInfo.WorkingDirectory = LiveLinkConfiguration.ServiceReportPath
            reportProcess.StartInfo.RedirectStandardOutput = True
            reportProcess.Start()
            ' Waits up to 10000 ms, which is ten seconds. On a timeout the process is killed so
            ' that a hung script does not keep running.
            If (reportProcess.WaitForExit(10000) = False) Then
                LogEvent(EventLogEntryType.Error, "Speed of service report execution timed out.")
                reportProcess.Kill()
                reportProcess.Dispose()
                Return False
            End If
            Dim reportOutput As String = reportProcess.StandardOutput.ReadToEnd()
            reportProcess.Dispose()
            If String.IsNullOrEmpty(reportOutput) = True Then
                LogEvent(EventLogEntryType.Error, "Speed of service report generated no output.")
                Return False
            End If
            'Look for a comma-separated values
            Dim stringFields() As String = reportOutput.Split(","c)
            ' Output with no comma splits into a single field and fails this check. Any fields
            ' after the second are ignored.
            If stringFields.Length < _expectedDataLength Then
                LogEvent(EventLogEntryType.Warning, "Speed of service output file does not contain correctly formatted data. Length={0}, Expected={1}", stringFields.Length, _expectedDataLength)
                Return False
            End If
            'We're only interested in the first 2 values
            'First one is the dateTime
            'Second is the value
            If (AddServiceTime(entityId, DateTime.ParseExact(stringFields(0), "dd/MM/yyyy HH:mm:ss", Nothing), CDec(stringFields(1))) = False) Then
                returnValue = False
            End If
        Catch ex As FileNotFoundException
            ' A missing script is caught separately, so it is logged apart from other failures.
            LogEvent(EventLogEntryType.Error, "Speed of service reporting script not located:[{0}]. Exception: {1}", LiveLinkConfiguration.ServiceReportScript, ex.ToString)
            Return False
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Speed of service report failed:[{0}]. Exception: {1}", LiveLinkConfiguration.ServiceReportScript, ex.ToString)
            Return False
        End Try

        Return returnValue
    End Function

    ''' <summary>
    ''' Next version for the shared service TransactionID. If the highest saved version is 4, this
    ''' returns 5. With no rows it returns 0. A failed query is logged and rethrown.
    ''' </summary>
    Private Shared Function GetServiceVersion(ByVal dbConnection As SqlClient.SqlConnection) As Integer
        Dim returnValue As Integer = 0

        Try
            Dim sql As String = String.Format("SELECT ISNULL(MAX(TransactionVersion),-1) FROM tbSalesMain WITH (NoLock) WHERE TransactionID={0}", _serviceTransactionID)
            ' ISNULL turns "no rows" into -1. That lets a saved version 0 still produce 1, while
            ' an empty table produces 0.
            returnValue = CInt(New SqlClient.SqlCommand(sql, dbConnection).ExecuteScalar)
            If (returnValue < 0) Then
                returnValue = 0
            Else
                returnValue += 1
            End If
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception: Occurred atttempting to get last TransactionVersion for service report. {0}", ex.ToString)
            ' The exception is rethrown, so AddServiceTime logs it again and returns False before
            ' any transaction has started.
            Throw
        End Try

        Return returnValue
    End Function

    ''' <summary>
    ''' Writes the header row and the value row as one unit. Both are committed only when both
    ''' inserts succeed; otherwise both are rolled back, so a header is never left without its
    ''' value.
    ''' </summary>
    Private Shared Function AddServiceTime(ByVal entityId As Integer, serviceDate As DateTime, serviceValue As Decimal) As Boolean
        Dim connection As SqlConnection = Nothing
        Dim transaction As SqlTransaction = Nothing
        Dim returnValue As Boolean = True

        Try
            'Get our data ready
            Dim serviceVersion As Integer = 0
            Dim sql As String = String.Empty
            Dim queryStringBuilder As New StringBuilder(1024)

            'Open our connection
            connection = New SqlClient.SqlConnection(LiveLinkConfiguration.ConnectionString)
            connection.Open()

            'Get the new service transaction version
            serviceVersion = GetServiceVersion(connection)

            'Add a 'header' row, just so Management has a central record to process for the report
            transaction = connection.BeginTransaction

            ' The header row has an empty subtype and a zero amount. On failure, Exit Try skips
            ' the value row and Finally rolls back.
            If (AddRowDB("H", String.Empty, _serviceTransactionID, serviceVersion, entityId, serviceDate, Decimal.Zero, connection, transaction) = False) Then
                returnValue = False
                Exit Try
            End If

            If (AddRowDB("C", "AverageServiceTime", _serviceTransactionID, serviceVersion, entityId, serviceDate, serviceValue, connection, transaction) = False) Then
                returnValue = False
            End If

        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception: Occurred atttempting to add service report data to the database. {0}", ex.ToString)
            returnValue = False
        Finally
            ' Commit or rollback is chosen here from returnValue, so a False from AddRowDB and an
            ' exception both lead to Rollback.
            If transaction IsNot Nothing Then
                If (returnValue = True) Then
                    transaction.Commit()
                Else
                    transaction.Rollback()
                End If
            End If
            If connection IsNot Nothing Then
                connection.Close()
            End If
        End Try

        Return returnValue
    End Function

    ''' <summary>
    ''' Inserts one tbSalesMain row on the caller's connection and transaction. Returns False on
    ''' zero affected rows or on an exception, and leaves commit or rollback to the caller.
    ''' </summary>
    Private Shared Function AddRowDB(ByVal recordType As String, ByVal recordSubType As String, ByVal transactionId As Long, ByVal transactionVersion As Integer, ByVal entityId As Integer, pollDate As DateTime, pollAmount As Decimal, dbConnection As SqlClient.SqlConnection, dbTransaction As SqlClient.SqlTransaction) As Boolean
        Dim returnValue As Boolean = True

        Try
            'Get our data ready
            Dim sql As String = String.Empty
            Dim queryStringBuilder As New StringBuilder(1024)

            'Add our row
            queryStringBuilder.AppendLine("INSERT INTO tbSalesMain (")
            queryStringBuilder.AppendLine("RecordType, RecordSubType, SubTypeDescription, EntityID, TransactionID, POSTransactionID, TransactionVersion, Synced, RegisterID, PLUCode, PLUCodeID, PollAmount, PollCount, PollDate, DateAdded")
            queryStringBuilder.AppendLine(") VALUES (")
            ' DateAdded comes from the server clock through GetDate(), not from the caller.
            queryStringBuilder.AppendLine("@RecordType, @RecordSubType, @SubTypeDescription, @EntityID, @TransactionID, @POSTransactionID, @TransactionVersion, @Synced, @RegisterID, @PLUCode, @PLUCodeID, @PollAmount, @PollCount, @PollDate, GetDate()")
            queryStringBuilder.AppendLine(")")

            'Create our command
            Dim dbCommand As New SqlCommand(queryStringBuilder.ToString, dbConnection, dbTransaction)
            dbCommand.Parameters.AddWithValue("@RecordType", recordType)
            dbCommand.Parameters.AddWithValue("@RecordSubType", recordSubType)
            ' SubTypeDescription repeats RecordSubType, just as POSTransactionID below repeats
            ' TransactionID.
            dbCommand.Parameters.AddWithValue("@SubTypeDescription", recordSubType)
            dbCommand.Parameters.AddWithValue("@EntityID", entityId)
            dbCommand.Parameters.AddWithValue("@TransactionID", transactionId)
            dbCommand.Parameters.AddWithValue("@POSTransactionID", transactionId)
            dbCommand.Parameters.AddWithValue("@TransactionVersion", transactionVersion)
            ' Synced, RegisterID, PLUCode, PLUCodeID and PollCount are fixed at zero or empty for
            ' every service row.
            dbCommand.Parameters.AddWithValue("@Synced", 0)
            dbCommand.Parameters.AddWithValue("@RegisterID", 0)
            dbCommand.Parameters.AddWithValue("@PLUCode", String.Empty)
            dbCommand.Parameters.AddWithValue("@PLUCodeID", 0)
            dbCommand.Parameters.AddWithValue("@PollAmount", pollAmount)
            dbCommand.Parameters.AddWithValue("@PollCount", 0)
            ' Sent as a DateTime value, so no text conversion depends on culture or language.
            dbCommand.Parameters.AddWithValue("@PollDate", pollDate)

            ' ExecuteNonQuery returns the number of affected rows, and zero or fewer counts as a
            ' failed insert.
            If (dbCommand.ExecuteNonQuery <= 0) Then
                LogEvent(EventLogEntryType.Error, "Error: Failed to add record for service report. SQL Error: {0}", sql)
                returnValue = False
            End If

        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception: Occurred atttempting to add record for service report data to the database. {0}", ex.ToString)
            returnValue = False
        End Try

        Return returnValue
    End Function
End Class
