' Copies unsynced records from the RMS database into another database, then records what was
' copied. It reads sales transactions, orders, drop payouts, closed batches and, when enabled,
' closed physical inventories and time cards, and wraps each row in an IRMSData object. InsertData
' writes each object to the destination database in its own transaction. Each success then gets a
' row in the RMS tracking table tbMxRMSTransaction, and the readers' anti-joins skip those rows on
' later runs. Every helper works through one shared connection and transaction, so each step must
' open its connection, run its commands and close it before the next step opens another.
Imports Brinofen.POS.Common
Imports RENVATEC.Utilities
Imports System.Data.SqlClient
Imports System.Text

Public Class RMS

    ''' <summary>
    ''' One connection for the whole class, shared by every instance and by the Shared helpers. Each
    ''' Open call replaces it, and CloseSqlConnection clears it together with the transaction.
    ''' </summary>
    Private Shared _sqlConnection As SqlConnection = Nothing
    ''' <summary>
    ''' Set only by OpenSqlTransaction and passed to every command built in SqlCommand_List,
    ''' AddSynced and AddRowDB. When it is Nothing those commands run outside any transaction.
    ''' </summary>
    Private Shared _sqlTransaction As SqlTransaction = Nothing
    ''' <summary>
    ''' Shared, so constructing another RMS object overwrites this and the other settings for every
    ''' instance.
    ''' </summary>
    Private Shared _rmsConnectionString As String
    Private Shared _mxConnectionString As String
    ''' <summary>
    ''' Written into the EntityID column of every tbSalesMain row that AddRowDB inserts.
    ''' </summary>
    Private Shared _entityId As Long
    ''' <summary>
    ''' Row cap for the transaction query only. Zero or less means no TOP clause, so every pending
    ''' transaction is read at once.
    ''' </summary>
    Private Shared _maximumTransactions As Integer
    ''' <summary>
    ''' Rebuilt at the start of each Process call, so nothing is carried over in memory between
    ''' runs.
    ''' </summary>
    Private _rmsDataList As List(Of IRMSData)

    ''' <summary>
    ''' Loads the settings, then makes sure the tracking table exists. The RMS database must
    ''' therefore be reachable at construction. CreateTables logs its own failures, and its result
    ''' is ignored here.
    ''' </summary>
    Public Sub New(ByVal entityId As Long)
        _entityId = entityId
        _mxConnectionString = LiveLinkConfiguration.ConnectionString
        _rmsConnectionString = LiveLinkConfiguration.RMSConnectionString
        _maximumTransactions = LiveLinkConfiguration.RMSMaximumTransactionsPerRead

        CreateTables()
    End Sub

    ''' <summary>
    ''' Runs one full sync pass: every reader appends to _rmsDataList, then InsertData writes the
    ''' collected records and PurgeObsoleteData trims the tracking table. Returns False only when an
    ''' exception escapes a step, for example a failed reader query. Per-row failures are logged
    ''' inside the readers and do not change the result.
    ''' </summary>
    Public Function Process() As Boolean

        Dim ok As Boolean = True

        Try

            ' Records that failed on an earlier run are not kept here. They come back through the
            ' readers because they still have no tracking row.
            _rmsDataList = New List(Of IRMSData)

            GetTransactions()
            ' DoEvents between steps lets a Windows Forms UI keep processing messages during a
            ' long pass.
            System.Windows.Forms.Application.DoEvents()
            ' Receives the same list, so its records are inserted and tracked along with the
            ' others.
            RMSOrder.GetOrders(_rmsDataList)
            System.Windows.Forms.Application.DoEvents()
            GetDropPayouts()
            System.Windows.Forms.Application.DoEvents()
            GetDayCloses()
            System.Windows.Forms.Application.DoEvents()
            If LiveLinkConfiguration.RMSInventoryCountEnabled Then
                GetInventoryCount()
            End If
            If LiveLinkConfiguration.RMSGetTimeCards Then
                GetTimeCards()
            End If
            System.Windows.Forms.Application.DoEvents()
            ' Runs only after every reader has finished, so a failed reader (which throws)
            ' prevents any insert in this pass.
            InsertData()
            PurgeObsoleteData()

        Catch ex As Exception
            ok = False
            LogEvent(EventLogEntryType.Error, "Microsoft RMS: Exception occurred processing RMS data.{0}{0}Exception: {1}", vbCrLf, ex.ToString())
        End Try

        Return ok

    End Function

    ''' <summary>
    ''' Reads finalized and other transactions that have no tracking row of type Transaction, oldest
    ''' first, and wraps each row in RMSTransaction.
    ''' </summary>
    Private Sub GetTransactions()

        Try
            OpenRmsSqlConnection()

            Dim sqlErr As String = String.Empty
            Dim data As DataSet = Nothing
            Dim sql As New System.Text.StringBuilder(1024)

            ' With a cap of 500 this emits "SELECT TOP 500" and, because of the ORDER BY on Time,
            ' takes the 500 oldest pending transactions; the rest are read on later runs.
            If _maximumTransactions > 0 Then
                sql.AppendFormat("SELECT TOP {0} {1}", _maximumTransactions.ToString(), vbCrLf)
            Else
                sql.AppendLine("SELECT ")
            End If
            sql.AppendLine("  [transaction].StoreID ")                                                                               'Store ID
            sql.AppendLine(", [transaction].TransactionNumber ")                                                                     'Transaction No
            sql.AppendLine(", [transaction].Time ")                                                                                  'Timestamp
            sql.AppendLine(", [transaction].Total ")                                                                                 'Total sale Amount
            sql.AppendLine(", [transaction].SalesTax ")                                                                              'Tax
            sql.AppendLine(", [transaction].CashierID ")                                                                             'Clerk ID
            sql.AppendLine(", [cashier].Name ")                                                                                      'Name
            ' A transaction with no matching batch gets register 0 instead of NULL.
            sql.AppendLine(", ISNULL([batch].RegisterID,0) [RegisterID] ")                                                                      'Register No
            sql.AppendLine(", [transaction].CustomerID ")                                                                            'Customer ID
            sql.AppendLine(", [customer].AccountNumber ")                                                                            'Customer identifier
            sql.AppendLine(", [transaction].Status ")                                                                                'Status 1=Finalized
            sql.AppendLine(", [transaction].ExchangeID ")                                                                            'Exchange ID
            sql.AppendLine(", [transaction].RecallID ")                                                                              'Recall ID
            sql.AppendLine(", [transaction].RecallType ")                                                                            'Recall Type
            sql.AppendLine("FROM [transaction] ")
            sql.AppendLine("LEFT JOIN [cashier] ")
            sql.AppendLine("ON [cashier].ID=[transaction].CashierID ")
            sql.AppendLine("LEFT JOIN [customer] ")
            sql.AppendLine("ON [customer].ID=[transaction].CustomerID ")
            sql.AppendLine("LEFT JOIN [batch] ")
            sql.AppendLine("ON [batch].BatchNumber=[transaction].BatchNumber ")
            ' LEFT JOIN plus the ID IS NULL filter is an anti-join that keeps only transactions
            ' without a tracking row. AppendFormat writes the enum member name, which is the same
            ' text AddSynced stores through type.ToString().
            sql.AppendLine("LEFT JOIN [tbMxRMSTransaction] ")
            sql.AppendLine("ON [tbMxRMSTransaction].ID=[transaction].TransactionNumber ")
            sql.AppendFormat("AND [tbMxRMSTransaction].Type='{0}' {1}", RMSType.Transaction, vbCrLf)
            sql.AppendLine("WHERE [tbMxRMSTransaction].ID IS NULL ")
            ' The cutoff is the start of the day DaysBeforeObsolete days back, written as
            ' yyyyMMdd. PurgeObsoleteData deletes tracking rows before that same day, so purged
            ' rows never belong to records these queries can still return.
            If LiveLinkConfiguration.DaysBeforeObsolete > 0 Then
                sql.AppendFormat("AND [transaction].Time>='{0}' {1}", DateTime.Now.AddDays(0 - LiveLinkConfiguration.DaysBeforeObsolete).ToString("yyyyMMdd"), vbCrLf)
            End If
            sql.AppendLine("ORDER BY [transaction].Time ")

            ' A failed query throws, ending this Process call, though the Finally still closes the
            ' connection.
            If Not SqlCommand_List(sql.ToString(), "transaction", sqlErr, data) Then
                Throw New MxException(String.Format("Microsoft RMS: Error occurred getting transactions. SQL Error: {0}", sqlErr))
            End If

            ' Each row has its own Try, so one bad row is logged and skipped. Having no tracking
            ' row, it is read again next run.
            For Each row As DataRow In data.Tables("transaction").Rows
                Try
                    _rmsDataList.Add(New RMSTransaction(row))
                    System.Windows.Forms.Application.DoEvents()
                Catch ex As Exception
                    LogEvent(EventLogEntryType.Error, "Microsoft RMS: Exception occurred processing a transaction from RMS.{0}{0}Exception: {1}", vbCrLf, ex.ToString())
                End Try
            Next
        Finally
            ' Closing in Finally releases the RMS connection before the next reader opens its own,
            ' even when the query threw.
            CloseSqlConnection()
        End Try

    End Sub

    ''' <summary>
    ''' Same pattern as GetTransactions, keyed on dropPayout.ID and type DropPayout, with no row
    ''' cap.
    ''' </summary>
    Private Sub GetDropPayouts()

        Try
            OpenRmsSqlConnection()

            Dim sqlErr As String = String.Empty
            Dim data As DataSet = Nothing
            Dim sql As New System.Text.StringBuilder(1024)

            sql.AppendLine("SELECT [dropPayout].ID ")
            sql.AppendLine(", [dropPayout].CashierID ")
            sql.AppendLine(", [cashier].Name ")
            sql.AppendLine(", ISNULL([batch].RegisterID,0) [RegisterID] ")
            sql.AppendLine(", [dropPayout].Time ")
            sql.AppendLine(", [dropPayout].Amount ")
            sql.AppendLine(", [dropPayout].Comment ")
            sql.AppendLine(", [dropPayout].ReasonCodeID ")
            sql.AppendLine(", [ReasonCode].Description ")
            ' Aliased because cashier and ReasonCode columns would otherwise clash in the
            ' DataTable.
            sql.AppendLine(", [ReasonCode].Type [ReasonType] ")
            sql.AppendLine("FROM [dropPayout] ")
            sql.AppendLine("LEFT JOIN [ReasonCode] ")
            sql.AppendLine("ON [dropPayout].ReasonCodeID = [ReasonCode].ID ")
            sql.AppendLine("LEFT JOIN [cashier] ")
            sql.AppendLine("ON [cashier].ID=[dropPayout].CashierID ")
            sql.AppendLine("LEFT JOIN [batch] ")
            sql.AppendLine("ON [batch].BatchNumber=[dropPayout].BatchNumber ")
            sql.AppendLine("LEFT JOIN [tbMxRMSTransaction] ")
            sql.AppendLine("ON [tbMxRMSTransaction].ID=[dropPayout].ID ")
            sql.AppendFormat("AND [tbMxRMSTransaction].Type='{0}' {1}", RMSType.DropPayout, vbCrLf)
            sql.AppendLine("WHERE [tbMxRMSTransaction].ID IS NULL ")
            If LiveLinkConfiguration.DaysBeforeObsolete > 0 Then
                sql.AppendFormat("AND [dropPayout].Time>='{0}' {1}", DateTime.Now.AddDays(0 - LiveLinkConfiguration.DaysBeforeObsolete).ToString("yyyyMMdd"), vbCrLf)
            End If
            sql.AppendFormat("ORDER BY [dropPayout].Time {0}", vbCrLf)

            If Not SqlCommand_List(sql.ToString(), "dropPayout", sqlErr, data) Then
                Throw New MxException(String.Format("Microsoft RMS: Error occurred getting drop payouts. SQL Error: {0}", sqlErr))
            End If

            For Each row As DataRow In data.Tables("dropPayout").Rows
                Try
                    _rmsDataList.Add(New RMSDropPayout(row))
                Catch ex As Exception
                    LogEvent(EventLogEntryType.Error, "Microsoft RMS: Exception occurred processing a DropPayout from RMS.{0}{0}Exception: {1}", vbCrLf, ex.ToString())
                End Try
            Next
        Finally
            CloseSqlConnection()
        End Try

    End Sub

    ''' <summary>
    ''' Only closed batches (ClosingTime set) qualify, keyed on BatchNumber. An open batch stays
    ''' pending until it closes, and the date filter applies to ClosingTime.
    ''' </summary>
    Private Sub GetDayCloses()

        Try
            OpenRmsSqlConnection()

            Dim sqlErr As String = String.Empty
            Dim data As DataSet = Nothing
            Dim sql As New System.Text.StringBuilder(1024)

            sql.AppendLine("SELECT [batch].BatchNumber ")
            sql.AppendLine(", [batch].OpeningTime ")
            sql.AppendLine(", [batch].ClosingTime ")
            sql.AppendLine(", [batch].RegisterID ")
            sql.AppendLine(", [batch].LastUpdated ")
            sql.AppendLine(", [batch].Sales ")
            sql.AppendLine("FROM [batch] ")
            sql.AppendLine("LEFT JOIN [tbMxRMSTransaction] ")
            sql.AppendLine("ON [tbMxRMSTransaction].ID=[batch].BatchNumber ")
            sql.AppendFormat("AND [tbMxRMSTransaction].Type='{0}' {1}", RMSType.DayClose, vbCrLf)
            sql.AppendLine("WHERE [tbMxRMSTransaction].ID IS NULL ")
            sql.AppendLine("AND [batch].ClosingTime IS NOT NULL ")
            If LiveLinkConfiguration.DaysBeforeObsolete > 0 Then
                sql.AppendFormat("AND [batch].ClosingTime>='{0}' {1}", DateTime.Now.AddDays(0 - LiveLinkConfiguration.DaysBeforeObsolete).ToString("yyyyMMdd"), vbCrLf)
            End If
            sql.AppendLine("ORDER BY [batch].OpeningTime ")

            If Not SqlCommand_List(sql.ToString(), "dayClose", sqlErr, data) Then
                Throw New MxException(String.Format("Microsoft RMS: Error occurred getting day close. SQL Error: {0}", sqlErr))
            End If

            For Each row As DataRow In data.Tables("dayClose").Rows
                Try
                    _rmsDataList.Add(New RMSDayClose(row))
                Catch ex As Exception
                    LogEvent(EventLogEntryType.Error, "Microsoft RMS: Exception occurred processing a DayClose from RMS.{0}{0}Exception: {1}", vbCrLf, ex.ToString())
                End Try
            Next
        Finally
            CloseSqlConnection()
        End Try

    End Sub

    ''' <summary>
    ''' A time card can produce two records, start and end, so its tracking state is checked twice
    ''' with different dates.
    ''' </summary>
    Private Sub GetTimeCards()

        Try
            OpenRmsSqlConnection()

            Dim sqlErr As String = String.Empty
            Dim data As DataSet = Nothing
            Dim sql As New System.Text.StringBuilder(1024)

            sql.AppendFormat("SELECT [timeCard].ID {0}", vbCrLf)
            sql.AppendFormat(", [timeCard].CashierID {0}", vbCrLf)
            sql.AppendFormat(", [cashier].Name {0}", vbCrLf)
            sql.AppendFormat(", [timeCard].RegisterID {0}", vbCrLf)
            sql.AppendFormat(", [timeCard].TimeIn {0}", vbCrLf)
            sql.AppendFormat(", [timeCard].TimeOut {0}", vbCrLf)
            sql.AppendFormat(", [timeCard].Hours {0}", vbCrLf)
            ' StartSynced is 1 when a tracking row exists whose TransactionDate equals TimeIn,
            ' meaning the start record was already sent.
            sql.AppendFormat(", CASE WHEN EXISTS (SELECT 1 FROM [tbMxRMSTransaction] [s] WHERE [s].ID=[timeCard].ID AND [s].Type='{0}' AND [s].TransactionDate=[timeCard].TimeIn) THEN 1 ELSE 0 END [StartSynced] {1}", RMSType.TimeCard, vbCrLf)
            sql.AppendFormat("FROM [timeCard] {0}", vbCrLf)
            sql.AppendFormat("LEFT JOIN [cashier] {0}", vbCrLf)
            sql.AppendFormat("ON [cashier].ID=[timeCard].CashierID {0}", vbCrLf)
            sql.AppendFormat("LEFT JOIN [tbMxRMSTransaction] {0}", vbCrLf)
            sql.AppendFormat("ON [tbMxRMSTransaction].ID=[timeCard].ID {0}", vbCrLf)
            sql.AppendFormat("AND [tbMxRMSTransaction].Type='{0}' {1}", RMSType.TimeCard, vbCrLf)
            ' The card is excluded only when its final record is tracked. That record's date is
            ' TimeOut if later than TimeIn, else TimeIn. Example: clocked in, not yet out, with
            ' TimeOut not after TimeIn. Once the start record is tracked, the card drops out. When
            ' TimeOut is later set after TimeIn, the join looks for TimeOut instead. The card then
            ' returns with StartSynced 1, so only the end record is built.
            sql.AppendFormat("AND [tbMxRMSTransaction].TransactionDate=CASE WHEN [timeCard].TimeOut>[timeCard].TimeIn THEN [timeCard].TimeOut ELSE [timeCard].TimeIn END {0}", vbCrLf)
            sql.AppendFormat("WHERE [tbMxRMSTransaction].ID IS NULL {0}", vbCrLf)
            If LiveLinkConfiguration.DaysBeforeObsolete > 0 Then
                sql.AppendFormat("AND [timeCard].TimeIn>='{0}' {1}", DateTime.Now.AddDays(0 - LiveLinkConfiguration.DaysBeforeObsolete).ToString("yyyyMMdd"), vbCrLf)
            End If
            sql.AppendFormat("ORDER BY [timeCard].TimeIn, [timeCard].TimeOut {0}", vbCrLf)

            If Not SqlCommand_List(sql.ToString(), "timeCard", sqlErr, data) Then
                Throw New MxException(String.Format("Microsoft RMS: Error occurred getting timecards. SQL Error: {0}", sqlErr))
            End If

            ' Each card yields a start-shift record unless one is already tracked. It yields an
            ' end-shift record only when TimeOut is later than TimeIn. Both records share the card
            ' ID and type and differ only in Time. That is why the tracking table's unique key
            ' includes TransactionDate.
            For Each row As DataRow In data.Tables("timeCard").Rows
                Try
                    Dim timeIn As DateTime = MxDataUtility.DateTimeValue(row("TimeIn"))
                    Dim timeOut As DateTime = MxDataUtility.DateTimeValue(row("TimeOut"))
                    If CInt(row("StartSynced")) = 0 Then
                        _rmsDataList.Add(New RMSTimeCard(row, timeIn, RecordSubType.StartShift))
                    End If
                    If timeOut > timeIn Then
                        _rmsDataList.Add(New RMSTimeCard(row, timeOut, RecordSubType.EndShift))
                    End If
                Catch ex As Exception
                    LogEvent(EventLogEntryType.Error, "Microsoft RMS: Exception occurred processing a timecard from RMS.{0}{0}Exception: {1}", vbCrLf, ex.ToString())
                End Try
            Next
        Finally
            CloseSqlConnection()
        End Try

    End Sub


    ''' <summary>
    ''' Reads closed physical inventories (CloseTime set) with no tracking row of type
    ''' PhysicalInventory, ordered by close then open time.
    ''' </summary>
    Private Sub GetInventoryCount()

        Try
            OpenRmsSqlConnection()

            Dim sqlErr As String = String.Empty
            Dim data As DataSet = Nothing
            Dim sql As New System.Text.StringBuilder(1024)

            sql.AppendLine("SELECT ")
            sql.AppendLine(vbTab & "[PhysicalInventory].ID as PhysicalInventoryID, ")
            sql.AppendLine(vbTab & "[PhysicalInventory].OpenTime, ")
            sql.AppendLine(vbTab & "[PhysicalInventory].CloseTime, ")
            sql.AppendLine(vbTab & "[PhysicalInventory].Code, ")
            sql.AppendLine(vbTab & "[PhysicalInventory].Description ")
            sql.AppendLine("FROM ")
            sql.AppendLine(vbTab & "[PhysicalInventory] ")
            sql.AppendLine("LEFT JOIN [tbMxRMSTransaction] ")
            sql.AppendLine("ON [tbMxRMSTransaction].ID=[PhysicalInventory].ID ")
            sql.AppendFormat("AND [tbMxRMSTransaction].[Type]='{0}' {1}", RMSType.PhysicalInventory, vbCrLf)
            sql.AppendLine("WHERE [PhysicalInventory].CloseTime IS NOT NULL ")
            sql.AppendLine("AND [tbMxRMSTransaction].ID IS NULL ")

            If LiveLinkConfiguration.DaysBeforeObsolete > 0 Then
                sql.AppendFormat("AND [PhysicalInventory].CloseTime>='{0}' {1}", DateTime.Now.AddDays(0 - LiveLinkConfiguration.DaysBeforeObsolete).ToString("yyyyMMdd"), vbCrLf)
            End If
            sql.AppendFormat("ORDER BY [PhysicalInventory].CloseTime, [PhysicalInventory].OpenTime {0}", vbCrLf)

            If Not SqlCommand_List(sql.ToString(), "physicalInventory", sqlErr, data) Then
                Throw New MxException(String.Format("Microsoft RMS: Error occurred getting timecards. SQL Error: {0}", sqlErr))
            End If

            For Each row As DataRow In data.Tables("physicalInventory").Rows
                Try
                    _rmsDataList.Add(New RMSPhysicalInventory(row))
                Catch ex As Exception
                    LogEvent(EventLogEntryType.Error, "Microsoft RMS: Exception occurred processing a Inventory Count from RMS.{0}{0}Exception: {1}", vbCrLf, ex.ToString())
                End Try
            Next
        Finally
            CloseSqlConnection()
        End Try

    End Sub

    ''' <summary>
    ''' Works in two phases. First, each record is inserted into the destination database on a fresh
    ''' connection and transaction, which is committed when Insert returns True and rolled back
    ''' otherwise, and the outcome is stored in Added. Second, one RMS connection writes tracking
    ''' rows for the successful records only.
    ''' </summary>
    Private Sub InsertData()

        For Each rmsData As IRMSData In _rmsDataList
            Dim addedOk As Boolean = True

            Try
                ' The connection must be open first, because OpenSqlTransaction does nothing
                ' without one.
                OpenMxSqlConnection()
                OpenSqlTransaction()

                ' Any AddRowDB or CheckExists call made during Insert uses this connection and
                ' transaction, because both read the shared fields.
                addedOk = rmsData.Insert()

            Catch ex As Exception
                addedOk = False
                LogEvent(EventLogEntryType.Error, "Microsoft RMS: Exception occurred inserting a transaction (ID:{0} Type:{1}).{2}{2}Exception: {3}", rmsData.ID, rmsData.Type, vbCrLf, ex.ToString())
            Finally
                ' Commit or rollback must come before the close. If opening failed, no transaction
                ' exists and this does nothing.
                CloseSqlTransaction(addedOk)
                CloseSqlConnection()
                ' Set in Finally, so every record leaves this loop with Added reflecting its
                ' outcome.
                rmsData.Added = addedOk
            End Try
        Next

        ' No transaction is opened here, so each tracking row is kept as soon as it is inserted.
        Try
            OpenRmsSqlConnection()

            For Each rmsData As IRMSData In _rmsDataList
                If rmsData.Added Then
                    ' Time becomes TransactionDate, which for time cards is the start or end time
                    ' that GetTimeCards matches against. A failing insert, such as a duplicate
                    ' hitting the unique key, ends this loop, and the later records get no
                    ' tracking row in this run.
                    AddSynced(rmsData.Time, rmsData.ID, rmsData.Type)
                End If
            Next
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Microsoft RMS: Exception occurred inserting the synced records for RMS data{0}{0}Exception: {1}", vbCrLf, ex.ToString())
        Finally
            CloseSqlConnection()
        End Try

    End Sub

    ''' <summary>
    ''' Looks for a tbSalesMain row with the given record type, transaction ID and poll date. It
    ''' runs on whatever shared connection and transaction are open, so during InsertData it also
    ''' sees rows not yet committed by the current record. A query failure also returns False, just
    ''' like no match.
    ''' </summary>
    Public Shared Function CheckExists(recordType As String, transactionId As Long, pollDate As DateTime) As Boolean

        Dim sqlErr As String = String.Empty
        Dim data As DataSet = Nothing
        Dim sql As New System.Text.StringBuilder(1024)

        sql.AppendFormat("SELECT TOP 1 SalesMainID {0}", vbCrLf)
        sql.AppendFormat("FROM tbSalesMain {0}", vbCrLf)
        ' A null value becomes empty text, and single quotes are doubled so the value stays inside
        ' the SQL literal.
        sql.AppendFormat("WHERE RecordType='{0}' {1}", If(recordType, String.Empty).Replace("'", "''"), vbCrLf)
        sql.AppendFormat("AND TransactionID={0} {1}", transactionId, vbCrLf)
        ' Compared to the second, matching how AddRowDB stores PollDate. A value of 12:30:45.678
        ' becomes "12:30:45" here and in the stored row, so they match.
        sql.AppendFormat("AND CONVERT(DATETIME,PollDate)='{0}' {1}", pollDate.ToString("yyyyMMdd HH:mm:ss"), vbCrLf)

        If Not SqlCommand_List(sql.ToString(), "tbSalesMain", sqlErr, data) Then
            LogEvent(EventLogEntryType.Error, "Microsoft RMS: Failed to check if record exists. SQL Error: {0}{1}{1}SQL:{1}{2}", sqlErr, vbCrLf, sql.ToString())
            Return False
        ElseIf data Is Nothing OrElse data.Tables("tbSalesMain").Rows.Count <= 0 Then
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Same lookup, but by record type, subtype and clerk instead of a transaction ID; the clerk
    ''' name must match exactly, after the same quote doubling.
    ''' </summary>
    Public Shared Function CheckExists(recordType As String, recordSubType As String,
                                       clerkId As Integer, clerkName As String, pollDate As DateTime) As Boolean

        Dim sqlErr As String = String.Empty
        Dim data As DataSet = Nothing
        Dim sql As New System.Text.StringBuilder(1024)

        sql.AppendFormat("SELECT TOP 1 SalesMainID {0}", vbCrLf)
        sql.AppendFormat("FROM tbSalesMain {0}", vbCrLf)
        sql.AppendFormat("WHERE RecordType='{0}' {1}", If(recordType, String.Empty).Replace("'", "''"), vbCrLf)
        sql.AppendFormat("AND RecordSubType='{0}' {1}", If(recordSubType, String.Empty).Replace("'", "''"), vbCrLf)
        sql.AppendFormat("AND ClerkID={0} {1}", clerkId, vbCrLf)
        sql.AppendFormat("AND ClerkName='{0}' {1}", If(clerkName, String.Empty).Replace("'", "''"), vbCrLf)
        sql.AppendFormat("AND CONVERT(DATETIME,PollDate)='{0}' {1}", pollDate.ToString("yyyyMMdd HH:mm:ss"), vbCrLf)

        If Not SqlCommand_List(sql.ToString(), "tbSalesMain", sqlErr, data) Then
            LogEvent(EventLogEntryType.Error, "Microsoft RMS: Failed to check if record exists. SQL Error: {0}{1}{1}SQL:{1}{2}", sqlErr, vbCrLf, sql.ToString())
            Return False
        ElseIf data Is Nothing OrElse data.Tables("tbSalesMain").Rows.Count <= 0 Then
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Runs a query on the shared connection and transaction and fills a DataSet under tableName.
    ''' Returns False, sets sqlErr and logs on any exception. The caller must have opened a
    ''' connection first.
    ''' </summary>
    Public Shared Function SqlCommand_List(ByVal sql As String, ByVal tableName As String, ByRef sqlErr As String, ByRef data As DataSet) As Boolean

        Dim dataAdapter As SqlDataAdapter = Nothing
        Dim newData As DataSet = Nothing
        Dim result As Boolean = True

        Try

            Dim command As New SqlCommand(sql, _sqlConnection, _sqlTransaction)

            ' 1200 seconds.
            command.CommandTimeout = 1200 'Change the time out to 20 Minutes
            dataAdapter = New SqlDataAdapter(command)
            newData = New DataSet("DataSetName")
            ' Also loads primary-key information for the table.
            dataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
            dataAdapter.Fill(newData, tableName)

        Catch sqlEx As SqlException
            result = False
            sqlErr = sqlEx.ToString
            LogEvent(EventLogEntryType.Error, "SqlException: [SqlCommand_List] - {0}", sqlEx.ToString)
        Catch ex As Exception
            result = False
            sqlErr = ex.ToString
            LogEvent(EventLogEntryType.Error, "SqlException: [SqlCommand_List] - {0}", ex.ToString)
        Finally
            ' The DataSet exists before Fill runs, so a failed Fill still hands back a DataSet.
            ' Callers check the result before trusting it.
            If newData IsNot Nothing Then
                data = newData
                newData = Nothing
            End If

            If dataAdapter IsNot Nothing Then
                dataAdapter.Dispose()
            End If
        End Try

        Return result

    End Function

    ''' <summary>
    ''' Records one synced item in tbMxRMSTransaction on the shared connection. Type is stored as
    ''' the enum name the readers filter on. It has no error handling, so an insert failure,
    ''' including a duplicate ID, Type and TransactionDate, throws to the caller.
    ''' </summary>
    Public Sub AddSynced(transactionDate As DateTime, Id As Long, type As RMSType)

        Dim command As New SqlCommand("INSERT INTO tbMxRMSTransaction (TransactionDate, ID, Type, DateAdded) VALUES " & _
                                     "(@TransactionDate, @ID, @Type, GetDate())", _sqlConnection, _sqlTransaction)
        command.Parameters.AddWithValue("@TransactionDate", transactionDate)
        command.Parameters.AddWithValue("@ID", Id)
        command.Parameters.AddWithValue("@Type", type.ToString())
        command.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' Inserts one tbSalesMain row on the shared connection and transaction. Exceptions are not
    ''' caught here. If one escapes the record's Insert, InsertData rolls back every row written for
    ''' that record.
    ''' </summary>
    Public Shared Sub AddRowDB(ByVal type As String, ByVal subType As String, ByVal transactionID As Long, ByVal registerID As Integer, ByVal pollDate As DateTime,
                               ByVal clerkID As Integer, ByVal clerkName As String, ByVal pollAmount As Decimal, ByVal pollCount As Decimal, ByVal pluCode As String,
                               ByVal pluCodeID As Long, ByVal sequenceNo As Integer, ByVal itemTax As Decimal?, Optional ByVal taxable As Byte = 0,
                               Optional ByVal customerId As String = "", Optional ByVal subTypeDescription As String = Nothing)

        Dim command As New SqlCommand("INSERT INTO tbSalesMain (RecordType, RecordSubType, EntityID, TransactionID, RegisterID, PollDate, PollCount, " & _
                                      "PollAmount, ClerkID, ClerkName, Synced, PluCode, PluCodeID, SequenceNo, ApplyTax, POSTransactionID, CustomerID, " & _
                                      "SubTypeDescription, ItemTax, DateAdded) VALUES " & _
                                      "(@RecordType, @RecordSubType, @EntityID, @TransactionID, @RegisterID, @PollDate, @PollCount, @PollAmount, @ClerkID, " & _
                                      "@ClerkName, @Synced, @PluCode, @PluCodeID, @SequenceNo, @ApplyTax, @POSTransactionID, @CustomerID, @SubTypeDescription, " & _
                                      "@ItemTax, GetDate())", _sqlConnection, _sqlTransaction)
        command.Parameters.AddWithValue("@RecordType", type)
        ' Null or empty subtype, clerk name and PLU code are stored as empty text, never NULL.
        command.Parameters.AddWithValue("@RecordSubType", If(String.IsNullOrEmpty(subType), String.Empty, subType))
        command.Parameters.AddWithValue("@EntityID", _entityId)
        command.Parameters.AddWithValue("@TransactionID", transactionID)
        command.Parameters.AddWithValue("@RegisterID", registerID)
        ' Passed as text without fractions of a second, the same precision CheckExists compares
        ' with.
        command.Parameters.AddWithValue("@PollDate", pollDate.ToString("yyyy-MM-dd HH:mm:ss"))
        command.Parameters.AddWithValue("@PollCount", pollCount)
        command.Parameters.AddWithValue("@PollAmount", pollAmount)
        command.Parameters.AddWithValue("@ClerkID", clerkID)
        command.Parameters.AddWithValue("@ClerkName", If(String.IsNullOrEmpty(clerkName), String.Empty, clerkName))
        ' Every new row starts unsynced.
        command.Parameters.AddWithValue("@Synced", 0)
        command.Parameters.AddWithValue("@PluCode", If(String.IsNullOrEmpty(pluCode), String.Empty, pluCode))
        command.Parameters.AddWithValue("@PluCodeID", pluCodeID)
        command.Parameters.AddWithValue("@SequenceNo", sequenceNo)
        command.Parameters.AddWithValue("@ApplyTax", taxable)
        command.Parameters.AddWithValue("@CustomerID", customerId)
        ' The same transaction ID is written to both TransactionID and POSTransactionID.
        command.Parameters.AddWithValue("@POSTransactionID", transactionID)
        ' An empty description is stored as NULL.
        command.Parameters.AddWithValue("@SubTypeDescription", IIf(String.IsNullOrEmpty(subTypeDescription), DBNull.Value, subTypeDescription))
        ' A missing item tax is stored as a NULL money value.
        command.Parameters.AddWithValue("@ItemTax", IIf(itemTax.HasValue, itemTax, SqlTypes.SqlMoney.Null))
        command.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' Deletes tracking rows older than the read window. When DaysBeforeObsolete is zero or less,
    ''' the readers have no date filter. Tracking rows are then kept forever, because deleting them
    ''' would let already-synced records be read again.
    ''' </summary>
    Private Sub PurgeObsoleteData()

        If LiveLinkConfiguration.DaysBeforeObsolete <= 0 Then
            Return
        End If

        Try
            OpenRmsSqlConnection()
            Dim command As New SqlCommand("DELETE FROM tbMxRMSTransaction WHERE TransactionDate<@TransactionDate", _sqlConnection)
            ' Midnight of the cutoff day, the same boundary the readers use. With 7, rows dated
            ' before midnight seven days ago are deleted.
            command.Parameters.AddWithValue("@TransactionDate", DateTime.Now.AddDays(0 - LiveLinkConfiguration.DaysBeforeObsolete).Date)
            command.ExecuteNonQuery()
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Microsoft RMS: Failed to clear obsolete data from table tbMxRMSTransaction {0}{0}Exception:{0}{1}", vbCrLf, ex.ToString())
        Finally
            CloseSqlConnection()
        End Try

    End Sub

    ''' <summary>
    ''' Replaces the shared connection with a new open one, so the previous connection must already
    ''' be closed through CloseSqlConnection.
    ''' </summary>
    Public Shared Sub OpenRmsSqlConnection()
        _sqlConnection = New SqlConnection(_rmsConnectionString)
        _sqlConnection.Open()
    End Sub

    Public Shared Sub OpenMxSqlConnection()
        _sqlConnection = New SqlConnection(_mxConnectionString)
        _sqlConnection.Open()
    End Sub

    ''' <summary>
    ''' Also drops the transaction reference, so CloseSqlTransaction has to run first for a commit
    ''' to take effect.
    ''' </summary>
    Public Shared Sub CloseSqlConnection()
        If _sqlConnection IsNot Nothing Then
            _sqlConnection.Close()
            _sqlConnection = Nothing
            _sqlTransaction = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Does nothing when no connection is open, and _sqlTransaction stays as it was.
    ''' </summary>
    Public Shared Sub OpenSqlTransaction()
        If _sqlConnection IsNot Nothing Then
            _sqlTransaction = _sqlConnection.BeginTransaction()
        End If
    End Sub

    ''' <summary>
    ''' Leaves the field set; CloseSqlConnection clears it.
    ''' </summary>
    Public Shared Sub CloseSqlTransaction(commit As Boolean)
        If _sqlTransaction IsNot Nothing Then
            If commit Then
                _sqlTransaction.Commit()
            Else
                _sqlTransaction.Rollback()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates tbMxRMSTransaction in the RMS database if it is absent. An early Return True still
    ''' runs the Finally that closes the connection. If the existence check fails, a warning is
    ''' logged and creation is tried anyway. The result is False only when creation throws.
    ''' </summary>
    Public Shared Function CreateTables() As Boolean
        Dim result As Boolean = True
        Try

            Dim sqlErr As String = String.Empty
            Dim data As DataSet = Nothing

            OpenRmsSqlConnection()

            ' A row in sysobjects for this name means the table already exists.
            If Not SqlCommand_List("SELECT * FROM [dbo].[sysobjects] WHERE id = object_id(N'[dbo].[tbMxRMSTransaction]')", "tbMxRMSTransaction", sqlErr, data) Then
                LogEvent(EventLogEntryType.Warning, "Microsoft RMS: Error occurred attempting to check if table 'tbMxRMSTransaction' exists in the database. Will attempt to create it.{0}{0}SQL Error:{1}", vbCrLf, sqlErr)
            ElseIf data IsNot Nothing AndAlso data.Tables("tbMxRMSTransaction").Rows.Count > 0 Then
                Return True
            End If

            Dim sql As New StringBuilder(1024)
            sqlErr = String.Empty
            sql.AppendFormat("CREATE TABLE [dbo].[tbMxRMSTransaction]( {0}", vbCrLf)
            sql.AppendFormat(vbTab & "[MxRMSTransactionID] [int] IDENTITY (1, 1) NOT NULL, {0}", vbCrLf)
            sql.AppendFormat(vbTab & "[ID] [int] NOT NULL, {0}", vbCrLf)
            ' Holds RMSType names; the longest, PhysicalInventory, is 17 characters.
            sql.AppendFormat(vbTab & "[Type] varchar(20) NOT NULL, {0}", vbCrLf)
            sql.AppendFormat(vbTab & "[TransactionDate] [datetime] NOT NULL, {0}", vbCrLf)
            sql.AppendFormat(vbTab & "[DateAdded] [datetime] NOT NULL, {0}", vbCrLf)
            ' This key is what makes AddSynced throw when the same record is tracked twice.
            sql.AppendFormat(" CONSTRAINT [tbMxRMSTransaction_Unique] UNIQUE NONCLUSTERED  {0}", vbCrLf)
            sql.AppendFormat("( {0}", vbCrLf)
            sql.AppendFormat(vbTab & "[ID] ASC, {0}", vbCrLf)
            sql.AppendFormat(vbTab & "[Type] ASC, {0}", vbCrLf)
            sql.AppendFormat(vbTab & "[TransactionDate] ASC {0}", vbCrLf)
            sql.AppendFormat(") {0}", vbCrLf)
            sql.AppendFormat(") {0}", vbCrLf)

            Dim command As New SqlCommand(sql.ToString(), _sqlConnection)
            command.ExecuteNonQuery()
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Microsoft RMS: Exception occurred trying to create table tbMxRMSTransaction.{0}{0}Exception:{0}{1}", vbCrLf, ex.ToString())
            result = False
        Finally
            CloseSqlConnection()
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Member names are stored as text in tbMxRMSTransaction.Type and compared in the reader
    ''' queries. Renaming a member makes existing tracking rows stop matching, and those records
    ''' would be read again.
    ''' </summary>
    Public Enum RMSType

        Transaction
        TimeCard
        DropPayout
        DayClose
        Order
        PhysicalInventory

    End Enum

    ''' <summary>
    ''' Single-letter record type codes. CheckExists matches RecordType as exact text, so changing a
    ''' value stops it finding rows written with the old one.
    ''' </summary>
    Public Class RecordType
        Public Shared Header As String = "H"
        Public Shared Item As String = "I"
        Public Shared Financial As String = "F"
        Public Shared Control As String = "C"
        Public Shared TimeAttendance As String = "T"
        Public Shared Product As String = "P"
    End Class

    ''' <summary>
    ''' Subtype strings. StartShift and EndShift are the "S" and "E" values GetTimeCards uses to
    ''' tell the two records of one card apart.
    ''' </summary>
    Public Class RecordSubType
        Public Shared NonSalesItem As String = "NonSalesItem"
        Public Shared Discount As String = "Discount"
        Public Shared [Return] As String = "Return"
        Public Shared Payment As String = "Payment"
        Public Shared Tax As String = "Tax"
        Public Shared Rounding As String = "Rounding"
        Public Shared LayByOrderLink As String = "LayByOrderLink"
        Public Shared LayByRepayment As String = "LayByRepayment"
        Public Shared LayByDeposit As String = "LayByDeposit"
        Public Shared DayClose As String = "DayClose"
        Public Shared DrawerSkim As String = "DrawerSkim"
        Public Shared PaidOut As String = "PaidOut"
        Public Shared StartShift As String = "S"
        Public Shared EndShift As String = "E"
        Public Shared StockEntry As String = "StockEntry"
    End Class

End Class
