' Imports PAR TLD text into tbSalesMain over SQL Server. ImportStart reads the store id, deletes
' rows left at Synced=10 and can preload recent order keys into a cache. ProcessDataPacket then
' splits each packet on "|" and feeds every line to ImportLine, whose Select on the leading
' message code updates FileContext and TransactionContext and passes record objects to
' DoRecordImported for writing. These contexts, the two running order totals and the caches are
' fields that outlive a packet, so one instance must receive its packets in order. Rows at
' Synced=100 become 0 when an order or control record is finished, or 10 when a line fails.
Imports System.IO
Imports Brinofen.POS.Common
Imports RENVATEC.Utilities

''' <summary>
''' Provides a means to import PAR TLD data into the Live Link database tables
''' </summary>
Public Class ParImport
    Implements IPar

    Private Const Millenium As String = "2"
    Private Structure KeyValue
        Public Key As String
        Public Value As Object
        Public Sub New(ByVal Key As String, ByVal Value As Object)
            Me.Key = Key
            Me.Value = Value
        End Sub
    End Structure

    'Sample string chr(2) & "|2|8|2015|4|12|21|39|33" & chr(3)
    ' TLD Enduro Start Day V1
    'TLD version 1 = internal TLD - 2001/2002
    'TLD version 2 = enhanced TLD - 2003/2004/2005/2006/2007

    Enum ParMessage

        ''' <summary>
        ''' Message codes, matched in ImportLine against the first comma-separated field of each
        ''' line after Integer.Parse. A code with no member here, for example 145, falls to Case
        ''' Else there, which logs it and fails the line, so the rest of the packet is abandoned.
        ''' </summary>
        FILE_START = 998
        ITEM_ORDER = 1
        REGISTER_TYPE = 2
        TIME_STAMP = 3
        REGISTER_NUMBER = 4
        ORDER_NUMBER = 5
        PRE_DISCOUNTED_ORDER_TOTAL = 6
        ORDER_TAX_TOTAL = 7
        GROSS_ORDER_TOTAL = 8
        AMOUNT_TENDERED = 9
        CHANGE_AMOUNT = 10
        ORDER_CLOSED_INDICATOR = 11
        OPEN_PRICED_ITEM = 12
        FIXED_PERCENT_DISCOUNT = 13
        OPEN_PERCENT_DISCOUNT = 14
        FIXED_DOLLAR_DISCOUNT = 15
        OPEN_DOLLAR_DISCOUNT = 16
        INSERT_ORDER_INDICATOR = 17
        NON_FOOD_ITEM = 18
        GIFT_CERTIFICATES_SOLD = 19
        ORDER_TOTALED_INDICATOR = 20
        OVERRING_PERFORMED_INDICATOR = 21
        FOREIGN_CURRENCY_KEY = 22
        PERCENT_DISCOUNT_TOTAL = 23
        CREDIT_CARD_KEY = 24
        FIXED_MANAGER_PERCENT_DISCOUNT = 25
        OPEN_MANAGER_PERCENT_DISCOUNT = 26
        FIXED_MANAGER_DOLLAR_DISCOUNT = 27
        OPEN_MANAGER_DOLLAR_DISCOUNT = 28
        FIXED_PLUS_PERCENT_MARKUP = 29
        OPEN_PLUS_PERCENT_MARKUP = 30
        PLUS_PERCENT_TOTAL = 31
        ORDER_PHONED_IN_INDICATOR = 32
        REFUNDED_ORDER_INDICATOR = 33
        SOLD_ORDER_WASTED_INDICATOR = 34
        UNSOLD_ORDER_WASTED_INDICATOR = 35
        FIXED_VOUCHER_KEY = 36
        OPEN_VOUCHER_KEY = 37
        VOUCHER_EXCESS = 38
        FIXED_LIMITED_PERCENT_DISCOUNT = 39
        OPEN_LIMITED_PERCENT_DISCOUNT = 40
        FIXED_LIMITED_MANAGER_PERCENT_DISCOUNT = 41
        OPEN_LIMITED_MANAGER_PERCENT_DISCOUNT = 42
        PARKED_ORDER_INDICATOR = 43
        CREW_OVERRING_INDICATOR = 44
        GIFT_CERTIFICATES_REDEEMED = 45
        GST_TAX_TOTAL = 46
        CASHIER_LOGGED_IN = 47
        PROVINCIAL_TAX_FCN = 48
        PROVINCIAL_TAX_BWS = 49
        EFT_TENDER_KEY = 50
        COMBO_MEAL = 51
        STORE_ID = 52
        START_OF_BUSINESS = 53
        END_OF_BUSINESS = 54
        PAID_ON_CASHIER = 55
        TRAY_START = 56
        TRAY_RECEIPT_DONE = 57
        ORDER_RECEIPT_DONE = 58
        REGISTER_REBOOTED = 59
        PROCESSING_ABORTED = 60
        TLD_SUMMARY = 61
        VAT_GROUP_TAX = 62
        CREDIT_REDEMPTION = 63
        PERCENT_LOYALTY_DISCOUNT = 64
        DOLLAR_LOYALTY_DISCOUNT = 65
        MENU_ITEM = 66
        MENU_KEY = 67
        MENU_MODIFIER = 68
        MENU_SPEED_KEY = 69
        MENU_PERCENT_DISCOUNT = 70
        MENU_DOLLAR_DISCOUNT = 71
        MENU_CURRENCY = 72
        MENU_CONDIMENT = 73
        MENU_PERCENT_MARKUP = 74
        MENU_VOUCHER = 75
        MENU_GIFT_SOLD = 76
        MENU_GIFT_REDEEMED = 77
        PARAMETER_VAT_RATE = 78
        PARAMETER_PROVINCIAL = 79
        PARAMETER_US_TABLES = 80
        PARAMETER_TAX_DESTINATIONS = 81
        PARAMETER_GENERAL = 82
        GUEST_RECEIPT = 83
        GUEST_RECEIPT_DOUBLE_WIDE = 84
        POS_RECEIPT_LITERALS = 85
        POS_SALES = 86
        POS_COUPON = 87
        POS_LOYALTY_DISCOUNT = 88
        POS_FOREIGN_CURRENCY = 89
        BLOCK_SEQUENCER = 90
        POS_GIFT_REDEEMED = 91
        LOYALTY_CARD = 92
        FAMILY_GROUP_NAME = 93
        SUGGESTIVE_SELL_NAME = 94
        CONCEPT_NAME = 95
        WHO_WHEN_WHERE = 96
        POS_SALES_LITERALS = 97
        BLOCK_END = 98
        POS_VOUCHER = 99
        POS_GIFT_SOLD = 100
        POS_PRE_VAT = 101
        FILE_VALIDATION = 102
        MENU_CREDIT = 103
        POS_CREDIT = 104
        POS_NATIVE = 105
        GUEST_RECEIPT_FOOTER = 106
        GUEST_RECEIPT_FOOTER_DBLW = 107
        OFFLINE_SALES_INDICATOR = 108
        COLOMBIA_ORDER_NUMBER_TLD = 109
        COLOMBIA_GUEST_RECEIPT_TLD = 110
        START_ORDER_TLD = 111
        DRAWER_PULL_TLD = 112
        MISCELLANEOUS_INCOME_TLD = 113
        PAID_OUT_TLD = 114
        ORDER_CLEARED_TLD = 115
        TRAY_TOTAL_TLD = 116
        CREDIT_TRANSACTION = 117
        RUC_USER_TAX_ID_TLD = 118
        RUC_CUSTOMER_NAME_TLD = 119
        ANNUAL_TICKET_TLD = 120
        TANDEM_ORDER_TLD = 121
        STAGING_ORDER = 122
        STAGING_MAKE = 123
        STAGING_WASTE_REQ = 124
        STAGING_WASTE = 125
        STAGING_MODE = 126
        STAGING_DISTRIBUTION = 127
        SHIFT_CLOSE = 128
        CREDIT_ORDER_REFUND_TLD = 129
        CREDIT_CARD_INFO_TLD = 130
        CREDIT_TRANSACTION_ID_TLD = 131
        RECEIPT_ORDER_NUMBER_TLD = 132
        DEBIT_CARD_CASH_BACK_TLD = 133
        GIFT_CARD_BALANCE_TLD = 134
        GIFT_CARD_DATA_TLD = 135
        GIFT_CARD_ISSUE_TLD = 136
        ASSEMBLY_RECALL_TLD = 137
        TIME_CHANGE_TLD = 138
        BATCH_CLOSE_REQUEST = 139
        BATCH_CLOSE_STATUS = 140
        UNJOURNALED_ORDER_TLD = 141
        LCU_ROUNDING_TLD = 142
        VAT_TAX_REDUCTION = 143
        ''' <summary>
        ''' Codes 144 to 148 have no member, so ImportLine treats lines carrying them as
        ''' unrecognised.
        ''' </summary>
        CASHIER_SHIFT_TLD = 149
        CASHIER_MISC_TLD = 150
        CASHIER_FOREIGN_TLD = 151
        CASHIER_DISCOUNT_TLD = 152
        CASHIER_CREDIT_TLD = 153
    End Enum

    ''' <summary>
    ''' Numeric tender types read from field 2 of an EFT_TENDER_KEY line. MapEFTTenderKeyType turns
    ''' them into the member name that is stored as the record's text.
    ''' </summary>
    Private Enum EFTTenderKey
        OTHER = 0
        EFTDEBIT = 1
        BANKCARD = 2
        MASTERCARD = 3
        VISA = 4
        AMEX = 5
        DINERSCARD = 6
    End Enum

    ''' <summary>
    ''' DoRecordImported raises one of these once per record: RecordImported after a row is written,
    ''' RecordSkipped when the record is dropped because the order is already imported or its header
    ''' already exists.
    ''' </summary>
    Public Event RecordImported() Implements IPar.RecordImported
    Public Event RecordSkipped() Implements IPar.RecordSkipped

    'Local reusable variables (see attempts to make them re-entrant as necessary)
    Private MyConnectionString As String
    ''' <summary>
    ''' Shared by every SQL helper and passed to Record.Import. ProcessDataPacket replaces it with a
    ''' fresh open connection for each packet and leaves it Nothing afterwards, so the helpers need
    ''' either a packet in progress or ImportStart's own connection.
    ''' </summary>
    Private MyConnection As SqlClient.SqlConnection
    ''' <summary>
    ''' StoreId read from tbStoreInfo at ImportStart. It is written into every record and used in
    ''' every duplicate check, so ImportStart must run before any packet.
    ''' </summary>
    Private MyEntityId As Long
    ''' <summary>
    ''' Created in ImportStart and kept for the whole import; holds the block sequencer date, the
    ''' store and the business-day fields. DoRecordImported throws if it is Nothing, so lines that
    ''' write records fail before ImportStart has run.
    ''' </summary>
    Private FileContext As ParContextFile
    ''' <summary>
    ''' The current order or control transaction. START_ORDER_TLD replaces it, as do the
    ''' business-day, drawer pull, shift close and cashier shift cases. ProcessDataPacket does not
    ''' reset it between packets, so a later packet continues the order begun in an earlier one.
    ''' </summary>
    Private TransactionContext As ParContextTransaction
    ''' <summary>
    ''' Holds the last value from a GROSS_ORDER_TOTAL line; it is reset at START_ORDER_TLD.
    ''' </summary>
    Private GrossOrderTotal As Double = 0.0#
    ''' <summary>
    ''' Running total built from the lines of the current order. Items and positive modifiers add to
    ''' it; discounts, free portions and negative modifiers subtract. ORDER_CLOSED_INDICATOR
    ''' compares it with GrossOrderTotal and writes any difference as a variance row, and
    ''' START_ORDER_TLD sets it back to zero.
    ''' </summary>
    Private MxCalculatedTransactionTotalIncGST As Double = 0.0#

    'Profiling
    Private LastTransactionID As Long

    'Deletion/pre-void caching
    Private InitialCache As TransactionCache = New TransactionCache()
    ''' <summary>
    ''' Per-business-day caches of keys already known to be imported, keyed by the BUSDay string
    ''' with TransactionCache values. InitialCache instead holds the order keys loaded from the
    ''' database when the import starts.
    ''' </summary>
    Private ImportCache As Hashtable = New Hashtable()

    ''' <summary>
    ''' Every CDate, Format, MonthName and late-bound string-to-number conversion in this class uses
    ''' the current thread culture. Setting en-AU here fixes how day-month-year strings with month
    ''' abbreviations, and decimal amounts, are parsed and printed. Only the constructing thread is
    ''' affected, so calls made on another thread use that thread's culture.
    ''' </summary>
    Public Sub New(ByVal ConnectionString As String)
        MyConnectionString = ConnectionString
        Threading.Thread.CurrentThread.CurrentCulture = RENVATEC.Utilities.General.CreateCulture("en-AU")
    End Sub

#Region "Transaction Caching"
    ''' <summary>
    ''' Empties both the start-up cache and the per-day caches. Until ImportStart fills InitialCache
    ''' again, duplicate checks fall through to the database queries.
    ''' </summary>
    Public Sub ClearCache() Implements IPar.ClearCache
        If InitialCache IsNot Nothing Then
            InitialCache.Clear()
        End If
        If ImportCache IsNot Nothing Then
            ImportCache.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Loads into InitialCache every header row (RecordType 'H') with Synced 0 or 1 and a PollDate
    ''' within the last numberOfDaysToCache days, keyed by POS transaction id, poll date and
    ''' register. Rows with a POS transaction id of 0, and keys already present, are left out.
    ''' Errors are logged and swallowed, so a failed load leaves the cache partly filled and later
    ''' checks rely on the database.
    ''' </summary>
    Private Sub CacheAllTransactions(ByVal useTransactionCache As Boolean, ByVal numberOfDaysToCache As Integer)
        Dim ds As DataSet
        Dim poll As String

        Dim pollID As Integer
        Dim pollDate As DateTime
        Dim registerId As Integer
        Try
            If useTransactionCache Then
                ds = Nothing
                poll = String.Empty

                ' The cut-off is today minus numberOfDaysToCache, formatted as yyyy-MMM-dd and
                ' compared with PollDate converted to DATETIME. The month abbreviation comes from
                ' the thread culture set in the constructor.
                If RENVATECGeneric_ListAll($"SELECT posTransactionID, pollDate, registerID FROM tbSalesMain WHERE Synced IN (0,1) AND RecordType='H' AND CONVERT(DATETIME,PollDate)>='{Date.Now.AddDays(0 - numberOfDaysToCache):yyyy-MMM-dd}'", "tbSalesMain", ds, poll) AndAlso ds IsNot Nothing Then
                    For Each drSalesMain As DataRow In ds.Tables("tbSalesMain").Rows
                        pollID = MxDataUtility.IntegerValue(drSalesMain("POSTransactionID"))
                        pollDate = MxDataUtility.StringValue(drSalesMain("PollDate"))
                        registerId = MxDataUtility.IntegerValue(drSalesMain("RegisterID"))

                        If pollID > 0 AndAlso Not InitialCache.Check(pollID, pollDate, registerId) Then
                            InitialCache.Add(pollID, pollDate, registerId)
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception occurred during initial transaction caching. Exception:{0}{0}{1}", vbCrLf, ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Records a newly found duplicate order under its business day so that later packets for the
    ''' same day can skip the database query. The key is the START_ORDER_TLD order number, the
    ''' current block sequencer date and the register.
    ''' </summary>
    Private Sub CacheTransaction(ByVal transactionContext As ParContextTransaction, ByVal fileContext As ParContextFile, ByVal BUSDay As String, ByVal useTransactionCache As Boolean)
        Dim cache As TransactionCache

        ' Nothing is cached when caching is off or BUSDay is empty. Otherwise the day's cache is
        ' created on first use and the key is added.
        If useTransactionCache AndAlso Not String.IsNullOrEmpty(BUSDay) Then
            cache = CType(ImportCache(BUSDay), TransactionCache)

            If cache Is Nothing Then
                cache = New TransactionCache()
                ImportCache.Add(BUSDay, cache)
            End If

            cache.Add(transactionContext.StartOrderTldOrderNumber, fileContext.BlockSequencerDate, transactionContext.StartOrderTldRegister)
            ImportCache(BUSDay) = cache
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the order in transactionContext is already known, checking the per-day
    ''' cache first and then InitialCache. A hit in InitialCache is copied into the per-day cache,
    ''' which is created on first use, so the next lookup for the same order is answered from the
    ''' day's cache.
    ''' </summary>
    Private Function CheckTransactionCache(ByVal transactionContext As ParContextTransaction, ByVal fileContext As ParContextFile, ByVal BUSDay As String, ByVal useTransactionCache As Boolean) As Boolean
        Dim cache As TransactionCache

        ' A False answer means only that the caches don't know the order; START_ORDER_TLD then
        ' queries the database.
        If Not useTransactionCache OrElse String.IsNullOrEmpty(BUSDay) Then Return False

        cache = CType(ImportCache(BUSDay), TransactionCache)

        If cache Is Nothing Then
            If InitialCache.Check(transactionContext.StartOrderTldOrderNumber, fileContext.BlockSequencerDate, transactionContext.StartOrderTldRegister) Then
                'initialise import trans cache
                cache = New TransactionCache()
                cache.Add(transactionContext.StartOrderTldOrderNumber, fileContext.BlockSequencerDate, transactionContext.StartOrderTldRegister)
                ImportCache(BUSDay) = cache

                Return True
            Else
                Return False
            End If
        Else
            If cache.Check(transactionContext.StartOrderTldOrderNumber, fileContext.BlockSequencerDate, transactionContext.StartOrderTldRegister) Then
                'transaction exists in import cache for a given BUSDay
                Return True
            Else
                If InitialCache.Check(transactionContext.StartOrderTldOrderNumber, fileContext.BlockSequencerDate, transactionContext.StartOrderTldRegister) Then
                    'cache new transaction and check with initital cache
                    cache.Add(transactionContext.StartOrderTldOrderNumber, fileContext.BlockSequencerDate, transactionContext.StartOrderTldRegister)
                    ImportCache(BUSDay) = cache
                    Return True
                Else
                    Return False
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Looks up a control record (business day, drawer pull, shift close or cashier close) in the
    ''' per-day cache by description, poll date and clerk. There is no fallback to InitialCache,
    ''' which holds only orders, so a False answer sends CheckUnique to the database.
    ''' </summary>
    Private Function CheckControlCache(ByVal subTypeDescription As String, ByVal pollDate As DateTime, ByVal clerkID As Integer, ByVal BUSDay As String, ByVal useTransactionCache As Boolean) As Boolean
        Dim cache As TransactionCache

        If Not useTransactionCache OrElse String.IsNullOrEmpty(BUSDay) Then Return False

        cache = CType(ImportCache(BUSDay), TransactionCache)

        If cache Is Nothing Then
            Return False
        Else
            Return cache.Check(subTypeDescription, pollDate, clerkID)
        End If
    End Function

    ''' <summary>
    ''' Overload for control records without a clerk. The poll date string is parsed with CDate
    ''' under the thread culture, and the clerk is passed as 0.
    ''' </summary>
    Private Function CheckControlCache(ByVal subTypeDescription As String, ByVal pollDate As String, ByVal BUSDay As String, ByVal useTransactionCache As Boolean) As Boolean
        Return CheckControlCache(subTypeDescription, CDate(pollDate), 0, BUSDay, useTransactionCache)
    End Function

    ''' <summary>
    ''' Adds a control key without a clerk to the day's cache. CheckUnique calls it only after
    ''' finding the row already in tbSalesMain.
    ''' </summary>
    Private Sub CacheControl(ByVal subTypeDescription As String, ByVal pollDate As String, ByVal BUSDay As String, ByVal useTransactionCache As Boolean)
        Dim cache As TransactionCache

        If useTransactionCache AndAlso Not String.IsNullOrEmpty(BUSDay) Then
            cache = CType(ImportCache(BUSDay), TransactionCache)

            If cache Is Nothing Then
                cache = New TransactionCache()
                ImportCache.Add(BUSDay, cache)
            End If

            cache.Add(subTypeDescription, CDate(pollDate))
            ImportCache(BUSDay) = cache
        End If
    End Sub

    ''' <summary>
    ''' Clerk-aware form used after the cashier shift check. As in the overload above, nothing
    ''' happens when caching is off or BUSDay is empty.
    ''' </summary>
    Private Sub CacheControl(ByVal subTypeDescription As String, ByVal pollDate As DateTime, ByVal clerkID As Integer, ByVal BUSDay As String, ByVal useTransactionCache As Boolean)
        Dim cache As TransactionCache

        If useTransactionCache AndAlso Not String.IsNullOrEmpty(BUSDay) Then
            cache = CType(ImportCache(BUSDay), TransactionCache)

            If cache Is Nothing Then
                cache = New TransactionCache()
                ImportCache.Add(BUSDay, cache)
            End If

            cache.Add(subTypeDescription, pollDate, clerkID)
            ImportCache(BUSDay) = cache
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Returns True when tbSalesMain has no control row (POSTransactionID 0) with the same entity,
    ''' poll date and description, and False when the cache or the database already has one. Only
    ''' duplicates are cached; a unique result isn't, because its row has not been written yet. A
    ''' second StartOfBusiness line at the same time for the same store returns False, and the
    ''' caller leaves without writing.
    ''' </summary>
    Private Function CheckUnique(ByVal entityID As Long, ByVal pollDate As String, ByVal subTypeDescription As String, ByVal BUSDay As String, ByVal useTransactionCache As Boolean) As Boolean
        'Collections used for passing variables
        Dim ParameterList As New ArrayList

        Dim Result As Boolean = True
        Dim UniqueID As Long

        'Check the cache
        If CheckControlCache(subTypeDescription, pollDate, BUSDay, useTransactionCache) Then
            ' A cache hit skips the query entirely.
            Return False
        End If

        ParameterList.Add(New KeyValue("@EntityID", entityID))
        ParameterList.Add(New KeyValue("@PollDate", CDate(pollDate).ToString("dd-MMM-yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture)))
        ParameterList.Add(New KeyValue("@SubTypeDescription", subTypeDescription))
        ' MAX wrapped in COALESCE yields -1 when no row matches, so one scalar decides the result.
        ' The date parameter is formatted with the invariant culture, and both sides are converted
        ' to DATETIME before they are compared.
        UniqueID = SqlExecuteScalar("SELECT COALESCE(MAX(SalesMainID), -1) FROM [tbSalesMain] WHERE (CONVERT(DATETIME,PollDate) = CONVERT(DATETIME,@PollDate)) AND (EntityID = @EntityID) AND (SubTypeDescription = @SubTypeDescription) AND (POSTransactionID = 0)", ParameterList)
        If UniqueID <> -1 Then
            'NOT UNIQUE DO NOT IMPORT
            Result = False

            'Control is now cached
            CacheControl(subTypeDescription, pollDate, BUSDay, useTransactionCache)
        End If

        Return Result
    End Function

    ''' <summary>
    ''' Same check as the overload above with ClerkID added to the match, so two cashiers closing at
    ''' the same second are both treated as unique.
    ''' </summary>
    Private Function CheckUnique(ByVal entityID As Long, ByVal pollDate As String, ByVal subTypeDescription As String, ByVal clerkID As Integer, ByVal BUSDay As String, ByVal useTransactionCache As Boolean) As Boolean
        'Collections used for passing variables
        Dim ParameterList As New ArrayList

        Dim Result As Boolean = True
        Dim UniqueID As Long

        'Check the cache
        If CheckControlCache(subTypeDescription, CDate(pollDate), clerkID, BUSDay, useTransactionCache) Then
            Return False
        End If

        ParameterList.Add(New KeyValue("@EntityID", entityID))
        ParameterList.Add(New KeyValue("@PollDate", CDate(pollDate).ToString("dd-MMM-yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture)))
        ParameterList.Add(New KeyValue("@SubTypeDescription", subTypeDescription))
        ParameterList.Add(New KeyValue("@ClerkID", clerkID))
        UniqueID = SqlExecuteScalar("SELECT COALESCE(MAX(SalesMainID), -1) FROM [tbSalesMain] WHERE (CONVERT(DATETIME,PollDate) = CONVERT(DATETIME,@PollDate)) AND (EntityID = @EntityID) AND (SubTypeDescription = @SubTypeDescription) AND (ClerkID = @ClerkID) AND (POSTransactionID = 0)", ParameterList)
        If UniqueID <> -1 Then
            'NOT UNIQUE DO NOT IMPORT
            Result = False

            'Control is now cached
            CacheControl(subTypeDescription, CDate(pollDate), clerkID, BUSDay, useTransactionCache)
        End If

        Return Result
    End Function

    ''' <summary>
    ''' Runs a command on MyConnection with parameters built from a list of KeyValue pairs. A closed
    ''' or broken connection is only logged as a warning; the command still runs, and its exception
    ''' then propagates to the caller.
    ''' </summary>
    Private Sub SqlExecuteNonQuery(ByVal Command As String, Optional ByVal ParameterList As ArrayList = Nothing)
        If (MyConnection.State = ConnectionState.Closed) OrElse (MyConnection.State = ConnectionState.Broken) Then
            Common.LogEvent(EventLogEntryType.Warning, "SqlExecuteNonQuery: Connection is not in a valid OPEN state. Current state:[{0}]{1}{1}SQL Query:[{2}]", MyConnection.State.ToString, vbCrLf, Command)
        End If
        With New SqlClient.SqlCommand(Command, MyConnection)
            If ParameterList IsNot Nothing Then
                For Each KeyValue As KeyValue In ParameterList
                    .Parameters.Add(KeyValue.Key, KeyValue.Value)
                Next
            End If
            .ExecuteNonQuery()
        End With
    End Sub

    ''' <summary>
    ''' Returns the first column of the first row, converted to Long. The duplicate queries wrap
    ''' their result in COALESCE so that a match-free result still yields a number.
    ''' </summary>
    Private Function SqlExecuteScalar(ByVal Command As String, Optional ByVal ParameterList As ArrayList = Nothing) As Long
        With New SqlClient.SqlCommand(Command, MyConnection)
            If ParameterList IsNot Nothing Then
                For Each KeyValue As KeyValue In ParameterList
                    .Parameters.Add(KeyValue.Key, KeyValue.Value)
                Next
            End If
            Return .ExecuteScalar
        End With
    End Function

    ''' <summary>
    ''' Removes rows left in the failed state (Synced=10) by an earlier import. ImportStart calls it
    ''' once, before any packet.
    ''' </summary>
    Private Sub DeleteErrorRecords()
        SqlExecuteNonQuery("DELETE FROM tbSalesMain WHERE Synced=10")
    End Sub

    ''' <summary>
    ''' Promotes every row still at Synced=100 to Synced=0 and flags the current context, so
    ''' ProcessDataPacket does not promote again at the end of the packet. The update has no
    ''' transaction filter, so rows of any order still at 100 are promoted with it.
    ''' </summary>
    Private Sub MarkReadytoSend()
        If TransactionContext IsNot Nothing Then
            TransactionContext.MarkedToSend = True
        End If
        SqlExecuteNonQuery("UPDATE tbSalesMain SET Synced=0 Where Synced=100")
    End Sub

    ''' <summary>
    ''' Variant that works on its own new connection, used after a failed line when MyConnection has
    ''' already been closed. It leaves MyConnection set to Nothing, so the next packet must open a
    ''' new one, which ProcessDataPacket does.
    ''' </summary>
    Private Sub MarkUnfinishedRecordsAsErrors(ByVal NewConnection As Boolean)
        MyConnection = New SqlClient.SqlConnection(MyConnectionString)
        MyConnection.Open()
        Try
            MarkUnfinishedRecordsAsErrors()
        Finally
            MyConnection.Close()
            MyConnection = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Moves rows still at Synced=100 to Synced=10. START_ORDER_TLD calls this first, so rows of an
    ''' order never marked ready become failed when the next order starts, and DeleteErrorRecords
    ''' removes them at the next ImportStart.
    ''' </summary>
    Private Sub MarkUnfinishedRecordsAsErrors()
        SqlExecuteNonQuery("UPDATE tbSalesMain SET Synced=10 Where Synced=100")
    End Sub

    ''' <summary>
    ''' Opens a connection, reads the store id, creates a fresh FileContext and deletes failed rows,
    ''' then optionally fills InitialCache. Any exception in the first part is logged and swallowed,
    ''' which can leave MyEntityId at 0 and FileContext Nothing; later lines that write records then
    ''' fail. With PersistantConnection False, the connection is closed and set to Nothing before
    ''' caching starts.
    ''' </summary>
    Public Sub ImportStart(Optional ByVal PersistantConnection As Boolean = False, Optional ByVal useTransactionCache As Boolean = False, Optional ByVal numberOfDaysToCache As Integer = 5) Implements IPar.ImportStart
        Try
            MyConnection = New SqlClient.SqlConnection(MyConnectionString)
            MyConnection.Open()

            'Query for this entities ID
            With New SqlClient.SqlCommand("SELECT StoreId FROM [tbStoreInfo]", MyConnection)
                ' ExecuteScalar returns the first column of the first row, so with several rows in
                ' tbStoreInfo only the first one returned is used.
                MyEntityId = .ExecuteScalar
            End With
            'Initialise new context
            FileContext = New ParContextFile
            DeleteErrorRecords()

        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception occured while starting import. Exception:[{0}]", ex.ToString)
        Finally
            If Not PersistantConnection Then
                MyConnection.Close()
                MyConnection = Nothing
            End If
        End Try

        Try
            'cache all transactions in chosen date range for initial duplicate transaction comparison
            LogEvent(EventLogEntryType.Information, "Caching all transactions at initialisation")
            ' Caching happens only when useTransactionCache is True; the window defaults to 5
            ' days.
            CacheAllTransactions(useTransactionCache, numberOfDaysToCache)
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception occured caching transactions at import start.{0}{0}Exception:{0}{0}{1}", vbCrLf, ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the connection only for a persistent import. In the other case ImportStart and
    ''' ProcessDataPacket have already closed their own connections.
    ''' </summary>
    Public Sub ImportEnd(Optional ByVal PersistantConnection As Boolean = False) Implements IPar.ImportEnd
        If PersistantConnection AndAlso MyConnection IsNot Nothing Then
            MyConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Processes one packet of PAR text and returns False if any line fails. After the first
    ''' failing line the remaining lines are not read, rows still at Synced=100 are marked as
    ''' failed, and False is returned. When every line succeeds and the current order has been
    ''' tendered, but not yet promoted or recognised as already imported, its rows are marked ready.
    ''' </summary>
    Public Function ProcessDataPacket(ByVal Data As String, Optional ByVal BUSDay As String = "", Optional ByVal useTransactionCache As Boolean = False) As Boolean Implements IPar.ProcessDataPacket
        Dim ProcessResult As Boolean
        Dim ParDataElements() As String
        Dim ParDataElement As String

        'Open connection
        If MyConnection IsNot Nothing Then MyConnection.Close()
        ' Any connection left from ImportStart or an earlier packet is closed above and replaced,
        ' so each packet runs on its own connection.
        MyConnection = New SqlClient.SqlConnection(MyConnectionString)
        MyConnection.Open()

        Try
            'Default to true
            ProcessResult = True
            'Get rid of carriage returns
            Data = Data.Replace(vbCrLf, "")
            'Split up into elements - each pipe symbol starts a new command
            ParDataElements = Data.Split(New Char() {"|"c})
            'For each element in the array, process them individually
            For Each ParDataElement In ParDataElements
                ' Splitting on "|" drops the pipes and leaves empty strings for a leading pipe or
                ' for consecutive pipes; those are skipped. The pipe is put back because
                ' ImportLine rejects lines that don't start with one. For example, "|52,a,b|20,c"
                ' yields the lines "|52,a,b" and "|20,c".
                If ParDataElement <> String.Empty Then
                    ' A failed line stops the packet at once. Rows still at Synced=100, including
                    ' those written by earlier lines of this packet, are marked as failed.
                    If Not ImportLine("|" & ParDataElement, BUSDay, useTransactionCache) Then
                        'Cancel processing the rest of the file
                        MyConnection.Close()
                        MarkUnfinishedRecordsAsErrors(True)
                        ProcessResult = False
                        Return ProcessResult
                    End If
                End If
            Next
            ' This covers orders whose AMOUNT_TENDERED has arrived but whose
            ' ORDER_CLOSED_INDICATOR has not. An order already promoted, or skipped as a
            ' duplicate, is left alone.
            If Not TransactionContext Is Nothing Then
                If TransactionContext.Tendered = True Then
                    If Not TransactionContext.MarkedToSend Then
                        If Not TransactionContext.AlreadyImported Then
                            MarkReadytoSend()
                        End If
                    End If
                End If
            End If
            MyConnection.Close()
        Catch ex As SqlClient.SqlException
            MyConnection.Close()
            ProcessResult = False
            LogEvent(EventLogEntryType.Error, "ImportData - Error: {0}{1}{1}Stack:{2}", ex.Message, vbCrLf, ex.StackTrace)
            ' The connection is closed first, and MarkUnfinishedRecordsAsErrors opens a new one,
            ' so the error update runs even when the SQL failure left the original connection
            ' unusable.
            MarkUnfinishedRecordsAsErrors(True)
        Catch ex As Exception
            MyConnection.Close()
            ProcessResult = False
            LogEvent(EventLogEntryType.Error, "ImportData - Error: {0}{1}{1}Stack:{2}", ex.Message, vbCrLf, ex.StackTrace)
            MarkUnfinishedRecordsAsErrors(True)
        End Try
        MyConnection = Nothing
        Return ProcessResult
    End Function

    ''' <summary>
    ''' Parses one line that starts with "|" into fields with SplitElements and acts on the first
    ''' field, a ParMessage code. Fields are strings, and arithmetic on them relies on late-bound
    ''' conversion to Double under the thread culture. Returns True for handled, ignored, skipped
    ''' and empty lines, and False for an unknown code, a line without a leading pipe, or any
    ''' exception. Many cases read TransactionContext directly, so such a line arriving before any
    ''' context exists throws and fails.
    ''' </summary>
    Public Function ImportLine(ByVal Line As String, Optional ByVal BUSDay As String = "", Optional ByVal useTransactionCache As Boolean = False) As Boolean
        Try
            Dim ItemArray As New ArrayList
            Dim NegativeItem As Boolean
            Dim VariableElements As New ArrayList
            Dim MealElements As New ArrayList
            Dim ModifierElements As New ArrayList
            Dim ModifierElement As String
            Dim SalesQty As Double
            Dim SalesAmount As Double
            Dim RecordCount As Integer
            Dim ModCount As Integer
            Dim DiscountPercentage As String = ""
            Dim strMonth As String = ""
            Dim strDateTime As String = ""
            Dim TransactionId As Long
            Line = Line.Trim()
            If Line.Length > 0 Then
                If Line(0) = "|" Then
                    'pipe symbol marks a value
                    ItemArray = SplitElements(Line.Substring(1))
                    ' A line holding only "|" gives no fields and is accepted without effect.
                    If ItemArray.Count > 0 Then
                        NegativeItem = False
                        'Process the message and return the ParRecord Object if nessesary
                        Select Case Integer.Parse(CStr(ItemArray(0)))
                            ' Fields read: 2 minus 3 minus 4 gives the sold quantity, 3 and 4 feed
                            ' the DeletionBefore and DeletionAfter rows, 5 minus 6 minus 7 gives
                            ' the free count, 8 is the text and 9 the unit price. Every field from
                            ' 10 on is one modifier group.
                            Case ParMessage.ITEM_ORDER, ParMessage.OPEN_PRICED_ITEM, ParMessage.NON_FOOD_ITEM
                                'Dont import these records in Sales or Training mode
                                If TransactionContext.RegisterTypeRegisterType = 5 Or TransactionContext.StartOrderTldRejournal <> 0 Then
                                    GoTo SkipImport
                                End If
                                ' Example: fields 2, 3 and 4 of 5, 1 and 1 with a price of 4.50
                                ' give SalesQty 3 and SalesAmount 13.50, which is added to the
                                ' running order total.
                                SalesQty = ItemArray(2) - ItemArray(3) - ItemArray(4)
                                SalesAmount = ItemArray(9) * SalesQty
                                MxCalculatedTransactionTotalIncGST += SalesAmount

                                DoRecordImported(FileContext, TransactionContext, New ParRecordItem(SalesQty, SalesAmount, 0, ItemArray(8)))
                                ' Deleted units get their own control rows, valued at price times
                                ' count: one unit at 4.50 in field 3 gives a DeletionBefore row of
                                ' quantity 1 and value 4.50. These rows don't touch the running
                                ' total, which already leaves them out through SalesQty.
                                If ItemArray(3) <> 0 Then
                                    DoRecordImported(FileContext, TransactionContext, New ParRecordControl("6", Nothing, ItemArray(3), ItemArray(9) * ItemArray(3), 0, ItemArray(8), "DeletionBefore"))
                                End If
                                If ItemArray(4) <> 0 Then
                                    DoRecordImported(FileContext, TransactionContext, New ParRecordControl("7", Nothing, ItemArray(4), ItemArray(9) * ItemArray(4), 0, ItemArray(8), "DeletionAfter"))
                                End If

                                'If Free slices on the pizza
                                If ItemArray(5) - ItemArray(6) - ItemArray(7) <> 0 And ItemArray(9) <> 0 Then
                                    ' Free units are valued at the unit price and subtracted from
                                    ' the running total: a free count of 1 at 4.50 subtracts 4.50
                                    ' and writes a Free financial row. The condition uses And, so
                                    ' both sides are always evaluated, and a zero price writes
                                    ' nothing.
                                    SalesAmount = ItemArray(9) * (ItemArray(5) - ItemArray(6) - ItemArray(7))
                                    MxCalculatedTransactionTotalIncGST -= SalesAmount
                                    DoRecordImported(FileContext, TransactionContext, New ParRecordFinancial("F", ItemArray(5) - ItemArray(6) - ItemArray(7), SalesAmount, 0, ItemArray(8), "Free"))
                                End If
                                ' The first two and last two characters of each modifier field are
                                ' stripped before it is split, so a 10-character field keeps
                                ' characters 3 to 8. In the group, field 0 is the sign and field 1
                                ' a fallback text. From field 2 on it holds name and price pairs,
                                ' except "&", which uses groups of five.
                                For RecordCount = 10 To ItemArray.Count - 1
                                    Dim OK As Boolean = True
                                    Dim ModText As String
                                    ModText = String.Empty
                                    'Parse each of these out
                                    ModifierElements = SplitElements(ItemArray(RecordCount).Substring(2, ItemArray(RecordCount).Length - 4))
                                    Select Case ModifierElements(0)
                                        ' Each pair adds price times SalesQty to the running total
                                        ' and writes an item row. With SalesQty 2 and the pair
                                        ' ("CHEESE", 0.50), an item of quantity 2 and amount 1.00
                                        ' is written. The parent item's deletion rows are repeated
                                        ' for each modifier at the modifier's price, with type 1.
                                        Case "+"
                                            ' Standard Modifier
                                            'MODIFIER DOESN'T SEEM TO INCLUDE SALE FOR CONDIMENT - IT'S ALWAYS ONE
                                            For ModCount = 2 To ModifierElements.Count - 1 Step 2
                                                SalesAmount = ModifierElements(ModCount + 1) * SalesQty
                                                MxCalculatedTransactionTotalIncGST += SalesAmount
                                                ' A blank name falls back to field 1 and clears OK,
                                                ' which suppresses the zero-value row written after
                                                ' the Select.
                                                If ModifierElements(ModCount).trim = String.Empty Then
                                                    OK = False
                                                    ModText = ModifierElements(1)
                                                Else
                                                    ModText = ModifierElements(ModCount).trim
                                                End If
                                                DoRecordImported(FileContext, TransactionContext, New ParRecordItem(SalesQty, SalesAmount, 0, ModText))
                                                If ItemArray(3) <> 0 Then
                                                    DoRecordImported(FileContext, TransactionContext, New ParRecordControl("6", Nothing, ItemArray(3), ModifierElements(ModCount + 1) * ItemArray(3), 1, ModText, "DeletionBefore"))
                                                End If
                                                If ItemArray(4) <> 0 Then
                                                    DoRecordImported(FileContext, TransactionContext, New ParRecordControl("7", Nothing, ItemArray(4), ModifierElements(ModCount + 1) * ItemArray(4), 1, ModText, "DeletionAfter"))
                                                End If
                                            Next

                                        ' Mirror of "+". The same pairs are written with negative
                                        ' quantity and amount and subtracted from the running
                                        ' total, and the deletion rows are negated as well.
                                        Case "-"
                                            'Standard Modifier
                                            For ModCount = 2 To ModifierElements.Count - 1 Step 2
                                                SalesAmount = ModifierElements(ModCount + 1) * SalesQty
                                                MxCalculatedTransactionTotalIncGST -= SalesAmount
                                                If ModifierElements(ModCount).trim = String.Empty Then
                                                    OK = False
                                                    ModText = ModifierElements(1)
                                                Else
                                                    ModText = ModifierElements(ModCount).trim
                                                End If
                                                DoRecordImported(FileContext, TransactionContext, New ParRecordItem(-1 * SalesQty, -1 * SalesAmount, 0, ModText))
                                                'Deletions should appear as items and deletionsN
                                                If ItemArray(3) <> 0 Then
                                                    DoRecordImported(FileContext, TransactionContext, New ParRecordControl("6", Nothing, ItemArray(3), -1 * (ModifierElements(ModCount + 1) * ItemArray(3)), 1, ModText, "DeletionBefore"))
                                                End If
                                                If ItemArray(4) <> 0 Then
                                                    DoRecordImported(FileContext, TransactionContext, New ParRecordControl("7", Nothing, ItemArray(4), -1 * (ModifierElements(ModCount + 1) * ItemArray(4)), 1, ModText, "DeletionAfter"))
                                                End If
                                            Next

                                        ' No rows are written here, but OK stays True, so the
                                        ' zero-value row after the Select is still written. The
                                        ' same holds for "*", "/" and any unknown sign.
                                        Case "=" 'Is Identical to the + Case - We don't add this data

                                        ' In each group of five, the field at ModCount becomes a
                                        ' negative item at the price in ModCount+1, and the field
                                        ' at ModCount+2 a positive item at the price in
                                        ' ModCount+3; only four of the five fields are read. With
                                        ' SalesQty 1 and the group (A, 1.00, B, 1.50, x), A is
                                        ' written at -1.00 and B at +1.50, so the running total
                                        ' rises by 0.50.
                                        Case "&"
                                            'Standard Modifier
                                            For ModCount = 2 To ModifierElements.Count - 1 Step 5
                                                SalesAmount = ModifierElements(ModCount + 1) * SalesQty
                                                MxCalculatedTransactionTotalIncGST -= SalesAmount
                                                DoRecordImported(FileContext, TransactionContext, _
                                                    New ParRecordItem(-1 * SalesQty, -1 * SalesAmount, 0, ModifierElements(ModCount)))
                                                SalesAmount = ModifierElements(ModCount + 3) * SalesQty
                                                MxCalculatedTransactionTotalIncGST += SalesAmount
                                                DoRecordImported(FileContext, TransactionContext, _
                                                    New ParRecordItem(SalesQty, SalesAmount, 0, ModifierElements(ModCount + 2)))
                                            Next

                                        Case "*" 'Deprecated
                                        Case "/" 'Deprecated
                                        Case Else
                                    End Select


                                    ' Writes a zero-amount item with the parent's quantity, named
                                    ' by group field 1, for every group whose pairs all had names,
                                    ' including signs with no branch above.
                                    If OK Then
                                        DoRecordImported(FileContext, TransactionContext, _
                                            New ParRecordItem(SalesQty, 0, 0, ModifierElements(1)))

                                    End If
                                Next
                            ' The register type is stored so that the type-5 checks in later cases
                            ' of this order can see it. The RegisterType row itself is written
                            ' even for a rejournalled order.
                            Case ParMessage.REGISTER_TYPE
                                TransactionContext.RegisterTypeRegisterType = CInt(ItemArray(2))
                                DoRecordImported(FileContext, TransactionContext, New ParRecordControl("Y", Nothing, 1, 0, CInt(ItemArray(2)), "", "RegisterType"))
                            ' Fields 3 to 8 hold the year without its leading digit, then month,
                            ' day, hour, minute and second. Field 2 selects which kind of service
                            ' time this is.
                            Case ParMessage.TIME_STAMP
                                'Dont import these records in Sales or Training mode
                                If TransactionContext.RegisterTypeRegisterType = 5 Or TransactionContext.StartOrderTldRejournal <> 0 Then
                                    GoTo SkipImport
                                End If
                                Dim sDatetime As String
                                Try
                                    ' The year is padded to three digits and prefixed with 2, so
                                    ' "15" becomes "015" and then 2015. If any part is invalid,
                                    ' New Date throws, and the time is stored as an empty string
                                    ' rather than failing the line.
                                    sDatetime = Format(New Date(CInt("2" & ItemArray(3).PadLeft(3, "0")), ItemArray(4), ItemArray(5), ItemArray(6), ItemArray(7), ItemArray(8)), "dd-MMM-yyyy HH:mm:ss")
                                Catch ex As Exception
                                    sDatetime = String.Empty
                                End Try

                                ' Values 0 to 10 each write a service row with their own code
                                ' letter and description; any other value writes nothing.
                                Select Case ItemArray(2)
                                    Case "0"
                                        DoRecordImported(FileContext, TransactionContext, New ParRecordService("M", Nothing, ItemArray(2), 0, 0, sDatetime, "Miscellaneous"))
                                    Case "1"
                                        DoRecordImported(FileContext, TransactionContext, New ParRecordService("F", Nothing, ItemArray(2), 0, 0, sDatetime, "FirstItem"))
                                    Case "2"
                                        DoRecordImported(FileContext, TransactionContext, New ParRecordService("S", Nothing, ItemArray(2), 0, 0, sDatetime, "StoredOrder"))
                                    Case "3"
                                        DoRecordImported(FileContext, TransactionContext, New ParRecordService("R", Nothing, ItemArray(2), 0, 0, sDatetime, "RecalledOrder"))
                                    Case "4"
                                        DoRecordImported(FileContext, TransactionContext, New ParRecordService("A", Nothing, ItemArray(2), 0, 0, sDatetime, "AmountTender"))
                                    Case "5"
                                        DoRecordImported(FileContext, TransactionContext, New ParRecordService("C", Nothing, ItemArray(2), 0, 0, sDatetime, "ServedOrder"))
                                    Case "6"
                                        DoRecordImported(FileContext, TransactionContext, New ParRecordService("T", Nothing, ItemArray(2), 0, 0, sDatetime, "OrderTotal"))
                                    Case "7"
                                        DoRecordImported(FileContext, TransactionContext, New ParRecordService("P", Nothing, ItemArray(2), 0, 0, sDatetime, "ParkedOrder"))
                                    Case "8"
                                        DoRecordImported(FileContext, TransactionContext, New ParRecordService("O", Nothing, ItemArray(2), 0, 0, sDatetime, "OverringOrder"))
                                    Case "9" 'Assuming at this stage, that what this message is trying to keep is a store of the
                                        '9th pressings of tender - although i'm not sure at what time, 9th tender press can end the transaction.
                                        DoRecordImported(FileContext, TransactionContext, New ParRecordService("D", Nothing, ItemArray(2), 0, 0, sDatetime, "DrawerClose"))
                                    Case "10"
                                        DoRecordImported(FileContext, TransactionContext, New ParRecordService("B", Nothing, ItemArray(2), 0, 0, sDatetime, "AssemblyBump"))
                                End Select
                            ' Register and order numbers from these lines are only stored on the
                            ' context. DoRecordImported takes each record's register and POS id
                            ' from the START_ORDER_TLD fields instead.
                            Case ParMessage.REGISTER_NUMBER
                                TransactionContext.RegisterNumberRegisterNumber = CInt(ItemArray(2))
                            Case ParMessage.ORDER_NUMBER
                                TransactionContext.OrderNumberOrderNumber = CInt(ItemArray(2))
                            ' This row is skipped only for register type 5, so it is still written
                            ' for rejournalled orders. UpdateTransactionWithRefunds and
                            ' UpdateTransactionWithOverring copy rows with RecordSubType 'B', the
                            ' same letter passed here.
                            Case ParMessage.PRE_DISCOUNTED_ORDER_TOTAL
                                If TransactionContext.RegisterTypeRegisterType <> 5 Then
                                    'Control Record - type B
                                    DoRecordImported(FileContext, TransactionContext, New ParRecordControl("B", Nothing, 0, CSng(ItemArray(2)), ParMessage.PRE_DISCOUNTED_ORDER_TOTAL, "", "PreDiscountedOrderTotal"))
                                End If
                            ' The tax amount is written as a financial row only; it doesn't change
                            ' the running total used for the variance.
                            Case ParMessage.ORDER_TAX_TOTAL
                                'Dont import these records in Sales or Training mode
                                If TransactionContext.RegisterTypeRegisterType = 5 Or TransactionContext.StartOrderTldRejournal <> 0 Then
                                    GoTo SkipImport
                                End If
                                DoRecordImported(FileContext, TransactionContext, New ParRecordFinancial("T", 0, CSng(ItemArray(2)), ParMessage.ORDER_TAX_TOTAL, "", "TaxAmount"))
                            Case ParMessage.GROSS_ORDER_TOTAL
                                'Grandtotal can be on a line by itself if total was requested. or includes a number of the orders total.
                                'The real GrandTotal comes at the end of the transaction through the AMOUNT_TENDERED message
                                If ItemArray.Count > 2 Then
                                    ' Field 2 becomes the gross total. A line with fewer than
                                    ' three fields sets it to 0.
                                    GrossOrderTotal = ItemArray(2)
                                Else
                                    GrossOrderTotal = 0
                                End If

                                TransactionContext.GrossOrderTotalGrossOrderTotal = CSng(GrossOrderTotal)
                                ' For register type 5 the only row written is the Training
                                ' financial row with quantity 1. The jump skips the
                                ' GrossOrderTotal control row.
                                If TransactionContext.RegisterTypeRegisterType = 5 Then
                                    DoRecordImported(FileContext, TransactionContext, New ParRecordFinancial("M", 1, GrossOrderTotal, ParMessage.GROSS_ORDER_TOTAL, "", "Training"))
                                    'No other records are stored for Training transactions
                                    GoTo SkipImport
                                Else
                                    DoRecordImported(FileContext, TransactionContext, New ParRecordControl("Q", Nothing, 0, GrossOrderTotal, ParMessage.GROSS_ORDER_TOTAL, "", "GrossOrderTotal"))
                                End If
                            ' Only sets the flag. ProcessDataPacket checks it after the last line
                            ' of a packet and marks the rows ready if the order has not been
                            ' marked yet.
                            Case ParMessage.AMOUNT_TENDERED
                                'Transaction is completed.  Money has changed fists
                                TransactionContext.Tendered = True

                            Case ParMessage.CHANGE_AMOUNT

                            ' Closing steps, in order: the variance row, sign reversal for
                            ' refunded orders, the closed indicator, then promotion of the
                            ' Synced=100 rows. A gross of 20.00 against a computed 19.50 writes a
                            ' variance of 0.50; an exact match writes none.
                            Case ParMessage.ORDER_CLOSED_INDICATOR
                                If GrossOrderTotal - MxCalculatedTransactionTotalIncGST <> 0 Then
                                    DoRecordImported(FileContext, TransactionContext, _
                                        New ParRecordFinancial("U", 0, CSng(GrossOrderTotal - MxCalculatedTransactionTotalIncGST), ParMessage.GROSS_ORDER_TOTAL, "", "OrderTotalVariance"))
                                End If
                                ' The reversal changes only rows already in the table, so the
                                ' variance row written just above is reversed with the others,
                                ' while the closed indicator written below is not.
                                If TransactionContext.bRefund Then
                                    UpdateTransactionWithRefunds(TransactionContext.UniqueID)
                                End If
                                DoRecordImported(FileContext, TransactionContext, _
                                    New ParRecordControl("8", Nothing, 1, 0, 0, "", "OrderClosedIndicator"))
                                MarkReadytoSend()
                            ' Stores the percentage from field 6 for the later
                            ' PERCENT_DISCOUNT_TOTAL line; nothing is written. Lines with fewer
                            ' than seven fields are ignored.
                            Case ParMessage.FIXED_PERCENT_DISCOUNT
                                If TransactionContext IsNot Nothing AndAlso ItemArray.Count > 6 Then
                                    TransactionContext.FixedPercentDiscountPercentage = ItemArray(6)
                                End If
                            Case ParMessage.OPEN_PERCENT_DISCOUNT
                            Case ParMessage.FIXED_DOLLAR_DISCOUNT
                                'Dont import these records in Sales or Training mode
                                If TransactionContext.RegisterTypeRegisterType = 5 Or TransactionContext.StartOrderTldRejournal <> 0 Then
                                    GoTo SkipImport
                                End If
                                ' Field 2 is a count and field 6 a unit amount, so 2 at 1.50
                                ' subtracts 3.00 from the running total. Fields 7 and 5 are passed
                                ' to the row unchanged.
                                SalesAmount = ItemArray(2) * ItemArray(6)

                                MxCalculatedTransactionTotalIncGST -= SalesAmount
                                DoRecordImported(FileContext, TransactionContext, _
                                    New ParRecordFinancial("D", ItemArray(2), SalesAmount, ItemArray(7), ItemArray(5), "Discount"))
                            Case ParMessage.OPEN_DOLLAR_DISCOUNT
                                'Dont import these records in Sales or Training mode
                                If TransactionContext.RegisterTypeRegisterType = 5 Or TransactionContext.StartOrderTldRejournal <> 0 Then
                                    GoTo SkipImport
                                End If
                                SalesAmount = ItemArray(2) * ItemArray(6)
                                MxCalculatedTransactionTotalIncGST -= SalesAmount
                                DoRecordImported(FileContext, TransactionContext, New ParRecordFinancial("D", ItemArray(2), SalesAmount, ItemArray(7), ItemArray(5), "Discount"))
                            Case ParMessage.INSERT_ORDER_INDICATOR
                            ' The sold row uses the net quantity from fields 2 to 4 and the price
                            ' in field 9, as an item line does, but gift certificates are not
                            ' added to the running total.
                            Case ParMessage.GIFT_CERTIFICATES_SOLD
                                'Dont import these records in Sales or Training mode
                                If TransactionContext.RegisterTypeRegisterType = 5 Or TransactionContext.StartOrderTldRejournal <> 0 Then
                                    GoTo SkipImport
                                End If
                                DoRecordImported(FileContext, TransactionContext, _
                                    New ParRecordControl("1", Nothing, ItemArray(2) - ItemArray(3) - ItemArray(4), ItemArray(9) * (ItemArray(2) - ItemArray(3) - ItemArray(4)), 0, ItemArray(8), "GiftCertificateSold"))
                                ' When the free count from fields 5 to 7 is nonzero, a promo row
                                ' is written whose quantity and value repeat the sold row's, not
                                ' the free count.
                                If ItemArray(5) - ItemArray(6) - ItemArray(7) <> 0 And ItemArray(9) <> 0 Then
                                    DoRecordImported(FileContext, TransactionContext, _
                                        New ParRecordControl("J", Nothing, ItemArray(2) - ItemArray(3) - ItemArray(4), ItemArray(9) * (ItemArray(2) - ItemArray(3) - ItemArray(4)), 0, ItemArray(8), "PromoGiftCertificateSold"))
                                End If
                            Case ParMessage.ORDER_TOTALED_INDICATOR
                            ' Only register type 5 is skipped, so rejournalled orders still run
                            ' the overring. The transaction identified by UniqueID is rewritten in
                            ' the database at this point; rows of this order written after this
                            ' line are not touched by it.
                            Case ParMessage.OVERRING_PERFORMED_INDICATOR
                                'Dont import these records in Sales or Training mode
                                If TransactionContext.RegisterTypeRegisterType = 5 Then
                                    GoTo SkipImport
                                End If
                                TransactionContext.bOverring = True

                                ' Structural change.  Entire order is deleted, to prevent messing up banking
                                UpdateTransactionWithOverring(TransactionContext.UniqueID)
                            Case ParMessage.FOREIGN_CURRENCY_KEY
                            ' Field 2 is the total discount amount, and it is subtracted from the
                            ' running total. The text comes from the percentage stored by
                            ' FIXED_PERCENT_DISCOUNT when there is one, so a stored 0.15 gives
                            ' "15% DISCOUNT"; otherwise the text is empty.
                            Case ParMessage.PERCENT_DISCOUNT_TOTAL
                                'Dont import these records in Sales or Training mode
                                If TransactionContext.RegisterTypeRegisterType = 5 Or TransactionContext.StartOrderTldRejournal <> 0 Then
                                    GoTo SkipImport
                                End If
                                DiscountPercentage = String.Empty
                                SalesAmount = CDbl(ItemArray(2))
                                If TransactionContext.FixedPercentDiscountPercentage <> 0 Then
                                    DiscountPercentage = $"{CInt(TransactionContext.FixedPercentDiscountPercentage * 100)}% DISCOUNT"
                                End If

                                MxCalculatedTransactionTotalIncGST -= SalesAmount
                                DoRecordImported(FileContext, TransactionContext, _
                                    New ParRecordFinancial("D", 0, CSng(SalesAmount), 23, DiscountPercentage, "Discount"))


                            ' Like the other tender rows, this one leaves the running total alone.
                            Case ParMessage.CREDIT_CARD_KEY
                                'Dont import these records in Sales or Training mode
                                If TransactionContext.RegisterTypeRegisterType = 5 Or TransactionContext.StartOrderTldRejournal <> 0 Then
                                    GoTo SkipImport
                                End If
                                'ItemArray(4) is the charge number placed on the bill - and ItemArray(2) is the total value of the transaction
                                DoRecordImported(FileContext, TransactionContext, New ParRecordControl("X", Nothing, ItemArray(2), ItemArray(4), 0, ItemArray(3), "CreditCardKey"))
                            Case ParMessage.FIXED_MANAGER_PERCENT_DISCOUNT
                            Case ParMessage.OPEN_MANAGER_PERCENT_DISCOUNT
                            Case ParMessage.FIXED_MANAGER_DOLLAR_DISCOUNT
                            Case ParMessage.OPEN_MANAGER_DOLLAR_DISCOUNT
                            Case ParMessage.FIXED_PLUS_PERCENT_MARKUP
                            Case ParMessage.OPEN_PLUS_PERCENT_MARKUP
                            Case ParMessage.PLUS_PERCENT_TOTAL
                                ' The markup total is kept on the context only; no row is written
                                ' and the running total doesn't change.
                                TransactionContext.PlusPercentTotalPlusPercentMarkupTotal = CSng(ItemArray(2))
                            Case ParMessage.ORDER_PHONED_IN_INDICATOR
                            ' Only flags the order. The sign reversal itself happens at
                            ' ORDER_CLOSED_INDICATOR.
                            Case ParMessage.REFUNDED_ORDER_INDICATOR
                                'Dont import these records in Sales or Training mode
                                If TransactionContext.RegisterTypeRegisterType = 5 Or TransactionContext.StartOrderTldRejournal <> 0 Then
                                    GoTo SkipImport
                                End If
                                TransactionContext.bRefund = True
                            Case ParMessage.SOLD_ORDER_WASTED_INDICATOR
                                'Dont import these records in Sales or Training mode
                                If TransactionContext.RegisterTypeRegisterType = 5 Or TransactionContext.StartOrderTldRejournal <> 0 Then
                                    GoTo SkipImport
                                End If
                                TransactionContext.bSoldWaste = True
                            Case ParMessage.UNSOLD_ORDER_WASTED_INDICATOR
                                'Dont import these records in Sales or Training mode
                                If TransactionContext.RegisterTypeRegisterType = 5 Or TransactionContext.StartOrderTldRejournal <> 0 Then
                                    GoTo SkipImport
                                End If
                                TransactionContext.bUnSoldWaste = True
                            ' Fixed and open voucher rows both take their quantity from field 2,
                            ' amount from field 4 and text from field 3, and leave the running
                            ' total alone.
                            Case ParMessage.FIXED_VOUCHER_KEY
                                'Dont import these records in Sales or Training mode
                                If TransactionContext.RegisterTypeRegisterType = 5 Or TransactionContext.StartOrderTldRejournal <> 0 Then
                                    GoTo SkipImport
                                End If
                                'ItemArray(4) is the charge number placed on the bill - and ItemArray(2) is the total value of the transaction
                                DoRecordImported(FileContext, TransactionContext, New ParRecordControl("4", Nothing, ItemArray(2), ItemArray(4), 0, ItemArray(3), "FixedVoucherKey"))
                            Case ParMessage.OPEN_VOUCHER_KEY
                                'Dont import these records in Sales or Training mode
                                If TransactionContext.RegisterTypeRegisterType = 5 Or TransactionContext.StartOrderTldRejournal <> 0 Then
                                    GoTo SkipImport
                                End If
                                'ItemArray(4) is the charge number placed on the bill - and ItemArray(2) is the total value of the transaction
                                DoRecordImported(FileContext, TransactionContext, New ParRecordControl("K", Nothing, ItemArray(2), ItemArray(4), 0, ItemArray(3), "OpenVoucherKey"))
                            ' The excess amount from field 2 is written with quantity 0.
                            Case ParMessage.VOUCHER_EXCESS
                                'Dont import these records in Sales or Training mode
                                If TransactionContext.RegisterTypeRegisterType = 5 Or TransactionContext.StartOrderTldRejournal <> 0 Then
                                    GoTo SkipImport
                                End If
                                DoRecordImported(FileContext, TransactionContext, New ParRecordControl("E", Nothing, 0, ItemArray(2), 0, "", "VoucherExcess"))

                            Case ParMessage.FIXED_LIMITED_PERCENT_DISCOUNT
                            Case ParMessage.OPEN_LIMITED_PERCENT_DISCOUNT
                            Case ParMessage.FIXED_LIMITED_MANAGER_PERCENT_DISCOUNT
                            Case ParMessage.OPEN_LIMITED_MANAGER_PERCENT_DISCOUNT
                            Case ParMessage.PARKED_ORDER_INDICATOR
                            Case ParMessage.CREW_OVERRING_INDICATOR
                            ' The value is field 2 times field 4, so 2 certificates at 10.00 give
                            ' 20.00; the text comes from field 3.
                            Case ParMessage.GIFT_CERTIFICATES_REDEEMED
                                'Dont import these records in Sales or Training mode
                                If TransactionContext.RegisterTypeRegisterType = 5 Or TransactionContext.StartOrderTldRejournal <> 0 Then
                                    GoTo SkipImport
                                End If
                                DoRecordImported(FileContext, TransactionContext, _
                                    New ParRecordControl("G", Nothing, ItemArray(2), ItemArray(2) * ItemArray(4), 0, ItemArray(3), "GiftCertificateRedeemed"))
                            Case ParMessage.GST_TAX_TOTAL
                            Case ParMessage.CASHIER_LOGGED_IN
                                ' Only a cashier line arriving before the header sets the clerk
                                ' and writes the header. Later cashier lines in the same order are
                                ' ignored, and every record written afterwards takes its clerk
                                ' from the context.
                                If Not TransactionContext.HeaderImported Then
                                    TransactionContext.CashierLoggedInEmployeeNumber = CInt(ItemArray(2))
                                    TransactionContext.CashierLoggedInEmployeeName = ItemArray(3)
                                    'Create a header
                                    DoRecordImported(FileContext, TransactionContext, New ParRecordHeader)
                                End If
                            Case ParMessage.PROVINCIAL_TAX_FCN
                            Case ParMessage.PROVINCIAL_TAX_BWS
                            ' Field 2 is the tender type and is also mapped to its name for the
                            ' text, so 4 becomes VISA. The amount comes from field 3.
                            Case ParMessage.EFT_TENDER_KEY
                                'Dont import these records in Sales or Training mode
                                If TransactionContext.RegisterTypeRegisterType = 5 Or TransactionContext.StartOrderTldRejournal <> 0 Then
                                    GoTo SkipImport
                                End If
                                DoRecordImported(FileContext, TransactionContext, _
                                    New ParRecordControl("0", Nothing, 0, ItemArray(3), ItemArray(2), MapEFTTenderKeyType(ItemArray(2)), "EFTTenderKey"))

                            ' Combo meals follow the item layout, but their deletion rows are
                            ' valued at the net price from GetNetValue rather than the gross
                            ' price, and use type 3.
                            Case ParMessage.COMBO_MEAL
                                'Dont import these records in Sales or Training mode
                                If TransactionContext.RegisterTypeRegisterType = 5 Or TransactionContext.StartOrderTldRejournal <> 0 Then
                                    GoTo SkipImport
                                End If
                                SalesQty = ItemArray(2) - ItemArray(3) - ItemArray(4)
                                SalesAmount = ItemArray(9) * SalesQty
                                MxCalculatedTransactionTotalIncGST += SalesAmount

                                DoRecordImported(FileContext, TransactionContext, New ParRecordItem(SalesQty, SalesAmount, 0, ItemArray(8)))
                                If ItemArray(3) <> 0 Then
                                    ' A price of 11.00 gives a net of 10.00, so one unit in field
                                    ' 3 writes a DeletionBefore row of 10.00.
                                    DoRecordImported(FileContext, TransactionContext, New ParRecordControl("6", Nothing, ItemArray(3), GetNetValue(ItemArray(9)) * ItemArray(3), 3, ItemArray(8), "DeletionBefore"))
                                End If

                                If ItemArray(4) <> 0 Then
                                    DoRecordImported(FileContext, TransactionContext, New ParRecordControl("7", Nothing, ItemArray(4), GetNetValue(ItemArray(9)) * ItemArray(4), 3, ItemArray(8), "DeletionAfter"))
                                End If

                                'If Free slices on the meal
                                If ItemArray(5) - ItemArray(6) - ItemArray(7) <> 0 And ItemArray(9) <> 0 Then
                                    SalesAmount = ItemArray(9) * (ItemArray(5) - ItemArray(6) - ItemArray(7))
                                    MxCalculatedTransactionTotalIncGST -= SalesAmount
                                    DoRecordImported(FileContext, TransactionContext, New ParRecordFinancial("F", ItemArray(5) - ItemArray(6) - ItemArray(7), SalesAmount, 0, ItemArray(8), "Free"))
                                End If

                                ' Each group is wrapped in its own Try, so a malformed group is
                                ' logged as a warning while the remaining groups, and the line
                                ' itself, still succeed.
                                For RecordCount = 10 To ItemArray.Count - 1
                                    Try

                                        ' Bracketed sub-elements are moved out of MealElements
                                        ' first, so they can't shift the positional fields 0 to 3
                                        ' of the meal component.
                                        MealElements = SplitElements(ItemArray(RecordCount).Substring(2, ItemArray(RecordCount).Length - 4))
                                        'Pre remove all declutter items
                                        VariableElements.Clear()
                                        For Each ModifierElement In MealElements
                                            If Left(ModifierElement, 1) = "[" And Right(ModifierElement, 1) = "]" Then
                                                VariableElements.Add(ModifierElement)
                                            End If
                                        Next
                                        For Each ModifierElement In VariableElements
                                            MealElements.Remove(ModifierElement)
                                        Next
                                        ' In the meal component, field 0 is the sign, 1 a quantity
                                        ' multiplier, 2 the text and 3 a price per meal. "0", "+"
                                        ' and "=" write an item of quantity field 1 times
                                        ' SalesQty, so a multiplier of 1 with SalesQty 2 gives
                                        ' quantity 2. "-" and other signs write nothing.
                                        Select Case MealElements(0)
                                            Case "0"
                                                SalesAmount = MealElements(3) * SalesQty
                                                MxCalculatedTransactionTotalIncGST += SalesAmount
                                                DoRecordImported(FileContext, TransactionContext, _
                                                    New ParRecordItem(MealElements(1) * SalesQty, SalesAmount, 0, MealElements(2)))


                                            Case "+", "="
                                                SalesAmount = MealElements(3) * SalesQty
                                                MxCalculatedTransactionTotalIncGST += SalesAmount
                                                DoRecordImported(FileContext, TransactionContext, _
                                                    New ParRecordItem(MealElements(1) * SalesQty, SalesAmount, 0, MealElements(2)))

                                            Case "-"
                                                'Standard Modifier
                                            Case Else
                                        End Select
                                        ' Bracketed modifiers, with their brackets removed by Mid,
                                        ' follow the item modifier rules, except that "=" counts
                                        ' like "+" here and no zero-value row follows.
                                        For Each ModifierElement In VariableElements
                                            ModifierElements = SplitElements(Mid(ModifierElement, 2, ModifierElement.Length - 2))
                                            Select Case ModifierElements(0)
                                                Case "+", "="
                                                    ' Standard Modifier
                                                    'MODIFIER DOESN'T SEEM TO INCLUDE SALE FOR CONDIMENT - IT'S ALWAYS ONE
                                                    For ModCount = 2 To ModifierElements.Count - 1 Step 2
                                                        SalesAmount = ModifierElements(ModCount + 1) * SalesQty
                                                        MxCalculatedTransactionTotalIncGST += SalesAmount
                                                        DoRecordImported(FileContext, TransactionContext, _
                                                            New ParRecordItem(SalesQty, SalesAmount, 0, ModifierElements(ModCount)))

                                                    Next

                                                Case "-"
                                                    'Standard Modifier
                                                    For ModCount = 2 To ModifierElements.Count - 1 Step 2
                                                        SalesAmount = ModifierElements(ModCount + 1) * SalesQty
                                                        MxCalculatedTransactionTotalIncGST -= SalesAmount
                                                        DoRecordImported(FileContext, TransactionContext, New ParRecordItem(-SalesQty, -1 * SalesAmount, 0, ModifierElements(ModCount)))
                                                    Next

                                                Case "&"
                                                    'Standard Modifier
                                                    For ModCount = 2 To ModifierElements.Count - 1 Step 5
                                                        SalesAmount = ModifierElements(ModCount + 1) * SalesQty
                                                        MxCalculatedTransactionTotalIncGST -= SalesAmount
                                                        DoRecordImported(FileContext, TransactionContext, _
                                                            New ParRecordItem(-SalesQty, -1 * SalesAmount, 0, ModifierElements(ModCount)))
                                                        SalesAmount = ModifierElements(ModCount + 3) * SalesQty
                                                        MxCalculatedTransactionTotalIncGST += SalesAmount
                                                        DoRecordImported(FileContext, TransactionContext, _
                                                            New ParRecordItem(SalesQty, SalesAmount, 0, ModifierElements(ModCount + 2)))
                                                    Next
                                            End Select

                                        Next

                                    Catch ex As Exception
                                        LogEvent("PAR Import (Combo Meal) error: " & ex.Message & vbCrLf & "Line: " & Line & vbCrLf & "Modifier: " & ItemArray(RecordCount), EventLogEntryType.Warning, 0)
                                    End Try

                                Next
                            ' The store id is kept on FileContext; nothing is written.
                            Case ParMessage.STORE_ID
                                FileContext.StoreIdStore = ItemArray(2)

                            ' Fields used: 2 weekday, 3 year, 4 month, 5 day, 6 to 8 time. The
                            ' month number becomes its MonthName abbreviation, and the parts are
                            ' joined as day-month-year time text, parsed with CDate and formatted
                            ' again for the database.
                            Case ParMessage.START_OF_BUSINESS
                                'StartOfBusiness
                                strMonth = MonthName(ItemArray(4), True)
                                strDateTime = Format(CDate(ItemArray(5).ToString & "-" & strMonth & "-" & ItemArray(3).ToString & " " & ItemArray(6).ToString & ":" & ItemArray(7).ToString & ":" & ItemArray(8).ToString), "dd-MMM-yyyy HH:mm:ss")
                                ' A duplicate leaves through Exit Select, so the line returns True
                                ' without changing TransactionContext. Otherwise a new id for the
                                ' control transaction is drawn from the stored procedure.
                                If CheckUnique(MyEntityId, strDateTime, "StartOfBusiness", BUSDay, useTransactionCache) Then
                                    TransactionId = SqlExecuteScalar("Execute qryRENVATECStoreInfo_GetUniqueID ")
                                Else
                                    Exit Select
                                End If
                                ' The new context has order number 0, so the header and control
                                ' row are written with POS id 0, the value the CheckUnique query
                                ' looks for.
                                TransactionContext = New ParContextTransaction(TransactionId)
                                TransactionContext.StartOrderTldOrderNumber = 0
                                TransactionContext.StartOrderTldRegister = 0
                                TransactionContext.StartOrderTldType = 0
                                TransactionContext.StartOrderTldTldStart = 0
                                TransactionContext.StartOrderTldRejournal = 0
                                FileContext.StartOfBusinessWeekDay = ItemArray(2)
                                FileContext.StartOfBusinessYear = ItemArray(3)
                                FileContext.StartOfBusinessMonth = ItemArray(4)
                                FileContext.StartOfBusinessDay = ItemArray(5)
                                FileContext.StartOfBusinessHour = ItemArray(6)
                                FileContext.StartOfBusinessMinute = ItemArray(7)
                                FileContext.StartOfBusinessSecond = ItemArray(8)
                                'Create a header
                                DoRecordImported(FileContext, TransactionContext, New ParRecordHeader)
                                ' The control row carries its own date. DoRecordImported leaves
                                ' PollDate alone for StartOfBusiness, so the business time, not
                                ' the block date, is stored and later matched by CheckUnique.
                                DoRecordImported(FileContext, TransactionContext, New ParRecordControl("SOD", CDate(strDateTime), 0, 0, 0, "", "StartOfBusiness"))
                                ' Control transactions are promoted as soon as their rows are
                                ' written, instead of waiting for an order close.
                                MarkReadytoSend()

                            ' Same steps as START_OF_BUSINESS with the EndOfBusiness description.
                            ' Its fields are written into the same StartOfBusiness members of
                            ' FileContext.
                            Case ParMessage.END_OF_BUSINESS
                                'EndOfBusiness
                                strMonth = MonthName(ItemArray(4), True)
                                'Format the datetime in this manner, so that it can be cast to the db
                                strDateTime = Format(CDate(ItemArray(5).ToString & "-" & strMonth & "-" & ItemArray(3).ToString & " " & ItemArray(6).ToString & ":" & ItemArray(7).ToString & ":" & ItemArray(8).ToString), "dd-MMM-yyyy HH:mm:ss")
                                If CheckUnique(MyEntityId, strDateTime, "EndOfBusiness", BUSDay, useTransactionCache) Then
                                    TransactionId = SqlExecuteScalar("Execute qryRENVATECStoreInfo_GetUniqueID ")
                                Else
                                    Exit Select
                                End If
                                TransactionContext = New ParContextTransaction(TransactionId)
                                TransactionContext.StartOrderTldOrderNumber = 0
                                TransactionContext.StartOrderTldRegister = 0
                                TransactionContext.StartOrderTldType = 0
                                TransactionContext.StartOrderTldTldStart = 0
                                TransactionContext.StartOrderTldRejournal = 0
                                FileContext.StartOfBusinessWeekDay = ItemArray(2)
                                FileContext.StartOfBusinessYear = ItemArray(3)
                                FileContext.StartOfBusinessMonth = ItemArray(4)
                                FileContext.StartOfBusinessDay = ItemArray(5)
                                FileContext.StartOfBusinessHour = ItemArray(6)
                                FileContext.StartOfBusinessMinute = ItemArray(7)
                                FileContext.StartOfBusinessSecond = ItemArray(8)
                                'Create a header
                                DoRecordImported(FileContext, TransactionContext, New ParRecordHeader)
                                DoRecordImported(FileContext, TransactionContext, _
                                    New ParRecordControl("EOD", CDate(strDateTime), 0, 0, 0, "", "EndOfBusiness"))

                                MarkReadytoSend()
                            Case ParMessage.PAID_ON_CASHIER
                            Case ParMessage.TRAY_START
                                TransactionContext.TrayStartTrayNumber = CInt(ItemArray(2))
                            Case ParMessage.TRAY_RECEIPT_DONE
                            Case ParMessage.ORDER_RECEIPT_DONE
                            Case ParMessage.REGISTER_REBOOTED
                            Case ParMessage.PROCESSING_ABORTED
                            Case ParMessage.TLD_SUMMARY
                            Case ParMessage.VAT_GROUP_TAX
                            Case ParMessage.CREDIT_REDEMPTION
                            Case ParMessage.PERCENT_LOYALTY_DISCOUNT
                            Case ParMessage.DOLLAR_LOYALTY_DISCOUNT
                            Case ParMessage.MENU_ITEM
                            Case ParMessage.MENU_KEY
                            Case ParMessage.MENU_MODIFIER
                            Case ParMessage.MENU_SPEED_KEY
                            Case ParMessage.MENU_PERCENT_DISCOUNT
                            Case ParMessage.MENU_DOLLAR_DISCOUNT
                            Case ParMessage.MENU_CURRENCY
                            Case ParMessage.MENU_CONDIMENT
                            Case ParMessage.MENU_PERCENT_MARKUP
                            Case ParMessage.MENU_VOUCHER
                            Case ParMessage.MENU_GIFT_SOLD
                            Case ParMessage.MENU_GIFT_REDEEMED
                            Case ParMessage.PARAMETER_VAT_RATE
                            Case ParMessage.PARAMETER_PROVINCIAL
                            Case ParMessage.PARAMETER_US_TABLES
                            Case ParMessage.PARAMETER_TAX_DESTINATIONS
                            Case ParMessage.PARAMETER_GENERAL
                            Case ParMessage.GUEST_RECEIPT
                            Case ParMessage.GUEST_RECEIPT_DOUBLE_WIDE
                            Case ParMessage.POS_RECEIPT_LITERALS
                            Case ParMessage.POS_SALES
                            Case ParMessage.POS_COUPON
                            Case ParMessage.POS_LOYALTY_DISCOUNT
                            Case ParMessage.POS_FOREIGN_CURRENCY
                            ' The block date becomes the PollDate of most records and part of the
                            ' order duplicate key, so this line must come before the orders of its
                            ' block.
                            Case ParMessage.BLOCK_SEQUENCER
                                FileContext.BlockSequencerSequence = CInt(ItemArray(2))
                                FileContext.BlockSequencerDate = ParTldParse.DateTime(CStr(ItemArray(3)))
                            Case ParMessage.POS_GIFT_REDEEMED
                            Case ParMessage.LOYALTY_CARD
                                'Dont import these records in Sales or Training mode
                                If TransactionContext.RegisterTypeRegisterType = 5 Or TransactionContext.StartOrderTldRejournal <> 0 Then
                                    GoTo SkipImport
                                End If
                                DoRecordImported(FileContext, TransactionContext, New ParRecordControl("L", Nothing, 0, 0, 0, ItemArray(2), "LoyaltyCard"))
                            Case ParMessage.FAMILY_GROUP_NAME
                            Case ParMessage.SUGGESTIVE_SELL_NAME
                            Case ParMessage.CONCEPT_NAME
                            Case ParMessage.WHO_WHEN_WHERE
                            Case ParMessage.POS_SALES_LITERALS
                            Case ParMessage.BLOCK_END
                            Case ParMessage.POS_VOUCHER
                            Case ParMessage.POS_GIFT_SOLD
                            Case ParMessage.POS_PRE_VAT
                            ' Only recorded on FileContext; nothing is written.
                            Case ParMessage.FILE_VALIDATION
                                FileContext.FileValidationDate = ParTldParse.DateTime(CStr(ItemArray(2)))
                                FileContext.FileValidationStore = ItemArray(3)
                            Case ParMessage.MENU_CREDIT
                            Case ParMessage.POS_CREDIT
                            Case ParMessage.POS_NATIVE
                            Case ParMessage.GUEST_RECEIPT_FOOTER
                            Case ParMessage.GUEST_RECEIPT_FOOTER_DBLW
                            Case ParMessage.OFFLINE_SALES_INDICATOR
                            Case ParMessage.COLOMBIA_ORDER_NUMBER_TLD
                            Case ParMessage.COLOMBIA_GUEST_RECEIPT_TLD
                            Case ParMessage.START_ORDER_TLD
                                'Cannot start an order if an order is in progress for this register/order
                                'Once the order is started, this transaction is to be used for all relevant data.
                                'A new one must be created when a message 5,1,18 is encountered.
                                'A second instance of this transaction must not be created.
                                MarkUnfinishedRecordsAsErrors()
                                ' Both totals are reset here, so an order without its own
                                ' GROSS_ORDER_TOTAL line is compared against 0.
                                MxCalculatedTransactionTotalIncGST = 0.0#
                                GrossOrderTotal = 0.0#
                                ' The context is created before the duplicate check because the
                                ' check reads the order number and register from it. UniqueID is
                                ' assigned below only when the order is new.
                                TransactionContext = New ParContextTransaction(0)
                                ' Fields 2 to 6 hold the order number, register, type, start value
                                ' and rejournal value. A nonzero rejournal value makes most later
                                ' cases of this order skip their rows.
                                TransactionContext.StartOrderTldOrderNumber = CInt(ItemArray(2))
                                TransactionContext.StartOrderTldRegister = CInt(ItemArray(3))
                                TransactionContext.StartOrderTldType = CInt(ItemArray(4))
                                TransactionContext.StartOrderTldTldStart = CInt(ItemArray(5))
                                TransactionContext.StartOrderTldRejournal = CInt(ItemArray(6))
                                ' A cache hit marks the order as already imported without a
                                ' database query. DoRecordImported then skips every record of the
                                ' order and raises RecordSkipped.
                                If CheckTransactionCache(TransactionContext, FileContext, BUSDay, useTransactionCache) Then
                                    TransactionContext.AlreadyImported = True
                                    GoTo SkipImport
                                Else
                                    Dim params As New ArrayList
                                    params.Add(New KeyValue("@EntityID", MyEntityId))
                                    params.Add(New KeyValue("@RegisterID", TransactionContext.StartOrderTldRegister))
                                    params.Add(New KeyValue("@PollDate", FileContext.BlockSequencerDate.ToString("dd-MMM-yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture)))
                                    params.Add(New KeyValue("@POSTransactionID", TransactionContext.StartOrderTldOrderNumber))
                                    ' Matches headers already at Synced 0 or 1 with the same order
                                    ' number, block date, store and register. Rows still at 100 or
                                    ' 10 don't count, so an order that failed earlier is imported
                                    ' again.
                                    LastTransactionID = SqlExecuteScalar("SELECT COALESCE(MAX(POSTransactionID), -1) FROM [tbSalesMain] WHERE (POSTransactionID = @POSTransactionID) AND (CONVERT(DATETIME,PollDate) = CONVERT(DATETIME,@PollDate)) AND (EntityID = @EntityID) AND (RegisterID = @RegisterID) AND (RecordType = 'H') AND (Synced=1 OR Synced=0)", params)
                                    If LastTransactionID <> -1 Then
                                        'THIS TRANSACTION IS DUPLICATED - WE HAVE ALREADY IMPORTED
                                        TransactionContext.AlreadyImported = True

                                        'Transaction is now cached
                                        CacheTransaction(TransactionContext, FileContext, BUSDay, useTransactionCache)

                                        'DO NOT IMPORT THESE RECORDS TWICE
                                        GoTo SkipImport
                                    Else
                                        'THIS TRANSACTION IS UNIQUE
                                        'GET A UNIQUE ID FOR THE TRANSACTION HEADER
                                        TransactionContext.UniqueID = SqlExecuteScalar("Execute qryRENVATECStoreInfo_GetUniqueID ")
                                    End If
                                End If
                            ' Drawer pull fields: 2 register, 3 text, 4 amount, 7 the cashier
                            ' name. The date comes from field 10 year, 11 month, 12 day and 13 to
                            ' 15 time.
                            Case ParMessage.DRAWER_PULL_TLD
                                'A cashier closes his/her drawer
                                strMonth = MonthName(ItemArray(11), True)
                                'Format the datetime in this manner, so that it can be cast to the db
                                strDateTime = Format(CDate(ItemArray(12).ToString & "-" & strMonth & "-" & ItemArray(10).ToString & " " & ItemArray(13).ToString & ":" & ItemArray(14).ToString & ":" & ItemArray(15).ToString), "dd-MMM-yyyy HH:mm:ss")
                                'Checking whether the item is already in transaction data when run data come back after ARO file.
                                If CheckUnique(MyEntityId, strDateTime, "DrawerPull", BUSDay, useTransactionCache) Then
                                    ' This uniqueness check ignores the clerk, so two drawer pulls
                                    ' for the store at the same second count as one.
                                    TransactionId = SqlExecuteScalar("Execute qryRENVATECStoreInfo_GetUniqueID ")
                                Else
                                    Exit Select
                                End If
                                TransactionContext = New ParContextTransaction(TransactionId)
                                TransactionContext.StartOrderTldOrderNumber = 0
                                TransactionContext.StartOrderTldRegister = CInt(ItemArray(2))
                                TransactionContext.StartOrderTldType = 0
                                TransactionContext.StartOrderTldTldStart = 0
                                TransactionContext.StartOrderTldRejournal = 0
                                TransactionContext.CashierLoggedInEmployeeName = CStr(ItemArray(7))
                                TransactionContext.CashierLoggedInEmployeeNumber = 0
                                'Create a header
                                DoRecordImported(FileContext, TransactionContext, New ParRecordHeader)
                                ' The context's clerk number is set to 0, and the name from field
                                ' 7 is passed in the record itself. DoRecordImported does not
                                ' overwrite the clerk fields for DrawerPull.
                                DoRecordImported(FileContext, TransactionContext, New ParRecordControl("5", CDate(strDateTime), 1, CSng(ItemArray(4)), 0, CStr(ItemArray(3)), "DrawerPull", 0, CStr(ItemArray(7))))
                                MarkReadytoSend()

                            ' Miscellaneous income and paid out both write a control row with the
                            ' amount from field 4 and the text from field 3, and leave the running
                            ' total alone.
                            Case ParMessage.MISCELLANEOUS_INCOME_TLD
                                'Dont import these records in Sales or Training mode
                                If TransactionContext.RegisterTypeRegisterType = 5 Or TransactionContext.StartOrderTldRejournal <> 0 Then
                                    GoTo SkipImport
                                End If
                                DoRecordImported(FileContext, TransactionContext, New ParRecordControl("2", Nothing, 0, CSng(ItemArray(4)), 0, CStr(ItemArray(3)), "MiscellaneousIncome"))

                            Case ParMessage.PAID_OUT_TLD
                                'Paid_Out TLD - section 4.5.19
                                'Dont import these records in Sales or Training mode
                                If TransactionContext.RegisterTypeRegisterType = 5 Or TransactionContext.StartOrderTldRejournal <> 0 Then
                                    GoTo SkipImport
                                End If
                                DoRecordImported(FileContext, TransactionContext, New ParRecordControl("U", Nothing, 0, CSng(ItemArray(4)), 0, CStr(ItemArray(3)), "PaidOut"))
                            Case ParMessage.ORDER_CLEARED_TLD
                            Case ParMessage.TRAY_TOTAL_TLD
                            Case ParMessage.CREDIT_TRANSACTION
                            Case ParMessage.RUC_USER_TAX_ID_TLD
                            Case ParMessage.RUC_CUSTOMER_NAME_TLD
                            Case ParMessage.ANNUAL_TICKET_TLD
                            Case ParMessage.TANDEM_ORDER_TLD
                            Case ParMessage.STAGING_ORDER
                            Case ParMessage.STAGING_MAKE
                            Case ParMessage.STAGING_WASTE_REQ
                            Case ParMessage.STAGING_WASTE
                            Case ParMessage.STAGING_MODE
                            Case ParMessage.STAGING_DISTRIBUTION
                            ' Shift close uses the drawer pull date layout and the same clerk-less
                            ' uniqueness check. Fields 6 and 7 go into the control row, and the
                            ' context's cashier fields are not set here.
                            Case ParMessage.SHIFT_CLOSE
                                'A cashier closes his/her shift
                                strMonth = MonthName(ItemArray(11), True)
                                'Format the datetime in this manner, so that it can be cast to the db
                                strDateTime = Format(CDate(ItemArray(12).ToString & "-" & strMonth & "-" & ItemArray(10).ToString & " " & ItemArray(13).ToString & ":" & ItemArray(14).ToString & ":" & ItemArray(15).ToString), "dd-MMM-yyyy HH:mm:ss")
                                'Checking whether the item is already in transaction data when run data come back after ARO file.
                                If CheckUnique(MyEntityId, strDateTime, "ShiftClose", BUSDay, useTransactionCache) Then
                                    TransactionId = SqlExecuteScalar("Execute qryRENVATECStoreInfo_GetUniqueID ")
                                Else
                                    Exit Select
                                End If
                                TransactionContext = New ParContextTransaction(TransactionId)
                                TransactionContext.StartOrderTldOrderNumber = 0
                                TransactionContext.StartOrderTldRegister = CInt(ItemArray(2))
                                TransactionContext.StartOrderTldType = 0
                                TransactionContext.StartOrderTldTldStart = 0
                                TransactionContext.StartOrderTldRejournal = 0
                                'Create a header
                                DoRecordImported(FileContext, TransactionContext, New ParRecordHeader)
                                DoRecordImported(FileContext, TransactionContext, New ParRecordControl("H", CDate(strDateTime), 0, 0, 0, "", "ShiftClose", CInt(ItemArray(6)), CStr(ItemArray(7))))
                                MarkReadytoSend()

                            Case ParMessage.CREDIT_ORDER_REFUND_TLD
                            Case ParMessage.CREDIT_CARD_INFO_TLD
                                'Too much information to lump into the transactional record - instead we should handle this within
                                'the credit card processor, and link back to the transaction.
                            Case ParMessage.CREDIT_TRANSACTION_ID_TLD
                            Case ParMessage.RECEIPT_ORDER_NUMBER_TLD
                            Case ParMessage.DEBIT_CARD_CASH_BACK_TLD
                            Case ParMessage.GIFT_CARD_BALANCE_TLD
                            Case ParMessage.GIFT_CARD_DATA_TLD
                            Case ParMessage.GIFT_CARD_ISSUE_TLD
                            Case ParMessage.ASSEMBLY_RECALL_TLD
                            Case ParMessage.TIME_CHANGE_TLD
                            Case ParMessage.BATCH_CLOSE_REQUEST
                            Case ParMessage.BATCH_CLOSE_STATUS
                            Case ParMessage.UNJOURNALED_ORDER_TLD
                            ' Rounding is written as a financial row carrying the message's own
                            ' code 142; it is not added to the running total.
                            Case ParMessage.LCU_ROUNDING_TLD
                                'Dont import these records in Sales or Training mode
                                If TransactionContext.RegisterTypeRegisterType = 5 Or TransactionContext.StartOrderTldRejournal <> 0 Then
                                    GoTo SkipImport
                                End If
                                'Range 1 to 49 => 0c, 50 to 99 => 50c
                                DoRecordImported(FileContext, TransactionContext, New ParRecordFinancial("9", 0, CSng(ItemArray(2)), 142, "", "Rounding"))

                            ' Accepted without writing anything.
                            Case ParMessage.VAT_TAX_REDUCTION
                                'VAT Tax when an item is discounted

                            Case ParMessage.CASHIER_SHIFT_TLD
                                ' The year comes from field 4, padded and prefixed with 2; month
                                ' to second come from fields 5 to 9. An invalid part throws here
                                ' and fails the whole line, unlike TIME_STAMP, which catches it.
                                strDateTime = Format(New Date(CInt("2" + ItemArray(4).PadLeft(3, "0")), CInt(ItemArray(5)), CInt(ItemArray(6)), CInt(ItemArray(7)), CInt(ItemArray(8)), CInt(ItemArray(9))), "dd-MMM-yyyy HH:mm:ss")
                                ' This uniqueness check includes the clerk from field 2, so
                                ' several cashiers closing at the same time are each imported.
                                If CheckUnique(MyEntityId, strDateTime, "CashierClose", CInt(ItemArray(2)), BUSDay, useTransactionCache) Then
                                    TransactionId = SqlExecuteScalar("Execute qryRENVATECStoreInfo_GetUniqueID ")
                                Else
                                    Exit Select
                                End If
                                TransactionContext = New ParContextTransaction(TransactionId)
                                TransactionContext.StartOrderTldOrderNumber = 0
                                TransactionContext.StartOrderTldRegister = 0
                                TransactionContext.StartOrderTldType = 0
                                TransactionContext.StartOrderTldTldStart = 0
                                TransactionContext.StartOrderTldRejournal = 0
                                TransactionContext.CashierLoggedInEmployeeNumber = CInt(ItemArray(2))
                                TransactionContext.CashierLoggedInEmployeeName = CStr(ItemArray(3))
                                ' Changing BlockSequencerDate makes DoRecordImported stamp the
                                ' header and the CashierClose row with the close time. The
                                ' block date is restored afterwards for later orders.
                                Dim BlockDate As Date = FileContext.BlockSequencerDate
                                FileContext.BlockSequencerDate = CDate(strDateTime)
                                'Create a header
                                DoRecordImported(FileContext, TransactionContext, New ParRecordHeader)
                                ' Fields 10 and 11 give the row's quantity and amount.
                                DoRecordImported(FileContext, TransactionContext, New ParRecordControl("CCL", Nothing, CSng(ItemArray(10)), CSng(ItemArray(11)), 0, "", "CashierClose"))
                                FileContext.BlockSequencerDate = BlockDate
                                MarkReadytoSend()

                            Case ParMessage.CASHIER_MISC_TLD
                            Case ParMessage.CASHIER_FOREIGN_TLD
                            Case ParMessage.CASHIER_DISCOUNT_TLD
                            Case ParMessage.CASHIER_CREDIT_TLD
                            ' FILE_START and the cashier detail codes just above accept their line
                            ' without effect.
                            Case ParMessage.FILE_START
                            ' An unknown numeric code is logged and fails the line. A non-numeric
                            ' code has already made Integer.Parse throw, which reaches the outer
                            ' Catch with the same result.
                            Case Else
                                LogEvent("Unrecognised message " & ItemArray(0) & vbCrLf & "Raw Data: " & Line, EventLogEntryType.Error, 0)
                                Return False

                        End Select
' Every GoTo SkipImport lands here, so skipped lines return True and don't stop the packet.
SkipImport:
                    Else
                        'Do nothing
                    End If
                Else
                    ' A non-empty line without a leading pipe fails. ProcessDataPacket always adds
                    ' the pipe, so this happens only for direct callers.
                    LogEvent("Invalid input ", EventLogEntryType.Error, 0)
                    Return False
                End If
            End If


            Return True
        Catch ex As Exception
            ' Any exception ends here, including conversion errors on missing or non-numeric
            ' fields. The False result makes ProcessDataPacket abandon the packet.
            LogEvent("PARImport.ImportLine error: " & ex.Message & vbCrLf, EventLogEntryType.Error, 0)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Splits a comma-separated line into fields, keeping a bracketed [...] or braced {...} field
    ''' whole even when it holds commas. One leading comma is dropped, and empty fields between
    ''' commas are kept as empty strings. For example, ",1,[+,a,b],x" gives "1", "[+,a,b]" and "x".
    ''' A bracketed field ends at its first closing bracket, so nested brackets are not matched.
    ''' </summary>
    Private Function SplitElements(ByVal Line As String) As ArrayList
        'As the data is in a line, it needs to be properly broken down from it's comma
        'delimited format.  This is because some data will have commas within it, but
        'we dont want the import method having to deal with that - so that logic is done here.

        'Set the result to return
        Dim elements As New ArrayList
        Dim TempStr As String
        Dim EndChar As Integer
        Line = Trim(Line)

        'Remove the leading comma
        If Left(Line, 1) = "," Then Line = Mid(Line, 2)


        While Line.Length > 0
            Select Case Line(0)

                ' For "[" and "{", EndChar is one past the closing character, so the closing
                ' character stays in the field and the character after it is skipped as the
                ' separator. Without a closing character EndChar becomes 0: an empty field is
                ' added, and only the opening character is consumed.
                Case "["c
                    'start of an array
                    EndChar = Line.IndexOf(New String("]".ToCharArray)) + 1
                Case "{"c
                    'part of a do not sort
                    EndChar = Line.IndexOf(New String("}".ToCharArray)) + 1
                Case Else
                    EndChar = Line.IndexOf(",")
            End Select


            ' An EndChar of -1 means there are no more separators, so the rest of the line is the
            ' last field.
            If EndChar > -1 Then
                TempStr = Line.Substring(0, EndChar).Trim

                ' When the field ends exactly at the end of the line, Substring would be out of
                ' range, so the line is set empty instead. A trailing comma leaves Substring at
                ' the line's length, which gives an empty line, so no empty last field is added.
                If EndChar + 1 <= Line.Length Then
                    Line = Line.Substring(EndChar + 1)
                Else
                    Line = ""
                End If
            Else
                TempStr = Line
                Line = ""
            End If

            elements.Add(TempStr)
        End While
        Return elements
    End Function

    ''' <summary>
    ''' Returns the EFTTenderKey member name for a numeric type, so 4 gives "VISA". Values outside 0
    ''' to 6 keep the initial "OTHER".
    ''' </summary>
    Private Function MapEFTTenderKeyType(ByVal EFTTenderKeyType As Integer) As String
        MapEFTTenderKeyType = EFTTenderKey.OTHER.ToString
        Select Case (CType(EFTTenderKeyType, EFTTenderKey))
            Case EFTTenderKey.OTHER
                MapEFTTenderKeyType = EFTTenderKey.OTHER.ToString
            Case EFTTenderKey.EFTDEBIT
                MapEFTTenderKeyType = EFTTenderKey.EFTDEBIT.ToString
            Case EFTTenderKey.BANKCARD
                MapEFTTenderKeyType = EFTTenderKey.BANKCARD.ToString
            Case EFTTenderKey.MASTERCARD
                MapEFTTenderKeyType = EFTTenderKey.MASTERCARD.ToString
            Case EFTTenderKey.VISA
                MapEFTTenderKeyType = EFTTenderKey.VISA.ToString
            Case EFTTenderKey.AMEX
                MapEFTTenderKeyType = EFTTenderKey.AMEX.ToString
            Case EFTTenderKey.DINERSCARD
                MapEFTTenderKeyType = EFTTenderKey.DINERSCARD.ToString
        End Select

    End Function

    ''' <summary>
    ''' Removes a one-eleventh share from a gross amount, with that share rounded to cents. For
    ''' example, 11.00 gives a share of 1.00 and returns 10.00; 10.00 gives 0.9090..., rounded to
    ''' 0.91, and returns 9.09.
    ''' </summary>
    Private Function GetNetValue(ByVal GrossAmount As Double) As Double
        Dim RoundedTax As Double
        RoundedTax = GrossAmount / 11
        ' A share at half a cent rounds up instead of to even.
        RoundedTax = Math.Round(RoundedTax, 2, MidpointRounding.AwayFromZero)

        Return GrossAmount - RoundedTax
    End Function

    ''' <summary>
    ''' Fills the shared record fields from the two contexts and writes the record through
    ''' MyConnection; the parameters shadow the fields of the same names. A record is dropped when
    ''' the order is marked as already imported, or when a second header arrives for a context that
    ''' already has one. Only written records advance the sequence number, so skipped records leave
    ''' no gaps.
    ''' </summary>
    Private Sub DoRecordImported(ByVal FileContext As ParContextFile, ByVal TransactionContext As ParContextTransaction, ByVal Record As SalesRecord)


        'Check the current context is valid
        If FileContext Is Nothing Then Throw New Exception("No current context.")
        ' A missing transaction context is replaced by a blank one for this call only. The field
        ' keeps its Nothing value, so no header state is remembered between such calls.
        If TransactionContext Is Nothing Then TransactionContext = New ParContextTransaction(0)
        If Record Is Nothing Then Throw New Exception("No current record.")

        If TransactionContext.AlreadyImported OrElse (Record.RecordType = "H" AndAlso TransactionContext.HeaderImported) Then
            'DO NOT IMPORT THESE RECORDS TWICE
            RaiseEvent RecordSkipped()
            Exit Sub
        End If

        'Add the transaction header information
        Record.POSTransactionID = TransactionContext.StartOrderTldOrderNumber
        ' TransactionID links every row to the header's unique id. The POS id and register come
        ' from the START_ORDER_TLD fields, which control transactions set to 0 or to their
        ' register.
        Record.TransactionID = TransactionContext.UniqueID

        'Get the current entity ID
        Record.EntityId = MyEntityId



        'Use Register ID from Start of order/Register id
        Record.RegisterId = TransactionContext.StartOrderTldRegister

        ' These four control types carry their own date in the record. Every other record,
        ' CashierClose included, is stamped with the block sequencer date.
        Select Case Record.SubTypeDescription
            Case "EndOfBusiness", "StartOfBusiness", "ShiftClose", "DrawerPull"
                'Change import logic to perform multiple imports if required.
            Case Else
                Record.PollDate = FileContext.BlockSequencerDate
        End Select

        ' ShiftClose and DrawerPull keep the clerk values given to their record; all others take
        ' the cashier from the context.
        If (Record.SubTypeDescription <> "ShiftClose" AndAlso Record.SubTypeDescription <> "DrawerPull") Then
            Record.ClerkId = TransactionContext.CashierLoggedInEmployeeNumber
            Record.ClerkName = TransactionContext.CashierLoggedInEmployeeName
        End If

        'Update the order sequence number
        Record.SequenceNo = CInt(TransactionContext.SequenceNumber)
        'Do the import
        Record.Import(MyConnection)

        'Update all non header records - This couples the non header records to a header
        If Record.RecordType = "H" Then TransactionContext.HeaderImported = True

        'Fire the record imported event
        RaiseEvent RecordImported()
        ' The sequence advances only after Import succeeds. An exception in Import leaves it
        ' unchanged and propagates to ImportLine, which fails the line.
        TransactionContext.IncrementSequenceNumber()
    End Sub

    ''' <summary>
    ''' Reverses the sign of count and amount on every non-header row of the transaction, then adds
    ''' one refund row (type F, subtype R) for each row of type C and subtype B, copying its already
    ''' reversed amount. A B row of 12.00 becomes -12.00, and its refund row carries -12.00 with
    ''' count 1. Inserting first would copy the positive amount instead.
    ''' </summary>
    Private Sub UpdateTransactionWithRefunds(ByVal sTransactionID As String)
        Dim sqlCMD As String
        Dim ParameterList As New ArrayList

        ParameterList.Add(New KeyValue("@TransactionID", sTransactionID))

        sqlCMD = "Update tbSalesMain set PollAmount = PollAmount * -1, PollCount = PollCount * -1 Where "
        'Change but - only do this to the trans in question
        sqlCMD = sqlCMD & "  (TransactionID = @TransactionID) "
        sqlCMD = sqlCMD & "  And (RecordType <> 'H') "
        SqlExecuteNonQuery(sqlCMD, ParameterList)

        sqlCMD = "INSERT INTO [tbSalesMain] (RecordType, TransactionID, RecordSubType, EntityID, RegisterID, PollDate, PollCount, PollAmount, ClerkID, ClerkName, CustomerID, Synced, PluCodeID, PluCode, SequenceNO, Flag, ApplyTax, DateAdded, SubTypeDescription, POSTransactionID) ( Select  "
        sqlCMD = sqlCMD & " 'F', TransactionID, 'R', EntityID, RegisterID, PollDate, 1, PollAmount, ClerkID, ClerkName, CustomerID, Synced, PluCodeID, PluCode, 0, Flag, ApplyTax, GetDate(), 'RefundedOrderIndicator', POSTransactionID from tbSalesMain Where "
        sqlCMD = sqlCMD & "  (TransactionID = @TransactionID) "
        sqlCMD = sqlCMD & "  And (RecordType = 'C') "
        sqlCMD = sqlCMD & "  And (RecordSubType = 'B')) "
        SqlExecuteNonQuery(sqlCMD, ParameterList)
    End Sub
    ''' <summary>
    ''' Records the voids, then empties the transaction down to its header. First, one AllVoids row
    ''' (type F, subtype A) is copied from each C/B row; then every other F row is deleted; then
    ''' every row that is neither H nor F. The insert must come first because the last delete
    ''' removes its source rows. The transaction ends with only its header rows and the AllVoids
    ''' rows.
    ''' </summary>
    Private Sub UpdateTransactionWithOverring(ByVal sTransactionID As String)
        Dim sqlCMD As String
        Dim ParameterList As New ArrayList

        ParameterList.Add(New KeyValue("@TransactionID", sTransactionID))

        sqlCMD = "INSERT INTO [tbSalesMain] (RecordType, TransactionID, RecordSubType, EntityID, RegisterID, PollDate, PollCount, PollAmount, ClerkID, ClerkName, CustomerID, Synced, PluCodeID, PluCode, SequenceNO, Flag, ApplyTax, DateAdded, SubTypeDescription, POSTransactionID) ( Select  "
        sqlCMD = sqlCMD & " 'F', TransactionID, 'A', EntityID, RegisterID, PollDate, 1, PollAmount, ClerkID, ClerkName, CustomerID, Synced, PluCodeID, PluCode, 0, Flag, ApplyTax, GetDate(), 'AllVoids', POSTransactionID from tbSalesMain Where "
        sqlCMD = sqlCMD & "  (TransactionID = @TransactionID) "
        sqlCMD = sqlCMD & "  And (RecordType = 'C') "
        sqlCMD = sqlCMD & "  And (RecordSubType = 'B')) "
        SqlExecuteNonQuery(sqlCMD, ParameterList)


        'REMOVE ALL PREVIOUS SUBMITTED DATA
        sqlCMD = "Delete from tbSalesMain Where "
        sqlCMD = sqlCMD & "  (TransactionID = @TransactionID) "
        'We want to keep all information records - except money
        sqlCMD = sqlCMD & "  And ((RecordType = 'F') AND (RecordSubType <> 'A')) "
        SqlExecuteNonQuery(sqlCMD, ParameterList)

        sqlCMD = "Delete from tbSalesMain Where "
        sqlCMD = sqlCMD & "  (TransactionID = @TransactionID) "
        sqlCMD = sqlCMD & "  And (RecordType <> 'H') And (RecordType <> 'F') "
        SqlExecuteNonQuery(sqlCMD, ParameterList)
    End Sub

End Class
