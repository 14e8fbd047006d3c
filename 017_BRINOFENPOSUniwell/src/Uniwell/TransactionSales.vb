' Turns transaction sales report files whose names match Z01*.REP into database rows. LoadReports
' creates one instance per matching file. The constructor makes sure the shared handler table
' exists and passes it, with the new instance, to DataHelper.ParseReport. Each handler receives
' the report plus one row of string fields; it adds totals to the instance, report-wide rows to
' DynamicData and per-clerk rows to CashierCloses. Add must then be called, with ReportDate set,
' to write one header and detail set for the whole report and one per clerk, each in its own SQL
' transaction. The attribute mappings on the two enumerations decide which fields become rows and
' under which record type, subtype and poll item.
Imports RENVATEC.Utilities.DBUtility
Imports Brinofen.POS.Common
Imports System.Data.SqlClient
Imports System.IO
Imports System.Runtime.InteropServices

Namespace Uniwell
Friend Class TransactionSales
    Implements ISalesReport

    ''' <summary>
    ''' File-name prefix for this report kind; LoadReports appends "*.REP" to it to find files.
    ''' </summary>
    Private Const _reportFileMask As String = "Z01"
    ''' <summary>
    ''' Shared by all instances and built on the first construction, keyed by report data code so
    ''' ParseReport can pick the handler for each kind of row.
    ''' </summary>
    Private Shared _reportHandlers As Dictionary(Of DataHelper.ReportDataCode, DataHelper.ReportDataHandler)

    Private _fileName As String
    Private _reportDate As Date
    Private _batchNumber As Integer
    Private _registerID As Integer
    ''' <summary>
    ''' Report-wide detail rows filled by SummaryHandler, TaxAmountHandler and PaidOutHandler,
    ''' written by Add under the main header in list order.
    ''' </summary>
    Private _dynamicData As New List(Of ReportDetail)
    ''' <summary>
    ''' Per-clerk detail lists keyed by clerk ID, filled by ClerkHandler; Add writes each key as its
    ''' own cashier close transaction.
    ''' </summary>
    Private _cashierCloses As New Dictionary(Of Integer, List(Of ReportDetail))

    Private _total As Decimal
    Private _transactionCount As Integer
    Private _mediaTransactionCount As Integer
    Private _taxTotal As Decimal

    Public ReadOnly Property FileMask As String Implements ISalesReport.FileMask
        Get
            Return _reportFileMask
        End Get
    End Property

    ''' <summary>
    ''' Add refuses to write anything while this is still DateTime.MinValue, so it must be set
    ''' before Add is called.
    ''' </summary>
    Public Property ReportDate As Date Implements ISalesReport.ReportDate
        Get
            Return _reportDate
        End Get
        Set(value As Date)
            _reportDate = value
        End Set
    End Property

    ''' <summary>
    ''' In this class the batch number is used only in Add's error log messages.
    ''' </summary>
    Public Property BatchNumber As Integer Implements ISalesReport.BatchNumber
        Get
            Return _batchNumber
        End Get
        Set(value As Integer)
            _batchNumber = value
        End Set
    End Property

    Public Property RegisterID As Integer Implements ISalesReport.RegisterID
        Get
            Return _registerID
        End Get
        Set(value As Integer)
            _registerID = value
        End Set
    End Property

    Public ReadOnly Property FileName As String Implements ISalesReport.FileName
        Get
            Return _fileName
        End Get
    End Property

    Public Property DynamicData As List(Of ReportDetail)
        Get
            Return _dynamicData
        End Get
        Set(value As List(Of ReportDetail))
            _dynamicData = value
        End Set
    End Property

    Public Property CashierCloses As Dictionary(Of Integer, List(Of ReportDetail))
        Get
            Return _cashierCloses
        End Get
        Set(value As Dictionary(Of Integer, List(Of ReportDetail)))
            _cashierCloses = value
        End Set
    End Property

    Public Property Total As Decimal
        Get
            Return _total
        End Get
        Set(value As Decimal)
            _total = value
        End Set
    End Property

    Public Property TransactionCount As Integer
        Get
            Return _transactionCount
        End Get
        Set(value As Integer)
            _transactionCount = value
        End Set
    End Property

    Public Property MediaTransactionCount As Integer
        Get
            Return _mediaTransactionCount
        End Get
        Set(value As Integer)
            _mediaTransactionCount = value
        End Set
    End Property

    Public Property TaxTotal As Decimal
        Get
            Return _taxTotal
        End Get
        Set(value As Decimal)
            _taxTotal = value
        End Set
    End Property

    ''' <summary>
    ''' InitialiseHandlers must run first because the shared table is passed straight to
    ''' ParseReport. _fileName is assigned before parsing, so FileName is already set on the
    ''' instance ParseReport receives.
    ''' </summary>
    Public Sub New(ByVal fileName As String)
        InitialiseHandlers()
        _fileName = fileName
        DataHelper.ParseReport(Me, _reportHandlers)
    End Sub

    ''' <summary>
    ''' Load all Uniwell transaction sales reports from a specified file
    ''' </summary>
    ''' <param name="filePath">the path of files</param>
    ''' <param name="reports">the reports collection to add new reports</param>
    Public Shared Sub LoadReports(ByVal filePath As String, ByVal reports As List(Of ISalesReport))
        ' Only the directory part of filePath is used; its file name part is ignored and the fixed
        ' mask chooses the files.
        Dim fileInfo As New DirectoryInfo(Path.GetDirectoryName(filePath))

        'Find the matching files that exists...
        Dim fileList() As FileInfo = fileInfo.GetFiles(Path.GetFileName(_reportFileMask & "*.REP"))

        'See if any of the files actually exist
        If fileList.Length > 0 Then
            'This file has already been checked to exist on the system
            For Each file In fileList
                ' Each file is parsed in its own Try, so a file that throws is logged and left out
                ' of reports, and the remaining files are still loaded.
                Try
                    reports.Add(New TransactionSales(file.FullName))
                Catch ex As Exception
                    modLiveLink.LogEvent(EventLogEntryType.Error, "Uniwell: Exception occurred parsing transaction sales report (File: {0}). Exception: {1}", file.FullName, ex.ToString)
                End Try
            Next
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the table when it is Nothing or empty, so it is normally filled once and then
    ''' reused by every later instance.
    ''' </summary>
    Private Shared Sub InitialiseHandlers()
        If _reportHandlers Is Nothing OrElse _reportHandlers.Count <= 0 Then
            _reportHandlers = New Dictionary(Of DataHelper.ReportDataCode, DataHelper.ReportDataHandler)
            _reportHandlers.Add(DataHelper.ReportDataCode.Majorgroups, New DataHelper.ReportDataHandler(AddressOf TransactionSales.TotalHandler))
            _reportHandlers.Add(DataHelper.ReportDataCode.Transactions, New DataHelper.ReportDataHandler(AddressOf TransactionSales.SummaryHandler))
            _reportHandlers.Add(DataHelper.ReportDataCode.MediaInSales, New DataHelper.ReportDataHandler(AddressOf TransactionSales.MediaHandler))
            _reportHandlers.Add(DataHelper.ReportDataCode.TaxAmounts, New DataHelper.ReportDataHandler(AddressOf TransactionSales.TaxAmountHandler))
            _reportHandlers.Add(DataHelper.ReportDataCode.PaidOut, New DataHelper.ReportDataHandler(AddressOf TransactionSales.PaidOutHandler))
            _reportHandlers.Add(DataHelper.ReportDataCode.Clerks, New DataHelper.ReportDataHandler(AddressOf TransactionSales.ClerkHandler))
        End If
    End Sub

    ''' <summary>
    ''' Runs once per major-group row and accumulates, so the report total is the sum over all rows:
    ''' fields 3 = 10.50 and 4.25 on two rows give Total 14.75. Field 2 adds to TransactionCount the
    ''' same way, and a missing field contributes the default 0.
    ''' </summary>
    Friend Shared Function TotalHandler(ByVal saleReport As ISalesReport, ByVal reportData As List(Of String)) As Boolean
        If Not TypeOf (saleReport) Is TransactionSales Then
            Throw New InvalidCastException("The 'saleReport' argument is not a TransactionSales object.")
        End If

        Dim transactionSalesReport As TransactionSales = saleReport

        Dim totalAmount As Decimal = 0
        Dim transactions As Integer = 0

        DataHelper.GetValue(Of Decimal)(reportData, 3, totalAmount, 0D)
        transactionSalesReport.Total += totalAmount

        DataHelper.GetValue(Of Integer)(reportData, 2, transactions, 0)
        transactionSalesReport.TransactionCount += transactions

        Return True
    End Function

    ''' <summary>
    ''' Sums field 2 of every media row into MediaTransactionCount, which Add writes as the quantity
    ''' on the report header.
    ''' </summary>
    Friend Shared Function MediaHandler(ByVal saleReport As ISalesReport, ByVal reportData As List(Of String)) As Boolean
        If Not TypeOf (saleReport) Is TransactionSales Then
            Throw New InvalidCastException("The 'saleReport' argument is not a TransactionSales object.")
        End If

        Dim transactionSalesReport As TransactionSales = saleReport

        Dim mediaTransactions As Integer = 0
        DataHelper.GetValue(Of Integer)(reportData, 2, mediaTransactions, 0)
        transactionSalesReport.MediaTransactionCount += mediaTransactions

        Return True
    End Function

    ''' <summary>
    ''' Field 1 selects the summary type and its mapping attribute. CInt on a non-numeric field
    ''' throws before anything is added. Types whose mapping is disabled, such as PaidOut, produce
    ''' no row.
    ''' </summary>
    Friend Shared Function SummaryHandler(ByVal saleReport As ISalesReport, ByVal reportData As List(Of String)) As Boolean
        If Not TypeOf (saleReport) Is TransactionSales Then
            Throw New InvalidCastException("The 'saleReport' argument is not a TransactionSales object.")
        End If

        Dim transactionSalesReport As TransactionSales = saleReport

        Dim enumMap As EnumMapping = EnumMapping.GetMapping(Of TransactionSummaryType)(CType(CInt(reportData(1)), TransactionSummaryType))
        If enumMap.Enabled Then
            Dim amount As Decimal = 0
            Dim quantity As Decimal = 0
            ' Field 2 is read as the amount and field 3 as the quantity; a value Decimal.TryParse
            ' cannot read leaves that value at 0.
            Decimal.TryParse(reportData(2), amount)
            Decimal.TryParse(reportData(3), quantity)
            Dim summaryDetail As New ReportDetail(enumMap.RecordType, enumMap.RecordSubType, enumMap.PollItem, quantity, amount)

            transactionSalesReport.DynamicData.Add(summaryDetail)
        End If

        Return True
    End Function

    Friend Shared Function TaxAmountHandler(ByVal saleReport As ISalesReport, ByVal reportData As List(Of String)) As Boolean
        If Not TypeOf (saleReport) Is TransactionSales Then
            Throw New InvalidCastException("The 'saleReport' argument is not a TransactionSales object.")
        End If

        Dim transactionSalesReport As TransactionSales = saleReport
        Dim tempAmount As Decimal = 0

        ' One tax row per tax row of the report: fields 1 to 4 are summed. For example 1.00, 2.00,
        ' 0 and 0.50 give 3.50, which is both stored in the detail and added to TaxTotal for the
        ' header.
        Dim taxDetail As New ReportDetail("Control", "Tax", "")
        DataHelper.GetValue(Of Decimal)(reportData, 1, tempAmount)
        taxDetail.Amount += tempAmount
        DataHelper.GetValue(Of Decimal)(reportData, 2, tempAmount)
        taxDetail.Amount += tempAmount
        DataHelper.GetValue(Of Decimal)(reportData, 3, tempAmount)
        taxDetail.Amount += tempAmount
        DataHelper.GetValue(Of Decimal)(reportData, 4, tempAmount)
        taxDetail.Amount += tempAmount

        transactionSalesReport.TaxTotal += taxDetail.Amount
        transactionSalesReport.DynamicData.Add(taxDetail)

        Return True
    End Function

    ''' <summary>
    ''' Unlike the other handlers this one has no type check before the conversion. Field 2 is read
    ''' as the quantity and field 3 as the amount, the reverse of SummaryHandler's order.
    ''' </summary>
    Friend Shared Function PaidOutHandler(ByVal saleReport As ISalesReport, ByVal reportData As List(Of String)) As Boolean
        Dim transactionSalesReport As TransactionSales = saleReport

        Dim paidOutDetail As New ReportDetail("Control", "PaidOut", "")
        ' The values are passed ByRef, so GetValue writes straight into the detail being built.
        DataHelper.GetValue(Of Decimal)(reportData, 2, paidOutDetail.Quantity)
        DataHelper.GetValue(Of Decimal)(reportData, 3, paidOutDetail.Amount)

        transactionSalesReport.DynamicData.Add(paidOutDetail)

        Return True
    End Function

    ''' <summary>
    ''' Builds one cashier close from a clerk row in which each field position is a
    ''' ClerkSummaryIndex value. Field 1 is the clerk ID and every later field becomes a detail row
    ''' according to its mapping. The finished list is stored under the clerk ID in CashierCloses.
    ''' </summary>
    Friend Shared Function ClerkHandler(ByVal saleReport As ISalesReport, ByVal reportData As List(Of String)) As Boolean
        If Not TypeOf (saleReport) Is TransactionSales Then
            Throw New InvalidCastException("The 'saleReport' argument is not a TransactionSales object.")
        End If

        Dim transactionSalesReport As TransactionSales = saleReport
        Dim cashierDetails As New List(Of ReportDetail)
        Dim clerkId As Integer = 0

        ' Each field is handled inside its own Try, so a field that fails to map or convert is
        ' dropped and the loop moves to the next position. Positions with no enum member depend on
        ' what GetMapping does with them.
        For i As Integer = 1 To reportData.Count
            Try
                Dim enumMap As EnumMapping = EnumMapping.GetMapping(Of ClerkSummaryIndex)(CType(i, ClerkSummaryIndex))
                Select Case i
                    Case ClerkSummaryIndex.ClerkID
                        ' A clerk ID that cannot be parsed ends the loop. Because field 1 is read
                        ' first, no details have been collected yet, so nothing is stored for this
                        ' row.
                        If Not Integer.TryParse(reportData(i), clerkId) Then
                            modLiveLink.LogEvent(EventLogEntryType.Warning, "Uniwell: Error! could not parse clerk ID from value ({0}). Skipping cashier close details", reportData(i))
                            Exit For    'don't even continue parsing this report because it could be corrupt
                        End If

                    Case Else
                        ' A clerk ID of 0 or less causes every other field to be skipped, so the
                        ' list stays empty and no cashier close is recorded.
                        If clerkId > 0 Then
                            If enumMap.Enabled Then
                                Dim tableRow As New ReportDetail(enumMap.RecordType, enumMap.RecordSubType, enumMap.PollItem)
                                ' Both and Amount mappings read the field as an amount. Only
                                ' Quantity mappings read it as a quantity, so a Both field never
                                ' sets a quantity.
                                If enumMap.Type = EnumMapping.ValueType.Amount OrElse enumMap.Type = EnumMapping.ValueType.Both Then
                                    ' A False result from GetValue skips the field without adding
                                    ' or merging a row.
                                    If DataHelper.GetValue(Of Decimal)(reportData, i, tableRow.Amount) Then
                                        'continue with processing data
                                    Else
                                        'exception handled, continue
                                        Continue For
                                    End If
                                End If

                                If enumMap.Type = EnumMapping.ValueType.Quantity Then
                                    If DataHelper.GetValue(Of Decimal)(reportData, i, tableRow.Quantity) Then
                                        'continue with processing data
                                    Else
                                        'exception handled, continue
                                        Continue For
                                    End If
                                End If

                                ' Rows are merged through ReportDetail's equality. Pairs such as
                                ' VoidCount (23, Quantity) and Void (24, Amount) share type,
                                ' subtype and poll item. When equality matches them, "3" and
                                ' "12.00" end up as one CashierVoid row with quantity 3 and amount
                                ' 12.00.
                                Dim existingRow As Integer = cashierDetails.IndexOf(tableRow)
                                If existingRow >= 0 Then
                                    cashierDetails(existingRow).Amount += tableRow.Amount
                                    cashierDetails(existingRow).Quantity += tableRow.Quantity
                                Else
                                    'insert a new row
                                    cashierDetails.Add(tableRow)
                                End If
                            End If
                        End If
                End Select

            Catch ex As Exception   'catch exceptions for dodgy data
                'its possible for this report to have null entries so continue processing
            End Try
        Next

        ' A CashierClose event row is appended as the last detail. If the clerk ID already has an
        ' entry, the first list is kept and this one is discarded.
        If cashierDetails.Count > 0 Then
            cashierDetails.Add(New ReportDetail(DataHelper.RecordType.Event.ToString, "CashierClose", String.Empty))
            If Not transactionSalesReport.CashierCloses.ContainsKey(clerkId) Then
                transactionSalesReport.CashierCloses.Add(clerkId, cashierDetails)
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Writes the report header and details, then each clerk's cashier close. Returns False if the
    ''' date is unset or if any insert failed. Returns True when every part was skipped because its
    ''' transaction ID was not unique.
    ''' </summary>
    Public Function Add(entityID As Integer) As Boolean Implements ISalesReport.Add
        If _reportDate = DateTime.MinValue Then
            Return False
        End If

        ' Clerk 0 identifies the whole-report transaction; each cashier close below derives its ID
        ' from its own clerk ID instead.
        Dim transactionId As Integer = DataHelper.CreateTransactionID(DataHelper.ReportType.TransactionSales, 0)
        Dim success As Boolean = True
        Dim commitTransaction As Boolean = True

        'first check the uniqueness
        If DataHelper.CheckUnique(transactionId, _reportDate, 0, _registerID) Then
            Try
                DataHelper.OpenSqlConnection()
                DataHelper.OpenSqlTransaction()

                'and insert the header
                DataHelper.AddRowDB(DataHelper.RecordType.Summary, "Close", entityID, transactionId, _registerID, _reportDate, 0, _
                                String.Empty, _total, _mediaTransactionCount, String.Empty, 0, 0, _reportDate, 0, _taxTotal)

                'now insert the detail
                Dim count As Integer = 0
                ' count gives each detail row its position, starting at 0, in the same order the
                ' handlers added them.
                For Each detail In _dynamicData
                    DataHelper.AddRowDB(detail.RecordType, _
                            detail.RecordSubType, _
                            entityID, transactionId, _
                            _registerID, _reportDate, 0, _
                            String.Empty, _
                            detail.Amount, detail.Quantity, detail.PollItem, _
                            0, count, _reportDate, 0)

                    count += 1
                Next

            Catch ex As Exception
                ' Any insert failure marks the whole call as failed and clears the commit flag, so
                ' the Finally block closes the transaction without committing the partial rows.
                modLiveLink.LogEvent(EventLogEntryType.Error, "Uniwell: Exception occurred adding transaction sales report (date: {0} Batch # {1}). Exception: {2}", _reportDate.ToString("yyyy-MM-dd HH:mm:ss"), _batchNumber, ex.ToString)
                success = False
                commitTransaction = False
            Finally
                ' Runs on both paths, so the connection is closed even after an exception.
                DataHelper.CloseSqlTransaction(commitTransaction)
                DataHelper.CloseSqlConnection()
            End Try
        End If

        'process cashier closes
        For Each clerkId In _cashierCloses.Keys
            ' Each clerk gets its own transaction ID, uniqueness check and SQL transaction, so a
            ' failure for one clerk does not stop or undo the others.
            transactionId = DataHelper.CreateTransactionID(DataHelper.ReportType.TransactionSales, clerkId)
            'first check the uniqueness
            If DataHelper.CheckUnique(transactionId, _reportDate, 0, _registerID) Then
                ' Reset for every clerk because an earlier clerk's failure leaves the flag False.
                commitTransaction = True

                Try
                    DataHelper.OpenSqlConnection()
                    DataHelper.OpenSqlTransaction()

                    'and insert the header
                    DataHelper.AddRowDB(DataHelper.RecordType.Summary, "Close", entityID, transactionId, _registerID, _reportDate, clerkId, _
                                        String.Empty, 0, 0, String.Empty, 0, 0, _reportDate, 0, 0)

                    'now insert the detail
                    Dim count As Integer = 0
                    ' Details are written with the clerk ID on every row, numbered from 0; the
                    ' CashierClose event row comes last.
                    For Each detail In _cashierCloses(clerkId)
                        DataHelper.AddRowDB(detail.RecordType, _
                                detail.RecordSubType, _
                                entityID, transactionId, _
                                _registerID, _reportDate, clerkId, _
                                String.Empty, _
                                detail.Amount, detail.Quantity, detail.PollItem, _
                                0, count, _reportDate, 0)

                        count += 1
                    Next

                Catch ex As Exception
                    ' The failure is logged with the clerk ID and the loop continues to the next
                    ' clerk, but Add will return False.
                    modLiveLink.LogEvent(EventLogEntryType.Error, "Uniwell: Exception occurred adding cashier close report (clerkID: {0} date: {1} Batch # {2}). Exception: {3}", clerkId, _reportDate.ToString("yyyy-MM-dd HH:mm:ss"), _batchNumber, ex.ToString)
                    success = False
                    commitTransaction = False
                Finally
                    DataHelper.CloseSqlTransaction(commitTransaction)
                    DataHelper.CloseSqlConnection()
                End Try
            End If
        Next

        Return success
    End Function

#Region "Enumerations"

    ''' <summary>
    ''' Mapping for the report detail index positions
    ''' </summary>
    Friend Enum ClerkSummaryIndex
        ''' <summary>
        ''' Values are field positions in a clerk row; positions 67 to 84, 87 to 98 and 101 to 124
        ''' have no member.
        ''' </summary>
        <EnumMapping("Control", "ClerkID", "", True, EnumMapping.ValueType.Both)>
        ClerkID = 1
        <EnumMapping("Control", "CashierSales", "Type1", True, EnumMapping.ValueType.Both)>
        SalesType1 = 2
        <EnumMapping("Control", "CashierSales", "Type2", True, EnumMapping.ValueType.Both)>
        SalesType2 = 3
        <EnumMapping("Control", "CashierSales", "Type3", True, EnumMapping.ValueType.Both)>
        SalesType3 = 4
        <EnumMapping("Control", "CashierSales", "Type4", True, EnumMapping.ValueType.Both)>
        SalesType4 = 5
        <EnumMapping("Control", "CashierAddOnTax", "", True, EnumMapping.ValueType.Both)>
        AddOnTax = 6
        <EnumMapping("Control", "CashierTaxAmount", "", True, EnumMapping.ValueType.Both)>
        TaxAmount = 7
        <EnumMapping("Control", "CashierNetCharge", "", True, EnumMapping.ValueType.Both)>
        NetCharge = 8
        <EnumMapping("Control", "CashierTransferIn", "", True, EnumMapping.ValueType.Both)>
        TransferIn = 9
        <EnumMapping("Control", "CashierTransferOut", "", True, EnumMapping.ValueType.Both)>
        TransferOut = 10
        <EnumMapping("Control", "CashierSpecialPLUSales", "", True, EnumMapping.ValueType.Both)>
        SpecialPLUSales = 11
        <EnumMapping("Control", "CashierSpecialPLUCharge", "", True, EnumMapping.ValueType.Both)>
        SpecialPLUCharge = 12
        <EnumMapping("Control", "CashierSpecialPLUNotReimbursed", "", True, EnumMapping.ValueType.Both)>
        SpecialPLUNotReimbursed = 13
        <EnumMapping("Control", "CashierZ1Report", "", True, EnumMapping.ValueType.Both)>
        Z1Report = 14
        <EnumMapping("Control", "CashierXreport", "", True, EnumMapping.ValueType.Both)>
        Xreport = 15
        <EnumMapping("Control", "CashierReceiptNumber", "", True, EnumMapping.ValueType.Both)>
        ReceiptNumber = 16
        <EnumMapping("Control", "CashierZ2Report", "", True, EnumMapping.ValueType.Both)>
        Z2Report = 17
        <EnumMapping("Control", "CashierPersonCount", "", True, EnumMapping.ValueType.Quantity)>
        PersonCount = 18
        <EnumMapping("Control", "CashierNoSale", "", True, EnumMapping.ValueType.Both)>
        NoSale = 19
        ''' <summary>
        ''' Disabled mapping, so field 20 never produces a cashier detail row.
        ''' </summary>
        <EnumMapping("Control", "CashierClearKey", "", False, EnumMapping.ValueType.Both)>
        ClearKey1 = 20 'NOT USED.
        <EnumMapping("Control", "CashierTransactions", "", True, EnumMapping.ValueType.Quantity)>
        Transactions = 21
        <EnumMapping("Control", "CashierMediaTransfer", "", True, EnumMapping.ValueType.Both)>
        MediaTransfer = 22
        <EnumMapping("Control", "CashierVoid", "", True, EnumMapping.ValueType.Quantity)>
        VoidCount = 23
        <EnumMapping("Control", "CashierVoid", "", True, EnumMapping.ValueType.Amount)>
        Void = 24
        <EnumMapping("Control", "CashierRefund", "", True, EnumMapping.ValueType.Quantity)>
        RefundCount = 25
        <EnumMapping("Control", "CashierRefund", "", True, EnumMapping.ValueType.Amount)>
        Refund = 26
        <EnumMapping("Control", "CashierDiscount", "", True, EnumMapping.ValueType.Quantity)>
        DiscountCount = 27
        <EnumMapping("Control", "CashierDiscount", "", True, EnumMapping.ValueType.Amount)>
        Discount = 28
        <EnumMapping("Control", "CashierCorrection", "", True, EnumMapping.ValueType.Quantity)>
        CorrectionCount = 29
        <EnumMapping("Control", "CashierCorrection", "", True, EnumMapping.ValueType.Amount)>
        Correction = 30
        <EnumMapping("Control", "CashierPercentage", "CashierPercentage1", True, EnumMapping.ValueType.Quantity)>
        Percentage1Count = 31
        <EnumMapping("Control", "CashierPercentage", "CashierPercentage1", True, EnumMapping.ValueType.Amount)>
        Percentage1 = 32
        <EnumMapping("Control", "CashierPercentage", "CashierPercentage2", True, EnumMapping.ValueType.Quantity)>
        Percentage2Count = 33
        <EnumMapping("Control", "CashierPercentage", "CashierPercentage2", True, EnumMapping.ValueType.Amount)>
        Percentage2 = 34
        <EnumMapping("Control", "CashierPercentage", "CashierPercentage3", True, EnumMapping.ValueType.Quantity)>
        Percentage3Count = 35
        <EnumMapping("Control", "CashierPercentage", "CashierPercentage3", True, EnumMapping.ValueType.Amount)>
        Percentage3 = 36
        <EnumMapping("Control", "CashierPaidOut", "", True, EnumMapping.ValueType.Quantity)>
        PaidOutCount = 37
        <EnumMapping("Control", "CashierPaidOut", "", True, EnumMapping.ValueType.Amount)>
        PaidOut = 38
        <EnumMapping("Control", "CashierComplimentary", "", True, EnumMapping.ValueType.Quantity)>
        ComplimentaryCount = 39
        <EnumMapping("Control", "CashierComplimentary", "", True, EnumMapping.ValueType.Amount)>
        Complimentary = 40
        <EnumMapping("Control", "CashierTraining", "", True, EnumMapping.ValueType.Quantity)>
        TrainingCount = 41
        <EnumMapping("Control", "CashierTraining", "", True, EnumMapping.ValueType.Amount)>
        Training = 42
        <EnumMapping("Control", "CashierClearKey", "ClearKey2", True, EnumMapping.ValueType.Quantity)>
        ClearKeyCount = 43
        <EnumMapping("Control", "CashierClearKey", "ClearKey2", True, EnumMapping.ValueType.Amount)>
        ClearKey2 = 44
        <EnumMapping("Control", "CashierTips", "", True, EnumMapping.ValueType.Quantity)>
        TipsCount = 45
        <EnumMapping("Control", "CashierTips", "", True, EnumMapping.ValueType.Amount)>
        Tips = 46
        <EnumMapping("Control", "CashierRoom", "", True, EnumMapping.ValueType.Quantity)>
        RoomCount = 47
        <EnumMapping("Control", "CashierRoom", "", True, EnumMapping.ValueType.Amount)>
        Room = 48
        <EnumMapping("Control", "CashierAdjustment", "Adjustment1", True, EnumMapping.ValueType.Quantity)>
        Adjustment1Count = 49
        <EnumMapping("Control", "CashierAdjustment", "Adjustment1", True, EnumMapping.ValueType.Amount)>
        Adjustment1 = 50
        <EnumMapping("Control", "CashierAdjustment", "Adjustment2", True, EnumMapping.ValueType.Quantity)>
        Adjustment2Count = 51
        <EnumMapping("Control", "CashierAdjustment", "Adjustment2", True, EnumMapping.ValueType.Amount)>
        Adjustment2 = 52
        <EnumMapping("Control", "CashierDepositIn", "", True, EnumMapping.ValueType.Quantity)>
        DepositInCount = 53
        <EnumMapping("Control", "CashierDepositIn", "", True, EnumMapping.ValueType.Amount)>
        DepositIn = 54
        <EnumMapping("Control", "CashierDepositOut", "", True, EnumMapping.ValueType.Quantity)>
        DepositOutCount = 55
        <EnumMapping("Control", "CashierDepositOut", "", True, EnumMapping.ValueType.Amount)>
        DepositOut = 56
        <EnumMapping("Control", "CashierCoupon", "", True, EnumMapping.ValueType.Quantity)>
        CouponCount = 57
        <EnumMapping("Control", "CashierCoupon", "", True, EnumMapping.ValueType.Amount)>
        CouponTotal = 58
        <EnumMapping("Control", "CashierPresetTender", "", True, EnumMapping.ValueType.Quantity)>
        PresetTenderCount = 59
        <EnumMapping("Control", "CashierPresetTender", "", True, EnumMapping.ValueType.Amount)>
        PresetTender = 60
        <EnumMapping("Control", "CashierABSSubsidy", "", True, EnumMapping.ValueType.Quantity)>
        ABSSubsidyCount = 61
        <EnumMapping("Control", "CashierABSSubsidy", "", True, EnumMapping.ValueType.Amount)>
        ABSSubsidy = 62
        <EnumMapping("Control", "CashierAddToCard", "", True, EnumMapping.ValueType.Quantity)>
        AddToCardCount = 63
        <EnumMapping("Control", "CashierAddToCard", "", True, EnumMapping.ValueType.Amount)>
        AddToCard = 64
        <EnumMapping("Control", "CashierTransactionVoid", "", True, EnumMapping.ValueType.Quantity)>
        TransactionVoidCount = 65
        <EnumMapping("Control", "CashierTransactionVoid", "", True, EnumMapping.ValueType.Amount)>
        TransactionVoid = 66
        <EnumMapping("Control", "CashierMediaInDrawer", "MediaInDrawer1", True, EnumMapping.ValueType.Quantity)>
        MediaInDrawer1Count = 85
        <EnumMapping("Control", "CashierMediaInDrawer", "MediaInDrawer1", True, EnumMapping.ValueType.Amount)>
        MediaInDrawer1 = 86
        <EnumMapping("Control", "CashierMediaInDrawer", "MediaInDrawer2", True, EnumMapping.ValueType.Quantity)>
        MediaInDrawer2Count = 99
        <EnumMapping("Control", "CashierMediaInDrawer", "MediaInDrawer2", True, EnumMapping.ValueType.Amount)>
        MediaInDrawer2 = 100
        <EnumMapping("Control", "CashierRounding", "", True, EnumMapping.ValueType.Both)>
        Rounding = 125
    End Enum

    ''' <summary>
    ''' Values are matched against field 1 of a summary row; SummaryHandler adds a row only for
    ''' members whose mapping is enabled.
    ''' </summary>
    Friend Enum TransactionSummaryType
        <EnumMapping("Control", "Void", "", True, EnumMapping.ValueType.Both)>
        Void = 1
        <EnumMapping("Control", "Refund", "", True, EnumMapping.ValueType.Both)>
        Refund = 2
        <EnumMapping("Control", "Discount", "", True, EnumMapping.ValueType.Both)>
        Discount = 3
        <EnumMapping("Control", "Correction", "", True, EnumMapping.ValueType.Both)>
        Correction = 4
        <EnumMapping("Control", "Percentage", "Percentage1", True, EnumMapping.ValueType.Both)>
        Percentage1 = 5
        <EnumMapping("Control", "Percentage", "Percentage2", True, EnumMapping.ValueType.Both)>
        Percentage2 = 6
        <EnumMapping("Control", "Percentage", "Percentage3", True, EnumMapping.ValueType.Both)>
        Percentage3 = 7
        ''' <summary>
        ''' Disabled here, so summary rows of this type are dropped; PaidOutHandler records paid-out
        ''' data separately.
        ''' </summary>
        <EnumMapping("Control", "PaidOut", "", False, EnumMapping.ValueType.Both)>
        PaidOut = 8 'data is captured in the headers now
        <EnumMapping("Control", "Complimentary", "", True, EnumMapping.ValueType.Both)>
        Complimentary = 9
        <EnumMapping("Control", "Training", "", True, EnumMapping.ValueType.Both)>
        Training = 10
        <EnumMapping("Control", "ClearKey", "", True, EnumMapping.ValueType.Both)>
        ClearKey = 11
        <EnumMapping("Control", "Tips", "", True, EnumMapping.ValueType.Both)>
        Tips = 12
        <EnumMapping("Control", "Rooms", "", True, EnumMapping.ValueType.Both)>
        Rooms = 13
        <EnumMapping("Control", "Adjustment", "Adjustment1", True, EnumMapping.ValueType.Both)>
        Adjustment1 = 14
        <EnumMapping("Control", "Adjustment", "Adjustment2", True, EnumMapping.ValueType.Both)>
        Adjustment2 = 15
        <EnumMapping("Control", "DepositIn", "", True, EnumMapping.ValueType.Both)>
        DepositIn = 16
        <EnumMapping("Control", "DepositOut", "", True, EnumMapping.ValueType.Both)>
        DepositOut = 17
        <EnumMapping("Control", "CouponTotal", "", True, EnumMapping.ValueType.Both)>
        CouponTotal = 18
        <EnumMapping("Control", "PresetTender", "", True, EnumMapping.ValueType.Both)>
        PresetTender = 19
        <EnumMapping("Control", "ABSSubsidy", "", True, EnumMapping.ValueType.Both)>
        ABSSubsidy = 20
        <EnumMapping("Control", "AddToCard", "", True, EnumMapping.ValueType.Both)>
        AddToCard_Infineer = 21
        <EnumMapping("Control", "TransactionVoid", "", True, EnumMapping.ValueType.Both)>
        TransactionVoid = 22
        <EnumMapping("Control", "Combo", "", True, EnumMapping.ValueType.Both)>
        Combo = 23
        <EnumMapping("Control", "Waste", "", True, EnumMapping.ValueType.Both)>
        Waste = 24
        <EnumMapping("Control", "Percentage", "Percentage4", True, EnumMapping.ValueType.Both)>
        Percentage4 = 25
        <EnumMapping("Control", "Percentage", "Percentage5", True, EnumMapping.ValueType.Both)>
        Percentage5 = 26
        <EnumMapping("Control", "Percentage", "Percentage6", True, EnumMapping.ValueType.Both)>
        Percentage6 = 27
        <EnumMapping("Control", "Percentage", "Percentage7", True, EnumMapping.ValueType.Both)>
        Percentage7 = 28
        <EnumMapping("Control", "Percentage", "Percentage8", True, EnumMapping.ValueType.Both)>
        Percentage8 = 29
        <EnumMapping("Control", "Percentage", "Percentage9", True, EnumMapping.ValueType.Both)>
        Percentage9 = 30
        <EnumMapping("Control", "Percentage", "Percentage10", True, EnumMapping.ValueType.Both)>
        Percentage10 = 31
    End Enum

#End Region

End Class
End Namespace
