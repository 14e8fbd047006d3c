' Holds one banking transaction row as a business object of 26 values. It can be built from a data
' reader row, a dictionary, another instance or explicit arguments. Missing values are marked with
' sentinels rather than nulls: the MinValue of the numeric type, the library's null-date constant
' for the date, and Nothing or an empty string for text, depending on the source. Every property
' setter discards the cached Items dictionary, which is rebuilt on the next read of Items and is
' what ToString formats. PropertyInformation exposes the same 26 properties by reflection, in the
' same order and under the same names used as column and dictionary keys.
Option Explicit On
Option Strict On

Imports System.Text
Imports System.Data
Imports System.Reflection

Imports RENVATEC.Utilities
Imports Brinofen.Common

''' <summary>
''' Serializable makes every instance field below part of the serialized state, including the Items
''' cache, since none is marked NonSerialized. The Items property this class overrides comes from
''' MxBusinessObject.
''' </summary>
<Serializable()> _
Public Class BankingTransaction
    Inherits MxBusinessObject

#Region " Private Members "

    ''' <summary>
    ''' Every backing field is hidden from the debugger's variable windows, so only the public
    ''' properties show and no value appears twice. A field's name is its column name with a leading
    ''' underscore and a lowercase first letter, so HOConfirmedByUserID becomes
    ''' _hOConfirmedByUserID.
    ''' </summary>
    <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _clerkName As String
    <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _bankingTransactionID As Long
    <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _bankingID As Long
    <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _transactionDate As DateTime
    <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _periodNo As Integer
    <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _fiscalYear As String
    <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _receiptNo As String
    <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _managerName As String
    <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _confirmedByName As String
    <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _confirmedByUserID As Long
    <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _expectedDeposit As Decimal
    <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _amountConfirmed As Boolean
    ''' <summary>
    ''' Unlike the Decimal amounts, this is a Double, so its missing marker is Double.MinValue.
    ''' Arithmetic mixing it with the Decimal fields yields Double, and storing such a result back
    ''' into a Decimal needs an explicit conversion under Option Strict.
    ''' </summary>
    <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _actualDeposit As Double
    <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _comment As String
    <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _emailSent As Boolean
    <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _transactionControlInfoID As Long
    <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _transactionCashDepositID As Long
    <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _entityID As Long
    <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _type As String
    <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _clerkNameSort As String
    <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _collected As Boolean
    <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _amountCollected As Decimal
    ''' <summary>
    ''' Variance is stored as supplied by the source. Nothing in this class computes it from
    ''' ExpectedDeposit, ActualDeposit or AmountCollected, so changing one of those leaves it
    ''' unchanged.
    ''' </summary>
    <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _variance As Decimal
    <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _hOConfirmedByUserID As Long
    <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _transactionPettyCashID As Long
    <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> _
    Private _bankingFloatCountID As Long

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Leaves every field at its type default (0, False, Nothing, DateTime.MinValue), not at the
    ''' sentinels the other constructors and Empty use. An ID of 0 from here therefore looks like a
    ''' real value to code that tests for Long.MinValue. Empty builds on this constructor, and
    ''' XmlSerializer requires a public parameterless one.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Assigns each argument straight to its field, in the same order as the Items keys, with no
    ''' validation. To mark a value absent, pass the type's MinValue or the null-date constant,
    ''' matching the reader and dictionary constructors. The setters are bypassed, which leaves
    ''' nothing stale because Items has not been built yet.
    ''' </summary>
    Public Sub New(ByVal clerkName As String, ByVal bankingTransactionID As Long, ByVal bankingID As Long, ByVal transactionDate As DateTime, ByVal periodNo As Integer, ByVal fiscalYear As String, ByVal receiptNo As String, ByVal managerName As String, ByVal confirmedByName As String, ByVal confirmedByUserID As Long, ByVal expectedDeposit As Decimal, ByVal amountConfirmed As Boolean, ByVal actualDeposit As Double, ByVal comment As String, ByVal emailSent As Boolean, ByVal transactionControlInfoID As Long, ByVal transactionCashDepositID As Long, ByVal entityID As Long, ByVal type As String, ByVal clerkNameSort As String, ByVal collected As Boolean, ByVal amountCollected As Decimal, ByVal variance As Decimal, ByVal hOConfirmedByUserID As Long, ByVal transactionPettyCashID As Long, ByVal bankingFloatCountID As Long)
        _clerkName = clerkName
        _bankingTransactionID = bankingTransactionID
        _bankingID = bankingID
        _transactionDate = transactionDate
        _periodNo = periodNo
        _fiscalYear = fiscalYear
        _receiptNo = receiptNo
        _managerName = managerName
        _confirmedByName = confirmedByName
        _confirmedByUserID = confirmedByUserID
        _expectedDeposit = expectedDeposit
        _amountConfirmed = amountConfirmed
        _actualDeposit = actualDeposit
        _comment = comment
        _emailSent = emailSent
        _transactionControlInfoID = transactionControlInfoID
        _transactionCashDepositID = transactionCashDepositID
        _entityID = entityID
        _type = type
        _clerkNameSort = clerkNameSort
        _collected = collected
        _amountCollected = amountCollected
        _variance = variance
        _hOConfirmedByUserID = hOConfirmedByUserID
        _transactionPettyCashID = transactionPettyCashID
        _bankingFloatCountID = bankingFloatCountID
    End Sub

''' <summary>
''' Reads the reader's current row. This constructor never calls Read, so the caller must already
''' have moved to a row. Each call supplies the sentinel to store when that column yields no value.
''' closeAfterRead defaults to True, closing the reader after one row. Pass False when looping over
''' a result set to build one object per row, and close the reader afterwards.
''' </summary>
Public Sub New(ByVal reader As IDataReader, Optional closeAfterRead As Boolean = True)
        ' Here text columns default to Nothing, whereas the dictionary constructor and Empty use
        ' String.Empty. A string property's missing value therefore depends on where the object
        ' came from, and String.IsNullOrEmpty covers both. ToString prints Nothing as null.
        _clerkName = MxDataUtility.TryGetValueFromReader(Of String)(reader, "ClerkName", Nothing)
        _bankingTransactionID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "BankingTransactionID", Long.MinValue)
        _bankingID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "BankingID", Long.MinValue)
        ' The date's missing marker is the shared null-date constant, not DateTime.MinValue. Tests
        ' for a missing date should compare against MxConstants.DATETIME_NULL.
        _transactionDate = MxDataUtility.TryGetValueFromReader(Of DateTime)(reader, "TransactionDate", MxConstants.DATETIME_NULL)
        _periodNo = MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "PeriodNo", Integer.MinValue)
        _fiscalYear = MxDataUtility.TryGetValueFromReader(Of String)(reader, "FiscalYear", Nothing)
        _receiptNo = MxDataUtility.TryGetValueFromReader(Of String)(reader, "ReceiptNo", Nothing)
        _managerName = MxDataUtility.TryGetValueFromReader(Of String)(reader, "ManagerName", Nothing)
        _confirmedByName = MxDataUtility.TryGetValueFromReader(Of String)(reader, "ConfirmedByName", Nothing)
        _confirmedByUserID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "ConfirmedByUserID", Long.MinValue)
        _expectedDeposit = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "ExpectedDeposit", Decimal.MinValue)
        ' Boolean columns have no separate missing value: False stands both for a stored False and
        ' for a value that could not be read.
        _amountConfirmed = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "AmountConfirmed", False)
        _actualDeposit = MxDataUtility.TryGetValueFromReader(Of Double)(reader, "ActualDeposit", Double.MinValue)
        _comment = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Comment", Nothing)
        _emailSent = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "EmailSent", False)
        _transactionControlInfoID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "TransactionControlInfoID", Long.MinValue)
        _transactionCashDepositID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "TransactionCashDepositID", Long.MinValue)
        _entityID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "EntityID", Long.MinValue)
        _type = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Type", Nothing)
        _clerkNameSort = MxDataUtility.TryGetValueFromReader(Of String)(reader, "ClerkNameSort", Nothing)
        _collected = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "Collected", False)
        _amountCollected = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "AmountCollected", Decimal.MinValue)
        _variance = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "Variance", Decimal.MinValue)
        _hOConfirmedByUserID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "HOConfirmedByUserID", Long.MinValue)
        _transactionPettyCashID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "TransactionPettyCashID", Long.MinValue)
        _bankingFloatCountID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "BankingFloatCountID", Long.MinValue)
        ' The close comes only after all 26 reads. If any read throws, the reader stays open for
        ' the caller to dispose.
        If closeAfterRead Then reader.Close()
    End Sub

    ''' <summary>
    ''' Uses the same key names and numeric sentinels as the reader constructor, but text defaults
    ''' to String.Empty instead of Nothing. Keys must match the column names exactly, since each
    ''' value is looked up by that string.
    ''' </summary>
    Public Sub New(ByVal dictionary As IDictionary)
        _clerkName = MxDataUtility.TryGetValueFromDictionary(dictionary, "ClerkName", String.Empty)
        _bankingTransactionID = MxDataUtility.TryGetValueFromDictionary(dictionary, "BankingTransactionID", Long.MinValue)
        _bankingID = MxDataUtility.TryGetValueFromDictionary(dictionary, "BankingID", Long.MinValue)
        _transactionDate = MxDataUtility.TryGetValueFromDictionary(dictionary, "TransactionDate", MxConstants.DATETIME_NULL)
        _periodNo = MxDataUtility.TryGetValueFromDictionary(dictionary, "PeriodNo", Integer.MinValue)
        _fiscalYear = MxDataUtility.TryGetValueFromDictionary(dictionary, "FiscalYear", String.Empty)
        _receiptNo = MxDataUtility.TryGetValueFromDictionary(dictionary, "ReceiptNo", String.Empty)
        _managerName = MxDataUtility.TryGetValueFromDictionary(dictionary, "ManagerName", String.Empty)
        _confirmedByName = MxDataUtility.TryGetValueFromDictionary(dictionary, "ConfirmedByName", String.Empty)
        _confirmedByUserID = MxDataUtility.TryGetValueFromDictionary(dictionary, "ConfirmedByUserID", Long.MinValue)
        _expectedDeposit = MxDataUtility.TryGetValueFromDictionary(dictionary, "ExpectedDeposit", Decimal.MinValue)
        _amountConfirmed = MxDataUtility.TryGetValueFromDictionary(dictionary, "AmountConfirmed", False)
        _actualDeposit = MxDataUtility.TryGetValueFromDictionary(dictionary, "ActualDeposit", Double.MinValue)
        _comment = MxDataUtility.TryGetValueFromDictionary(dictionary, "Comment", String.Empty)
        _emailSent = MxDataUtility.TryGetValueFromDictionary(dictionary, "EmailSent", False)
        _transactionControlInfoID = MxDataUtility.TryGetValueFromDictionary(dictionary, "TransactionControlInfoID", Long.MinValue)
        _transactionCashDepositID = MxDataUtility.TryGetValueFromDictionary(dictionary, "TransactionCashDepositID", Long.MinValue)
        _entityID = MxDataUtility.TryGetValueFromDictionary(dictionary, "EntityID", Long.MinValue)
        _type = MxDataUtility.TryGetValueFromDictionary(dictionary, "Type", String.Empty)
        _clerkNameSort = MxDataUtility.TryGetValueFromDictionary(dictionary, "ClerkNameSort", String.Empty)
        _collected = MxDataUtility.TryGetValueFromDictionary(dictionary, "Collected", False)
        _amountCollected = MxDataUtility.TryGetValueFromDictionary(dictionary, "AmountCollected", Decimal.MinValue)
        _variance = MxDataUtility.TryGetValueFromDictionary(dictionary, "Variance", Decimal.MinValue)
        _hOConfirmedByUserID = MxDataUtility.TryGetValueFromDictionary(dictionary, "HOConfirmedByUserID", Long.MinValue)
        _transactionPettyCashID = MxDataUtility.TryGetValueFromDictionary(dictionary, "TransactionPettyCashID", Long.MinValue)
        _bankingFloatCountID = MxDataUtility.TryGetValueFromDictionary(dictionary, "BankingFloatCountID", Long.MinValue)
    End Sub

    ''' <summary>
    ''' Copies through the public properties rather than the fields, so each setter clears this
    ''' instance's Items cache and the source's cache is never shared. Strings are shared with the
    ''' source, which is harmless because .NET strings cannot be changed. A Nothing source fails
    ''' with a NullReferenceException on the first line.
    ''' </summary>
    Public Sub New(ByVal source As BankingTransaction)
        ClerkName = source.ClerkName
        BankingTransactionID = source.BankingTransactionID
        BankingID = source.BankingID
        TransactionDate = source.TransactionDate
        PeriodNo = source.PeriodNo
        FiscalYear = source.FiscalYear
        ReceiptNo = source.ReceiptNo
        ManagerName = source.ManagerName
        ConfirmedByName = source.ConfirmedByName
        ConfirmedByUserID = source.ConfirmedByUserID
        ExpectedDeposit = source.ExpectedDeposit
        AmountConfirmed = source.AmountConfirmed
        ActualDeposit = source.ActualDeposit
        Comment = source.Comment
        EmailSent = source.EmailSent
        TransactionControlInfoID = source.TransactionControlInfoID
        TransactionCashDepositID = source.TransactionCashDepositID
        EntityID = source.EntityID
        ' Inside this class the name Type refers to this property, which is why
        ' PropertyInformation writes System.Type in full.
        Type = source.Type
        ClerkNameSort = source.ClerkNameSort
        Collected = source.Collected
        AmountCollected = source.AmountCollected
        Variance = source.Variance
        HOConfirmedByUserID = source.HOConfirmedByUserID
        TransactionPettyCashID = source.TransactionPettyCashID
        BankingFloatCountID = source.BankingFloatCountID
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Every property follows this pattern: the getter returns the field, and the setter stores the
    ''' value and sets _items to Nothing. As a result, Items never returns a snapshot older than the
    ''' last property assignment, and assigning the current value again still drops the cache.
    ''' _items is Private, so a subclass overriding a setter must call the base setter to keep Items
    ''' and ToString current.
    ''' </summary>
    Public Overridable Property ClerkName() As String
        Get
            Return _clerkName
        End Get
        Set(ByVal value As String)
            _clerkName = value
            ' The whole cache is dropped, not just this key, and the next read of Items rebuilds
            ' all 26 entries from the fields.
            _items = Nothing
        End Set
    End Property

    Public Overridable Property BankingTransactionID() As Long
        Get
            Return _bankingTransactionID
        End Get
        Set(ByVal value As Long)
            _bankingTransactionID = value
            _items = Nothing
        End Set
    End Property

    Public Overridable Property BankingID() As Long
        Get
            Return _bankingID
        End Get
        Set(ByVal value As Long)
            _bankingID = value
            _items = Nothing
        End Set
    End Property

    Public Overridable Property TransactionDate() As DateTime
        Get
            Return _transactionDate
        End Get
        Set(ByVal value As DateTime)
            _transactionDate = value
            _items = Nothing
        End Set
    End Property

    Public Overridable Property PeriodNo() As Integer
        Get
            Return _periodNo
        End Get
        Set(ByVal value As Integer)
            _periodNo = value
            _items = Nothing
        End Set
    End Property

    Public Overridable Property FiscalYear() As String
        Get
            Return _fiscalYear
        End Get
        Set(ByVal value As String)
            _fiscalYear = value
            _items = Nothing
        End Set
    End Property

    Public Overridable Property ReceiptNo() As String
        Get
            Return _receiptNo
        End Get
        Set(ByVal value As String)
            _receiptNo = value
            _items = Nothing
        End Set
    End Property

    Public Overridable Property ManagerName() As String
        Get
            Return _managerName
        End Get
        Set(ByVal value As String)
            _managerName = value
            _items = Nothing
        End Set
    End Property

    Public Overridable Property ConfirmedByName() As String
        Get
            Return _confirmedByName
        End Get
        Set(ByVal value As String)
            _confirmedByName = value
            _items = Nothing
        End Set
    End Property

    Public Overridable Property ConfirmedByUserID() As Long
        Get
            Return _confirmedByUserID
        End Get
        Set(ByVal value As Long)
            _confirmedByUserID = value
            _items = Nothing
        End Set
    End Property

    Public Overridable Property ExpectedDeposit() As Decimal
        Get
            Return _expectedDeposit
        End Get
        Set(ByVal value As Decimal)
            _expectedDeposit = value
            _items = Nothing
        End Set
    End Property

    Public Overridable Property AmountConfirmed() As Boolean
        Get
            Return _amountConfirmed
        End Get
        Set(ByVal value As Boolean)
            _amountConfirmed = value
            _items = Nothing
        End Set
    End Property

    Public Overridable Property ActualDeposit() As Double
        Get
            Return _actualDeposit
        End Get
        Set(ByVal value As Double)
            _actualDeposit = value
            _items = Nothing
        End Set
    End Property

    Public Overridable Property Comment() As String
        Get
            Return _comment
        End Get
        Set(ByVal value As String)
            _comment = value
            _items = Nothing
        End Set
    End Property

    Public Overridable Property EmailSent() As Boolean
        Get
            Return _emailSent
        End Get
        Set(ByVal value As Boolean)
            _emailSent = value
            _items = Nothing
        End Set
    End Property

    Public Overridable Property TransactionControlInfoID() As Long
        Get
            Return _transactionControlInfoID
        End Get
        Set(ByVal value As Long)
            _transactionControlInfoID = value
            _items = Nothing
        End Set
    End Property

    Public Overridable Property TransactionCashDepositID() As Long
        Get
            Return _transactionCashDepositID
        End Get
        Set(ByVal value As Long)
            _transactionCashDepositID = value
            _items = Nothing
        End Set
    End Property

    Public Overridable Property EntityID() As Long
        Get
            Return _entityID
        End Get
        Set(ByVal value As Long)
            _entityID = value
            _items = Nothing
        End Set
    End Property

    Public Overridable Property Type() As String
        Get
            Return _type
        End Get
        Set(ByVal value As String)
            _type = value
            _items = Nothing
        End Set
    End Property

    Public Overridable Property ClerkNameSort() As String
        Get
            Return _clerkNameSort
        End Get
        Set(ByVal value As String)
            _clerkNameSort = value
            _items = Nothing
        End Set
    End Property

    Public Overridable Property Collected() As Boolean
        Get
            Return _collected
        End Get
        Set(ByVal value As Boolean)
            _collected = value
            _items = Nothing
        End Set
    End Property

    Public Overridable Property AmountCollected() As Decimal
        Get
            Return _amountCollected
        End Get
        Set(ByVal value As Decimal)
            _amountCollected = value
            _items = Nothing
        End Set
    End Property

    Public Overridable Property Variance() As Decimal
        Get
            Return _variance
        End Get
        Set(ByVal value As Decimal)
            _variance = value
            _items = Nothing
        End Set
    End Property

    Public Overridable Property HOConfirmedByUserID() As Long
        Get
            Return _hOConfirmedByUserID
        End Get
        Set(ByVal value As Long)
            _hOConfirmedByUserID = value
            _items = Nothing
        End Set
    End Property

    Public Overridable Property TransactionPettyCashID() As Long
        Get
            Return _transactionPettyCashID
        End Get
        Set(ByVal value As Long)
            _transactionPettyCashID = value
            _items = Nothing
        End Set
    End Property

    Public Overridable Property BankingFloatCountID() As Long
        Get
            Return _bankingFloatCountID
        End Get
        Set(ByVal value As Long)
            _bankingFloatCountID = value
            _items = Nothing
        End Set
    End Property

    ''' <summary>
    ''' A lazily built snapshot of the field values, keyed by column name; Nothing means it is stale
    ''' or not yet built. The constructors write fields directly without clearing it. Any code in
    ''' this class that writes a field after Items has been read must therefore reset this to
    ''' Nothing as well.
    ''' </summary>
    Private _items As Dictionary(Of String, Object)

    ''' <summary>
    ''' XmlIgnore keeps this derived dictionary out of XML output, since XmlSerializer cannot write
    ''' a Dictionary. Only the properties are serialized, and Items is rebuilt from them after
    ''' loading.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> _
  Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
        Get
            ' The cache is rebuilt only when it is Nothing. Entries follow property declaration
            ' order, and Add throws on a duplicate key, so each name must appear once. Values are
            ' boxed copies of the fields, so editing the returned dictionary changes no field or
            ' property. Such edits do stay in the cache until the next setter call clears it.
            If (_items Is Nothing) Then
                _items = New Dictionary(Of String, Object)
                _items.Add("ClerkName", _clerkName)
                _items.Add("BankingTransactionID", _bankingTransactionID)
                _items.Add("BankingID", _bankingID)
                _items.Add("TransactionDate", _transactionDate)
                _items.Add("PeriodNo", _periodNo)
                _items.Add("FiscalYear", _fiscalYear)
                _items.Add("ReceiptNo", _receiptNo)
                _items.Add("ManagerName", _managerName)
                _items.Add("ConfirmedByName", _confirmedByName)
                _items.Add("ConfirmedByUserID", _confirmedByUserID)
                _items.Add("ExpectedDeposit", _expectedDeposit)
                _items.Add("AmountConfirmed", _amountConfirmed)
                _items.Add("ActualDeposit", _actualDeposit)
                _items.Add("Comment", _comment)
                _items.Add("EmailSent", _emailSent)
                _items.Add("TransactionControlInfoID", _transactionControlInfoID)
                _items.Add("TransactionCashDepositID", _transactionCashDepositID)
                _items.Add("EntityID", _entityID)
                _items.Add("Type", _type)
                _items.Add("ClerkNameSort", _clerkNameSort)
                _items.Add("Collected", _collected)
                _items.Add("AmountCollected", _amountCollected)
                _items.Add("Variance", _variance)
                _items.Add("HOConfirmedByUserID", _hOConfirmedByUserID)
                _items.Add("TransactionPettyCashID", _transactionPettyCashID)
                _items.Add("BankingFloatCountID", _bankingFloatCountID)
            End If

            ' Returns the same dictionary instance on every call until a setter clears it.
            Return _items
        End Get
    End Property


    ''' <summary>
    ''' One instance shared by all callers of Empty, created on first use.
    ''' </summary>
    <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> _
  Private Shared _empty As BankingTransaction
    ''' <summary>
    ''' Returns a single shared instance whose values are all the missing sentinels: MinValue for
    ''' the Long, Integer, Decimal and Double fields, the null date, String.Empty for text, and
    ''' False for flags. Its properties are writable, so changing one on the returned object changes
    ''' Empty for the whole process. To get an editable blank, copy it first with New
    ''' BankingTransaction(BankingTransaction.Empty).
    ''' </summary>
    Public Shared ReadOnly Property Empty() As BankingTransaction
        Get
            If (_empty Is Nothing) Then
                _empty = New BankingTransaction
                ' The values are assigned through the properties, so Empty's Items dictionary is
                ' built from these sentinels on its first read.
                With _empty
                    .ClerkName = String.Empty
                    .BankingTransactionID = Long.MinValue
                    .BankingID = Long.MinValue
                    .TransactionDate = MxConstants.DATETIME_NULL
                    .PeriodNo = Integer.MinValue
                    .FiscalYear = String.Empty
                    .ReceiptNo = String.Empty
                    .ManagerName = String.Empty
                    .ConfirmedByName = String.Empty
                    .ConfirmedByUserID = Long.MinValue
                    .ExpectedDeposit = Decimal.MinValue
                    .AmountConfirmed = False
                    .ActualDeposit = Double.MinValue
                    .Comment = String.Empty
                    .EmailSent = False
                    .TransactionControlInfoID = Long.MinValue
                    .TransactionCashDepositID = Long.MinValue
                    .EntityID = Long.MinValue
                    .Type = String.Empty
                    .ClerkNameSort = String.Empty
                    .Collected = False
                    .AmountCollected = Decimal.MinValue
                    .Variance = Decimal.MinValue
                    .HOConfirmedByUserID = Long.MinValue
                    .TransactionPettyCashID = Long.MinValue
                    .BankingFloatCountID = Long.MinValue

                End With
            End If

            Return _empty
        End Get
    End Property

#End Region

#Region " ToString "

    ''' <summary>
    ''' Formats every value from Items, so calling ToString builds and caches the dictionary if
    ''' needed. For a reader-built object with no clerk name and no ID, the output starts with
    ''' [BankingTransaction: ClerkName='null' BankingTransactionID='-9223372036854775808'. The empty
    ''' format specifier in {1:} gives each value its default text under the current culture, so
    ''' dates and decimals print differently across cultures.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim sBuilder As New StringBuilder

        sBuilder.Append("[BankingTransaction:")
        ' The two-argument If puts the text null in place of an item only when that item is
        ' Nothing. Only the eight string items can be Nothing; boxed numbers, dates and Booleans
        ' never are. Each key must match an Items key exactly, because the dictionary indexer
        ' throws KeyNotFoundException for an unknown key.
        sBuilder.AppendFormat(" {0}='{1:}'", "ClerkName", If(Me.Items("ClerkName"), "null"))
        sBuilder.AppendFormat(" {0}='{1:}'", "BankingTransactionID", If(Me.Items("BankingTransactionID"), "null"))
        sBuilder.AppendFormat(" {0}='{1:}'", "BankingID", If(Me.Items("BankingID"), "null"))
        sBuilder.AppendFormat(" {0}='{1:}'", "TransactionDate", If(Me.Items("TransactionDate"), "null"))
        sBuilder.AppendFormat(" {0}='{1:}'", "PeriodNo", If(Me.Items("PeriodNo"), "null"))
        sBuilder.AppendFormat(" {0}='{1:}'", "FiscalYear", If(Me.Items("FiscalYear"), "null"))
        sBuilder.AppendFormat(" {0}='{1:}'", "ReceiptNo", If(Me.Items("ReceiptNo"), "null"))
        sBuilder.AppendFormat(" {0}='{1:}'", "ManagerName", If(Me.Items("ManagerName"), "null"))
        sBuilder.AppendFormat(" {0}='{1:}'", "ConfirmedByName", If(Me.Items("ConfirmedByName"), "null"))
        sBuilder.AppendFormat(" {0}='{1:}'", "ConfirmedByUserID", If(Me.Items("ConfirmedByUserID"), "null"))
        sBuilder.AppendFormat(" {0}='{1:}'", "ExpectedDeposit", If(Me.Items("ExpectedDeposit"), "null"))
        sBuilder.AppendFormat(" {0}='{1:}'", "AmountConfirmed", If(Me.Items("AmountConfirmed"), "null"))
        sBuilder.AppendFormat(" {0}='{1:}'", "ActualDeposit", If(Me.Items("ActualDeposit"), "null"))
        sBuilder.AppendFormat(" {0}='{1:}'", "Comment", If(Me.Items("Comment"), "null"))
        sBuilder.AppendFormat(" {0}='{1:}'", "EmailSent", If(Me.Items("EmailSent"), "null"))
        sBuilder.AppendFormat(" {0}='{1:}'", "TransactionControlInfoID", If(Me.Items("TransactionControlInfoID"), "null"))
        sBuilder.AppendFormat(" {0}='{1:}'", "TransactionCashDepositID", If(Me.Items("TransactionCashDepositID"), "null"))
        sBuilder.AppendFormat(" {0}='{1:}'", "EntityID", If(Me.Items("EntityID"), "null"))
        sBuilder.AppendFormat(" {0}='{1:}'", "Type", If(Me.Items("Type"), "null"))
        sBuilder.AppendFormat(" {0}='{1:}'", "ClerkNameSort", If(Me.Items("ClerkNameSort"), "null"))
        sBuilder.AppendFormat(" {0}='{1:}'", "Collected", If(Me.Items("Collected"), "null"))
        sBuilder.AppendFormat(" {0}='{1:}'", "AmountCollected", If(Me.Items("AmountCollected"), "null"))
        sBuilder.AppendFormat(" {0}='{1:}'", "Variance", If(Me.Items("Variance"), "null"))
        sBuilder.AppendFormat(" {0}='{1:}'", "HOConfirmedByUserID", If(Me.Items("HOConfirmedByUserID"), "null"))
        sBuilder.AppendFormat(" {0}='{1:}'", "TransactionPettyCashID", If(Me.Items("TransactionPettyCashID"), "null"))
        sBuilder.AppendFormat(" {0}='{1:}'", "BankingFloatCountID", If(Me.Items("BankingFloatCountID"), "null"))
        ' The closing bracket ends the list; each entry before it starts with a space, so the text
        ' reads as space-separated name='value' pairs.
        sBuilder.Append("]")

        Return sBuilder.ToString()
    End Function

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Builds a new collection on each call, holding the reflected PropertyInfo of the 26
    ''' properties in declaration order. This matches the Items keys and the column names one for
    ''' one. Overloads marks it as an overload of any same-named members inherited from
    ''' MxBusinessObject, and it is called through the class name.
    ''' </summary>
    Public Overloads Shared Function PropertyInformation() As PropertyInfoCollection
        Dim col As New PropertyInfoCollection
        ' The reflection always targets BankingTransaction itself, so a subclass calling this gets
        ' these properties as declared here, not its overrides.
        Dim objectType As System.Type = GetType(BankingTransaction)
        With col
            ' GetProperty returns Nothing when the name matches no public property. Renaming a
            ' property without updating its string here therefore adds a Nothing entry instead of
            ' failing.
            .Add(objectType.GetProperty("ClerkName"))
            .Add(objectType.GetProperty("BankingTransactionID"))
            .Add(objectType.GetProperty("BankingID"))
            .Add(objectType.GetProperty("TransactionDate"))
            .Add(objectType.GetProperty("PeriodNo"))
            .Add(objectType.GetProperty("FiscalYear"))
            .Add(objectType.GetProperty("ReceiptNo"))
            .Add(objectType.GetProperty("ManagerName"))
            .Add(objectType.GetProperty("ConfirmedByName"))
            .Add(objectType.GetProperty("ConfirmedByUserID"))
            .Add(objectType.GetProperty("ExpectedDeposit"))
            .Add(objectType.GetProperty("AmountConfirmed"))
            .Add(objectType.GetProperty("ActualDeposit"))
            .Add(objectType.GetProperty("Comment"))
            .Add(objectType.GetProperty("EmailSent"))
            .Add(objectType.GetProperty("TransactionControlInfoID"))
            .Add(objectType.GetProperty("TransactionCashDepositID"))
            .Add(objectType.GetProperty("EntityID"))
            .Add(objectType.GetProperty("Type"))
            .Add(objectType.GetProperty("ClerkNameSort"))
            .Add(objectType.GetProperty("Collected"))
            .Add(objectType.GetProperty("AmountCollected"))
            .Add(objectType.GetProperty("Variance"))
            .Add(objectType.GetProperty("HOConfirmedByUserID"))
            .Add(objectType.GetProperty("TransactionPettyCashID"))
            .Add(objectType.GetProperty("BankingFloatCountID"))
        End With
        Return col
    End Function

    ''' <summary>
    ''' Reader columns are described by exactly the same properties. Adding a value means updating
    ''' together the field list, the four populating constructors, its property, Items, Empty,
    ''' ToString and PropertyInformation.
    ''' </summary>
    Public Overloads Shared Function ReaderPropertyInformation() As PropertyInfoCollection
        Return PropertyInformation()
    End Function

#End Region

End Class
