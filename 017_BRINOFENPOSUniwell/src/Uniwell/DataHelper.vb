' Reads Uniwell poll report files, passes each comma-separated row to a handler chosen by the
' row's hex record code, and writes results to tbSalesMain through one shared SQL connection and
' transaction. ProcessReports gathers the reports and calls each report's Add. It then files each
' report under Archive or Errors according to the result, and purges old dated archive subfolders.
' ParseReport sets the batch number, report date and register ID from the underscore-separated
' file name before any row handler runs. OpenSqlConnection, and optionally OpenSqlTransaction,
' must run before AddRowDB, because every insert uses the shared fields; CloseSqlTransaction and
' CloseSqlConnection end that sequence.
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports Brinofen.POS.Common
Imports RENVATEC.Utilities

Namespace Uniwell
''' <summary>
''' Every member is Shared, so the connection and transaction fields below are process-wide state.
''' </summary>
Public Class DataHelper

    ''' <summary>
    ''' These enums represent the POLL REPORT (Z000) data. RecordTypeID, RecordSubType and PollItem.
    ''' These enums are used to render the database entries (tbSalesMain).
    ''' pollstar.clc (Chapter 4.2.3)
    ''' </summary>
    ''' <remarks></remarks>
    Friend Enum ReportType As Integer
        ''' <summary>
        ''' The numeric value of a member becomes the leading digits of IDs built by
        ''' CreateTransactionID.
        ''' </summary>
        TransactionSales = 1
        ProductMix = 2
        HourlySales = 3
        CashierClose = 4
    End Enum

    ''' <summary>
    ''' Each value equals the hex code in the first field of a report row, so a row starting with 91
    ''' maps to PLUs (&amp;H91), and ParseReport uses the value to pick a handler.
    ''' </summary>
    Friend Enum ReportDataCode As Integer
        'RecordType = Summary
        NotSet = 0
        GrandTotals = &H1
        TaxableSubtotals = &H11
        TaxAmounts = &H12
        GSTTax = &H13
        ExemptedTaxableSales = &H14
        ExemptedTaxAmounts = &H15
        CashInDrawer = &H21
        Hourly = &H31
        Counts = &H41
        Transactions = &H42
        MediaInDrawer = &H43
        PaidOut = &H44
        PersonType = &H45
        DepositBalance = &H46
        EatIn = &H47
        TakeOut = &H48
        Delivery = &H49
        PersonAverage = &H4A
        MediaInSales = &H4B
        RoundingDifference = &H4C
        InvoiceSales = &H4D
        Clerks = &H51
        ClerkSales = &H52
        ClerkCounts = &H53
        ClerkTransactions = &H54
        ClerkMedia = &H55
        ClerkTracks = &H56
        Specified200pLUsSalesPerClerk = &H57
        MixAndMatch = &H60

        'RecordType = Control
        Groups = &H81
        Groupstock = &H82
        Majorgroups = &H85
        Hourlymajorgroups = &H86
        PLUs = &H91
        PLUtimelastsold = &H92
        CouponPLUS = &H93
        SpecialPLUs = &H94
        PLUstock = &H95
        PLUPriceLevelTotals = &HA0

        'RecordType = Item
        OpenTracksTotals = &HC0
        OpenTracks = &HC1
        OpenTrainingTracks = &HC2
        ServerTracks = &HC3

        'RecordType = Event
        EJFLines = &HD1
        ClerkTimeAndAttendance = &HD2
        CustomerFile = &HD3
        CustomerBill = &HD6
        ReportReceiptCounts = &HE1
    End Enum

    ''' <summary>
    ''' These enums represent the database information
    ''' </summary>
    ''' <remarks></remarks>
    Class RecordSubType
        ''' <summary>
        ''' These strings are stored as-is in the RecordSubType column by AddRowDB.
        ''' </summary>
        Public Const Close = "Close"
        Public Const CashierClose = "CashierClose"
    End Class
    ''' <summary>
    ''' The enum overload of AddRowDB stores the member name, such as Event, in the RecordType
    ''' column, not the number.
    ''' </summary>
    Friend Enum RecordType
        Summary = 0
        Control = 1
        Item = 2
        [Event] = 3
    End Enum

    ''' <summary>
    ''' A handler receives the report being filled and the row's split fields, with the record code
    ''' still at index 0.
    ''' </summary>
    Friend Delegate Function ReportDataHandler(saleReport As ISalesReport, ByVal reportData As List(Of String)) As Boolean

    ''' <summary>
    ''' This field is set by OpenSqlConnection, cleared by CloseSqlConnection, and used by every
    ''' AddRowDB call.
    ''' </summary>
    Private Shared _sqlConnection As SqlConnection
    ''' <summary>
    ''' This field stays Nothing until OpenSqlTransaction runs; each insert passes it to SqlCommand,
    ''' so inserts join the open transaction when there is one.
    ''' </summary>
    Private Shared _sqlTransaction As SqlTransaction


    Friend Shared Function CreateTransactionID(ByVal report As ReportType, _
                                               Optional ByVal clerkID As Integer = 0) As Integer
        ' Without a clerk, the ID is just the report type; with a clerk, the clerk number is
        ' padded to three digits after it and the string is converted back to Integer, so
        ' HourlySales (3) with clerk 12 gives "3012", which is 3012, and clerk 1234 gives 31234.
        If clerkID <= 0 Then
            Return report
        Else
            Return String.Format("{0}{1:000}", CInt(report), clerkID)
        End If
    End Function

    Private Shared Sub GetRowDetail(ByVal Data As String, _
                                    ByRef recordType As ReportDataCode, _
                                    ByRef reportData As List(Of String))
        ' The split happens at every comma with no quote handling, and the record code stays as
        ' the first element of the list.
        reportData = New List(Of String)
        reportData.AddRange(Data.Split(Char.Parse(",")))
        If reportData Is Nothing OrElse reportData.Count < 1 Then
            Throw New MxException(String.Format("Error splitting data row in report: {0}", data))
        End If
        ' A row whose first field is @@ gets NotSet, which ParseReport dispatches only if a
        ' handler is registered under NotSet.
        If reportData(0) = "@@" Then
            recordType = ReportDataCode.NotSet
        Else
            ' The code is read as hex, so "4B" becomes 75, which is MediaInSales. A non-hex field
            ' throws, and ParseReport catches that for the line. Numbers outside the enum still
            ' cast and simply match no handler.
            Dim recType As Integer = Integer.Parse(reportData(0), System.Globalization.NumberStyles.HexNumber)
            recordType = recType
        End If
    End Sub

    Private Shared Sub ParseBatchNumber(ByVal report As ISalesReport)
        Try
            ' Parse the batch number from the filename
            Dim arParts() As String = Path.GetFileName(report.FileName).Split(Char.Parse("_"))
            ' The name must split into exactly four parts with a seven-character second part. Its
            ' first four characters are the batch and its last three the register, so a second
            ' part of 0012003 gives batch 0012 and register 003.
            If arParts.Length <> 4 OrElse arParts(1).Length <> 7 Then
                modLiveLink.LogEvent(EventLogEntryType.Warning, "Uniwell: Error parsing batch number from filename ({0}). Expected format Z000_000000_yyyyMMdd_000000.REP", report.FileName)
                report.BatchNumber = 0
                Return
            End If
            ' VB converts the substring when it is assigned to the property; a non-numeric
            ' substring throws and the catch leaves the batch at 0.
            report.BatchNumber = arParts(1).Substring(0, 4)
        Catch ex As Exception
            modLiveLink.LogEvent(EventLogEntryType.Warning, "Uniwell: Exception occurred parsing batch number from filename ({0}). Exception: {1}", report.FileName, ex.ToString)
            report.BatchNumber = 0
        End Try

    End Sub


    Private Shared Sub ParseRegisterID(ByVal report As ISalesReport)
        Try
            ' Parse the registerID from the filename
            Dim arParts() As String = Path.GetFileName(report.FileName).Split(Char.Parse("_"))
            If arParts.Length <> 4 OrElse arParts(1).Length <> 7 Then
                modLiveLink.LogEvent(EventLogEntryType.Warning, "Uniwell: Error parsing registerID from filename ({0}). Expected format Z000_000000_yyyyMMdd_000000.REP", report.FileName)
                report.RegisterID = 0
                Return
            End If
            ' Characters 4 to 6 of the second part, after the same shape check as
            ' ParseBatchNumber.
            report.RegisterID = arParts(1).Substring(4, 3)
        Catch ex As Exception
            modLiveLink.LogEvent(EventLogEntryType.Warning, "Uniwell: Exception occurred parsing registerID from filename ({0}). Exception: {1}", report.FileName, ex.ToString)
            report.RegisterID = 0
        End Try
    End Sub

    Private Shared Sub ParseReportDate(ByVal report As ISalesReport)
        Try
            ' Parse the report date from the filename
            Dim arParts() As String = Path.GetFileName(report.FileName).Split(Char.Parse("_"))
            If arParts.Length <> 4 AndAlso arParts(1).Length <> 8 Then
                modLiveLink.LogEvent(EventLogEntryType.Warning, "Uniwell: Error parsing report date from filename ({0}). Expected format Z000_000000_yyyyMMdd_000000.REP", report.FileName)
                report.ReportDate = DateTime.MinValue
                Return
            End If

            ' The third part must match yyyyMMdd exactly; otherwise ParseExact throws and the
            ' catch sets MinValue.
            report.ReportDate = DateTime.ParseExact(arParts(2), "yyyyMMdd", Nothing)
            ' Path.Combine returns FileName unchanged when it is already rooted; otherwise the
            ' name is resolved under the report folder.
            Dim fileInfo As FileInfo = New FileInfo(Path.Combine(LiveLinkConfiguration.UniwellReportFilePath, report.FileName))
            Dim modifiedDate As DateTime
            ' Creation time is moved back by the window in hours and cut to midnight, so a file
            ' created at 02:00 with a window of 6 belongs to the previous day.
            modifiedDate = fileInfo.CreationTime.AddHours(-LiveLinkConfiguration.UniwellReportFileBusinessDateWindow).Date

            ' This check can only move the date earlier: the filename date stands unless the
            ' shifted creation date comes before it.
            If modifiedDate < report.ReportDate Then
                report.ReportDate = modifiedDate
            End If
        Catch ex As Exception
            modLiveLink.LogEvent(EventLogEntryType.Warning, "Uniwell: Exception occurred parsing report date from filename ({0}). Exception: {1}", report.FileName, ex.ToString)
            report.ReportDate = DateTime.MinValue
        End Try
    End Sub

    Friend Shared Function ParseReport(ByVal report As ISalesReport, _
                                       ByVal reportHandlers As Dictionary(Of ReportDataCode, ReportDataHandler)) As Boolean

        Dim success As Boolean = True

        ' Lets the Windows Forms message loop run before and after each report so the UI keeps
        ' responding.
        Application.DoEvents()

        ' Parse attributes from the filename (BatchNo, pollDate, registerID)
        ParseBatchNumber(report)
        ' A bad file name leaves MinValue or 0 in these attributes, but reading the rows still
        ' goes ahead.
        ParseReportDate(report)
        ParseRegisterID(report)

        ' Read the report file line by line (rows are in the format &H?? = <values>)
        Using reader As StreamReader = File.OpenText(report.FileName)
            ' Each line is handled on its own. The Finally reads the next line even when the
            ' current one throws, so one bad row is logged and marks the report failed without
            ' stopping the rest.
            Dim data As String = reader.ReadLine
            While data IsNot Nothing
                Try
                    Dim dataHandler As ReportDataHandler
                    Dim reportData As List(Of String) = Nothing
                    Dim recType As ReportDataCode = ReportDataCode.NotSet

                    GetRowDetail(data, recType, reportData)
                    ' A row whose code has no entry is skipped without logging; a code mapped to
                    ' Nothing is logged as a warning.
                    If reportHandlers.ContainsKey(recType) Then
                        dataHandler = reportHandlers.Item(recType)
                        If dataHandler Is Nothing Then
                            modLiveLink.LogEvent(EventLogEntryType.Warning, "Invalid handle for report record type:[{0}:{1}]", CType(recType, Integer), recType.ToString)
                        Else
                            dataHandler(report, reportData)
                        End If
                    End If
                Catch ex As Exception
                    modLiveLink.LogEvent(EventLogEntryType.Error, "Uniwell: Exception occurred reading report (File:{0}). Exception: {1}", report.FileName, ex.ToString)
                    success = False
                Finally
                    data = reader.ReadLine
                End Try
            End While
        End Using
        Application.DoEvents()
        ' Returns True only if no row threw.
        Return success
    End Function

    Friend Shared Function GetValue(Of T)(ByVal reportData As List(Of String), ByVal index As Integer, ByRef result As T, Optional ByRef defaultValue As T = Nothing) As Boolean
        ' A missing trailing field gives defaultValue and False, for example asking for index 5 of
        ' a 3-field row.
        If index >= reportData.Count Then
            result = defaultValue
            Return False
        End If

        Dim success As Boolean = True
        Try
            ' Convert.ChangeType uses the current culture, so "12" into Integer gives 12 and True,
            ' while an empty field or "abc" throws and yields defaultValue and False.
            result = Convert.ChangeType(reportData(index), GetType(T))
        Catch ex As Exception
            result = defaultValue
            success = False
        End Try
        Return success
    End Function

    ''' <summary>
    ''' Begin processing all files in the folder
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub ProcessReports(ByVal entityID As Integer)
        Dim fileName As String = String.Empty
        Dim reports As List(Of ISalesReport) = New List(Of ISalesReport)

        ' Add sales reports
        TransactionSales.LoadReports(LiveLinkConfiguration.UniwellReportFilePath, reports)
        HourlySales.LoadReports(LiveLinkConfiguration.UniwellReportFilePath, reports)
        ProductMixSales.LoadReports(LiveLinkConfiguration.UniwellReportFilePath, reports)

        ' The result of Add only decides the archive folder: Archive on success, Errors otherwise.
        For Each report As ISalesReport In reports
            If report.Add(entityID) Then
                ' Archive report on success
                ArchiveFile(report.FileName, "Archive")
            Else
                ' Archive report inerror dir on failure
                ArchiveFile(report.FileName, "Errors")
            End If
        Next
        ' Force a purge of the archive files
        DeleteArchivedFiles("Archive")
        ' Purging runs after every pass, even when no reports were loaded.
        DeleteArchivedFiles("Errors")

    End Sub

#Region " DB related functions "
    Friend Shared Sub OpenSqlConnection()
        ' Opens a new connection from configuration into the shared field that every insert uses.
        _sqlConnection = New SqlConnection(LiveLinkConfiguration.ConnectionString)
        _sqlConnection.Open()
    End Sub

    Friend Shared Sub CloseSqlConnection()
        ' Closing a connection rolls back any uncommitted transaction, so
        ' CloseSqlTransaction(True) must come first to keep the inserts.
        If _sqlConnection IsNot Nothing Then
            _sqlConnection.Close()
            _sqlConnection = Nothing
            _sqlTransaction = Nothing
        End If
    End Sub

    Friend Shared Sub OpenSqlTransaction()
        ' Without an open connection this does nothing, and inserts then run outside any
        ' transaction.
        If _sqlConnection Is Nothing Then Return
        _sqlTransaction = _sqlConnection.BeginTransaction
    End Sub

    Friend Shared Sub CloseSqlTransaction(ByVal commit As Boolean)
        ' Without a begun transaction this does nothing; after a commit or rollback the field
        ' keeps its reference until CloseSqlConnection clears it.
        If _sqlTransaction Is Nothing Then Return
        If commit Then
            _sqlTransaction.Commit()
            Return
        End If
        _sqlTransaction.Rollback()
    End Sub

    Friend Shared Function CheckUnique(ByVal transactionID As Integer, _
                                      ByVal pollDate As DateTime, _
                                      ByVal transactionVersion As Integer, _
                                      ByVal registerID As Integer) As Boolean

        Dim sb As StringBuilder = New StringBuilder(1024)
        Dim errMsg As String = String.Empty
        Dim ds As DataSet = Nothing

        ' A row matching transaction ID, poll date to the second, version and register means the
        ' data is already stored.
        sb.AppendLine("SELECT TOP 1 SalesMainID ")
        sb.AppendLine("FROM tbSalesMain ")
        sb.AppendLine("WHERE ")
        sb.AppendFormat("    TransactionID={0}", transactionID)
        ' Values are formatted straight into the SQL text; only integers and this fixed-format
        ' date go in.
        sb.AppendFormat(" AND PollDate='{0}'", pollDate.ToString("yyyy-MM-dd HH:mm:ss"))
        sb.AppendFormat(" AND TransactionVersion={0}", transactionVersion)
        sb.AppendFormat(" AND RegisterID={0}", registerID)

        ' When the query fails, the error is logged and the transaction counts as unique, so the
        ' caller goes on.
        If Not modLiveLink.RENVATECGeneric_ListAll(sb.ToString, "tbSalesMain", ds, errMsg) Then
            modLiveLink.LogEvent(EventLogEntryType.Error, "Uniwell: SQL error occurred checking if transaction is unique (TransactionID={0}, PollDate='{1}', RegisterID={2}). SQL Error: {3}", transactionID, pollDate.ToString("yyyy-MM-dd HH:mm:ss"), registerID, errMsg)
            Return True
        End If

        ' No dataset or no rows means unique (True); any row means a duplicate (False).
        If ds Is Nothing OrElse ds.Tables(0).Rows.Count <= 0 Then
            Return True
        End If
        Return False
    End Function

    Friend Shared Sub AddRowDB(ByVal type As RecordType, _
                               ByVal recordSubType As String, _
                               ByVal entityID As Integer, _
                               ByVal transactionID As Integer, _
                               ByVal registerID As Integer, _
                               ByVal pollDate As DateTime, _
                               ByVal clerkID As Integer, _
                               ByVal clerkName As String, _
                               ByVal pollAmount As Decimal, _
                               ByVal pollCount As Decimal, _
                               ByVal pluCode As String, _
                               ByVal pluCodeID As Long, _
                               ByVal sequenceNo As Integer, _
                               ByVal busDay As DateTime, _
                               ByVal transactionVersion As Integer, _
                               Optional ByVal itemTax As Decimal = 0)

        ' Passes the enum's member name, so RecordType.Control is stored as "Control".
        AddRowDB(type.ToString, recordSubType, entityID, transactionID, registerID, pollDate, clerkID, clerkName, pollAmount, pollCount, pluCode, pluCodeID, sequenceNo, busDay, transactionVersion, itemTax)

    End Sub

    Friend Shared Sub AddRowDB(ByVal type As String, _
                               ByVal recordSubType As String, _
                               ByVal entityID As Integer, _
                               ByVal transactionID As Integer, _
                               ByVal registerID As Integer, _
                               ByVal pollDate As DateTime, _
                               ByVal clerkID As Integer, _
                               ByVal clerkName As String, _
                               ByVal pollAmount As Decimal, _
                               ByVal pollCount As Decimal, _
                               ByVal pluCode As String, _
                               ByVal pluCodeID As Long, _
                               ByVal sequenceNo As Integer, _
                               ByVal busDay As DateTime, _
                               ByVal transactionVersion As Integer, _
                               Optional ByVal itemTax As Decimal = 0)

        ' The insert uses the shared connection and transaction, so OpenSqlConnection must have
        ' run first; DateAdded comes from the server clock through GetDate().
        Dim cmd As SqlCommand = New SqlCommand( _
                                "INSERT INTO tbSalesMain (RecordType, " & _
                                "RecordSubType, " & _
                                "EntityID, " & _
                                "TransactionID, " & _
                                "RegisterID, " & _
                                "PollDate, " & _
                                "PollCount, " & _
                                "PollAmount, " & _
                                "ClerkID, " & _
                                "ClerkName, " & _
                                "Synced, " & _
                                "PluCode, " & _
                                "PluCodeID, " & _
                                "SequenceNo, " & _
                                "POSTransactionID, " & _
                                "ItemTax, " & _
                                "BusinessDay, " & _
                                "TransactionVersion, " & _
                                "DateAdded) " & _
                                "VALUES " & _
                                "(@RecordType, " & _
                                "@RecordSubType, " & _
                                "@EntityID, " & _
                                "@TransactionID, " & _
                                "@RegisterID, " & _
                                "@PollDate, " & _
                                "@PollCount, " & _
                                "@PollAmount, " & _
                                "@ClerkID, " & _
                                "@ClerkName, " & _
                                "@Synced, " & _
                                "@PluCode, " & _
                                "@PluCodeID, " & _
                                "@SequenceNo, " & _
                                "@POSTransactionID, " & _
                                "@ItemTax, " & _
                                "@BusinessDay, " & _
                                "@TransactionVersion, " & _
                                "GetDate())", _
                                _sqlConnection, _
                                _sqlTransaction)


        cmd.Parameters.AddWithValue("@RecordType", type)
        ' A null or empty sub type, clerk name or PLU code is stored as an empty string, never as
        ' NULL.
        cmd.Parameters.AddWithValue("@RecordSubType", If(String.IsNullOrEmpty(recordSubType), String.Empty, recordSubType))
        cmd.Parameters.AddWithValue("@EntityID", entityID)
        cmd.Parameters.AddWithValue("@TransactionID", transactionID)
        cmd.Parameters.AddWithValue("@RegisterID", registerID)
        ' The poll date is sent as text cut to whole seconds, the same format CheckUnique compares
        ' against, while BusinessDay is sent as a DateTime.
        cmd.Parameters.AddWithValue("@PollDate", pollDate.ToString("yyyy-MM-dd HH:mm:ss"))
        cmd.Parameters.AddWithValue("@PollCount", pollCount)
        cmd.Parameters.AddWithValue("@PollAmount", pollAmount)
        cmd.Parameters.AddWithValue("@ClerkID", clerkID)
        cmd.Parameters.AddWithValue("@ClerkName", If(String.IsNullOrEmpty(clerkName), String.Empty, clerkName))
        ' New rows always start with Synced set to 0.
        cmd.Parameters.AddWithValue("@Synced", 0)
        cmd.Parameters.AddWithValue("@PluCode", If(String.IsNullOrEmpty(pluCode), String.Empty, pluCode))
        cmd.Parameters.AddWithValue("@PluCodeID", pluCodeID)
        cmd.Parameters.AddWithValue("@SequenceNo", sequenceNo)
        ' POSTransactionID repeats the transaction ID.
        cmd.Parameters.AddWithValue("@POSTransactionID", transactionID)
        cmd.Parameters.AddWithValue("@ItemTax", itemTax)
        cmd.Parameters.AddWithValue("@BusinessDay", busDay)
        cmd.Parameters.AddWithValue("@TransactionVersion", transactionVersion)
        cmd.ExecuteNonQuery()
    End Sub
#End Region

#Region " File related functions "
    Private Shared Function ArchiveFile(ByVal fileName As String, ByVal folderName As String) As Boolean
        ' Hands the file to the shared utility with fixed folder and file naming styles under the
        ' given folder name.
        RENVATECUtils.ManageFiles.ArchiveFile(fileName,
                                         RENVATECUtils.ManageFiles.ArchiveFolderStyle.FolderSampleName_bkp_YYMM,
                                         RENVATECUtils.ManageFiles.ArchiveFileNameStyle.FileName_datestamp,
                                         folderName)
    End Function

    Private Shared Function DeleteArchivedFiles(ByVal folderName As String) As Boolean
        Dim oldestDate As DateTime
        Dim archivePath As String

        ' An empty folder name, a missing archive directory or a non-positive retention each
        ' return False without deleting anything.
        If String.IsNullOrEmpty(folderName) Then Return False

        archivePath = Path.Combine(LiveLinkConfiguration.UniwellReportFilePath, folderName)
        If String.IsNullOrEmpty(archivePath) OrElse Not Directory.Exists(archivePath) Then Return False

        If LiveLinkConfiguration.DaysBeforeObsolete <= 0 Then Return False
        ' The cutoff is midnight that many days back, so with 30 days any folder dated more than
        ' 30 days ago is deleted.
        oldestDate = (DateTime.Now.AddDays(-LiveLinkConfiguration.DaysBeforeObsolete)).ToShortDateString()
        ' Adding a backslash before GetDirectoryName gives back the archive path itself.
        Dim pathInfo As New System.IO.DirectoryInfo(System.IO.Path.GetDirectoryName(archivePath & "\"))

        Dim dirDateStamp As DateTime

        For Each subDir As System.IO.DirectoryInfo In pathInfo.GetDirectories()
            Try
                ' Only all-digit folder names that also parse as yyyyMMdd are considered; any
                ' other folder is left alone.
                If Not IsNumeric(subDir.Name) Then
                    Continue For
                End If

                If DateTime.TryParseExact(subDir.Name, "yyyyMMdd", Nothing, DateTimeStyles.None, dirDateStamp) AndAlso dirDateStamp < oldestDate Then
                    ' Deletes the folder and everything in it.
                    subDir.Delete(True)
                End If
                Application.DoEvents()
            Catch ex As Exception
                ' A folder that fails to delete is logged, and the loop moves on to the next
                ' folder.
                modLiveLink.LogEvent(EventLogEntryType.Error, "Exception: Deleting old archive directory:[{0}]{1}{1}Exception: {2}", subDir.FullName, vbNewLine, ex.ToString)
                Continue For
            End Try
        Next
        Return True
    End Function
#End Region

End Class
End Namespace
