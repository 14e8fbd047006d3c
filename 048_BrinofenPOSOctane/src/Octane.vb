' Imports fuel-site POS export files into the tbSalesMain table for one entity and then archives
' them. Process runs two phases in order: first retail files from the Retail subfolder, then
' paid-out and shift files from the EXPORT subfolder. Each phase copies new or changed files to a
' working folder and reads each whole file into the shared exportData dictionary. Retail lines are
' grouped into RetailTransaction objects, and each group is written as header, item, fuel,
' discount, payment and tax rows inside its own SQL transaction opened by DBOpen and ended by
' DBClose. Export lines become IOctaneExport objects that store themselves. Each file then goes to
' an Archive or Errors folder, and dated archive folders older than the configured age are
' removed.
Imports System.Data.SqlClient
Imports Brinofen.POS.Common
Imports System.Globalization
Imports RENVATEC.Utilities
Imports Brinofen.LiveLink.Interface

''' <summary>
''' An instance holds the file cache, the parsed data of the current file, the current business day,
''' the connection and the open transaction in fields, so one instance should run only one Process
''' at a time.
''' </summary>
Public Class Octane

#Region "Constants"

    Const fileNameMask As String = "NCR_"
    ''' <summary>
    ''' Ends with a separator, so Path.Combine(ExportFilePath, it) yields a folder path such as
    ''' X\Retail\ that Directory.GetFiles can scan.
    ''' </summary>
    Shared ReadOnly retailFileSubDirectory As String = "Retail" & IO.Path.DirectorySeparatorChar
    ''' <summary>
    ''' Wildcard used on both the export folder and the working folder; ParseBusinessDay expects
    ''' names of this shape and takes the piece after the fourth underscore.
    ''' </summary>
    Const retailFileNameMask As String = "NCR_RR_C_*_*"
    Shared ReadOnly paidOutFileSubDirectory As String = "EXPORT" & IO.Path.DirectorySeparatorChar
    ''' <summary>
    ''' Selects paid-out and shift files; the same mask picks them back out of the working folder,
    ''' which also holds retail files.
    ''' </summary>
    Const paidOutFileNameMask = "SFT*_*.DAT"
    ''' <summary>
    ''' Zero-based position of the record type in a split export line, which makes it the third
    ''' field.
    ''' </summary>
    Const exportRecordTypeIndex As Integer = 2

#End Region

    ' Private members
    Dim _dbConnection As SqlConnection
    ''' <summary>
    ''' Set only by DBOpen; every command in AddRowDB and CheckNewTransaction, and every call to the
    ''' export objects, runs inside this transaction.
    ''' </summary>
    Dim _dbTransaction As SqlTransaction
    Dim _connectionString As String
    Dim _entityId As Long
    Dim _daysBeforeArchivesObsolete As Integer
    ''' <summary>
    ''' Counter behind SequenceNo; DBOpen resets it to zero, so numbering restarts with each SQL
    ''' transaction.
    ''' </summary>
    Dim _sequenceNo As Integer
    Dim _exportFilePath As String
    ''' <summary>
    ''' Staging folder: exports are copied here, read from here and archived from here, and
    ''' GetExportData creates it when it is missing.
    ''' </summary>
    Dim _workingFilePath As String
    Dim _retailFileName As String
    ''' <summary>
    ''' Set for each retail file by ParseBusinessDay; it prefixes retail transaction ids and is
    ''' stored as PluCode on shift-marker rows.
    ''' </summary>
    Dim _businessDay As String


#Region "Properties"

    ''' <summary>
    ''' Created on first use from the connection string and then reused; DBOpen opens and DBClose
    ''' closes this same object for each unit of work.
    ''' </summary>
    Private Property DBConnection As SqlConnection
        Get
            If _dbConnection Is Nothing Then
                _dbConnection = New SqlConnection(_connectionString)
            End If
            Return _dbConnection
        End Get
        Set(value As SqlConnection)
            _dbConnection = value
        End Set
    End Property

    Private Property DBTransaction As SqlTransaction
        Get
            Return _dbTransaction
        End Get
        Set(value As SqlTransaction)
            _dbTransaction = value
        End Set
    End Property

    Private ReadOnly Property EntityId() As Long
        Get
            Return _entityId
        End Get
    End Property

    Private ReadOnly Property DaysBeforeArchivesObsolete As Integer
        Get
            Return _daysBeforeArchivesObsolete
        End Get
    End Property

    ''' <summary>
    ''' Each read increments the counter and returns it, so after DBOpen the reads give 1, 2, 3 and
    ''' so on; even a debugger watch advances it.
    ''' </summary>
    Private ReadOnly Property SequenceNo As Integer
        Get
            _sequenceNo += 1
            Return _sequenceNo
        End Get
    End Property

    Private ReadOnly Property RetailFileName() As String
        Get
            Return _retailFileName
        End Get
    End Property

    Private ReadOnly Property RetailExportFilePath() As String
        Get
            ' For an export path X this yields X\Retail\, the folder scanned in the first phase of
            ' Process.
            Return System.IO.Path.Combine(ExportFilePath, Octane.retailFileSubDirectory)
        End Get
    End Property

    Private ReadOnly Property PaidOutExportFilePath() As String
        Get
            ' Export path plus EXPORT\, the folder scanned in the second phase of Process.
            Return System.IO.Path.Combine(ExportFilePath, Octane.paidOutFileSubDirectory)
        End Get
    End Property


    Private Property ExportFilePath() As String
        Get
            Return _exportFilePath
        End Get
        Set(value As String)
            _exportFilePath = value
        End Set
    End Property

    Private Property WorkingFilePath() As String
        Get
            Return _workingFilePath
        End Get
        Set(value As String)
            _workingFilePath = value
        End Set
    End Property

    Private Property BusinessDay() As String
        Get
            Return _businessDay
        End Get
        Set(value As String)
            _businessDay = value
        End Set
    End Property

#End Region

#Region "Nested Classes"

    ' Nested Classes

    Private Class RetailTransaction
        ''' <summary>
        ''' Collects every Retail line that shares one Key; the identifying values come from the
        ''' first line, and total accumulates the amount of each line.
        ''' </summary>
        Public retailRecords As New List(Of Retail)
        Public transactionNumber As Int64
        Public transactionDate As DateTime
        Public terminalNumber As Integer
        Public operatorId As Integer
        Public total As Decimal

        ''' <summary>
        ''' Copies the identifying fields from the first line and sets total to zero before
        ''' AddRetail adds that line's amount, so a one-line transaction's total equals its amount.
        ''' </summary>
        Public Sub New(ByVal record As Retail)
            transactionNumber = record.transactionNumber
            transactionDate = record.transactionDate
            terminalNumber = record.terminalnumber
            operatorId = record.operatorId
            total = 0
            AddRetail(record)
        End Sub

        ''' <summary>
        ''' Appends a further line and adds its amount. Lines of 10.00 and -12.50 give a total of
        ''' -2.50, for which AddRetailTransaction writes a Refunds row of 2.50.
        ''' </summary>
        Public Sub AddRetail(ByVal record As Retail)
            retailRecords.Add(record)
            total += record.amount
        End Sub
    End Class

    ''' <summary>
    ''' One parsed line of a retail file; the two-digit trailing comments on the fields give the
    ''' RetailFileIndex position each field is read from.
    ''' </summary>
    Private Class Retail
        Public recordType As RetailRecordType '00
        Public itemNumber As Long '06
        Public departmentNumber As Integer
        Public lastCostPrice As Decimal  '22
        Public itemText As String '10
        Public siteNumber As Integer '01
        Public terminalnumber As Integer '02
        Public transactionNumber As Long '03
        Public transactionDate As DateTime '04 '05
        Public pumpNumber As Short '12
        Public soldQuantity As Decimal '13
        Public amount As Decimal '14
        Public itemUnitPrice As Decimal '15
        Public totalDiscount As Decimal '16
        Public campaignID As Integer '23
        Public payment As PaymentType '24
        Public cardIssuer As String '30
        Public cardCode As String '31
        Public cardTrackTwo As String '32
        Public secondaryCardIssuer As String '33
        Public secondaryCardCode As String '34
        Public secondaryCardTrackTwo As String '35
        Public barcode As String
        Public itemGroup As String
        Public productCode As Int64
        Public placementCode As String
        Public vatAmount As Decimal
        Public tax1Amount As Decimal
        Public tax2Amount As Decimal
        Public tax3Amount As Decimal
        Public shiftNumberID As Integer
        Public operatorId As Short
        Public listPrice As Decimal
        Public driverNumber As Integer
        Public mileage As Decimal
        Public verificationNo As Integer

        ''' <summary>
        ''' Groups lines into transactions: lines with the same timestamp to the second, the same
        ''' terminal and the same transaction number share a key, e.g. terminal 3 and number 42 give
        ''' the timestamp followed by -3-42.
        ''' </summary>
        Public ReadOnly Property Key() As String
            Get
                Return String.Format("{0:yyyyMMddHHmmss}-{1}-{2}", transactionDate, terminalnumber, transactionNumber)
            End Get
        End Property

        ''' <summary>
        ''' Splits the line with SplitElements and parses each field at its RetailFileIndex
        ''' position; a malformed number throws, which makes ProcessRetail fail and sends the whole
        ''' file to Errors.
        ''' </summary>
        Public Sub New(ByVal data As String)

            Dim shiftData As List(Of String) = SplitElements(data)
            ' Confirm we have the correct number of elements before parsing
            If shiftData.Count < 39 Then
                ' 39 equals RetailFileIndex.Length, the number of positions from RecordType to
                ' VerificationNo; any extra trailing fields are ignored.
                Throw New MxException(String.Format("Octane: Invalid total of elements in retail data [{0}], valid [{1}]", shiftData.Count, 39))
            End If

            ' CType from text parses the field as a number, so "0" gives SalesLine, while
            ' non-numeric text throws.
            Me.recordType = CType(shiftData.Item(RetailFileIndex.RecordType), RetailRecordType)
            Me.itemNumber = Int64.Parse(shiftData.Item(RetailFileIndex.ItemNumber), Globals.NumberCulture)
            ' An empty department field becomes 0 before parsing; the other numeric fields have no
            ' such fallback and throw when empty.
            Me.departmentNumber = Integer.Parse(IIf(String.IsNullOrEmpty(shiftData.Item(RetailFileIndex.DepartmentNumber)), 0, shiftData.Item(RetailFileIndex.DepartmentNumber)).ToString, Globals.NumberCulture)
            Me.lastCostPrice = Decimal.Parse(shiftData.Item(RetailFileIndex.LastCostPrice), Globals.NumberCulture)
            Me.itemText = shiftData.Item(RetailFileIndex.ItemText)
            If Not String.IsNullOrEmpty(Me.itemText) Then
                ' SplitElements leaves quote marks on quoted fields; only itemText has them
                ' stripped here, so barcode, card and the other text fields keep theirs.
                Me.itemText = Me.itemText.TrimStart(""""c).TrimEnd(""""c)
            End If
            Me.siteNumber = Integer.Parse(shiftData.Item(RetailFileIndex.SiteNumber), Globals.NumberCulture)
            Me.terminalnumber = Integer.Parse(shiftData.Item(RetailFileIndex.TerminalNumber), Globals.NumberCulture)
            Me.transactionNumber = Int64.Parse(shiftData.Item(RetailFileIndex.TransactionNumber), Globals.NumberCulture)
            Me.pumpNumber = Short.Parse(shiftData.Item(RetailFileIndex.PumpNumber), Globals.NumberCulture)
            Me.soldQuantity = Decimal.Parse(shiftData.Item(RetailFileIndex.SoldQuantity), Globals.NumberCulture)
            Me.amount = Decimal.Parse(shiftData.Item(RetailFileIndex.Amount), Globals.NumberCulture)
            Me.itemUnitPrice = Decimal.Parse(shiftData.Item(RetailFileIndex.ItemUnitPrice), Globals.NumberCulture)
            Me.totalDiscount = Decimal.Parse(shiftData.Item(RetailFileIndex.TotalDiscount), Globals.NumberCulture)
            Me.campaignID = Integer.Parse(shiftData.Item(RetailFileIndex.CampaignId), Globals.NumberCulture)
            ' The field is a bit mask and can combine several PaymentType flags, e.g. 5 for Cash
            ' plus CreditCard.
            Me.payment = CType(shiftData.Item(RetailFileIndex.PaymentMask), PaymentType)
            Me.cardIssuer = shiftData.Item(RetailFileIndex.CardIssuer)
            Me.cardCode = shiftData.Item(RetailFileIndex.CardCode)
            Me.cardTrackTwo = shiftData.Item(RetailFileIndex.CardTrackTwo)
            Me.secondaryCardIssuer = shiftData.Item(RetailFileIndex.SecondaryCardIssuer)
            Me.secondaryCardCode = shiftData.Item(RetailFileIndex.SecondaryCardCode)
            Me.secondaryCardTrackTwo = shiftData.Item(RetailFileIndex.SecondaryCardTrackTwo)
            Me.barcode = shiftData.Item(RetailFileIndex.Barcode)
            Me.itemGroup = shiftData.Item(RetailFileIndex.ItemGroup)
            ' Unlike the other numeric fields, this one is parsed with the current culture rather
            ' than Globals.NumberCulture.
            Me.productCode = Int64.Parse(shiftData.Item(RetailFileIndex.ProductCode))
            Me.placementCode = shiftData.Item(RetailFileIndex.PlacementCode)
            Me.vatAmount = Decimal.Parse(shiftData.Item(RetailFileIndex.VATAmount), Globals.NumberCulture)
            Me.tax1Amount = Decimal.Parse(shiftData.Item(RetailFileIndex.TAX1Amount), Globals.NumberCulture)
            Me.tax2Amount = Decimal.Parse(shiftData.Item(RetailFileIndex.TAX2Amount), Globals.NumberCulture)
            Me.tax3Amount = Decimal.Parse(shiftData.Item(RetailFileIndex.TAX3Amount), Globals.NumberCulture)
            Me.shiftNumberID = Integer.Parse(shiftData.Item(RetailFileIndex.ShiftNumberId), Globals.NumberCulture)
            Me.operatorId = Short.Parse(shiftData.Item(RetailFileIndex.OperatorId), Globals.NumberCulture)
            Me.listPrice = Decimal.Parse(shiftData.Item(RetailFileIndex.ListPrice), Globals.NumberCulture)
            Me.driverNumber = Integer.Parse(shiftData.Item(RetailFileIndex.DriverNumber), Globals.NumberCulture)
            Me.mileage = Decimal.Parse(shiftData.Item(RetailFileIndex.Mileage), Globals.NumberCulture)
            Me.verificationNo = Integer.Parse(shiftData.Item(RetailFileIndex.VerificationNo), Globals.NumberCulture)

            ' The date and time fields are joined before parsing, so they must be eight and six
            ' digits with no separators; the Nothing provider means the current culture is used.
            Me.transactionDate = DateTime.ParseExact(shiftData.Item(RetailFileIndex.TransactionDate) & shiftData.Item(RetailFileIndex.TransactionTime), "yyyyMMddHHmmss", Nothing)

        End Sub

    End Class


#End Region

#Region "Enumerations"

    ' Cash Registers 
    Public Enum ExportRecordType As Integer
        ''' <summary>
        ''' Only PayOut and Shift are parsed, and only PayOut writes rows. The other types produce no record.
        ''' </summary>
        Shift = 400
        Payment = 401
        CreditCardManual = 402
        PayOut = 403
        CarWash = 404
        CreditCardElectronic = 405
        CreditCardElectronic2 = 406
        Currency = 407
    End Enum

    ''' <summary>
    ''' Each member is a single bit, so values can be combined; AddRetailTransaction groups payment
    ''' totals by the exact mask value, not by single flag.
    ''' </summary>
    Private Enum PaymentType As Integer
        NotSet = &H0
        Cash = &H1
        Currency = &H2
        CreditCard = &H4
        LocalEFTCard = &H8
        LocalEFT = &H10
        Imprinter = &H20
        LocalAccount1 = &H40
        Coupon = &H80
        Check = &H100
        ShortCredit = &H200
        DriveOff = &H400
        PumpTest = &H800
        LocalAccount2 = &H1000
        Giro = &H2000
        OwnUse = &H4000
        Chitty = &H8000
        Staff = &H10000
        Voucher = &H20000
        FreeGift = &H40000
        NonTender = &H80000
        PayCard = &H100000
        Prepay = &H200000
        ImprinterWith = &H400000
        HomeCurrency = &H800000
        BankCard = &H1000000
        MultiCoupons = &H2000000
        Mobile = &H4000000
    End Enum

    ''' <summary>
    ''' Single-letter codes written to the one-character RecordType column; CheckNewTransaction
    ''' finds earlier imports through the 'H' header row.
    ''' </summary>
    Public Class RecordType
        Public Const Header As String = "H"
        Public Const Item As String = "I"
        Public Const Financial As String = "F"
        Public Const Control As String = "C"
    End Class

    ''' <summary>
    ''' Sub-type text stored in both RecordSubType and SubTypeDescription of financial rows.
    ''' </summary>
    Public Class FinancialRecordType
        Public Const Tax As String = "Tax"
        Public Const Discount As String = "Discount"
        Public Const Payment As String = "Payment"
        Public Const PaidOut As String = "PaidOut"
        Public Const Refunds As String = "Refunds"
    End Class

    ''' <summary>
    ''' Sub-types of control rows: AddShiftMarker writes the day and register markers, and
    ''' AddRetailTransaction writes the FuelPump rows.
    ''' </summary>
    Public Class ControlRecordType
        Public Const DayOpen As String = "DayOpen"
        Public Const DayClose As String = "DayClose"
        Public Const RegisterOpen As String = "RegisterOpen"
        Public Const FuelPump As String = "FuelPump"
    End Class

    ''' <summary>
    ''' Values of the first field of a retail line, parsed into Retail.recordType.
    ''' </summary>
    Private Enum RetailRecordType As Integer
        SalesLine = 0
        RecipeItem = 1
        RecipeItemComponent = 2
    End Enum

    ''' <summary>
    ''' Zero-based field positions in a split retail line. Length (39) is the minimum field count
    ''' Retail requires, and the Code and ItemCategory positions are not read.
    ''' </summary>
    Enum RetailFileIndex
        RecordType
        SiteNumber
        TerminalNumber
        TransactionNumber
        TransactionDate
        TransactionTime
        ItemNumber
        Barcode
        DepartmentNumber
        ItemGroup
        ItemText
        Code
        PumpNumber
        SoldQuantity
        Amount
        ItemUnitPrice
        TotalDiscount
        ListPrice
        VATAmount
        TAX1Amount
        TAX2Amount
        TAX3Amount
        LastCostPrice
        CampaignId
        PaymentMask
        ItemCategory
        ProductCode
        PlacementCode
        ShiftNumberId
        OperatorId
        CardIssuer
        CardCode
        CardTrackTwo
        SecondaryCardIssuer
        SecondaryCardCode
        SecondaryCardTrackTwo
        DriverNumber
        Mileage
        VerificationNo
        Length
    End Enum


#End Region


#Region "Public Functions"

    ''' <summary>
    ''' Only stores settings; no folder or database is touched until Process runs.
    ''' </summary>
    Public Sub New(ByVal connectionString As String, ByVal exportFilePath As String, ByVal workingFilePath As String, ByVal entityId As Long, ByVal daysBeforeArchivesObsolete As Integer)
        Me._connectionString = connectionString
        Me._exportFilePath = exportFilePath
        Me._workingFilePath = workingFilePath
        Me._entityId = entityId
        Me._daysBeforeArchivesObsolete = daysBeforeArchivesObsolete
    End Sub

    ''' <summary>
    ''' For the name a_b_c_d_e.txt this returns e.txt, and for a_b_c_d_e_f it returns e. Names with
    ''' fewer than five pieces give an empty string, which later stops AddShiftMarker.
    ''' </summary>
    Private Function ParseBusinessDay(ByVal filename As String) As String

        ' Note: Returns string.empty should an error occur during parsing.

        Dim result As String = String.Empty

        Try
            ' Split the file name based on the default export file name format.
            ' Take value at index = 4 and return the result
            Dim filenamePieces As String() = filename.Split("_")
            If filenamePieces.Length >= 5 Then
                result = filenamePieces(4)
            End If

        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception: [Octane->ParseBusinessDay] - Exception parsing business day from filename:[{0}]{1}{1}{2}{1}", filename, vbCrLf, ex.ToString)
        End Try

        Return result

    End Function

    ''' <summary>
    ''' Returns False only when a phase fails outside the per-file loop, such as a missing export
    ''' folder, and a failure in the retail phase skips the paid-out phase. Files that fail one by
    ''' one go to Errors while Process still returns True.
    ''' </summary>
    Public Function Process() As Boolean

        Try

            ' Load and process the retail data into raw shift records from the specified
            ' export (daily) file

            ' STEP 1 - Load data into list of Retail records

            GetExportData(RetailExportFilePath, retailFileNameMask)

            ' GetExportData replaces exportData on each call, so this loop sees only the retail
            ' files just loaded from the working folder.
            For Each file As String In exportData.Keys

                Dim status = True

                Try
                    ' Set the business day based on the source (i.e. export) filename
                    BusinessDay = ParseBusinessDay(file)
                    ProcessRetail(exportData(file))
                    status = AddAllRetailTransactions()
                Catch ex As Exception
                    LogEvent(EventLogEntryType.Error, "Exception: [Octane->Process] - Exception occurred processing retail data from file :[{0}].{1}{1}{2}{1}", file, vbCrLf, ex.ToString)
                    status = False
                Finally
                    ' An exception or a False result from AddAllRetailTransactions sends the file
                    ' to Errors.
                    If status Then
                        ArchiveDataFile(file, "Archive")
                    Else
                        ArchiveDataFile(file, "Errors")
                    End If
                End Try

            Next

            ' Pruning runs once for each of the two folders, after every file of the phase has
            ' been archived.
            DeleteArchivedFiles("Archive")
            DeleteArchivedFiles("Errors")

        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception: [Octane->Process] - Exception occurred reading retail data.{0}{0}{1}{0}", vbCrLf, ex.ToString)
            Return False
        End Try

        Try

            ' Load and process the export data into raw records from the specified
            ' export (daily) file 

            GetExportData(PaidOutExportFilePath, paidOutFileNameMask)

            ' exportData now holds the working-folder files that match the paid-out mask.
            For Each file As String In exportData.Keys

                Dim status = True

                Try
                    ProcessExports(exportData(file))
                    status = AddExports()
                Catch ex As Exception
                    LogEvent(EventLogEntryType.Error, "Exception: [Octane->Process] - Exception occurred processing export data from file :[{0}].{1}{1}{2}{1}", file, vbCrLf, ex.ToString)
                    status = False
                Finally
                    If status Then
                        ArchiveDataFile(file, "Archive")
                    Else
                        ArchiveDataFile(file, "Errors")
                    End If
                End Try

            Next

            DeleteArchivedFiles("Archive")
            DeleteArchivedFiles("Errors")

        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception: [Octane->Process] - Exception occurred reading export data.{0}{0}{1}{0}", vbCrLf, ex.ToString)
            Return False
        End Try


        Return True

    End Function

#Region "Add Retail Data"

    ''' <summary>
    ''' Writes each grouped retail transaction in its own SQL transaction, so a failure rolls back
    ''' only that transaction, then writes the day and register markers together in one final
    ''' transaction. Returns False if any transaction failed; a failure in the markers is only
    ''' rolled back and logged.
    ''' </summary>
    Private Function AddAllRetailTransactions() As Boolean
        Dim status As Boolean
        Dim result As Boolean = True

        ' GetShiftMarkers takes these in the opposite order, so dayCloseTime, which starts at
        ' MaxValue, ends up holding the earliest transaction time, and dayOpenTime, which starts
        ' at MinValue, holds the latest.
        Dim dayOpenTime As DateTime = DateTime.MinValue
        Dim dayCloseTime As DateTime = DateTime.MaxValue

        ' Earliest transaction time for each terminal, used for the RegisterOpen markers.
        Dim posOpens As New Dictionary(Of Integer, DateTime)

        For Each transaction In retailTransactions.Values
            ' We need to commit each transaction individually
            status = True
            Try
                ' A DBOpen failure throws into the Catch, so this transaction counts as failed,
                ' and the Finally block still calls DBClose.
                If Not DBOpen() Then Throw New MxException("Octane: Unable to open the database")
                If Not AddRetailTransaction(transaction) Then
                    result = False
                    status = False
                End If

                ' Record earliest and latest times and details of earliest time per POS for break records
                GetShiftMarkers(dayCloseTime, dayOpenTime, posOpens, transaction)

            Catch ex As Exception
                LogEvent(EventLogEntryType.Error, "Exception: [Octane->AddAllRetailTransactions] - Exception occurred adding retail transaction.{0}{0}{1}{0}", vbCrLf, ex.ToString)
                result = False
                status = False
            Finally
                ' Commits when the transaction was written or was already present; otherwise rolls
                ' back every row written for it.
                DBClose(status)
            End Try

        Next

        Try
            ' Open a transaction ready to add the shift opens and closes
            status = True
            If Not DBOpen() Then Throw New MxException("Octane: Unable to open the database")
            ' Skipped when no transaction had a usable date, since the starting value is then
            ' unchanged; otherwise this writes the DayOpen marker at the earliest time.
            If dayCloseTime <> DateTime.MaxValue Then
                If Not AddShiftMarker(dayCloseTime, ControlRecordType.DayOpen) Then status = False
            End If
            For Each posNumber As Integer In posOpens.Keys
                ' One RegisterOpen marker per terminal, at that terminal's first transaction time
                ' and with its terminal number.
                If Not AddShiftMarker(posOpens(posNumber), ControlRecordType.RegisterOpen, posNumber) Then status = False
            Next
            If dayOpenTime <> DateTime.MinValue Then
                ' The DayClose marker takes the latest transaction time.
                If Not AddShiftMarker(dayOpenTime, ControlRecordType.DayClose) Then status = False
            End If

        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception: [Octane->AddAllRetailTransactions] - Failed to add end of day.{0}{0}{1}{0}", vbCrLf, ex.ToString)
            status = False
        Finally
            ' All markers commit or roll back together, and the outcome does not change the
            ' returned result.
            DBClose(status)
        End Try


        Return result
    End Function

    ''' <summary>
    ''' Writes one transaction's rows: a header with the total, a Refunds row when the total is
    ''' negative, then for each line an item row plus optional fuel and discount rows, then one
    ''' Payment row per payment mask and one Tax row. Any failed insert returns False at once so
    ''' that the caller rolls back everything written.
    ''' </summary>
    Private Function AddRetailTransaction(ByVal retailTransaction As RetailTransaction) As Boolean

        ' Returns False for an empty transaction, which the caller treats as a failure.
        If retailTransaction Is Nothing OrElse retailTransaction.retailRecords.Count <= 0 Then
            Return False
        End If

        ' Builds the id as text from the business day, the HHmm of the transaction time and the
        ' number padded to five digits, then converts it to Int64. For business day 12345, time
        ' 14:07 and number 42 the text is 12345140700042; a non-digit character in BusinessDay
        ' makes the conversion throw.
        Dim transactionId As Int64 = CType(String.Format("{0}{1:HHmm}{2:00000}", BusinessDay, retailTransaction.transactionDate, retailTransaction.transactionNumber), Int64)

        Dim transactionData As RetailTransaction = retailTransaction

        ' An existing header with this POS number at this exact time means the transaction was
        ' already imported; returning True lets the caller commit with nothing new and still count
        ' it as a success.
        If Not Me.CheckNewTransaction(transactionData.transactionNumber, transactionData.transactionDate) Then
            Return True
        End If

        If Not Me.AddRowDB(RecordType.Header, String.Empty, transactionId, transactionData.transactionNumber, transactionData.terminalNumber, 0, transactionData.transactionDate, transactionData.total, 1, String.Empty, 0, transactionData.operatorId, String.Empty, 0, 0, 0, 0, 0) Then Return False

        ' A negative total is treated as a refund and recorded as a positive amount, e.g. -7.50
        ' becomes 7.50.
        If transactionData.total < 0 Then
            If Not Me.AddRowDB(RecordType.Financial, FinancialRecordType.Refunds, transactionId, transactionData.transactionNumber, transactionData.terminalNumber, 0, transactionData.transactionDate, transactionData.total * -1, 1, String.Empty, 0, transactionData.operatorId, String.Empty, 0, 0, 0, 0, 0) Then Return False
        End If

        transactionData = Nothing

        Dim vatItemTotal As Decimal = 0
        Dim paymentTotals As New Dictionary(Of PaymentType, Decimal)
        For Each transactionItems As Retail In retailTransaction.retailRecords
            If transactionItems Is Nothing Then
                Continue For
            End If

            Dim item As Retail = transactionItems

            ' Fuel lines have itemNumber 0, so their department number becomes the PLU id and the
            ' flag is 0; other lines use the item number and flag 1. Reading SequenceNo here
            ' advances the counter.
            If Not Me.AddRowDB(RecordType.Item, String.Empty, transactionId, retailTransaction.transactionNumber, retailTransaction.terminalNumber, 0, retailTransaction.transactionDate, item.amount, item.soldQuantity, item.itemText, If(item.itemNumber = 0, item.departmentNumber, item.itemNumber), retailTransaction.operatorId, String.Empty, 0, item.vatAmount, SequenceNo, 0, IIf(transactionItems.itemNumber = 0, 0, 1)) Then Return False
            vatItemTotal += item.vatAmount

            If transactionItems.itemNumber = 0 Then
                ' Fuel lines get an extra FuelPump control row whose PLU id is the pump number; it
                ' takes the next sequence number.
                If Not Me.AddRowDB(RecordType.Control, ControlRecordType.FuelPump, transactionId, retailTransaction.transactionNumber, retailTransaction.terminalNumber, 0, retailTransaction.transactionDate, item.amount, item.soldQuantity, item.itemText, transactionItems.pumpNumber, retailTransaction.operatorId, String.Empty, 0, item.vatAmount, SequenceNo, 0, 0) Then Return False
            End If

            If item.totalDiscount <> 0 Then
                ' Discount rows use the product code as PLU id. An item row, its fuel row and its
                ' discount row therefore get sequence numbers n, n+1 and n+2.
                If Not Me.AddRowDB(RecordType.Financial, FinancialRecordType.Discount, transactionId, retailTransaction.transactionNumber, retailTransaction.terminalNumber, 0, retailTransaction.transactionDate, item.totalDiscount, 1, item.itemText, item.productCode, retailTransaction.operatorId, String.Empty, 0, 0, SequenceNo, 0, 0) Then Return False
            End If

            ' A mask of 0 (NotSet) converts to False and is skipped; any non-zero mask is summed
            ' with other lines that have exactly the same value.
            If item.payment Then
                If paymentTotals.ContainsKey(item.payment) Then
                    paymentTotals(item.payment) += item.amount
                Else
                    paymentTotals.Add(item.payment, item.amount)
                End If
            End If

            item = Nothing
        Next

        For Each key As PaymentType In paymentTotals.Keys
            ' key.ToString gives the member name, or the number as text for a combined mask that
            ' matches no single member.
            If Not Me.AddRowDB(RecordType.Financial, FinancialRecordType.Payment, transactionId, retailTransaction.transactionNumber, retailTransaction.terminalNumber, 0, retailTransaction.transactionDate, paymentTotals(key), 1, key.ToString, 0, retailTransaction.operatorId, String.Empty, 0, 0, 0, 0, 0) Then Return False
        Next

        ' The Tax row carries the sum of the line VAT amounts and is left out when that sum is
        ' zero.
        If vatItemTotal <> 0 Then
            If Not Me.AddRowDB(RecordType.Financial, FinancialRecordType.Tax, transactionId, retailTransaction.transactionNumber, retailTransaction.terminalNumber, 0, retailTransaction.transactionDate, vatItemTotal, 1, String.Empty, 0, retailTransaction.operatorId, String.Empty, 0, 0, 0, 0, 0) Then Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Writes a header row and a control row for a day or register marker, unless a header with the
    ''' same id and time already exists. Returns False when BusinessDay is empty, so no markers are
    ''' written for a file whose name yielded no business day.
    ''' </summary>
    Private Function AddShiftMarker(ByVal shiftTime As DateTime, ByVal recordSubType As String, Optional ByVal terminalNo As Integer = 0) As Boolean

        Dim targetDate As DateTime
        Dim markerTime As DateTime

        If String.IsNullOrEmpty(BusinessDay) Then
            Return False
        End If

        targetDate = shiftTime
        markerTime = shiftTime

        ' Joins the day of year, the terminal number and HHmmss as text: day 45, terminal 3 and
        ' 09:05:07 give 453090507. The same value serves as both TransactionID and
        ' POSTransactionID.
        Dim transactionId As Int64 = CType(String.Format("{0}{1}{2:HHmmss}", targetDate.DayOfYear, terminalNo, markerTime), Int64)

        If Me.CheckNewTransaction(transactionId, targetDate) Then
            ' Both marker rows store BusinessDay in PluCode and carry zero amounts.
            If Not Me.AddRowDB(RecordType.Header, String.Empty, transactionId, transactionId, terminalNo, 0, targetDate, 0, 1, BusinessDay, 0, 0, String.Empty, 0, 0, 0, 0, 0) Then Return False
            If Not Me.AddRowDB(RecordType.Control, recordSubType, transactionId, transactionId, terminalNo, 0, targetDate, 0, 1, BusinessDay, 0, 0, String.Empty, 0, 0, 0, 0, 0) Then Return False
        End If
        Return True

    End Function

    ''' <summary>
    ''' Widens the running range: the first parameter is lowered to the earliest time seen and the
    ''' second is raised to the latest. A transaction with a default DateTime is ignored.
    ''' </summary>
    Private Sub GetShiftMarkers(ByRef dayOpen As Date, ByRef dayClose As Date, ByRef posOpens As Dictionary(Of Integer, DateTime), ByVal retailTransaction As RetailTransaction)
        If retailTransaction.transactionDate <> Nothing Then
            ' Record earliest and latest times and details of earliest time per POS for break records
            If retailTransaction.transactionDate < dayOpen Then
                dayOpen = retailTransaction.transactionDate
            End If
            If retailTransaction.transactionDate > dayClose Then
                dayClose = retailTransaction.transactionDate
            End If
            If posOpens.ContainsKey(retailTransaction.terminalNumber) Then
                ' The >= test keeps the earliest time per terminal; the first transaction seen for
                ' a terminal is added directly.
                If posOpens(retailTransaction.terminalNumber) >= retailTransaction.transactionDate Then
                    posOpens(retailTransaction.terminalNumber) = retailTransaction.transactionDate
                End If
            Else
                posOpens.Add(retailTransaction.terminalNumber, retailTransaction.transactionDate)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the shared connection and starts a ReadCommitted transaction. It returns False instead
    ''' of throwing, so callers must check the result. Each call must be matched by a DBClose, which
    ''' ends the transaction and closes the connection.
    ''' </summary>
    Public Function DBOpen() As Boolean

        Dim result As Boolean = True

        Try
            Me.DBConnection.Open()
            Me.DBTransaction = Me.DBConnection.BeginTransaction(System.Data.IsolationLevel.ReadCommitted)

            ' Sequence numbers restart at 1 for each unit of work.
            _sequenceNo = 0
        Catch Exception As Exception
            result = False
            LogEvent(EventLogEntryType.Error, "Exception: [Octane->BDOpen] - {0}{0}{1}{0}", vbCrLf, Exception.ToString)
        End Try

        Return result

    End Function

    ''' <summary>
    ''' Commits or rolls back the current transaction; a failure there is logged and returns False,
    ''' and the connection is closed in every case.
    ''' </summary>
    Public Function DBClose(Optional ByVal Commit As Boolean = True) As Boolean

        Dim result As Boolean = True

        Try
            If Commit Then
                Me.DBTransaction.Commit()
            Else
                Me.DBTransaction.Rollback()
            End If
        Catch Exception As Exception
            result = False
            LogEvent(EventLogEntryType.Error, "Exception: [Octane->DBClose] - {0}{0}{1}{0}", vbCrLf, Exception.ToString)
        Finally
            Me.DBConnection.Close()
        End Try

        Return result

    End Function

    ''' <summary>
    ''' Returns False only when a header row already exists for this POS id at exactly this time;
    ''' any query error returns True, so the rows are written.
    ''' </summary>
    Private Function CheckNewTransaction(posTransactionId As Int64, PollDate As DateTime) As Boolean

        Dim result As Boolean = True

        Try
            Dim Command As New SqlCommand("SELECT TOP 1 SalesMainID FROM tbSalesMain WHERE RecordType='H' AND POSTransactionId=@POSTransactionId AND PollDate=@PollDate ORDER BY TransactionVersion DESC", Me.DBConnection, Me.DBTransaction)
            Command.Parameters.Add("@POSTransactionId", posTransactionId)
            Command.Parameters.Add("@PollDate", PollDate)

            ' With no matching row ExecuteScalar returns Nothing, which CLng turns into 0, so the
            ' transaction counts as new.
            If MxDataUtility.LongValue(CLng(Command.ExecuteScalar()), 0) > 0 Then
                ' Already process this transaction, so no need to continue
                Return False
            End If

        Catch exception As Exception
            ' Unable to check so play it safe and say we have not retrieved it
            LogEvent(EventLogEntryType.Error, "Exception: [Octane->CheckNewTransaction] - Error with POSTransactionId:[{0}] PollDate:[{1}]. Exception={2}", posTransactionId, PollDate, exception.ToString)
            result = True
        End Try

        Return result

    End Function

    ''' <summary>
    ''' Inserts one tbSalesMain row inside the current transaction. Synced is always 0, DateAdded
    ''' comes from the server clock and SubTypeDescription repeats the sub-type. Errors are logged
    ''' and returned as False rather than thrown.
    ''' </summary>
    Private Function AddRowDB(ByVal recordType As String, ByVal recordSubType As String, ByVal transactionId As Int64, ByVal posTransactionId As Int64, ByVal registerId As Integer, ByVal customerId As Integer, ByVal pollDate As DateTime, ByVal pollAmount As Decimal, ByVal pollCount As Decimal, ByVal pluCode As String, ByVal pluCodeId As Int64, ByVal clerkId As Integer, ByVal clerkName As String, ByVal applyTax As Integer, ByVal itemTax As Decimal, ByVal sequenceNo As Integer, ByVal transactionVersion As Integer, ByVal flag As Integer) As Boolean

        ' tbSalesMain
        '-----------------
        ' SalesMainID            int
        ' RecordType		    nvarchar(1)
        ' TransactionID		    BigInt
        ' POSTransactionID      BigInt
        ' RecordSubType		    nvarchar(50)
        ' EntityID			    bigint
        ' RegisterID		    int
        ' PollDate			    datetime
        ' PollCount		        decimal(28,10)
        ' PollAmount		    decimal(28,10)
        ' ClerkID			    int
        ' ClerkName		        nvarchar(50)
        ' CustomerID		    int
        ' Synced			    bit
        ' PluCodeId			    bigint
        ' PluCode			    nvarchar(50)
        ' SequenceNo		    int
        ' Flag				    int
        ' ApplyTax			    int
        ' ItemTax			    decimal(28, 10)
        ' DateAdded		        datetime
        ' SubTypeDescription    nvarchar(100)
        ' TranasactionVersion	int
        ' ReservationNumber     nvarchar(50)
        ' ItemTaxIncluded	    decimal(28, 10)
        ' ReprocessPoll	        bit

        ' SubTypeDesc = SubType

        Dim result As Boolean = True

        Try
            Using Command As New SqlCommand("INSERT INTO [tbSalesMain] (RecordType, TransactionID, POSTransactionID, RecordSubType, EntityID, RegisterID, PollDate, PollCount, PollAmount, ClerkID, ClerkName, CustomerID, Synced, PluCodeID, PluCode, SequenceNo, Flag, ApplyTax, ItemTax, DateAdded, SubTypeDescription, TransactionVersion) VALUES (@RecordType, @TransactionID, @POSTransactionID, @RecordSubType, @EntityID, @RegisterID, @PollDate, @PollCount, @PollAmount, @ClerkID, @ClerkName, @CustomerID, 0, @PluCodeID, @PluCode, @SequenceNo, @Flag, @ApplyTax, @ItemTax, getdate(), @SubTypeDescription, @TransactionVersion)", Me.DBConnection, Me.DBTransaction)

                Command.Parameters.AddWithValue("@RecordType", MxDataUtility.StringValue(recordType, String.Empty))
                Command.Parameters.AddWithValue("@TransactionID", transactionId)
                Command.Parameters.AddWithValue("@POSTransactionID", posTransactionId)
                Command.Parameters.AddWithValue("@RecordSubType", MxDataUtility.StringValue(recordSubType, String.Empty))
                Command.Parameters.AddWithValue("@EntityID", Me.EntityId)
                Command.Parameters.AddWithValue("@RegisterID", registerId)
                ' PollDate is sent as text using the invariant culture's month abbreviation, which
                ' the server must be able to read back.
                Command.Parameters.AddWithValue("@PollDate", pollDate.ToString("dd-MMM-yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture))
                Command.Parameters.AddWithValue("@PollCount", pollCount)
                Command.Parameters.AddWithValue("@PollAmount", pollAmount)
                Command.Parameters.AddWithValue("@ClerkID", clerkId)
                Command.Parameters.AddWithValue("@ClerkName", MxDataUtility.StringValue(clerkName, String.Empty))
                Command.Parameters.AddWithValue("@CustomerID", customerId)
                Command.Parameters.AddWithValue("@PluCodeID", pluCodeId)
                Command.Parameters.AddWithValue("@PluCode", MxDataUtility.StringValue(pluCode, String.Empty))
                Command.Parameters.AddWithValue("@SequenceNo", sequenceNo)
                Command.Parameters.AddWithValue("@Flag", flag)
                Command.Parameters.AddWithValue("@ApplyTax", applyTax)
                Command.Parameters.AddWithValue("@ItemTax", itemTax)
                Command.Parameters.AddWithValue("@SubTypeDescription", MxDataUtility.StringValue(recordSubType, String.Empty))
                Command.Parameters.AddWithValue("@TransactionVersion", transactionVersion)
                ' The returned value is not used; the insert itself is the effect.
                Command.ExecuteScalar()
            End Using

        Catch Exception As Exception
            result = False
            LogEvent(EventLogEntryType.Error, "Exception: [Octane->AddRowDB] - Failed for transactionId={0} - {1}{1}{2}{1}", transactionId, vbCrLf, Exception.ToString)
        End Try

        Return result

    End Function

#End Region


#Region "Get Retail Data"

    Private retailTransactions As Dictionary(Of String, RetailTransaction)

    ''' <summary>
    ''' Splits the file on CR and LF separately, so each CRLF leaves an empty entry that is skipped.
    ''' A line that fails to parse throws out of this method.
    ''' </summary>
    Private Sub ProcessRetail(ByVal data As String)

        If String.IsNullOrEmpty(data) Then
            Return
        End If

        ' Created afresh here, so transactions from different files are not merged.
        retailTransactions = New Dictionary(Of String, RetailTransaction)

        Dim lines As String() = data.Split(ControlChars.CrLf.ToCharArray)

        For Each line As String In lines

            If String.IsNullOrEmpty(line) Then Continue For

            Dim retailData As Retail = New Retail(line)

            ' Lines that share a key join the same transaction wherever they appear in the file.
            If retailTransactions.ContainsKey(retailData.Key) Then
                retailTransactions.Item(retailData.Key).AddRetail(retailData)
            Else
                retailTransactions.Add(retailData.Key, New RetailTransaction(retailData))
            End If

        Next

    End Sub

#End Region

#Region "Add Export Data"

    ''' <summary>
    ''' Paid-out and shift records of the current export file, rebuilt by ProcessExports.
    ''' </summary>
    Private exportTransactions As List(Of IOctaneExport)

    ''' <summary>
    ''' Turns each line into an IOctaneExport chosen by its numeric record type.
    ''' </summary>
    Private Sub ProcessExports(ByVal data As String)

        If String.IsNullOrEmpty(data) Then
            Return
        End If

        exportTransactions = New List(Of IOctaneExport)

        Dim lines As String() = data.Split(ControlChars.CrLf.ToCharArray)

        For Each line As String In lines

            If String.IsNullOrEmpty(line) Then Continue For

            Dim pieces As List(Of String) = SplitElements(line)
            ' Lines with fewer than two fields are skipped.
            If pieces.Count < 2 Then Continue For

            Dim export As IOctaneExport = Nothing

            ' The third element holds the record type, and non-numeric text throws. Only PayOut
            ' (403) and Shift (400) build an object; other types are dropped.
            Dim recordTypeMarker As Integer = CInt(pieces(exportRecordTypeIndex))
            ' The integer is assigned straight to the enum, so a code outside 400 to 407 stays a
            ' plain number and matches no Case.
            Dim recordType As ExportRecordType = recordTypeMarker

            Select Case recordType
                Case ExportRecordType.PayOut
                    export = New OctanePayOut(pieces)
                Case ExportRecordType.Shift
                    export = New OctaneShift(pieces)
            End Select

            If Not export Is Nothing Then
                exportTransactions.Add(export)
            End If

        Next

    End Sub

    ''' <summary>
    ''' Stores each export record in its own SQL transaction, and CheckUnique decides whether the
    ''' record is already stored. A False from AddToDB rolls back only that record and leaves result
    ''' True, while an exception makes result False and sends the file to Errors.
    ''' </summary>
    Private Function AddExports() As Boolean
        Dim result As Boolean = True

        For Each transaction As IOctaneExport In exportTransactions
            ' We need to commit each transaction individually
            If transaction Is Nothing Then
                Continue For
            End If

            Dim status = True
            Try
                If Not DBOpen() Then Throw New MxException("Octane: Unable to open the database")
                If transaction.CheckUnique(EntityId, DBConnection, DBTransaction) Then
                    status = transaction.AddToDB(Me.EntityId, Me.DBConnection, Me.DBTransaction)
                End If
            Catch ex As Exception
                LogEvent(EventLogEntryType.Error, "Exception: [Octane->AddExports] - Exception occurred adding export transaction.{0}{0}{1}{0}", vbCrLf, ex.ToString)
                result = False
                status = False
            Finally
                DBClose(status)
            End Try

        Next

        Return result
    End Function

#End Region

#Region "Support functions"

    ''' <summary>
    ''' Splits one comma-delimited line into fields and keeps commas inside quoted fields. For
    ''' 1,"a,b",,c it returns 1, "a,b" with its quotes, an empty string and c; a trailing comma adds
    ''' no empty field.
    ''' </summary>
    Private Shared Function SplitElements(ByVal Line As String) As List(Of String)

        ' This function splits comma delimited lines itto individual items, but is intended to handle
        ' embedded commas and delimiters for row text

        ' *** Comma delimited file
        '    "05HH000NCR XR7      ",11,0,"SV,0"
        '    0,"05HH000NCR XR7      ",11.53,0.690000009,"",0,0,"        ","Lorry           ",521.1500244,1,0.830000043,2002,"2L",2,5,"          ","80        ",8,0,"Dollars     ",1,0,10011,0,0,52300024,0,1,0,0,0,"                    ",0,"SV",2009-03-11T00:00:00


        ' *** Fixed format file
        '/*  1 */ "    "
        '/*  2 */ "F113"
        '/*  3 */ "1"
        '/*  4 */ "70000000000022"
        '/*  5 */ "030307"
        '/*  6 */ "16034"
        '/*  7 */ "              4041301860004"
        '/*  8 */ "                           "
        '/*  9 */ "  "
        '/* 10 */ "                   75.00"
        '/* 11 */ "                  5.63"
        '/* 12 */ "                        "
        '/* 13 */ "                   70.75"
        '/* 14 */ "                        "
        '/* 15 */ "               19.00000"
        '/* 16 */ "                   10.45"
        '/* 17 */ "7.00"
        '/* 18 */ "0.000"
        '/* 19 */ "0.8200"
        '/* 20 */ "0.0000"
        '/* 21 */ "0.0000"
        '/* 22 */ "          "
        '/* 23 */ "   "
        '/* 24 */ "0.000"
        '/* 25 */ "THREE MINUTE WASH     "
        '/* 26 */ "PF"
        '/* 27 */ "I15"
        '/* 28 */ "    "
        '/* 29 */ "    "
        '/* 30 */ "            "
        '/* 31 */ "         "
        '/* 32 */ "       "
        '/* 33 */ "    "
        '/* 34 */ "             "
        '/* 35 */ "  "
        '/* 36 */ "    "
        '/* 37 */ "          "
        '/* 38 */ "  "
        '/*  1 */ "   "
        '/*  2 */ "    "
        '/*  3 */ "    "

        ' This should split lines into fields and return them as a list.  It is not intended to handle lines
        ' that wrap.  See how it handles lines with mixed quote marks.

        Dim elements As New List(Of String)
        Dim nextElement As String
        Dim sep As Integer

        Line = Trim(Line)
        ' Only one leading comma is dropped, so the line ,a,b yields a and b.
        If Left(Line, 1) = "," Then Line = Mid(Line, 2)
        While Line.Length > 0
            'Find leading "
            Select Case Line.Chars(0)
                Case Chr(34)
                    'With a quoted field, we must see ", to find the next comma.  A single "
                    ' could be in the middle of the field. A quoted last field has no ", and is
                    ' taken whole.
                    sep = Line.IndexOf("""" & ",")
                    ' Moving one place past the quote makes the split land on the comma, so the
                    ' field keeps its closing quote.
                    If sep > -1 Then sep += 1
                Case Else
                    sep = Line.IndexOf(",")
            End Select
            'find the next comma and split here
            If sep > -1 Then
                nextElement = Line.Substring(0, sep).Trim
                ' sep always points before the end here, so the rest of the line after the comma
                ' is kept, even if it is empty.
                If (sep + 1) <= Line.Length Then
                    Line = Line.Substring(sep + 1)
                Else
                    Line = ""
                End If
            Else
                nextElement = Line
                Line = ""
            End If
            elements.Add(nextElement)
        End While
        Return elements

    End Function

    Private exportData As Dictionary(Of String, String)

    ''' <summary>
    ''' Stages the files that match the mask into the working folder, then loads every matching file
    ''' found there, including any left by earlier runs.
    ''' </summary>
    Private Sub GetExportData(ByVal exportPath As String, ByVal exportMask As String)

        ' Checking if  path exists, if not creates it
        If Not System.IO.Directory.Exists(Me.WorkingFilePath) Then
            System.IO.Directory.CreateDirectory(Me.WorkingFilePath)
        End If

        Me.CopyExportFilesToWorking(exportPath, exportMask)
        exportData = Me.LoadExportData(exportMask)

    End Sub

    ''' <summary>
    ''' Maps each file name to the hash of its copy in the working folder. It lives as long as the
    ''' instance, so that instance does not copy an unchanged source again on later runs.
    ''' </summary>
    Private exportCache As New Dictionary(Of String, String)

    ''' <summary>
    ''' Copies each matching export to the working folder unless the cache holds the same name with
    ''' the same hash. It throws when the folder path is empty or missing, which ends the current
    ''' phase of Process.
    ''' </summary>
    Private Sub CopyExportFilesToWorking(ByVal filePath As String, ByVal fileMask As String)

        Dim exportFile As String
        Dim cacheExportHash As String
        Dim currentExportHash As String

        If String.IsNullOrEmpty(filePath) Then
            Throw New MxException("Octane: Export file path supplied is empty")
        End If

        If Not System.IO.Directory.Exists(filePath) Then
            Throw New MxException(String.Format("Octane: Export file path does not exist [{0}]", filePath))
        End If

        For Each exportFileName As String In System.IO.Directory.GetFiles(filePath, fileMask)
            exportFile = exportFileName

            If exportCache.ContainsKey(System.IO.Path.GetFileName(exportFile)) Then
                ' File in the cache
                cacheExportHash = exportCache(System.IO.Path.GetFileName(exportFile))
                currentExportHash = MD5Hash(exportFile)
                ' The file is copied again only when either hash is empty or the content has
                ' changed.
                If Not String.IsNullOrEmpty(cacheExportHash) AndAlso Not String.IsNullOrEmpty(currentExportHash) AndAlso cacheExportHash = currentExportHash Then
                    ' Same file in the cache
                    Continue For
                End If
            End If

            ' File.Copy without overwrite raises an IOException when the source is locked or a
            ' file of that name is already in the working folder. Either way the loop waits one
            ' second and retries, and after ten tries it gives up without caching the file.
            For tries As Int16 = 1 To 10
                Dim status As Boolean = True
                Try
                    ' Copy the export file to the working folder
                    System.IO.File.Copy(exportFile, System.IO.Path.Combine(Me.WorkingFilePath, System.IO.Path.GetFileName(exportFile)))
                Catch ex As IO.IOException
                    System.Threading.Thread.Sleep(1000)
                    status = False
                End Try

                If status Then
                    ' The hash comes from the new working copy, so the next comparison against the
                    ' source matches when its content is unchanged.
                    If exportCache.ContainsKey(System.IO.Path.GetFileName(exportFile)) Then
                        ' File in the cache
                        exportCache(System.IO.Path.GetFileName(exportFile)) = MD5Hash(System.IO.Path.Combine(Me.WorkingFilePath, System.IO.Path.GetFileName(exportFile)))
                    Else
                        ' Not in the cache yet
                        exportCache.Add(System.IO.Path.GetFileName(exportFile), MD5Hash(System.IO.Path.Combine(Me.WorkingFilePath, System.IO.Path.GetFileName(exportFile))))
                    End If

                    Exit For
                End If

            Next
        Next

    End Sub

    ''' <summary>
    ''' Reads each matching working-folder file whole into a dictionary keyed by file name; the
    ''' names are sorted first, so files are handled in name order.
    ''' </summary>
    Private Function LoadExportData(ByVal fileMask As String) As Dictionary(Of String, String)

        Dim exportData = New Dictionary(Of String, String)

        Dim exportFiles As String() = System.IO.Directory.GetFiles(Me.WorkingFilePath, fileMask)

        Array.Sort(exportFiles)

        For Each shiftFile As String In exportFiles

            Using fs As New IO.FileStream(shiftFile, IO.FileMode.Open, IO.FileAccess.Read)

                Dim sr As New IO.StreamReader(fs)
                exportData.Add(IO.Path.GetFileName(shiftFile), sr.ReadToEnd)

            End Using

        Next

        Return exportData

    End Function

    ''' <summary>
    ''' Hands the working copy to the utility's ArchiveFile under FolderName, with the
    ''' day-month-year folder style and prefix naming.
    ''' </summary>
    Private Function ArchiveDataFile(ByVal FileName As String, ByVal FolderName As String) As Boolean

        RENVATECUtils.ManageFiles.ArchiveFile(System.IO.Path.Combine(Me.WorkingFilePath, FileName), RENVATECUtils.ManageFiles.ArchiveFolderStyle.DateDDMMYYYY, RENVATECUtils.ManageFiles.ArchiveFileNameStyle.Prefix, FolderName)


    End Function

    ''' <summary>
    ''' Deletes subfolders of the named archive folder whose names parse as yyyyMMdd dates earlier
    ''' than the cutoff day. Returns False without deleting when the name is empty, the folder is
    ''' missing or the retention is zero or less.
    ''' </summary>
    Private Function DeleteArchivedFiles(ByVal FolderName As String) As Boolean

        Dim ArchivePath As String
        Dim DirectorySet As IO.DirectoryInfo()
        Dim Directory As IO.DirectoryInfo
        Dim ExpiryDate As Date

        If String.IsNullOrEmpty(FolderName) Then
            Return False
        End If

        ArchivePath = System.IO.Path.Combine(Me.WorkingFilePath, FolderName)

        If String.IsNullOrEmpty(ArchivePath) OrElse Not IO.Directory.Exists(ArchivePath) Then
            Return False
        End If

        If Me.DaysBeforeArchivesObsolete <= 0 Then
            Return False
        End If

        ' The pass through short-date text drops the time of day, so with 30 days the cutoff is
        ' midnight 30 days back and a folder dated that day is kept.
        ExpiryDate = Date.Now.AddDays(-Me.DaysBeforeArchivesObsolete).ToShortDateString

        ' Adding a separator and taking the directory name gives back the archive folder itself,
        ' whose subfolders are then listed.
        DirectorySet = New IO.DirectoryInfo(IO.Path.GetDirectoryName(ArchivePath & "\")).GetDirectories

        For Each Directory In DirectorySet
            Try
                ' Skips names with non-numeric characters before trying the exact date format.
                If Not IsNumeric(Directory.Name) Then Continue For

                Dim DirectoryDate As DateTime

                ' The directory is in the format YYYYMMDD
                If DateTime.TryParseExact(Directory.Name, "yyyyMMdd", Nothing, System.Globalization.DateTimeStyles.None, DirectoryDate) Then
                    If DirectoryDate < ExpiryDate Then
                        Directory.Delete(True)
                    End If
                End If

                ' Lets a Windows Forms host handle its pending messages between folders.
                System.Windows.Forms.Application.DoEvents()
            Catch ex As Exception
                ' A failure on one folder is logged, and the loop goes on to the next folder.
                LogEvent(EventLogEntryType.Error, "Exception: Deleting old archive directory:[{0}]{1}{1}Exception: {2}", Directory.FullName, vbCrLf, ex.ToString)
            End Try
        Next

        Return True

    End Function

    ''' <summary>
    ''' Hashes the file contents with MD5 and turns the bytes into a string through ASCII decoding;
    ''' the result is only compared for equality with earlier results of this method.
    ''' </summary>
    Private Function MD5Hash(exportFile As String) As String

        Dim bytes As Byte()
        Using md5 As New Security.Cryptography.MD5CryptoServiceProvider
            Using fs As New IO.FileStream(exportFile, IO.FileMode.Open, IO.FileAccess.Read)
                bytes = md5.ComputeHash(fs)
            End Using
        End Using

        Return New System.Text.ASCIIEncoding().GetString(bytes)
    End Function

#End Region

#End Region

End Class
