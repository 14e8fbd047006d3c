' Holds one banking-close record of sales, deposit and cash figures for an entity and date, and
' moves it between a data reader row, a keyed dictionary, positional arguments or another
' instance. Every field sits behind an overridable property whose setter also drops the cached
' Items dictionary, so Items is rebuilt from current field values on its next read. Missing values
' fall back to sentinel minimums (Long.MinValue, Integer.MinValue, Decimal.MinValue,
' MxConstants.DATETIME_NULL), the same numeric and date values the shared Empty instance carries.
' The same 32 column names appear in the reader and dictionary constructors, in Items and in
' PropertyInformation, so adding or renaming a column means updating all four together.
Imports System
Imports System.Collections.Generic
Imports RENVATEC.Utilities
Imports System.Data.SqlClient
Imports System.Reflection
Imports System.Data

''' <summary>
''' Serializable covers every instance field, the _items cache included; the shared _empty field
''' belongs to the type rather than an instance, so it is never serialized with an object.
''' </summary>
<Serializable()> _
Public Class BankingCloseDetail
    Inherits MxBusinessObject

    ''' <summary>
    ''' Leaves every field at its .NET default (0, Nothing, False, #1/1/0001#), not at the sentinel
    ''' minimums used elsewhere, so a freshly constructed object does not compare equal field by
    ''' field to Empty; Empty starts from this constructor and then sets the sentinels explicitly.
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Assigns the 32 arguments straight to the backing fields without going through the setters,
    ''' so no overridable property code runs and _items simply stays Nothing. The arguments are
    ''' positional and mostly Decimal, so two swapped amounts still compile and silently land in
    ''' each other's fields.
    ''' </summary>
    Public Sub New(ByVal bankingCloseID As Long, ByVal entityID As Long, ByVal bankingDate As Date, ByVal transactionDate As Date, ByVal periodNo As Integer, ByVal fiscalYear As String, ByVal registerSales As Decimal, ByVal voids As Decimal, ByVal promoFree As Decimal, ByVal discounts As Decimal, ByVal netSalesWithTax As Decimal, ByVal netSales As Decimal, ByVal tax As Decimal, ByVal eftpos As Decimal, ByVal depositAM As Decimal, ByVal depositPM As Decimal, ByVal withhold As Decimal, ByVal rebank As Decimal, ByVal cashVariance As Decimal, ByVal totalTransactions As Integer, ByVal authorised As Boolean, ByVal authorisedByUsername As String, ByVal depositPMActual As Decimal, ByVal cashDrops As Decimal, ByVal pettyCash As Decimal, ByVal specialDeposits As Decimal, ByVal comments As String, ByVal vouchers As Decimal, ByVal cheques As Decimal, ByVal catering As Decimal, ByVal cashOut As Decimal, ByVal voucherCheques As Decimal)
        Me._bankingCloseID = bankingCloseID
        Me._entityID = entityID
        Me._bankingDate = bankingDate
        Me._transactionDate = transactionDate
        Me._periodNo = periodNo
        Me._fiscalYear = fiscalYear
        Me._registerSales = registerSales
        Me._voids = voids
        Me._promoFree = promoFree
        Me._discounts = discounts
        Me._netSalesWithTax = netSalesWithTax
        Me._netSales = netSales
        Me._tax = tax
        Me._eftpos = eftpos
        Me._depositAM = depositAM
        Me._depositPM = depositPM
        Me._withhold = withhold
        Me._rebank = rebank
        Me._cashVariance = cashVariance
        Me._totalTransactions = totalTransactions
        Me._authorised = authorised
        Me._authorisedByUsername = authorisedByUsername
        Me._depositPMActual = depositPMActual
        Me._cashDrops = cashDrops
        Me._pettyCash = pettyCash
        Me._specialDeposits = specialDeposits
        Me._comments = comments
        Me._vouchers = vouchers
        Me._cheques = cheques
        Me._catering = catering
        Me._cashOut = cashOut
        Me._voucherCheques = voucherCheques
    End Sub
    ''' <summary>
    ''' This constructor makes no Read call of its own; the values taken are those MxDataUtility
    ''' returns for the reader's present position, each looked up by column name with the third
    ''' argument as its fallback. With closeAfterRead left at True the reader is closed afterwards,
    ''' which ends any row loop the caller is running; pass False to build several objects from one
    ''' result set.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
        ' The ID falls back to Long.MinValue, the same value Empty uses, so a row without
        ' BankingCloseID is recognised by comparing against Long.MinValue rather than 0.
        Me._bankingCloseID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "BankingCloseID", Long.MinValue)
        Me._entityID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "EntityID", Long.MinValue)
        ' Dates fall back to MxConstants.DATETIME_NULL because Date is a value type and cannot be
        ' left unset as a distinct state.
        Me._bankingDate = MxDataUtility.TryGetValueFromReader(Of Date)(reader, "BankingDate", MxConstants.DATETIME_NULL)
        Me._transactionDate = MxDataUtility.TryGetValueFromReader(Of Date)(reader, "TransactionDate", MxConstants.DATETIME_NULL)
        Me._periodNo = MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "PeriodNo", Integer.MinValue)
        ' String columns here fall back to Nothing, whereas the dictionary constructor and Empty
        ' use String.Empty; code testing for a missing FiscalYear, AuthorisedByUsername or
        ' Comments has to allow for both, depending on how the object was built.
        Me._fiscalYear = MxDataUtility.TryGetValueFromReader(Of String)(reader, "FiscalYear", Nothing)
        Me._registerSales = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "RegisterSales", Decimal.MinValue)
        Me._voids = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "Voids", Decimal.MinValue)
        Me._promoFree = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "PromoFree", Decimal.MinValue)
        Me._discounts = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "Discounts", Decimal.MinValue)
        Me._netSalesWithTax = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "NetSalesWithTax", Decimal.MinValue)
        Me._netSales = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "NetSales", Decimal.MinValue)
        Me._tax = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "Tax", Decimal.MinValue)
        Me._eftpos = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "Eftpos", Decimal.MinValue)
        Me._depositAM = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "DepositAM", Decimal.MinValue)
        Me._depositPM = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "DepositPM", Decimal.MinValue)
        Me._withhold = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "Withhold", Decimal.MinValue)
        Me._rebank = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "Rebank", Decimal.MinValue)
        Me._cashVariance = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "CashVariance", Decimal.MinValue)
        Me._totalTransactions = MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "TotalTransactions", Integer.MinValue)
        ' Authorised falls back to False, so a missing flag cannot be told apart from an explicit
        ' False.
        Me._authorised = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "Authorised", False)
        Me._authorisedByUsername = MxDataUtility.TryGetValueFromReader(Of String)(reader, "AuthorisedByUsername", Nothing)
        Me._depositPMActual = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "DepositPMActual", Decimal.MinValue)
        Me._cashDrops = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "CashDrops", Decimal.MinValue)
        Me._pettyCash = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "PettyCash", Decimal.MinValue)
        Me._specialDeposits = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "SpecialDeposits", Decimal.MinValue)
        Me._comments = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Comments", Nothing)
        Me._vouchers = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "Vouchers", Decimal.MinValue)
        Me._cheques = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "Cheques", Decimal.MinValue)
        Me._catering = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "Catering", Decimal.MinValue)
        Me._cashOut = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "CashOut", Decimal.MinValue)
        Me._voucherCheques = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "VoucherCheques", Decimal.MinValue)
        ' Closing happens only after all 32 lookups have returned; if any lookup throws before
        ' this line, the reader is left open and its disposal stays with the caller.
        If closeAfterRead Then reader.Close()
    End Sub
    ''' <summary>
    ''' Builds the object from any non-generic IDictionary keyed by the same column names as the
    ''' reader. Dictionary(Of String, Object) implements that interface, so the Items of another
    ''' instance can be passed here, and each entry arrives under the key this constructor looks
    ''' for. For example, a dictionary holding only the key EntityID yields an object whose other 31
    ''' fields carry the fallbacks given below.
    ''' </summary>
    Public Sub New(ByVal dictionary As System.Collections.IDictionary)
        Me._bankingCloseID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "BankingCloseID", Long.MinValue)
        Me._entityID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "EntityID", Long.MinValue)
        Me._bankingDate = MxDataUtility.TryGetValueFromDictionary(Of Date)(dictionary, "BankingDate", MxConstants.DATETIME_NULL)
        Me._transactionDate = MxDataUtility.TryGetValueFromDictionary(Of Date)(dictionary, "TransactionDate", MxConstants.DATETIME_NULL)
        Me._periodNo = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "PeriodNo", Integer.MinValue)
        ' Unlike the reader constructor, string fallbacks here are String.Empty, which matches the
        ' string values Empty carries.
        Me._fiscalYear = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "FiscalYear", String.Empty)
        Me._registerSales = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "RegisterSales", Decimal.MinValue)
        Me._voids = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "Voids", Decimal.MinValue)
        Me._promoFree = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "PromoFree", Decimal.MinValue)
        Me._discounts = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "Discounts", Decimal.MinValue)
        Me._netSalesWithTax = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "NetSalesWithTax", Decimal.MinValue)
        Me._netSales = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "NetSales", Decimal.MinValue)
        Me._tax = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "Tax", Decimal.MinValue)
        Me._eftpos = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "Eftpos", Decimal.MinValue)
        Me._depositAM = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "DepositAM", Decimal.MinValue)
        Me._depositPM = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "DepositPM", Decimal.MinValue)
        Me._withhold = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "Withhold", Decimal.MinValue)
        Me._rebank = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "Rebank", Decimal.MinValue)
        Me._cashVariance = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "CashVariance", Decimal.MinValue)
        Me._totalTransactions = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "TotalTransactions", Integer.MinValue)
        Me._authorised = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "Authorised", False)
        Me._authorisedByUsername = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "AuthorisedByUsername", String.Empty)
        Me._depositPMActual = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "DepositPMActual", Decimal.MinValue)
        Me._cashDrops = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "CashDrops", Decimal.MinValue)
        Me._pettyCash = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "PettyCash", Decimal.MinValue)
        Me._specialDeposits = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "SpecialDeposits", Decimal.MinValue)
        Me._comments = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Comments", String.Empty)
        Me._vouchers = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "Vouchers", Decimal.MinValue)
        Me._cheques = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "Cheques", Decimal.MinValue)
        Me._catering = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "Catering", Decimal.MinValue)
        Me._cashOut = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "CashOut", Decimal.MinValue)
        Me._voucherCheques = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "VoucherCheques", Decimal.MinValue)
    End Sub
    ''' <summary>
    ''' Copies through the public properties rather than the fields, so each setter runs, including
    ''' any override a derived class supplies, while this object is still being constructed. A
    ''' source of Nothing raises NullReferenceException on the first assignment. String fields end
    ''' up sharing the source's references, which is harmless because String is immutable. The
    ''' source's Items cache is not carried over; this object builds its own on first access.
    ''' </summary>
    Public Sub New(ByVal source As BankingCloseDetail)
        Me.BankingCloseID = source.BankingCloseID
        Me.EntityID = source.EntityID
        Me.BankingDate = source.BankingDate
        Me.TransactionDate = source.TransactionDate
        Me.PeriodNo = source.PeriodNo
        Me.FiscalYear = source.FiscalYear
        Me.RegisterSales = source.RegisterSales
        Me.Voids = source.Voids
        Me.PromoFree = source.PromoFree
        Me.Discounts = source.Discounts
        Me.NetSalesWithTax = source.NetSalesWithTax
        Me.NetSales = source.NetSales
        Me.Tax = source.Tax
        Me.Eftpos = source.Eftpos
        Me.DepositAM = source.DepositAM
        Me.DepositPM = source.DepositPM
        Me.Withhold = source.Withhold
        Me.Rebank = source.Rebank
        Me.CashVariance = source.CashVariance
        Me.TotalTransactions = source.TotalTransactions
        Me.Authorised = source.Authorised
        Me.AuthorisedByUsername = source.AuthorisedByUsername
        Me.DepositPMActual = source.DepositPMActual
        Me.CashDrops = source.CashDrops
        Me.PettyCash = source.PettyCash
        Me.SpecialDeposits = source.SpecialDeposits
        Me.Comments = source.Comments
        Me.Vouchers = source.Vouchers
        Me.Cheques = source.Cheques
        Me.Catering = source.Catering
        Me.CashOut = source.CashOut
        Me.VoucherCheques = source.VoucherCheques
    End Sub

    ''' <summary>
    ''' DebuggerBrowsable Never hides the backing field in debugger windows so only the property
    ''' appears; the same pattern repeats for every field below.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _bankingCloseID As Long
    ''' <summary>
    ''' Each setter writes the field and then clears _items; the getter returns the field unchanged.
    ''' An override of any of these properties in a derived class must keep the cache reset, or
    ''' Items goes on reporting the old value.
    ''' </summary>
    Public Overridable Property BankingCloseID() As Long
        Get
            Return Me._bankingCloseID
        End Get
        Set(ByVal value As Long)
            Me._bankingCloseID = value
            ' The cache is cleared rather than patched, so the next Items read rebuilds all 32
            ' entries; assigning the value a field already holds still forces that rebuild.
            Me._items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _entityID As Long
    Public Overridable Property EntityID() As Long
        Get
            Return Me._entityID
        End Get
        Set(ByVal value As Long)
            Me._entityID = value
            Me._items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _bankingDate As Date
    Public Overridable Property BankingDate() As Date
        Get
            Return Me._bankingDate
        End Get
        Set(ByVal value As Date)
            Me._bankingDate = value
            Me._items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _transactionDate As Date
    Public Overridable Property TransactionDate() As Date
        Get
            Return Me._transactionDate
        End Get
        Set(ByVal value As Date)
            Me._transactionDate = value
            Me._items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _periodNo As Integer
    ''' <summary>
    ''' PeriodNo uses Integer.MinValue as its unset marker in both fallback constructors and in
    ''' Empty, so 0 is an ordinary value as far as this class is concerned.
    ''' </summary>
    Public Overridable Property PeriodNo() As Integer
        Get
            Return Me._periodNo
        End Get
        Set(ByVal value As Integer)
            Me._periodNo = value
            Me._items = Nothing
        End Set
    End Property

    ''' <summary>
    ''' FiscalYear is held as text, not as a number; when missing it is Nothing or String.Empty
    ''' depending on the constructor that built the object.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _fiscalYear As String
    Public Overridable Property FiscalYear() As String
        Get
            Return Me._fiscalYear
        End Get
        Set(ByVal value As String)
            Me._fiscalYear = value
            Me._items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _registerSales As Decimal
    Public Overridable Property RegisterSales() As Decimal
        Get
            Return Me._registerSales
        End Get
        Set(ByVal value As Decimal)
            Me._registerSales = value
            Me._items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _voids As Decimal
    Public Overridable Property Voids() As Decimal
        Get
            Return Me._voids
        End Get
        Set(ByVal value As Decimal)
            Me._voids = value
            Me._items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _promoFree As Decimal
    Public Overridable Property PromoFree() As Decimal
        Get
            Return Me._promoFree
        End Get
        Set(ByVal value As Decimal)
            Me._promoFree = value
            Me._items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _discounts As Decimal
    Public Overridable Property Discounts() As Decimal
        Get
            Return Me._discounts
        End Get
        Set(ByVal value As Decimal)
            Me._discounts = value
            Me._items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _netSalesWithTax As Decimal
    Public Overridable Property NetSalesWithTax() As Decimal
        Get
            Return Me._netSalesWithTax
        End Get
        Set(ByVal value As Decimal)
            Me._netSalesWithTax = value
            Me._items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _netSales As Decimal
    Public Overridable Property NetSales() As Decimal
        Get
            Return Me._netSales
        End Get
        Set(ByVal value As Decimal)
            Me._netSales = value
            Me._items = Nothing
        End Set
    End Property

    ''' <summary>
    ''' NetSales, NetSalesWithTax and Tax are each stored as given; no property here derives one
    ''' from the others, so setting Tax leaves NetSalesWithTax unchanged.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _tax As Decimal
    Public Overridable Property Tax() As Decimal
        Get
            Return Me._tax
        End Get
        Set(ByVal value As Decimal)
            Me._tax = value
            Me._items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _eftpos As Decimal
    Public Overridable Property Eftpos() As Decimal
        Get
            Return Me._eftpos
        End Get
        Set(ByVal value As Decimal)
            Me._eftpos = value
            Me._items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _depositAM As Decimal
    Public Overridable Property DepositAM() As Decimal
        Get
            Return Me._depositAM
        End Get
        Set(ByVal value As Decimal)
            Me._depositAM = value
            Me._items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _depositPM As Decimal
    Public Overridable Property DepositPM() As Decimal
        Get
            Return Me._depositPM
        End Get
        Set(ByVal value As Decimal)
            Me._depositPM = value
            Me._items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _withhold As Decimal
    Public Overridable Property Withhold() As Decimal
        Get
            Return Me._withhold
        End Get
        Set(ByVal value As Decimal)
            Me._withhold = value
            Me._items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _rebank As Decimal
    Public Overridable Property Rebank() As Decimal
        Get
            Return Me._rebank
        End Get
        Set(ByVal value As Decimal)
            Me._rebank = value
            Me._items = Nothing
        End Set
    End Property

    ''' <summary>
    ''' CashVariance is stored, not calculated in this class from the deposit and sales fields, so
    ''' it is only as current as whoever last set it.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _cashVariance As Decimal
    Public Overridable Property CashVariance() As Decimal
        Get
            Return Me._cashVariance
        End Get
        Set(ByVal value As Decimal)
            Me._cashVariance = value
            Me._items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _totalTransactions As Integer
    Public Overridable Property TotalTransactions() As Integer
        Get
            Return Me._totalTransactions
        End Get
        Set(ByVal value As Integer)
            Me._totalTransactions = value
            Me._items = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Authorised and AuthorisedByUsername are independent fields; setting one does not touch the
    ''' other, and nothing in this class keeps them consistent.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _authorised As Boolean
    Public Overridable Property Authorised() As Boolean
        Get
            Return Me._authorised
        End Get
        Set(ByVal value As Boolean)
            Me._authorised = value
            Me._items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _authorisedByUsername As String
    Public Overridable Property AuthorisedByUsername() As String
        Get
            Return Me._authorisedByUsername
        End Get
        Set(ByVal value As String)
            Me._authorisedByUsername = value
            Me._items = Nothing
        End Set
    End Property

    ''' <summary>
    ''' DepositPMActual is a separate value from DepositPM; neither setter changes the other.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _depositPMActual As Decimal
    Public Overridable Property DepositPMActual() As Decimal
        Get
            Return Me._depositPMActual
        End Get
        Set(ByVal value As Decimal)
            Me._depositPMActual = value
            Me._items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _cashDrops As Decimal
    Public Overridable Property CashDrops() As Decimal
        Get
            Return Me._cashDrops
        End Get
        Set(ByVal value As Decimal)
            Me._cashDrops = value
            Me._items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _pettyCash As Decimal
    Public Overridable Property PettyCash() As Decimal
        Get
            Return Me._pettyCash
        End Get
        Set(ByVal value As Decimal)
            Me._pettyCash = value
            Me._items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _specialDeposits As Decimal
    Public Overridable Property SpecialDeposits() As Decimal
        Get
            Return Me._specialDeposits
        End Get
        Set(ByVal value As Decimal)
            Me._specialDeposits = value
            Me._items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _comments As String
    Public Overridable Property Comments() As String
        Get
            Return Me._comments
        End Get
        Set(ByVal value As String)
            Me._comments = value
            Me._items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _vouchers As Decimal
    Public Overridable Property Vouchers() As Decimal
        Get
            Return Me._vouchers
        End Get
        Set(ByVal value As Decimal)
            Me._vouchers = value
            Me._items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _cheques As Decimal
    Public Overridable Property Cheques() As Decimal
        Get
            Return Me._cheques
        End Get
        Set(ByVal value As Decimal)
            Me._cheques = value
            Me._items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _catering As Decimal
    Public Overridable Property Catering() As Decimal
        Get
            Return Me._catering
        End Get
        Set(ByVal value As Decimal)
            Me._catering = value
            Me._items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _cashOut As Decimal
    Public Overridable Property CashOut() As Decimal
        Get
            Return Me._cashOut
        End Get
        Set(ByVal value As Decimal)
            Me._cashOut = value
            Me._items = Nothing
        End Set
    End Property

    ''' <summary>
    ''' VoucherCheques is stored on its own and is not the sum of Vouchers and Cheques as far as
    ''' this class goes.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _voucherCheques As Decimal
    Public Overridable Property VoucherCheques() As Decimal
        Get
            Return Me._voucherCheques
        End Get
        Set(ByVal value As Decimal)
            Me._voucherCheques = value
            Me._items = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Cache behind Items; Nothing means either not yet built or made stale by a setter, and every
    ''' property setter puts it back to Nothing.
    ''' </summary>
    Private _items As Dictionary(Of String, Object)
    ''' <summary>
    ''' XmlIgnore keeps this computed dictionary out of XML output, so XML serialization writes the
    ''' 32 field properties only.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As System.Collections.Generic.Dictionary(Of String, Object)
        Get
            ' The dictionary is built only on the first read after construction or after a setter
            ' ran; later reads return the same instance until the next setter.
            If (Me._items Is Nothing) Then
                Me._items = New Dictionary(Of String, Object)
                ' Each entry holds a boxed copy of the field as it was at build time, so editing
                ' an entry in the returned dictionary does not change the field, and the edit
                ' remains visible until a setter clears the cache. Dictionary.Add throws on a
                ' duplicate key, so the 32 names must stay distinct.
                Me._items.Add("BankingCloseID", Me._bankingCloseID)
                Me._items.Add("EntityID", Me._entityID)
                Me._items.Add("BankingDate", Me._bankingDate)
                Me._items.Add("TransactionDate", Me._transactionDate)
                Me._items.Add("PeriodNo", Me._periodNo)
                Me._items.Add("FiscalYear", Me._fiscalYear)
                Me._items.Add("RegisterSales", Me._registerSales)
                Me._items.Add("Voids", Me._voids)
                Me._items.Add("PromoFree", Me._promoFree)
                Me._items.Add("Discounts", Me._discounts)
                Me._items.Add("NetSalesWithTax", Me._netSalesWithTax)
                Me._items.Add("NetSales", Me._netSales)
                Me._items.Add("Tax", Me._tax)
                Me._items.Add("Eftpos", Me._eftpos)
                Me._items.Add("DepositAM", Me._depositAM)
                Me._items.Add("DepositPM", Me._depositPM)
                Me._items.Add("Withhold", Me._withhold)
                Me._items.Add("Rebank", Me._rebank)
                Me._items.Add("CashVariance", Me._cashVariance)
                Me._items.Add("TotalTransactions", Me._totalTransactions)
                Me._items.Add("Authorised", Me._authorised)
                Me._items.Add("AuthorisedByUsername", Me._authorisedByUsername)
                Me._items.Add("DepositPMActual", Me._depositPMActual)
                Me._items.Add("CashDrops", Me._cashDrops)
                Me._items.Add("PettyCash", Me._pettyCash)
                Me._items.Add("SpecialDeposits", Me._specialDeposits)
                Me._items.Add("Comments", Me._comments)
                Me._items.Add("Vouchers", Me._vouchers)
                Me._items.Add("Cheques", Me._cheques)
                Me._items.Add("Catering", Me._catering)
                Me._items.Add("CashOut", Me._cashOut)
                Me._items.Add("VoucherCheques", Me._voucherCheques)
            End If
            ' Callers receive the cached instance itself, not a copy, so two callers reading Items
            ' with no setter in between hold the same dictionary object.
            Return Me._items
        End Get
    End Property

    ''' <summary>
    ''' One instance shared across the application domain, created on first access to Empty and kept
    ''' afterwards.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private Shared _empty As BankingCloseDetail
    ''' <summary>
    ''' Empty carries the sentinel values used as fallbacks. Because the instance is shared and its
    ''' properties are writable, any change made through Empty is seen by every later caller of
    ''' Empty.
    ''' </summary>
    Public Shared ReadOnly Property Empty() As BankingCloseDetail
        Get
            ' Only the first access builds and fills the instance; every later access skips
            ' straight to the return.
            If _empty Is Nothing Then
                _empty = New BankingCloseDetail
                ' Values go through the properties, so each assignment clears _items, which is
                ' still Nothing at this point.
                With _empty
                    .BankingCloseID = Long.MinValue
                    .EntityID = Long.MinValue
                    .BankingDate = MxConstants.DATETIME_NULL
                    .TransactionDate = MxConstants.DATETIME_NULL
                    .PeriodNo = Integer.MinValue
                    ' Strings use String.Empty here, which matches dictionary-built objects with
                    ' missing keys but not reader-built ones, whose missing strings are Nothing.
                    .FiscalYear = String.Empty
                    .RegisterSales = Decimal.MinValue
                    .Voids = Decimal.MinValue
                    .PromoFree = Decimal.MinValue
                    .Discounts = Decimal.MinValue
                    .NetSalesWithTax = Decimal.MinValue
                    .NetSales = Decimal.MinValue
                    .Tax = Decimal.MinValue
                    .Eftpos = Decimal.MinValue
                    .DepositAM = Decimal.MinValue
                    .DepositPM = Decimal.MinValue
                    .Withhold = Decimal.MinValue
                    .Rebank = Decimal.MinValue
                    .CashVariance = Decimal.MinValue
                    .TotalTransactions = Integer.MinValue
                    ' False is both the Boolean default and the Empty value, so Empty.Authorised
                    ' is indistinguishable from a genuine unauthorised close.
                    .Authorised = False
                    .AuthorisedByUsername = String.Empty
                    .DepositPMActual = Decimal.MinValue
                    .CashDrops = Decimal.MinValue
                    .PettyCash = Decimal.MinValue
                    .SpecialDeposits = Decimal.MinValue
                    .Comments = String.Empty
                    .Vouchers = Decimal.MinValue
                    .Cheques = Decimal.MinValue
                    .Catering = Decimal.MinValue
                    .CashOut = Decimal.MinValue
                    .VoucherCheques = Decimal.MinValue
                End With
            End If
            ' Every caller gets the same reference; comparing an object against Empty with Is
            ' tests identity, not equal field values.
            Return _empty
        End Get
    End Property
    ''' <summary>
    ''' Builds a new collection on each call with one PropertyInfo per property, in the same order
    ''' as the constructors and Items. The lookup runs on GetType(BankingCloseDetail) rather than on
    ''' the runtime type, so properties added only in a derived class are not included.
    ''' </summary>
    Public Shared Function PropertyInformation() As PropertyInfoCollection
        Dim infoCollection As New PropertyInfoCollection
        With GetType(BankingCloseDetail)
            ' GetProperty returns Nothing when no public property has the given name, so renaming
            ' a property without updating its string here passes Nothing to Add instead of failing
            ' at compile time.
            infoCollection.Add(.GetProperty("BankingCloseID"))
            infoCollection.Add(.GetProperty("EntityID"))
            infoCollection.Add(.GetProperty("BankingDate"))
            infoCollection.Add(.GetProperty("TransactionDate"))
            infoCollection.Add(.GetProperty("PeriodNo"))
            infoCollection.Add(.GetProperty("FiscalYear"))
            infoCollection.Add(.GetProperty("RegisterSales"))
            infoCollection.Add(.GetProperty("Voids"))
            infoCollection.Add(.GetProperty("PromoFree"))
            infoCollection.Add(.GetProperty("Discounts"))
            infoCollection.Add(.GetProperty("NetSalesWithTax"))
            infoCollection.Add(.GetProperty("NetSales"))
            infoCollection.Add(.GetProperty("Tax"))
            infoCollection.Add(.GetProperty("Eftpos"))
            infoCollection.Add(.GetProperty("DepositAM"))
            infoCollection.Add(.GetProperty("DepositPM"))
            infoCollection.Add(.GetProperty("Withhold"))
            infoCollection.Add(.GetProperty("Rebank"))
            infoCollection.Add(.GetProperty("CashVariance"))
            infoCollection.Add(.GetProperty("TotalTransactions"))
            infoCollection.Add(.GetProperty("Authorised"))
            infoCollection.Add(.GetProperty("AuthorisedByUsername"))
            infoCollection.Add(.GetProperty("DepositPMActual"))
            infoCollection.Add(.GetProperty("CashDrops"))
            infoCollection.Add(.GetProperty("PettyCash"))
            infoCollection.Add(.GetProperty("SpecialDeposits"))
            infoCollection.Add(.GetProperty("Comments"))
            infoCollection.Add(.GetProperty("Vouchers"))
            infoCollection.Add(.GetProperty("Cheques"))
            infoCollection.Add(.GetProperty("Catering"))
            infoCollection.Add(.GetProperty("CashOut"))
            infoCollection.Add(.GetProperty("VoucherCheques"))
        End With
        ' The collection is not cached; each call repeats the 32 reflection lookups.
        Return infoCollection
    End Function
    ''' <summary>
    ''' Returns exactly the list PropertyInformation builds, a new collection per call; the reader
    ''' constructor reads a column for each of the same 32 names.
    ''' </summary>
    Public Shared Function ReaderPropertyInformation() As PropertyInfoCollection
        Return PropertyInformation()
    End Function
End Class
