' Holds one banking close (cash-up) record as a flat set of money totals, transaction counts,
' dates, identifiers, authorisation details and free-text comments, each exposed as an overridable
' property. An instance can be filled in five ways: the parameterless constructor, a constructor
' taking every value, a data reader row, a dictionary, or a copy of another instance. The reader
' and dictionary paths pass MinValue sentinels, DATETIME_NULL, False or a null or empty string as
' defaults. Every setter raises OnPropertyChanged only on a real change and then drops the cached
' Items dictionary, which Items rebuilds from the fields on its next read. A shared Empty instance
' carries the sentinel values, and PropertyInformation lists the properties by reflection in
' declaration order. No figure is computed or cross-checked here; each is stored exactly as
' supplied.
Option Explicit On
Imports Brinofen.Common.Domain
Imports System.Data
Imports System.Collections.Generic
Imports RENVATEC.Utilities
Imports RENVATEC.Utilities.MxConstants
Imports Brinofen.Common.Data.DataHelper

''' ----------------------------------------------------------------------------
''' Project  : MxClient.BusinessObjects
''' Class    : BankingClose
''' 
''' ----------------------------------------------------------------------------
''' <summary>
''' Class for Banking/Cashup
''' </summary>
''' ----------------------------------------------------------------------------
<Serializable()> _
Public Class BankingClose
    Inherits ValidatableEntityBase

#Region " Private Members "
    ''' <summary>
    ''' Backing fields, one per public property, hidden from the debugger's variable views so that
    ''' only the properties are shown. The value, reader and dictionary constructors write these
    ''' fields directly and raise no change notification. The copy constructor and Empty go through
    ''' the setters instead. Adding a field means adding its property, a constructor parameter and
    ''' assignment, reader and dictionary reads, an Items entry, an Empty value and a
    ''' PropertyInformation line, or these parallel lists drift apart.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _bankingCloseID As Int64
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _entityID As Int64
    ''' <summary>
    ''' Two separate dates are kept; nothing in the class compares them or derives one from the
    ''' other, and both take DATETIME_NULL as the default in the reader and dictionary constructors
    ''' and in Empty.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _bankingDate As DateTime
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _transactionDate As DateTime
    ''' <summary>
    ''' PeriodNo is numeric, but FiscalYear below is a string, so a missing fiscal year shows up as
    ''' Nothing from a reader or String.Empty from a dictionary or Empty, rather than as a numeric
    ''' sentinel.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _periodNo As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _fiscalYear As String
    ''' <summary>
    ''' Money amounts are Decimal, so the setters compare numeric value exactly and ignore scale:
    ''' 10.5 and 10.50 are equal, and assigning one after the other raises no notification and keeps
    ''' the stored scale.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _registerSales As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _voids As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _promoFree As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _discounts As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _netSalesWithTax As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _netSales As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _tax As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _eftpos As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _depositAM As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _depositPM As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _withhold As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _rebank As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _cashVariance As Decimal
    ''' <summary>
    ''' Int32 count whose absent-value sentinel is Int32.MinValue, the same sentinel used by every
    ''' count field further down.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _totalTransactions As Int32
    ''' <summary>
    ''' Authorised is the only Boolean field. Its default is False in every loading path and in
    ''' Empty, so "not authorised" and "no value loaded" cannot be told apart from this field alone.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _authorised As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _authorisedByUsername As String
    ''' <summary>
    ''' Stored next to _depositPM, but the class never compares the two deposits; any difference
    ''' between them must be worked out by the caller.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _depositPMActual As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _cashDrops As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _pettyCash As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _specialDeposits As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _comments As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _vouchers As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _cheques As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _catering As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _cashOut As Decimal
    ''' <summary>
    ''' The Count fields hold Int32 tallies that sit beside Decimal amounts of matching names, such
    ''' as RegisterSales with RegisterSalesCount. Nothing in the class ties a count to its amount,
    ''' so the two can disagree without any error.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _registerSalesCount As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _voidsCount As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _promoFreeCount As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _discountsCount As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _eftposCount As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _rebankCount As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _cashDropsCount As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _pettyCashCount As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _specialDepositsCount As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _vouchersCount As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _cateringCount As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _chequesCount As Int32
    ''' <summary>
    ''' The remaining fields are further Decimal amounts and variances, all with Decimal.MinValue as
    ''' their absent-value sentinel in the reader and dictionary constructors and in Empty.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _voucherCheques As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _giftCertificateSold As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _giftCertificateRedeemed As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _cashupDeposit As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _cashupPreviousDeposit As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _loyaltyCard As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _nonSales As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _paidIn As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _couponOverShort As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _changeReceive As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _registerFloatMovement As Decimal
    ''' <summary>
    ''' The float, safe and banking variances are stored as supplied; none of them is calculated
    ''' here from the deposit, float or sales figures.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _openingRegisterFloatVariance As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _closingRegisterFloatVariance As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _safeFloatVariance As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _bankingVariance As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _charityDonation As Decimal

    ''' <summary>
    ''' Single shared instance behind the Empty property, created on first access and reused
    ''' afterwards. Being Shared, it belongs to the type rather than to any instance, so it is not
    ''' part of an instance's serialized state even though the class is Serializable.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private Shared _empty As BankingClose

#End Region

#Region " Public Properties "

    ''' <summary>
    ''' Int64 key of the record. Int64.MinValue is the value Empty carries and the default the
    ''' reader and dictionary constructors pass when loading it.
    ''' </summary>
    Public Overridable Property BankingCloseID() As Int64
        Get
            Return _bankingCloseID
        End Get
        Set(ByVal value As Int64)
            ' The comparison comes first, so assigning the current value neither raises a change
            ' notification nor discards the cached Items dictionary; only a real change does both.
            If Not _bankingCloseID = value Then
                _bankingCloseID = value
                ' This literal is the name reported for the change, and the same string is the
                ' Items key and the PropertyInformation lookup name. Renaming the property means
                ' changing all of these together.
                OnPropertyChanged("BankingCloseID")
                ' Clearing the cache after the field changes makes the next Items read rebuild
                ' from current values. Example: with Items already built and ID 5, setting 7
                ' clears _items, so the next Items("BankingCloseID") returns 7 rather than the
                ' stale 5.
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same change check, notify and cache-drop pattern as every other setter in the class; only
    ''' the field, type and name string differ.
    ''' </summary>
    Public Overridable Property EntityID() As Int64
        Get
            Return _entityID
        End Get
        Set(ByVal value As Int64)
            If Not _entityID = value Then
                _entityID = value
                OnPropertyChanged("EntityID")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' DateTime equality compares ticks only, so a value with the same ticks but a different Kind
    ''' counts as unchanged and is not stored.
    ''' </summary>
    Public Overridable Property BankingDate() As DateTime
        Get
            Return _bankingDate
        End Get
        Set(ByVal value As DateTime)
            If Not _bankingDate = value Then
                _bankingDate = value
                OnPropertyChanged("BankingDate")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property TransactionDate() As DateTime
        Get
            Return _transactionDate
        End Get
        Set(ByVal value As DateTime)
            If Not _transactionDate = value Then
                _transactionDate = value
                OnPropertyChanged("TransactionDate")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Int32 comparison; assigning Int32.MinValue is treated like any other value and is stored and
    ''' notified if it differs.
    ''' </summary>
    Public Overridable Property PeriodNo() As Int32
        Get
            Return _periodNo
        End Get
        Set(ByVal value As Int32)
            If Not _periodNo = value Then
                _periodNo = value
                OnPropertyChanged("PeriodNo")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property FiscalYear() As String
        Get
            Return _fiscalYear
        End Get
        Set(ByVal value As String)
            ' The three clauses cover every null combination without ever calling Equals on
            ' Nothing. The first covers Nothing to non-null. The second is reached only when
            ' _fiscalYear is not Nothing, because OrElse stops at the first True. The third covers
            ' non-null to Nothing. Traces: Nothing to "A" matches the first; "A" to "A" matches
            ' none and nothing happens; "A" to Nothing matches the third. Equals is ordinal and
            ' case-sensitive, so "a" to "A" is a change, and Nothing to String.Empty is also a
            ' change.
            If (_fiscalYear Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _fiscalYear.Equals(value)) OrElse (value Is Nothing AndAlso _fiscalYear IsNot Nothing) Then
                _fiscalYear = value
                OnPropertyChanged("FiscalYear")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' RegisterSales is stored independently; nothing here derives net sales from it by subtracting
    ''' voids, promotions or discounts.
    ''' </summary>
    Public Overridable Property RegisterSales() As Decimal
        Get
            Return _registerSales
        End Get
        Set(ByVal value As Decimal)
            If Not _registerSales = value Then
                _registerSales = value
                OnPropertyChanged("RegisterSales")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Voids() As Decimal
        Get
            Return _voids
        End Get
        Set(ByVal value As Decimal)
            ' Example of the Decimal check: with _voids at 12.00, assigning 12 leaves everything
            ' untouched, while assigning 12.5 stores it, notifies "Voids" and clears the Items
            ' cache.
            If Not _voids = value Then
                _voids = value
                OnPropertyChanged("Voids")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property PromoFree() As Decimal
        Get
            Return _promoFree
        End Get
        Set(ByVal value As Decimal)
            If Not _promoFree = value Then
                _promoFree = value
                OnPropertyChanged("PromoFree")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Discounts() As Decimal
        Get
            Return _discounts
        End Get
        Set(ByVal value As Decimal)
            If Not _discounts = value Then
                _discounts = value
                OnPropertyChanged("Discounts")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' NetSalesWithTax, NetSales and Tax are three independent stored values. Setting one does not
    ''' recalculate the others, so keeping NetSalesWithTax equal to NetSales plus Tax is up to
    ''' whoever fills the record.
    ''' </summary>
    Public Overridable Property NetSalesWithTax() As Decimal
        Get
            Return _netSalesWithTax
        End Get
        Set(ByVal value As Decimal)
            If Not _netSalesWithTax = value Then
                _netSalesWithTax = value
                OnPropertyChanged("NetSalesWithTax")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property NetSales() As Decimal
        Get
            Return _netSales
        End Get
        Set(ByVal value As Decimal)
            If Not _netSales = value Then
                _netSales = value
                OnPropertyChanged("NetSales")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Tax() As Decimal
        Get
            Return _tax
        End Get
        Set(ByVal value As Decimal)
            If Not _tax = value Then
                _tax = value
                OnPropertyChanged("Tax")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Eftpos() As Decimal
        Get
            Return _eftpos
        End Get
        Set(ByVal value As Decimal)
            ' The Eftpos amount and EftposCount are set separately; changing one does not touch
            ' the other or raise a notification for it.
            If Not _eftpos = value Then
                _eftpos = value
                OnPropertyChanged("Eftpos")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property DepositAM() As Decimal
        Get
            Return _depositAM
        End Get
        Set(ByVal value As Decimal)
            If Not _depositAM = value Then
                _depositAM = value
                OnPropertyChanged("DepositAM")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property DepositPM() As Decimal
        Get
            Return _depositPM
        End Get
        Set(ByVal value As Decimal)
            If Not _depositPM = value Then
                _depositPM = value
                OnPropertyChanged("DepositPM")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Withhold() As Decimal
        Get
            Return _withhold
        End Get
        Set(ByVal value As Decimal)
            If Not _withhold = value Then
                _withhold = value
                OnPropertyChanged("Withhold")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Rebank() As Decimal
        Get
            Return _rebank
        End Get
        Set(ByVal value As Decimal)
            If Not _rebank = value Then
                _rebank = value
                OnPropertyChanged("Rebank")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' CashVariance is stored as given, not computed from deposits, drops or sales. Negative values
    ''' pass through the setter unchecked, as does every other amount.
    ''' </summary>
    Public Overridable Property CashVariance() As Decimal
        Get
            Return _cashVariance
        End Get
        Set(ByVal value As Decimal)
            If Not _cashVariance = value Then
                _cashVariance = value
                OnPropertyChanged("CashVariance")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property TotalTransactions() As Int32
        Get
            Return _totalTransactions
        End Get
        Set(ByVal value As Int32)
            If Not _totalTransactions = value Then
                _totalTransactions = value
                OnPropertyChanged("TotalTransactions")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Authorised and AuthorisedByUsername are independent. Setting Authorised to False does not
    ''' clear the username, and setting a username does not set Authorised.
    ''' </summary>
    Public Overridable Property Authorised() As Boolean
        Get
            Return _authorised
        End Get
        Set(ByVal value As Boolean)
            If Not _authorised = value Then
                _authorised = value
                OnPropertyChanged("Authorised")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property AuthorisedByUsername() As String
        Get
            Return _authorisedByUsername
        End Get
        Set(ByVal value As String)
            ' Same null-aware three-clause comparison as FiscalYear, so Nothing and String.Empty
            ' count as different usernames.
            If (_authorisedByUsername Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _authorisedByUsername.Equals(value)) OrElse (value Is Nothing AndAlso _authorisedByUsername IsNot Nothing) Then
                _authorisedByUsername = value
                OnPropertyChanged("AuthorisedByUsername")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property DepositPMActual() As Decimal
        Get
            Return _depositPMActual
        End Get
        Set(ByVal value As Decimal)
            ' The actual PM deposit is kept separately from DepositPM and is never reconciled with
            ' it here.
            If Not _depositPMActual = value Then
                _depositPMActual = value
                OnPropertyChanged("DepositPMActual")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property CashDrops() As Decimal
        Get
            Return _cashDrops
        End Get
        Set(ByVal value As Decimal)
            If Not _cashDrops = value Then
                _cashDrops = value
                OnPropertyChanged("CashDrops")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property PettyCash() As Decimal
        Get
            Return _pettyCash
        End Get
        Set(ByVal value As Decimal)
            If Not _pettyCash = value Then
                _pettyCash = value
                OnPropertyChanged("PettyCash")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property SpecialDeposits() As Decimal
        Get
            Return _specialDeposits
        End Get
        Set(ByVal value As Decimal)
            If Not _specialDeposits = value Then
                _specialDeposits = value
                OnPropertyChanged("SpecialDeposits")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Comments() As String
        Get
            Return _comments
        End Get
        Set(ByVal value As String)
            ' Same null-aware comparison. A record read from a data reader can hold Nothing here,
            ' while one built from a dictionary or Empty holds String.Empty, and moving between
            ' the two raises a notification.
            If (_comments Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _comments.Equals(value)) OrElse (value Is Nothing AndAlso _comments IsNot Nothing) Then
                _comments = value
                OnPropertyChanged("Comments")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Vouchers() As Decimal
        Get
            Return _vouchers
        End Get
        Set(ByVal value As Decimal)
            If Not _vouchers = value Then
                _vouchers = value
                OnPropertyChanged("Vouchers")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Cheques() As Decimal
        Get
            Return _cheques
        End Get
        Set(ByVal value As Decimal)
            If Not _cheques = value Then
                _cheques = value
                OnPropertyChanged("Cheques")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property Catering() As Decimal
        Get
            Return _catering
        End Get
        Set(ByVal value As Decimal)
            If Not _catering = value Then
                _catering = value
                OnPropertyChanged("Catering")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property CashOut() As Decimal
        Get
            Return _cashOut
        End Get
        Set(ByVal value As Decimal)
            If Not _cashOut = value Then
                _cashOut = value
                OnPropertyChanged("CashOut")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property RegisterSalesCount() As Int32
        Get
            Return _registerSalesCount
        End Get
        Set(ByVal value As Int32)
            ' Count setters use plain Int32 equality. No range is enforced, so negative counts and
            ' Int32.MinValue are accepted.
            If Not _registerSalesCount = value Then
                _registerSalesCount = value
                OnPropertyChanged("RegisterSalesCount")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property VoidsCount() As Int32
        Get
            Return _voidsCount
        End Get
        Set(ByVal value As Int32)
            If Not _voidsCount = value Then
                _voidsCount = value
                OnPropertyChanged("VoidsCount")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property PromoFreeCount() As Int32
        Get
            Return _promoFreeCount
        End Get
        Set(ByVal value As Int32)
            If Not _promoFreeCount = value Then
                _promoFreeCount = value
                OnPropertyChanged("PromoFreeCount")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property DiscountsCount() As Int32
        Get
            Return _discountsCount
        End Get
        Set(ByVal value As Int32)
            If Not _discountsCount = value Then
                _discountsCount = value
                OnPropertyChanged("DiscountsCount")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property EftposCount() As Int32
        Get
            Return _eftposCount
        End Get
        Set(ByVal value As Int32)
            If Not _eftposCount = value Then
                _eftposCount = value
                OnPropertyChanged("EftposCount")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property RebankCount() As Int32
        Get
            Return _rebankCount
        End Get
        Set(ByVal value As Int32)
            If Not _rebankCount = value Then
                _rebankCount = value
                OnPropertyChanged("RebankCount")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property CashDropsCount() As Int32
        Get
            Return _cashDropsCount
        End Get
        Set(ByVal value As Int32)
            If Not _cashDropsCount = value Then
                _cashDropsCount = value
                OnPropertyChanged("CashDropsCount")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property PettyCashCount() As Int32
        Get
            Return _pettyCashCount
        End Get
        Set(ByVal value As Int32)
            If Not _pettyCashCount = value Then
                _pettyCashCount = value
                OnPropertyChanged("PettyCashCount")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property SpecialDepositsCount() As Int32
        Get
            Return _specialDepositsCount
        End Get
        Set(ByVal value As Int32)
            If Not _specialDepositsCount = value Then
                _specialDepositsCount = value
                OnPropertyChanged("SpecialDepositsCount")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property VouchersCount() As Int32
        Get
            Return _vouchersCount
        End Get
        Set(ByVal value As Int32)
            If Not _vouchersCount = value Then
                _vouchersCount = value
                OnPropertyChanged("VouchersCount")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property CateringCount() As Int32
        Get
            Return _cateringCount
        End Get
        Set(ByVal value As Int32)
            If Not _cateringCount = value Then
                _cateringCount = value
                OnPropertyChanged("CateringCount")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ChequesCount() As Int32
        Get
            Return _chequesCount
        End Get
        Set(ByVal value As Int32)
            If Not _chequesCount = value Then
                _chequesCount = value
                OnPropertyChanged("ChequesCount")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' VoucherCheques is a separate amount; it is not the sum of Vouchers and Cheques, and neither
    ''' of those updates it.
    ''' </summary>
    Public Overridable Property VoucherCheques() As Decimal
        Get
            Return _voucherCheques
        End Get
        Set(ByVal value As Decimal)
            If Not _voucherCheques = value Then
                _voucherCheques = value
                OnPropertyChanged("VoucherCheques")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property GiftCertificateSold() As Decimal
        Get
            Return _giftCertificateSold
        End Get
        Set(ByVal value As Decimal)
            ' Gift certificates sold and redeemed are stored as two unrelated figures; any net
            ' movement has to be computed by the caller.
            If Not _giftCertificateSold = value Then
                _giftCertificateSold = value
                OnPropertyChanged("GiftCertificateSold")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property GiftCertificateRedeemed() As Decimal
        Get
            Return _giftCertificateRedeemed
        End Get
        Set(ByVal value As Decimal)
            If Not _giftCertificateRedeemed = value Then
                _giftCertificateRedeemed = value
                OnPropertyChanged("GiftCertificateRedeemed")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property CashupDeposit() As Decimal
        Get
            Return _cashupDeposit
        End Get
        Set(ByVal value As Decimal)
            If Not _cashupDeposit = value Then
                _cashupDeposit = value
                OnPropertyChanged("CashupDeposit")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property CashupPreviousDeposit() As Decimal
        Get
            Return _cashupPreviousDeposit
        End Get
        Set(ByVal value As Decimal)
            ' The current and previous cash-up deposits are independent fields; this class never
            ' carries one over into the other.
            If Not _cashupPreviousDeposit = value Then
                _cashupPreviousDeposit = value
                OnPropertyChanged("CashupPreviousDeposit")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property LoyaltyCard() As Decimal
        Get
            Return _loyaltyCard
        End Get
        Set(ByVal value As Decimal)
            If Not _loyaltyCard = value Then
                _loyaltyCard = value
                OnPropertyChanged("LoyaltyCard")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property NonSales() As Decimal
        Get
            Return _nonSales
        End Get
        Set(ByVal value As Decimal)
            If Not _nonSales = value Then
                _nonSales = value
                OnPropertyChanged("NonSales")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property PaidIn() As Decimal
        Get
            Return _paidIn
        End Get
        Set(ByVal value As Decimal)
            If Not _paidIn = value Then
                _paidIn = value
                OnPropertyChanged("PaidIn")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property CouponOverShort() As Decimal
        Get
            Return _couponOverShort
        End Get
        Set(ByVal value As Decimal)
            If Not _couponOverShort = value Then
                _couponOverShort = value
                OnPropertyChanged("CouponOverShort")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ChangeReceive() As Decimal
        Get
            Return _changeReceive
        End Get
        Set(ByVal value As Decimal)
            If Not _changeReceive = value Then
                _changeReceive = value
                OnPropertyChanged("ChangeReceive")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property RegisterFloatMovement() As Decimal
        Get
            Return _registerFloatMovement
        End Get
        Set(ByVal value As Decimal)
            If Not _registerFloatMovement = value Then
                _registerFloatMovement = value
                OnPropertyChanged("RegisterFloatMovement")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property OpeningRegisterFloatVariance() As Decimal
        Get
            Return _openingRegisterFloatVariance
        End Get
        Set(ByVal value As Decimal)
            ' The opening and closing register float variances are set separately, and nothing
            ' checks them against RegisterFloatMovement.
            If Not _openingRegisterFloatVariance = value Then
                _openingRegisterFloatVariance = value
                OnPropertyChanged("OpeningRegisterFloatVariance")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ClosingRegisterFloatVariance() As Decimal
        Get
            Return _closingRegisterFloatVariance
        End Get
        Set(ByVal value As Decimal)
            If Not _closingRegisterFloatVariance = value Then
                _closingRegisterFloatVariance = value
                OnPropertyChanged("ClosingRegisterFloatVariance")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property SafeFloatVariance() As Decimal
        Get
            Return _safeFloatVariance
        End Get
        Set(ByVal value As Decimal)
            If Not _safeFloatVariance = value Then
                _safeFloatVariance = value
                OnPropertyChanged("SafeFloatVariance")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' BankingVariance is stored as supplied, not derived from the variance or deposit fields
    ''' above.
    ''' </summary>
    Public Overridable Property BankingVariance() As Decimal
        Get
            Return _bankingVariance
        End Get
        Set(ByVal value As Decimal)
            If Not _bankingVariance = value Then
                _bankingVariance = value
                OnPropertyChanged("BankingVariance")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property CharityDonation() As Decimal
        Get
            Return _charityDonation
        End Get
        Set(ByVal value As Decimal)
            ' Last property in declaration order; it is also the last entry in the field list, the
            ' constructor parameters, Items, Empty and PropertyInformation.
            If Not _charityDonation = value Then
                _charityDonation = value
                OnPropertyChanged("CharityDonation")
                _items = Nothing
            End If
        End Set
    End Property


#End Region

#Region " Constructors "

    ''' <summary>
    ''' Leaves every field at its language default: numeric zeros, False and Nothing, not the
    ''' MinValue sentinels that Empty assigns. A new instance made this way therefore differs from
    ''' Empty in almost every field.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Takes all 59 values positionally in field order and writes them straight to the fields. No
    ''' notification is raised, and _items stays Nothing until Items is first read. Many parameters
    ''' share the Decimal or Int32 type, so two swapped arguments compile without complaint; callers
    ''' must follow this exact order.
    ''' </summary>
    Public Sub New(ByVal bankingCloseID As Int64, ByVal entityID As Int64, ByVal bankingDate As DateTime, ByVal transactionDate As DateTime, ByVal periodNo As Int32, ByVal fiscalYear As String, ByVal registerSales As Decimal, ByVal voids As Decimal, ByVal promoFree As Decimal, ByVal discounts As Decimal, ByVal netSalesWithTax As Decimal, ByVal netSales As Decimal, ByVal tax As Decimal, ByVal eftpos As Decimal, ByVal depositAM As Decimal, ByVal depositPM As Decimal, ByVal withhold As Decimal, ByVal rebank As Decimal, ByVal cashVariance As Decimal, ByVal totalTransactions As Int32, ByVal authorised As Boolean, ByVal authorisedByUsername As String, ByVal depositPMActual As Decimal, ByVal cashDrops As Decimal, ByVal pettyCash As Decimal, ByVal specialDeposits As Decimal, ByVal comments As String, ByVal vouchers As Decimal, ByVal cheques As Decimal, ByVal catering As Decimal, ByVal cashOut As Decimal, ByVal registerSalesCount As Int32, ByVal voidsCount As Int32, ByVal promoFreeCount As Int32, ByVal discountsCount As Int32, ByVal eftposCount As Int32, ByVal rebankCount As Int32, ByVal cashDropsCount As Int32, ByVal pettyCashCount As Int32, ByVal specialDepositsCount As Int32, ByVal vouchersCount As Int32, ByVal cateringCount As Int32, ByVal chequesCount As Int32, ByVal voucherCheques As Decimal, ByVal giftCertificateSold As Decimal, ByVal giftCertificateRedeemed As Decimal, ByVal cashupDeposit As Decimal, ByVal cashupPreviousDeposit As Decimal, ByVal loyaltyCard As Decimal, ByVal nonSales As Decimal, ByVal paidIn As Decimal, ByVal couponOverShort As Decimal, ByVal changeReceive As Decimal, ByVal registerFloatMovement As Decimal, ByVal openingRegisterFloatVariance As Decimal, ByVal closingRegisterFloatVariance As Decimal, ByVal safeFloatVariance As Decimal, ByVal bankingVariance As Decimal, ByVal charityDonation As Decimal)
        MyBase.New()
        ' Plain field writes are used instead of the setters, so construction raises no
        ' OnPropertyChanged calls and does no per-property comparison work.
        _bankingCloseID = bankingCloseID
        _entityID = entityID
        _bankingDate = bankingDate
        _transactionDate = transactionDate
        _periodNo = periodNo
        _fiscalYear = fiscalYear
        _registerSales = registerSales
        _voids = voids
        _promoFree = promoFree
        _discounts = discounts
        _netSalesWithTax = netSalesWithTax
        _netSales = netSales
        _tax = tax
        _eftpos = eftpos
        _depositAM = depositAM
        _depositPM = depositPM
        _withhold = withhold
        _rebank = rebank
        _cashVariance = cashVariance
        _totalTransactions = totalTransactions
        _authorised = authorised
        _authorisedByUsername = authorisedByUsername
        _depositPMActual = depositPMActual
        _cashDrops = cashDrops
        _pettyCash = pettyCash
        _specialDeposits = specialDeposits
        _comments = comments
        _vouchers = vouchers
        _cheques = cheques
        _catering = catering
        _cashOut = cashOut
        _registerSalesCount = registerSalesCount
        _voidsCount = voidsCount
        _promoFreeCount = promoFreeCount
        _discountsCount = discountsCount
        _eftposCount = eftposCount
        _rebankCount = rebankCount
        _cashDropsCount = cashDropsCount
        _pettyCashCount = pettyCashCount
        _specialDepositsCount = specialDepositsCount
        _vouchersCount = vouchersCount
        _cateringCount = cateringCount
        _chequesCount = chequesCount
        _voucherCheques = voucherCheques
        _giftCertificateSold = giftCertificateSold
        _giftCertificateRedeemed = giftCertificateRedeemed
        _cashupDeposit = cashupDeposit
        _cashupPreviousDeposit = cashupPreviousDeposit
        _loyaltyCard = loyaltyCard
        _nonSales = nonSales
        _paidIn = paidIn
        _couponOverShort = couponOverShort
        _changeReceive = changeReceive
        _registerFloatMovement = registerFloatMovement
        _openingRegisterFloatVariance = openingRegisterFloatVariance
        _closingRegisterFloatVariance = closingRegisterFloatVariance
        _safeFloatVariance = safeFloatVariance
        _bankingVariance = bankingVariance
        _charityDonation = charityDonation
    End Sub

    ''' <summary>
    ''' Convenience overload that always closes the reader once the row has been read.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader)
        Me.New(reader, True)
    End Sub

    ''' <summary>
    ''' Reads columns by name from the reader's current row. closeAfterRead decides whether the
    ''' reader is closed afterwards. Pass False when building several instances from one multi-row
    ''' reader, because once Close is called no further rows can be read from it.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, ByVal closeAfterRead As Boolean)
        MyBase.New()
        ' Each column goes through TryGetValueFromReader with a per-type default: Int64.MinValue,
        ' Int32.MinValue, Decimal.MinValue, DATETIME_NULL, False or Nothing. These match Empty's
        ' values except for strings.
        _bankingCloseID = TryGetValueFromReader(reader, "BankingCloseID", Int64.MinValue)
        _entityID = TryGetValueFromReader(reader, "EntityID", Int64.MinValue)
        _bankingDate = TryGetValueFromReader(reader, "BankingDate", DATETIME_NULL)
        _transactionDate = TryGetValueFromReader(reader, "TransactionDate", DATETIME_NULL)
        _periodNo = TryGetValueFromReader(reader, "PeriodNo", Int32.MinValue)
        ' The String type argument is written out because the default Nothing carries no type of
        ' its own from which a generic type argument could be inferred.
        _fiscalYear = TryGetValueFromReader(Of String)(reader, "FiscalYear", Nothing)
        _registerSales = TryGetValueFromReader(reader, "RegisterSales", Decimal.MinValue)
        _voids = TryGetValueFromReader(reader, "Voids", Decimal.MinValue)
        _promoFree = TryGetValueFromReader(reader, "PromoFree", Decimal.MinValue)
        _discounts = TryGetValueFromReader(reader, "Discounts", Decimal.MinValue)
        _netSalesWithTax = TryGetValueFromReader(reader, "NetSalesWithTax", Decimal.MinValue)
        _netSales = TryGetValueFromReader(reader, "NetSales", Decimal.MinValue)
        _tax = TryGetValueFromReader(reader, "Tax", Decimal.MinValue)
        _eftpos = TryGetValueFromReader(reader, "Eftpos", Decimal.MinValue)
        _depositAM = TryGetValueFromReader(reader, "DepositAM", Decimal.MinValue)
        _depositPM = TryGetValueFromReader(reader, "DepositPM", Decimal.MinValue)
        _withhold = TryGetValueFromReader(reader, "Withhold", Decimal.MinValue)
        _rebank = TryGetValueFromReader(reader, "Rebank", Decimal.MinValue)
        _cashVariance = TryGetValueFromReader(reader, "CashVariance", Decimal.MinValue)
        _totalTransactions = TryGetValueFromReader(reader, "TotalTransactions", Int32.MinValue)
        ' Authorised takes False as its default, the same value a record that really is
        ' unauthorised would hold.
        _authorised = TryGetValueFromReader(reader, "Authorised", False)
        _authorisedByUsername = TryGetValueFromReader(Of String)(reader, "AuthorisedByUsername", Nothing)
        _depositPMActual = TryGetValueFromReader(reader, "DepositPMActual", Decimal.MinValue)
        _cashDrops = TryGetValueFromReader(reader, "CashDrops", Decimal.MinValue)
        _pettyCash = TryGetValueFromReader(reader, "PettyCash", Decimal.MinValue)
        _specialDeposits = TryGetValueFromReader(reader, "SpecialDeposits", Decimal.MinValue)
        _comments = TryGetValueFromReader(Of String)(reader, "Comments", Nothing)
        _vouchers = TryGetValueFromReader(reader, "Vouchers", Decimal.MinValue)
        _cheques = TryGetValueFromReader(reader, "Cheques", Decimal.MinValue)
        _catering = TryGetValueFromReader(reader, "Catering", Decimal.MinValue)
        _cashOut = TryGetValueFromReader(reader, "CashOut", Decimal.MinValue)
        _registerSalesCount = TryGetValueFromReader(reader, "RegisterSalesCount", Int32.MinValue)
        _voidsCount = TryGetValueFromReader(reader, "VoidsCount", Int32.MinValue)
        _promoFreeCount = TryGetValueFromReader(reader, "PromoFreeCount", Int32.MinValue)
        _discountsCount = TryGetValueFromReader(reader, "DiscountsCount", Int32.MinValue)
        _eftposCount = TryGetValueFromReader(reader, "EftposCount", Int32.MinValue)
        _rebankCount = TryGetValueFromReader(reader, "RebankCount", Int32.MinValue)
        _cashDropsCount = TryGetValueFromReader(reader, "CashDropsCount", Int32.MinValue)
        _pettyCashCount = TryGetValueFromReader(reader, "PettyCashCount", Int32.MinValue)
        _specialDepositsCount = TryGetValueFromReader(reader, "SpecialDepositsCount", Int32.MinValue)
        _vouchersCount = TryGetValueFromReader(reader, "VouchersCount", Int32.MinValue)
        _cateringCount = TryGetValueFromReader(reader, "CateringCount", Int32.MinValue)
        _chequesCount = TryGetValueFromReader(reader, "ChequesCount", Int32.MinValue)
        _voucherCheques = TryGetValueFromReader(reader, "VoucherCheques", Decimal.MinValue)
        _giftCertificateSold = TryGetValueFromReader(reader, "GiftCertificateSold", Decimal.MinValue)
        _giftCertificateRedeemed = TryGetValueFromReader(reader, "GiftCertificateRedeemed", Decimal.MinValue)
        _cashupDeposit = TryGetValueFromReader(reader, "CashupDeposit", Decimal.MinValue)
        _cashupPreviousDeposit = TryGetValueFromReader(reader, "CashupPreviousDeposit", Decimal.MinValue)
        _loyaltyCard = TryGetValueFromReader(reader, "LoyaltyCard", Decimal.MinValue)
        _nonSales = TryGetValueFromReader(reader, "NonSales", Decimal.MinValue)
        _paidIn = TryGetValueFromReader(reader, "PaidIn", Decimal.MinValue)
        _couponOverShort = TryGetValueFromReader(reader, "CouponOverShort", Decimal.MinValue)
        _changeReceive = TryGetValueFromReader(reader, "ChangeReceive", Decimal.MinValue)
        _registerFloatMovement = TryGetValueFromReader(reader, "RegisterFloatMovement", Decimal.MinValue)
        _openingRegisterFloatVariance = TryGetValueFromReader(reader, "OpeningRegisterFloatVariance", Decimal.MinValue)
        _closingRegisterFloatVariance = TryGetValueFromReader(reader, "ClosingRegisterFloatVariance", Decimal.MinValue)
        _safeFloatVariance = TryGetValueFromReader(reader, "SafeFloatVariance", Decimal.MinValue)
        _bankingVariance = TryGetValueFromReader(reader, "BankingVariance", Decimal.MinValue)
        _charityDonation = TryGetValueFromReader(reader, "CharityDonation", Decimal.MinValue)
        ' The reader is closed only after every column has been read; closing it earlier would
        ' leave the remaining reads with a closed reader.
        If closeAfterRead Then
            reader.Close()
        End If
    End Sub

#If Not SILVERLIGHT Then
    ''' <summary>
    ''' Exists only when the SILVERLIGHT symbol is not defined. The keys read here are the same
    ''' strings Items writes, and Dictionary(Of String, Object) implements the non-generic
    ''' IDictionary, so another instance's Items dictionary can be passed in directly.
    ''' </summary>
    Public Sub New(ByVal dictionary As IDictionary)
        MyBase.New()
        _bankingCloseID = TryGetValueFromDictionary(dictionary, "BankingCloseID", Int64.MinValue)
        _entityID = TryGetValueFromDictionary(dictionary, "EntityID", Int64.MinValue)
        _bankingDate = TryGetValueFromDictionary(dictionary, "BankingDate", DATETIME_NULL)
        _transactionDate = TryGetValueFromDictionary(dictionary, "TransactionDate", DATETIME_NULL)
        _periodNo = TryGetValueFromDictionary(dictionary, "PeriodNo", Int32.MinValue)
        ' Unlike the reader constructor, string defaults here are String.Empty rather than
        ' Nothing. The same missing FiscalYear becomes "" from a dictionary but Nothing from a
        ' reader, and the string setters treat these as different values.
        _fiscalYear = TryGetValueFromDictionary(dictionary, "FiscalYear", String.Empty)
        _registerSales = TryGetValueFromDictionary(dictionary, "RegisterSales", Decimal.MinValue)
        _voids = TryGetValueFromDictionary(dictionary, "Voids", Decimal.MinValue)
        _promoFree = TryGetValueFromDictionary(dictionary, "PromoFree", Decimal.MinValue)
        _discounts = TryGetValueFromDictionary(dictionary, "Discounts", Decimal.MinValue)
        _netSalesWithTax = TryGetValueFromDictionary(dictionary, "NetSalesWithTax", Decimal.MinValue)
        _netSales = TryGetValueFromDictionary(dictionary, "NetSales", Decimal.MinValue)
        _tax = TryGetValueFromDictionary(dictionary, "Tax", Decimal.MinValue)
        _eftpos = TryGetValueFromDictionary(dictionary, "Eftpos", Decimal.MinValue)
        _depositAM = TryGetValueFromDictionary(dictionary, "DepositAM", Decimal.MinValue)
        _depositPM = TryGetValueFromDictionary(dictionary, "DepositPM", Decimal.MinValue)
        _withhold = TryGetValueFromDictionary(dictionary, "Withhold", Decimal.MinValue)
        _rebank = TryGetValueFromDictionary(dictionary, "Rebank", Decimal.MinValue)
        _cashVariance = TryGetValueFromDictionary(dictionary, "CashVariance", Decimal.MinValue)
        _totalTransactions = TryGetValueFromDictionary(dictionary, "TotalTransactions", Int32.MinValue)
        ' Same False default for Authorised as the reader path.
        _authorised = TryGetValueFromDictionary(dictionary, "Authorised", False)
        _authorisedByUsername = TryGetValueFromDictionary(dictionary, "AuthorisedByUsername", String.Empty)
        _depositPMActual = TryGetValueFromDictionary(dictionary, "DepositPMActual", Decimal.MinValue)
        _cashDrops = TryGetValueFromDictionary(dictionary, "CashDrops", Decimal.MinValue)
        _pettyCash = TryGetValueFromDictionary(dictionary, "PettyCash", Decimal.MinValue)
        _specialDeposits = TryGetValueFromDictionary(dictionary, "SpecialDeposits", Decimal.MinValue)
        _comments = TryGetValueFromDictionary(dictionary, "Comments", String.Empty)
        _vouchers = TryGetValueFromDictionary(dictionary, "Vouchers", Decimal.MinValue)
        _cheques = TryGetValueFromDictionary(dictionary, "Cheques", Decimal.MinValue)
        _catering = TryGetValueFromDictionary(dictionary, "Catering", Decimal.MinValue)
        _cashOut = TryGetValueFromDictionary(dictionary, "CashOut", Decimal.MinValue)
        _registerSalesCount = TryGetValueFromDictionary(dictionary, "RegisterSalesCount", Int32.MinValue)
        _voidsCount = TryGetValueFromDictionary(dictionary, "VoidsCount", Int32.MinValue)
        _promoFreeCount = TryGetValueFromDictionary(dictionary, "PromoFreeCount", Int32.MinValue)
        _discountsCount = TryGetValueFromDictionary(dictionary, "DiscountsCount", Int32.MinValue)
        _eftposCount = TryGetValueFromDictionary(dictionary, "EftposCount", Int32.MinValue)
        _rebankCount = TryGetValueFromDictionary(dictionary, "RebankCount", Int32.MinValue)
        _cashDropsCount = TryGetValueFromDictionary(dictionary, "CashDropsCount", Int32.MinValue)
        _pettyCashCount = TryGetValueFromDictionary(dictionary, "PettyCashCount", Int32.MinValue)
        _specialDepositsCount = TryGetValueFromDictionary(dictionary, "SpecialDepositsCount", Int32.MinValue)
        _vouchersCount = TryGetValueFromDictionary(dictionary, "VouchersCount", Int32.MinValue)
        _cateringCount = TryGetValueFromDictionary(dictionary, "CateringCount", Int32.MinValue)
        _chequesCount = TryGetValueFromDictionary(dictionary, "ChequesCount", Int32.MinValue)
        _voucherCheques = TryGetValueFromDictionary(dictionary, "VoucherCheques", Decimal.MinValue)
        _giftCertificateSold = TryGetValueFromDictionary(dictionary, "GiftCertificateSold", Decimal.MinValue)
        _giftCertificateRedeemed = TryGetValueFromDictionary(dictionary, "GiftCertificateRedeemed", Decimal.MinValue)
        _cashupDeposit = TryGetValueFromDictionary(dictionary, "CashupDeposit", Decimal.MinValue)
        _cashupPreviousDeposit = TryGetValueFromDictionary(dictionary, "CashupPreviousDeposit", Decimal.MinValue)
        _loyaltyCard = TryGetValueFromDictionary(dictionary, "LoyaltyCard", Decimal.MinValue)
        _nonSales = TryGetValueFromDictionary(dictionary, "NonSales", Decimal.MinValue)
        _paidIn = TryGetValueFromDictionary(dictionary, "PaidIn", Decimal.MinValue)
        _couponOverShort = TryGetValueFromDictionary(dictionary, "CouponOverShort", Decimal.MinValue)
        _changeReceive = TryGetValueFromDictionary(dictionary, "ChangeReceive", Decimal.MinValue)
        _registerFloatMovement = TryGetValueFromDictionary(dictionary, "RegisterFloatMovement", Decimal.MinValue)
        _openingRegisterFloatVariance = TryGetValueFromDictionary(dictionary, "OpeningRegisterFloatVariance", Decimal.MinValue)
        _closingRegisterFloatVariance = TryGetValueFromDictionary(dictionary, "ClosingRegisterFloatVariance", Decimal.MinValue)
        _safeFloatVariance = TryGetValueFromDictionary(dictionary, "SafeFloatVariance", Decimal.MinValue)
        _bankingVariance = TryGetValueFromDictionary(dictionary, "BankingVariance", Decimal.MinValue)
        _charityDonation = TryGetValueFromDictionary(dictionary, "CharityDonation", Decimal.MinValue)
    End Sub
#End If

    ''' <summary>
    ''' Unlike the other constructors, this one assigns through the overridable setters, so
    ''' overrides in a derived class run here. Each value that differs from the fresh field default
    ''' raises OnPropertyChanged during construction. Example: a source RegisterSales of 0 matches
    ''' the default and is skipped, while 250.00 is stored and notified. With no explicit MyBase.New
    ''' call, Visual Basic calls the base parameterless constructor implicitly. Passing Nothing as
    ''' source throws NullReferenceException at the first property read.
    ''' </summary>
    Public Sub New(ByVal source As BankingClose)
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
        ' Authorised and AuthorisedByUsername are copied as two separate assignments, each with
        ' its own change check and notification.
        Me.Authorised = source.Authorised
        Me.AuthorisedByUsername = source.AuthorisedByUsername
        Me.DepositPMActual = source.DepositPMActual
        Me.CashDrops = source.CashDrops
        Me.PettyCash = source.PettyCash
        Me.SpecialDeposits = source.SpecialDeposits
        ' A Nothing Comments on the source leaves the target's Comments at Nothing with no
        ' notification, since the setter sees no change; String.Empty on the source is a change
        ' and is notified.
        Me.Comments = source.Comments
        Me.Vouchers = source.Vouchers
        Me.Cheques = source.Cheques
        Me.Catering = source.Catering
        Me.CashOut = source.CashOut
        Me.RegisterSalesCount = source.RegisterSalesCount
        Me.VoidsCount = source.VoidsCount
        Me.PromoFreeCount = source.PromoFreeCount
        Me.DiscountsCount = source.DiscountsCount
        Me.EftposCount = source.EftposCount
        Me.RebankCount = source.RebankCount
        Me.CashDropsCount = source.CashDropsCount
        Me.PettyCashCount = source.PettyCashCount
        Me.SpecialDepositsCount = source.SpecialDepositsCount
        Me.VouchersCount = source.VouchersCount
        Me.CateringCount = source.CateringCount
        Me.ChequesCount = source.ChequesCount
        Me.VoucherCheques = source.VoucherCheques
        Me.GiftCertificateSold = source.GiftCertificateSold
        Me.GiftCertificateRedeemed = source.GiftCertificateRedeemed
        Me.CashupDeposit = source.CashupDeposit
        Me.CashupPreviousDeposit = source.CashupPreviousDeposit
        Me.LoyaltyCard = source.LoyaltyCard
        Me.NonSales = source.NonSales
        Me.PaidIn = source.PaidIn
        Me.CouponOverShort = source.CouponOverShort
        Me.ChangeReceive = source.ChangeReceive
        Me.RegisterFloatMovement = source.RegisterFloatMovement
        Me.OpeningRegisterFloatVariance = source.OpeningRegisterFloatVariance
        Me.ClosingRegisterFloatVariance = source.ClosingRegisterFloatVariance
        Me.SafeFloatVariance = source.SafeFloatVariance
        Me.BankingVariance = source.BankingVariance
        Me.CharityDonation = source.CharityDonation
    End Sub

#End Region

#Region " IPersistable "

    ''' <summary>
    ''' Lazily built name-to-value view of the fields. Nothing means it must be rebuilt on the next
    ''' Items read. Every setter resets it, and no constructor builds it.
    ''' </summary>
    Private _items As Dictionary(Of String, Object)

    ''' <summary>
    ''' XmlIgnore keeps this dictionary out of XML serialization, so XML output carries the
    ''' individual properties only, not this second copy of the same data.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
        Get
            ' Built once from the fields, then returned unchanged until a setter sets _items back
            ' to Nothing. Value-type fields are boxed at build time, so the dictionary is a
            ' snapshot. Example: after Tax = 3.5 an Items read gives 3.5; after Tax = 4 the next
            ' read builds a new dictionary with 4, while a reference kept to the old dictionary
            ' still shows 3.5.
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)()
                ' Keys are the property names and must be unique, because Dictionary.Add throws
                ' ArgumentException on a duplicate key; entries follow field order.
                _items.Add("BankingCloseID", _bankingCloseID)
                _items.Add("EntityID", _entityID)
                _items.Add("BankingDate", _bankingDate)
                _items.Add("TransactionDate", _transactionDate)
                _items.Add("PeriodNo", _periodNo)
                ' String fields go in as they are, so a Nothing FiscalYear appears as a key with a
                ' Nothing value rather than being left out.
                _items.Add("FiscalYear", _fiscalYear)
                _items.Add("RegisterSales", _registerSales)
                _items.Add("Voids", _voids)
                _items.Add("PromoFree", _promoFree)
                _items.Add("Discounts", _discounts)
                _items.Add("NetSalesWithTax", _netSalesWithTax)
                _items.Add("NetSales", _netSales)
                _items.Add("Tax", _tax)
                _items.Add("Eftpos", _eftpos)
                _items.Add("DepositAM", _depositAM)
                _items.Add("DepositPM", _depositPM)
                _items.Add("Withhold", _withhold)
                _items.Add("Rebank", _rebank)
                _items.Add("CashVariance", _cashVariance)
                _items.Add("TotalTransactions", _totalTransactions)
                _items.Add("Authorised", _authorised)
                _items.Add("AuthorisedByUsername", _authorisedByUsername)
                _items.Add("DepositPMActual", _depositPMActual)
                _items.Add("CashDrops", _cashDrops)
                _items.Add("PettyCash", _pettyCash)
                _items.Add("SpecialDeposits", _specialDeposits)
                _items.Add("Comments", _comments)
                _items.Add("Vouchers", _vouchers)
                _items.Add("Cheques", _cheques)
                _items.Add("Catering", _catering)
                _items.Add("CashOut", _cashOut)
                _items.Add("RegisterSalesCount", _registerSalesCount)
                _items.Add("VoidsCount", _voidsCount)
                _items.Add("PromoFreeCount", _promoFreeCount)
                _items.Add("DiscountsCount", _discountsCount)
                _items.Add("EftposCount", _eftposCount)
                _items.Add("RebankCount", _rebankCount)
                _items.Add("CashDropsCount", _cashDropsCount)
                _items.Add("PettyCashCount", _pettyCashCount)
                _items.Add("SpecialDepositsCount", _specialDepositsCount)
                _items.Add("VouchersCount", _vouchersCount)
                _items.Add("CateringCount", _cateringCount)
                _items.Add("ChequesCount", _chequesCount)
                _items.Add("VoucherCheques", _voucherCheques)
                _items.Add("GiftCertificateSold", _giftCertificateSold)
                _items.Add("GiftCertificateRedeemed", _giftCertificateRedeemed)
                _items.Add("CashupDeposit", _cashupDeposit)
                _items.Add("CashupPreviousDeposit", _cashupPreviousDeposit)
                _items.Add("LoyaltyCard", _loyaltyCard)
                _items.Add("NonSales", _nonSales)
                _items.Add("PaidIn", _paidIn)
                _items.Add("CouponOverShort", _couponOverShort)
                _items.Add("ChangeReceive", _changeReceive)
                _items.Add("RegisterFloatMovement", _registerFloatMovement)
                _items.Add("OpeningRegisterFloatVariance", _openingRegisterFloatVariance)
                _items.Add("ClosingRegisterFloatVariance", _closingRegisterFloatVariance)
                _items.Add("SafeFloatVariance", _safeFloatVariance)
                _items.Add("BankingVariance", _bankingVariance)
                _items.Add("CharityDonation", _charityDonation)
            End If
            ' Returns the cached dictionary object itself. A caller that edits it changes what
            ' later Items reads return, until the next setter clears the cache, but the fields
            ' themselves are not touched.
            Return _items
        End Get
    End Property

#End Region

#Region " Public Shared Read-only Properties "

    ''' <summary>
    ''' Shared sentinel record whose fields carry the same defaults the reader and dictionary
    ''' constructors pass, apart from the strings noted below.
    ''' </summary>
    Public Shared ReadOnly Property Empty() As BankingClose
        Get
            ' Created on the first call only; every later call returns the same object, so a
            ' change made to Empty's properties by one caller is seen by all later callers.
            If _empty Is Nothing Then
                ' Built with the parameterless constructor and then filled through the setters.
                ' Each sentinel that differs from the zero default raises OnPropertyChanged on
                ' this fresh object and clears its _items.
                _empty = New BankingClose()
                With _empty
                    .BankingCloseID = Int64.MinValue
                    .EntityID = Int64.MinValue
                    .BankingDate = DATETIME_NULL
                    .TransactionDate = DATETIME_NULL
                    .PeriodNo = Int32.MinValue
                    ' Strings are String.Empty here, which matches the dictionary constructor's
                    ' defaults but not the reader constructor's, where missing strings default to
                    ' Nothing.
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
                    .TotalTransactions = Int32.MinValue
                    ' False already equals the fresh field default, so the setter's check makes
                    ' this line change nothing and raise no notification.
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
                    .RegisterSalesCount = Int32.MinValue
                    .VoidsCount = Int32.MinValue
                    .PromoFreeCount = Int32.MinValue
                    .DiscountsCount = Int32.MinValue
                    .EftposCount = Int32.MinValue
                    .RebankCount = Int32.MinValue
                    .CashDropsCount = Int32.MinValue
                    .PettyCashCount = Int32.MinValue
                    .SpecialDepositsCount = Int32.MinValue
                    .VouchersCount = Int32.MinValue
                    .CateringCount = Int32.MinValue
                    .ChequesCount = Int32.MinValue
                    .VoucherCheques = Decimal.MinValue
                    .GiftCertificateSold = Decimal.MinValue
                    .GiftCertificateRedeemed = Decimal.MinValue
                    .CashupDeposit = Decimal.MinValue
                    .CashupPreviousDeposit = Decimal.MinValue
                    .LoyaltyCard = Decimal.MinValue
                    .NonSales = Decimal.MinValue
                    .PaidIn = Decimal.MinValue
                    .CouponOverShort = Decimal.MinValue
                    .ChangeReceive = Decimal.MinValue
                    .RegisterFloatMovement = Decimal.MinValue
                    .OpeningRegisterFloatVariance = Decimal.MinValue
                    .ClosingRegisterFloatVariance = Decimal.MinValue
                    .SafeFloatVariance = Decimal.MinValue
                    .BankingVariance = Decimal.MinValue
                    .CharityDonation = Decimal.MinValue
                End With
            End If
            ' The returned object is the shared instance, not a copy.
            Return _empty
        End Get
    End Property

#End Region

#Region " PropertyInfoCollection "

    ''' <summary>
    ''' Builds a new collection on every call, looking each property up by name through reflection
    ''' in the same order as the fields and Items keys. Type.GetProperty returns Nothing when no
    ''' public property has the given name, so renaming a property without updating its string here
    ''' passes Nothing to Add.
    ''' </summary>
    Public Shared Function PropertyInformation() As PropertyInfoCollection
        Dim infos As New PropertyInfoCollection()
        ' With on the Type object lets each following line call GetProperty on BankingClose
        ' without repeating GetType.
        With GetType(BankingClose)
            infos.Add(.GetProperty("BankingCloseID"))
            infos.Add(.GetProperty("EntityID"))
            infos.Add(.GetProperty("BankingDate"))
            infos.Add(.GetProperty("TransactionDate"))
            infos.Add(.GetProperty("PeriodNo"))
            infos.Add(.GetProperty("FiscalYear"))
            infos.Add(.GetProperty("RegisterSales"))
            infos.Add(.GetProperty("Voids"))
            infos.Add(.GetProperty("PromoFree"))
            infos.Add(.GetProperty("Discounts"))
            infos.Add(.GetProperty("NetSalesWithTax"))
            infos.Add(.GetProperty("NetSales"))
            infos.Add(.GetProperty("Tax"))
            infos.Add(.GetProperty("Eftpos"))
            infos.Add(.GetProperty("DepositAM"))
            infos.Add(.GetProperty("DepositPM"))
            infos.Add(.GetProperty("Withhold"))
            infos.Add(.GetProperty("Rebank"))
            infos.Add(.GetProperty("CashVariance"))
            infos.Add(.GetProperty("TotalTransactions"))
            infos.Add(.GetProperty("Authorised"))
            infos.Add(.GetProperty("AuthorisedByUsername"))
            infos.Add(.GetProperty("DepositPMActual"))
            infos.Add(.GetProperty("CashDrops"))
            infos.Add(.GetProperty("PettyCash"))
            infos.Add(.GetProperty("SpecialDeposits"))
            infos.Add(.GetProperty("Comments"))
            infos.Add(.GetProperty("Vouchers"))
            infos.Add(.GetProperty("Cheques"))
            infos.Add(.GetProperty("Catering"))
            infos.Add(.GetProperty("CashOut"))
            infos.Add(.GetProperty("RegisterSalesCount"))
            infos.Add(.GetProperty("VoidsCount"))
            infos.Add(.GetProperty("PromoFreeCount"))
            infos.Add(.GetProperty("DiscountsCount"))
            infos.Add(.GetProperty("EftposCount"))
            infos.Add(.GetProperty("RebankCount"))
            infos.Add(.GetProperty("CashDropsCount"))
            infos.Add(.GetProperty("PettyCashCount"))
            infos.Add(.GetProperty("SpecialDepositsCount"))
            infos.Add(.GetProperty("VouchersCount"))
            infos.Add(.GetProperty("CateringCount"))
            infos.Add(.GetProperty("ChequesCount"))
            infos.Add(.GetProperty("VoucherCheques"))
            infos.Add(.GetProperty("GiftCertificateSold"))
            infos.Add(.GetProperty("GiftCertificateRedeemed"))
            infos.Add(.GetProperty("CashupDeposit"))
            infos.Add(.GetProperty("CashupPreviousDeposit"))
            infos.Add(.GetProperty("LoyaltyCard"))
            infos.Add(.GetProperty("NonSales"))
            infos.Add(.GetProperty("PaidIn"))
            infos.Add(.GetProperty("CouponOverShort"))
            infos.Add(.GetProperty("ChangeReceive"))
            infos.Add(.GetProperty("RegisterFloatMovement"))
            infos.Add(.GetProperty("OpeningRegisterFloatVariance"))
            infos.Add(.GetProperty("ClosingRegisterFloatVariance"))
            infos.Add(.GetProperty("SafeFloatVariance"))
            infos.Add(.GetProperty("BankingVariance"))
            infos.Add(.GetProperty("CharityDonation"))
        End With
        ' A fresh collection each call, so a caller can modify the result without affecting later
        ' calls.
        Return infos
    End Function

    ''' <summary>
    ''' Reader mapping uses the full property list: this returns a fresh PropertyInformation result,
    ''' so the two always hold the same entries in the same order.
    ''' </summary>
    Public Shared Function ReaderPropertyInformation() As PropertyInfoCollection
        Return PropertyInformation()
    End Function

#End Region

End Class
