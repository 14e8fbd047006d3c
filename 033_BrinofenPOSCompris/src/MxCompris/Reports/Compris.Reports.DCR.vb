' Copies department sales for closed business days from the IXVEVIK database into tbSalesMain on
' the Brinofen database. GetTotals walks each day from a configured look-back start up to the last
' closed day. The last closed day comes from the current-day file (GetCurDay) or, failing that,
' from the newest date in department_sales (GetMaxBusinessDay). For each day it reads rows over
' the IXVEVIK connection, groups them by register, closes that connection and calls AddTotals once
' per register. AddTotals opens the Brinofen connection, starts a transaction and writes one
' header plus one control row per sale line through AddRowDB. It skips the register-day entirely
' if CheckExists finds its header already present. One connection field is shared, so each
' database use must close it before the next opens.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text

Imports RENVATEC.Utilities
Imports Brinofen.POS.Common

Namespace MxCompris.Reports
    ''' <summary>
    ''' Copies closed days' department sales from the IXVEVIK database into tbSalesMain on the Brinofen
    ''' database. Each register and day gets one header row and one control row per sale line.
    ''' </summary>
    Public Class DCR
        ''' <summary>
        ''' The current-day file's first line starts with a six-character MMddyy date followed by a
        ''' one-character flag.
        ''' </summary>
        Private Const _curDayDateLength As Integer = 6
        Private Const _curDayFlagLength As Integer = 1
        Private Const _curDayDateFormat As String = "MMddyy"

        Private _entityId As Integer
        Private _ixvevikConnectionString As String
        Private _mxConnectionString As String
        ''' <summary>
        ''' Shared by the IXVEVIK reads and the Brinofen writes. Every method that opens it closes
        ''' it in a Finally, which is required so the next Open method creates a connection to its
        ''' own database.
        ''' </summary>
        Private _sqlConnection As SqlConnection
        Private _sqlTransaction As SqlTransaction

        ''' <summary>
        ''' Written as TransactionVersion on every header and control row this class inserts.
        ''' </summary>
        Private Const _transactionVersion As Integer = -1

        Public Sub New(entityId As Integer)
            _entityId = entityId
            _ixvevikConnectionString = Common.LiveLinkConfiguration.ComprisIXVEVIKConnectionString
            _mxConnectionString = Common.LiveLinkConfiguration.ConnectionString
        End Sub

        Private Sub OpenIXVEVIKConnection()
            If _sqlConnection Is Nothing Then
                _sqlConnection = New SqlConnection(_ixvevikConnectionString)
            End If
            _sqlConnection.Open()
        End Sub

        Private Sub OpenMxConnection()
            If _sqlConnection Is Nothing Then
                _sqlConnection = New SqlConnection(_mxConnectionString)
            End If
            _sqlConnection.Open()
        End Sub

        Private Sub CloseConnection()
            If Not _sqlConnection Is Nothing Then
                _sqlConnection.Close()
                _sqlConnection = Nothing
            End If
        End Sub

        ''' <summary>
        ''' AddTotals calls OpenMxConnection first, so here the connection already exists and is
        ''' open. The transaction is then started on the Brinofen connection.
        ''' </summary>
        Private Sub BeginTransaction()
            If _sqlConnection Is Nothing Then
                OpenMxConnection()
            End If
            _sqlTransaction = _sqlConnection.BeginTransaction()
        End Sub

        ''' <summary>
        ''' Clearing the field after Commit or Rollback keeps a later AddTotals call from reusing a
        ''' finished transaction.
        ''' </summary>
        Private Sub EndTransaction(commit As Boolean)
            If Not _sqlTransaction Is Nothing Then
                If commit Then
                    _sqlTransaction.Commit()
                Else
                    _sqlTransaction.Rollback()
                End If
                _sqlTransaction = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Returns without doing anything when DaysBeforeObsolete is zero or negative. Each day's
        ''' failures are logged and the loop moves on to the next day, so one bad day does not stop
        ''' later days.
        ''' </summary>
        Public Sub GetTotals()
            If Common.LiveLinkConfiguration.DaysBeforeObsolete > 0 Then
                Dim businessDay As DateTime
                Dim lastBusinessDay As DateTime
                Dim dayOpen As Boolean

                ' The start is today minus DaysBeforeObsolete plus one, at midnight. For example,
                ' a setting of 7 starts six days before today.
                businessDay = DateTime.Now.AddDays(-Common.LiveLinkConfiguration.DaysBeforeObsolete).AddDays(1).Date
                lastBusinessDay = DateTime.MinValue
                dayOpen = True

                ' With the file enabled but unreadable, the method falls back to the database
                ' maximum. If the file reports the day as still open, the day before it is the
                ' last one copied. A closed day ('N' flag) is copied itself.
                If Common.LiveLinkConfiguration.ComprisIXVEVIKUseCurDayFile Then
                    If Not GetCurDay(lastBusinessDay, dayOpen) Then
                        lastBusinessDay = GetMaxBusinessDay()
                    ElseIf dayOpen Then
                        lastBusinessDay = lastBusinessDay.AddDays(-1)
                    End If
                Else
                    lastBusinessDay = GetMaxBusinessDay()
                End If

                ' MinValue means neither source produced a date, so nothing is copied.
                If lastBusinessDay = DateTime.MinValue Then
                    Return
                End If

                ' The bound is inclusive, so lastBusinessDay itself is processed. If the start is
                ' already later than it, the loop body never runs.
                While businessDay <= lastBusinessDay
                    ' IXVEVIK stores business dates as yyyyMMdd integers, and that is the form bound
                    ' to @BusinessDay.
                    Dim businessDayNumber As Integer = CInt(businessDay.ToString("yyyyMMdd"))
                    ' Rebuilt for every day, so each AddTotals call only ever sees rows from that
                    ' one day.
                    Dim totalsByRegister As New Dictionary(Of Integer, List(Of DCRTotal))

                    Try
                        Try
                            OpenIXVEVIKConnection()

                            Dim sqlString As New StringBuilder(512)
                            sqlString.AppendLine("SELECT department_sales.BUSINESS_DATE ")
                            sqlString.AppendLine("," & vbTab & "department_sales.DEPT_TYPE ")
                            sqlString.AppendLine("," & vbTab & "generic_option.DESCRIPTION ")
                            sqlString.AppendLine("," & vbTab & "department_sales.TERMINAL_ID ")
                            sqlString.AppendLine("," & vbTab & "department_sales.DEPT_ID ")
                            sqlString.AppendLine("," & vbTab & "department_sales.CLASS_ID ")
                            sqlString.AppendLine("," & vbTab & "department_sales.TRAN_COUNT ")
                            sqlString.AppendLine("," & vbTab & "department_sales.GROSS ")
                            sqlString.AppendLine("," & vbTab & "department_sales.NET ")
                            sqlString.AppendLine("," & vbTab & "department_sales.CHANGE ")
                            sqlString.AppendLine("FROM department_sales ")
                            sqlString.AppendLine("JOIN generic_option ON department_sales.DEPT_TYPE=generic_option.OPN_ID ")
                            sqlString.AppendLine("WHERE BUSINESS_DATE=@BusinessDay ")
                            ' Rows with CLASS_ID 0 are excluded here and in GetMaxBusinessDay, so
                            ' both decide the range from the same set of rows.
                            sqlString.AppendLine("AND" & vbTab & "CLASS_ID<>0 ")
                            sqlString.AppendLine("ORDER BY BUSINESS_DATE, TERMINAL_ID, DEPT_TYPE, CLASS_ID ")

                            Dim sqlCommand As New SqlCommand(sqlString.ToString(), _sqlConnection)
                            sqlCommand.Parameters.AddWithValue("@BusinessDay", businessDayNumber)

                            Dim data As DataSet = Nothing
                            Dim errorText As String = String.Empty
                            If Not Compris.SqlCommand_List(sqlCommand, "department_sales", errorText, data) Then
                                LogEvent(Diagnostics.EventLogEntryType.Error, "Compris DCR: Error attempting to get DCR totals for business day ({0}). SQL Error: {1}", businessDayNumber, errorText)
                                ' Exit Try still runs the Finally below. The register loop then
                                ' sees an empty dictionary and writes nothing for this day.
                                Exit Try
                            End If

                            If data Is Nothing Then
                                LogEvent(Diagnostics.EventLogEntryType.Error, "Compris DCR: No data returned for query of business day ({0})", businessDayNumber)
                                Exit Try
                            End If

                            ' A row that fails conversion is logged and skipped. The remaining
                            ' rows of the day are still grouped and written.
                            For Each row As DataRow In data.Tables(0).Rows
                                Try
                                    Dim total As New DCRTotal(row)
                                    If Not totalsByRegister.ContainsKey(total.RegisterID) Then
                                        totalsByRegister.Add(total.RegisterID, New List(Of DCRTotal))
                                    End If
                                    totalsByRegister(total.RegisterID).Add(total)
                                Catch ex As Exception
                                    LogEvent(Diagnostics.EventLogEntryType.Error, "Compris DCR: Exception occurred creating DCR total record for business day ({0}). Exception: {1}", businessDayNumber, ex.ToString())
                                End Try
                            Next

                        Catch ex As Exception
                            LogEvent(Diagnostics.EventLogEntryType.Error, "Compris DCR: Exception occurred getting DCR totals for business day ({0}). Exception: {1}", businessDayNumber, ex.ToString())
                        Finally
                            ' The IXVEVIK connection must be closed here, before AddTotals opens the
                            ' Brinofen connection on the same field.
                            CloseConnection()
                        End Try

                        ' Each register gets its own transaction in AddTotals, so a failure for
                        ' one register rolls back only that register's rows for the day.
                        For Each registerId As Integer In totalsByRegister.Keys
                            AddTotals(totalsByRegister(registerId), registerId, businessDayNumber)
                        Next

                    Catch ex As Exception
                        LogEvent(Diagnostics.EventLogEntryType.Error, "Compris DCR: Exception occurred processing DCR totals for business day ({0}). Exception: {1}", businessDayNumber, ex.ToString())
                    End Try

                    businessDay = businessDay.AddDays(1)
                End While
            End If
        End Sub

        ''' <summary>
        ''' Returns True only when the first line holds a parseable date and a flag character. In
        ''' that case curDay holds the date and dayOpen is False exactly when the flag is 'N'. Any
        ''' failure returns False, and the caller then ignores curDay and uses GetMaxBusinessDay
        ''' instead.
        ''' </summary>
        Private Function GetCurDay(ByRef curDay As DateTime, ByRef dayOpen As Boolean) As Boolean
            Dim success As Boolean = True
            Try
                If Not File.Exists(Common.LiveLinkConfiguration.ComprisActiveCurDayFile) Then
                    LogEvent(Diagnostics.EventLogEntryType.Warning, "Compris DCR: CurDay File=[{0}] does not exist", Common.LiveLinkConfiguration.ComprisActiveCurDayFile)
                    Return False
                End If

                Using curDayStream As FileStream = File.OpenRead(Common.LiveLinkConfiguration.ComprisActiveCurDayFile)
                    Dim line As String = String.Empty
                    Dim datePart As String

                    Using reader As New StreamReader(curDayStream)
                        line = reader.ReadLine()
                        curDayStream.Flush()
                    End Using

                    If String.IsNullOrEmpty(line) Then
                        LogEvent(Diagnostics.EventLogEntryType.Warning, "Compris DCR: CurDay File=[{0}] is empty", Common.LiveLinkConfiguration.ComprisActiveCurDayFile)
                        Return False
                    End If

                    ' A line of exactly six characters passes this check. The flag Substring below
                    ' then throws ArgumentOutOfRangeException, which the Catch turns into a False
                    ' result.
                    If line.Length < _curDayDateLength Then
                        LogEvent(Diagnostics.EventLogEntryType.Warning, "Compris DCR: Contents of CurDay file is invalid:[{0}]", line)
                        Return False
                    End If

                    datePart = line.Substring(0, _curDayDateLength)
                    ' Passing Nothing as the provider means the current culture parses the
                    ' two-digit year.
                    If Not DateTime.TryParseExact(datePart, _curDayDateFormat, Nothing, Globalization.DateTimeStyles.None, curDay) Then
                        LogEvent(Diagnostics.EventLogEntryType.Warning, "Compris DCR: Failed to parse date from CurDay File. Expected format:[{0}] actual:[{1}]", _curDayDateFormat, datePart)
                        Return False
                    End If

                    ' Any flag character other than 'N' counts as the day still being open.
                    If line.Substring(_curDayDateLength, _curDayFlagLength) = "N" Then
                        dayOpen = False
                    Else
                        dayOpen = True
                    End If
                End Using
            Catch ex As Exception
                LogEvent(Diagnostics.EventLogEntryType.Error, "Compris DCR: Failed to read CurDay file - Exception:{0}", ex.ToString())
                success = False
            End Try

            Return success
        End Function

        ''' <summary>
        ''' Writes one register's rows for one day in a single transaction. Any exception rolls the
        ''' whole set back, and an early return because the header already exists still reaches the
        ''' Finally, which commits the empty transaction and closes the connection.
        ''' </summary>
        Private Sub AddTotals(dayTotals As List(Of DCRTotal), registerId As Integer, businessDayNumber As Integer)
            Dim success As Boolean = True
            Dim transactionID As Integer
            Dim businessDay As DateTime
            Dim pollDate As DateTime
            Dim headerAdded As Boolean

            Try
                OpenMxConnection()
                BeginTransaction()

                ' The ID is the eight-digit day number followed by the register number padded to
                ' two digits, then negated. For example, register 3 gives "...03", a ten-digit
                ' negative number. A register of 100 or more makes eleven digits, which overflows
                ' Integer, so CInt throws, the Catch logs it and the transaction rolls back.
                transactionID = CInt(String.Format("{0}{1}", businessDayNumber, registerId.ToString().PadLeft(2, "0"c))) * -1
                businessDay = DateTime.ParseExact(businessDayNumber.ToString(), "yyyyMMdd", Nothing)
                ' Every row for the day is stamped at noon of the business day.
                pollDate = businessDay.AddHours(12)
                headerAdded = False

                ' Only the header is checked. Because header and control rows commit together, an
                ' existing header means the register-day was already fully written, and a
                ' rolled-back attempt leaves no header, so the next run retries it.
                If CheckExists(RecordType.Header, transactionID) Then
                    Return
                End If

                For Each total As DCRTotal In dayTotals
                    ' The header is written once, ahead of the first control row. The list always
                    ' holds at least one total, because GetTotals only creates a list when adding
                    ' a row to it.
                    If Not headerAdded Then
                        AddRowDB(RecordType.Header, String.Empty, transactionID, total.RegisterID, pollDate, 0, String.Empty, 0D, 0D, String.Empty, 0, 0, 0D, businessDay, _transactionVersion)
                        headerAdded = True
                    End If
                    ' DCR values are placed into the generic tbSalesMain columns as follows:
                    ' GrossAmount becomes PollAmount, TranCount becomes PollCount, Description
                    ' becomes PluCode, DepartmentID becomes PluCodeID, ClassID becomes SequenceNo
                    ' and Change becomes ItemTax.
                    AddRowDB(RecordType.Control, RecordSubType.ReportData, transactionID, total.RegisterID, pollDate, 0, String.Empty, total.GrossAmount, total.TranCount, total.Description, total.DepartmentID, total.ClassID, total.Change, businessDay, _transactionVersion)
                Next
            Catch ex As Exception
                LogEvent(Diagnostics.EventLogEntryType.Error, "Compris DCR: Exception occurred adding DCR totals for business day ({0}). Exception: {1}", businessDayNumber, ex.ToString())
                success = False
            Finally
                EndTransaction(success)
                CloseConnection()
            End Try
        End Sub

        ''' <summary>
        ''' Returns the day before the newest department_sales date, so the newest day present is
        ''' never copied by this path. Returns MinValue on any failure.
        ''' </summary>
        Private Function GetMaxBusinessDay() As DateTime
            Dim maxBusinessDay As DateTime = DateTime.MinValue
            Try
                OpenIXVEVIKConnection()

                Dim errorText As String = String.Empty
                Dim data As DataSet = Nothing
                Dim sqlString As New StringBuilder(1024)
                sqlString.AppendLine("SELECT MAX(department_sales.BUSINESS_DATE) BUSINESS_DATE ")
                sqlString.AppendLine("FROM department_sales ")
                sqlString.AppendLine("WHERE CLASS_ID<>0 ")

                If Not Compris.SqlCommand_List(New SqlCommand(sqlString.ToString(), _sqlConnection), "department_sales", errorText, data) Then
                    LogEvent(Diagnostics.EventLogEntryType.Error, "Compris DCR: Failed to get the maximum business day in the 'department_sales' table. SQL Error: {0}", errorText)
                ElseIf data Is Nothing OrElse data.Tables("department_sales").Rows.Count <= 0 Then
                    LogEvent(Diagnostics.EventLogEntryType.Error, "Compris DCR: No business date returned from table 'department_sales'.")
                Else
                    Dim value As Object = data.Tables(0).Rows(0)("BUSINESS_DATE")
                    ' If the string parses to DateTime.MinValue, the AddDays(-1) below throws. The
                    ' Catch then logs it and MinValue is returned, which GetTotals treats as
                    ' nothing to copy.
                    maxBusinessDay = DateTime.ParseExact(MxDataUtility.StringValue(value, DateTime.MinValue.ToString("yyyyMMdd")), "yyyyMMdd", Nothing)
                    maxBusinessDay = maxBusinessDay.AddDays(-1)
                End If
            Catch ex As Exception
                LogEvent(Diagnostics.EventLogEntryType.Error, "Compris DCR: Exception occurred getting the maximum business day from the 'department_sales'. Exception: {0}", ex.ToString())
            Finally
                CloseConnection()
            End Try

            Return maxBusinessDay
        End Function

        ''' <summary>
        ''' Must run on the open Brinofen connection, inside the current transaction. A failed query
        ''' throws, so the rows are then not written.
        ''' </summary>
        Private Function CheckExists(recordType As String, transactionID As Integer) As Boolean
            Dim exists As Boolean
            Dim errorText As String = String.Empty
            Dim data As DataSet = Nothing
            Dim sqlString As New StringBuilder(1024)
            ' Only existence matters, so at most one ID is fetched. The lookup is by record type
            ' and the derived transaction ID, which scopes the check to one register and one day.
            sqlString.AppendLine("SELECT TOP 1 SalesMainID ")
            sqlString.AppendLine("FROM tbSalesMain ")
            sqlString.AppendLine("WHERE RecordType=@RecordType ")
            sqlString.AppendLine("AND TransactionID=@TransactionID ")

            Dim sqlCommand As New SqlCommand(sqlString.ToString(), _sqlConnection, _sqlTransaction)
            sqlCommand.Parameters.AddWithValue("@RecordType", recordType)
            sqlCommand.Parameters.AddWithValue("@TransactionID", transactionID)

            If Not Compris.SqlCommand_List(sqlCommand, "tbSalesMain", errorText, data) Then
                LogEvent(Diagnostics.EventLogEntryType.Error, "Compris DCR: Failed to check if record exists (Type:{0} TransactionID:{1}. SQL Error: {2}", recordType, transactionID, errorText)
                Throw New InvalidOperationException(errorText)
            ElseIf data Is Nothing OrElse data.Tables("tbSalesMain").Rows.Count <= 0 Then
                exists = False
            Else
                exists = True
            End If

            Return exists
        End Function

        ''' <summary>
        ''' Inserts one tbSalesMain row on the current connection and transaction, so it must run
        ''' between BeginTransaction and EndTransaction. The transaction ID is stored both as
        ''' TransactionID and as POSTransactionID, and DateAdded comes from the server clock.
        ''' </summary>
        Private Sub AddRowDB(recordType As String, recordSubType As String, transactionID As Long, registerID As Integer, pollDate As DateTime, clerkID As Integer, clerkName As String, pollAmount As Decimal, pollCount As Decimal, pluCode As String, pluCodeID As Long, sequenceNo As Integer, itemTax As Decimal, businessDay As DateTime, transactionVersion As Integer)
            Dim sqlCommand As New SqlCommand("INSERT INTO tbSalesMain (RecordType, RecordSubType, SubTypeDescription, EntityID, TransactionID, RegisterID, PollDate, PollCount, PollAmount, ClerkID, ClerkName, Synced, PluCode, PluCodeID, SequenceNo, POSTransactionID, TransactionVersion, ItemTax, DateAdded, BusinessDay) VALUES (@RecordType, @RecordSubType, @SubTypeDescription, @EntityID, @TransactionID, @RegisterID, @PollDate, @PollCount, @PollAmount, @ClerkID, @ClerkName, @Synced, @PluCode, @PluCodeID, @SequenceNo, @POSTransactionID, @TransactionVersion, @ItemTax, GetDate(), @BusinessDay)", _sqlConnection, _sqlTransaction)
            sqlCommand.Parameters.AddWithValue("@RecordType", recordType)
            ' The subtype also fills SubTypeDescription. Nothing or an empty string is stored as
            ' an empty string in both columns.
            sqlCommand.Parameters.AddWithValue("@RecordSubType", If(String.IsNullOrEmpty(recordSubType), String.Empty, recordSubType))
            sqlCommand.Parameters.AddWithValue("@SubTypeDescription", If(String.IsNullOrEmpty(recordSubType), String.Empty, recordSubType))
            sqlCommand.Parameters.AddWithValue("@EntityID", _entityId)
            sqlCommand.Parameters.AddWithValue("@TransactionID", transactionID)
            sqlCommand.Parameters.AddWithValue("@RegisterID", registerID)
            ' The date values are sent as formatted strings with no time zone, leaving the
            ' database to convert them.
            sqlCommand.Parameters.AddWithValue("@PollDate", pollDate.ToString("yyyy-MM-dd HH:mm:ss"))
            sqlCommand.Parameters.AddWithValue("@PollCount", pollCount)
            sqlCommand.Parameters.AddWithValue("@PollAmount", pollAmount)
            sqlCommand.Parameters.AddWithValue("@ClerkID", clerkID)
            sqlCommand.Parameters.AddWithValue("@ClerkName", If(String.IsNullOrEmpty(clerkName), String.Empty, clerkName))
            sqlCommand.Parameters.AddWithValue("@Synced", 0)
            sqlCommand.Parameters.AddWithValue("@PluCode", If(String.IsNullOrEmpty(pluCode), String.Empty, pluCode))
            sqlCommand.Parameters.AddWithValue("@PluCodeID", pluCodeID)
            sqlCommand.Parameters.AddWithValue("@SequenceNo", sequenceNo)
            sqlCommand.Parameters.AddWithValue("@POSTransactionID", transactionID)
            sqlCommand.Parameters.AddWithValue("@TransactionVersion", transactionVersion)
            sqlCommand.Parameters.AddWithValue("@ItemTax", itemTax)
            sqlCommand.Parameters.AddWithValue("@BusinessDay", businessDay.ToString("yyyy-MM-dd"))
            sqlCommand.ExecuteNonQuery()
        End Sub

        ''' <summary>
        ''' Tags written to tbSalesMain.RecordType: "H" marks the per-register header, and "C" marks
        ''' each sale line.
        ''' </summary>
        Private Class RecordType
            Public Const Header As String = "H"
            Public Const Control As String = "C"
        End Class

        Private Class RecordSubType
            Public Const ReportData As String = "ReportData"
        End Class

        ''' <summary>
        ''' One department_sales row as read by GetTotals. It carries the register used for grouping
        ''' and the values AddTotals writes.
        ''' </summary>
        Private Class DCRTotal
            Private _businessDate As Integer
            Private _description As String
            Private _registerID As Integer
            Private _departmentType As Integer
            Private _departmentID As Integer
            Private _classID As Integer
            Private _tranCount As Integer
            Private _grossAmount As Decimal
            Private _netAmount As Decimal
            Private _change As Decimal

            Public ReadOnly Property Description() As String
                Get
                    Return _description
                End Get
            End Property

            Public ReadOnly Property DepartmentType() As Integer
                Get
                    Return _departmentType
                End Get
            End Property

            Public ReadOnly Property RegisterID() As Integer
                Get
                    Return _registerID
                End Get
            End Property

            Public ReadOnly Property DepartmentID() As Integer
                Get
                    Return _departmentID
                End Get
            End Property

            Public ReadOnly Property ClassID() As Integer
                Get
                    Return _classID
                End Get
            End Property

            Public ReadOnly Property TranCount() As Integer
                Get
                    Return _tranCount
                End Get
            End Property

            Public ReadOnly Property GrossAmount() As Decimal
                Get
                    Return _grossAmount
                End Get
            End Property

            Public ReadOnly Property NetAmount() As Decimal
                Get
                    Return _netAmount
                End Get
            End Property

            Public ReadOnly Property Change() As Decimal
                Get
                    Return _change
                End Get
            End Property

            ''' <summary>
            ''' The column names are those selected in GetTotals. DESCRIPTION comes from the
            ''' generic_option join on DEPT_TYPE.
            ''' </summary>
            Public Sub New(row As DataRow)
                _businessDate = MxDataUtility.IntegerValue(row("BUSINESS_DATE"))
                _description = MxDataUtility.StringValue(row("DESCRIPTION"))
                _departmentType = MxDataUtility.IntegerValue(row("DEPT_TYPE"))
                _registerID = MxDataUtility.IntegerValue(row("TERMINAL_ID"))
                _departmentID = MxDataUtility.IntegerValue(row("DEPT_ID"))
                _classID = MxDataUtility.IntegerValue(row("CLASS_ID"))
                _tranCount = MxDataUtility.IntegerValue(row("TRAN_COUNT"))
                _grossAmount = MxDataUtility.DecimalValue(row("GROSS"))
                _netAmount = MxDataUtility.DecimalValue(row("NET"))
                _change = MxDataUtility.DecimalValue(row("CHANGE"))

            End Sub
        End Class

    End Class
End Namespace
