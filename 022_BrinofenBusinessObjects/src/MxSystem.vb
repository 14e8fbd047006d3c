' Holds one set of twenty-one settings values as an entity, filled from explicit arguments, from
' the current row of a data reader, or from a dictionary. Every property setter assigns only when
' the value actually differs, raises OnPropertyChanged with the property's name, and then clears
' the cached Items dictionary. Items rebuilds that cache lazily from the fields on its next read.
' Absent values are marked with sentinels such as Int64.MinValue, Int32.MinValue, Double.MinValue
' and MxConstants.DATETIME_NULL, the same values the shared Empty instance is given. The string
' keys used by the reader constructor, the dictionary constructor, Items, OnPropertyChanged and
' PropertyInformation are the property names and must be kept identical when a property is
' renamed.
Imports System
Imports Brinofen.Common.Domain
Imports System.Collections.Generic
Imports System.Xml.Serialization
Imports Brinofen.Common.Validation
Imports Brinofen.Common.Data
Imports RENVATEC.Utilities

''' <summary>
''' Serializable lets the binary serializer store the instance's fields, including the cached _items
''' dictionary.
''' </summary>
<Serializable()> _
Public Class MxSystem
    Inherits Brinofen.Common.Domain.EntityBase

#Region " Class Member Declarations "
    ''' <summary>
    ''' DebuggerBrowsable Never hides these backing fields from the debugger's variable windows so
    ''' only the properties show. The constructors write the fields directly, which bypasses change
    ''' notification.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _systemID As Int64
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _currentFiscalYear As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _currentPeriodDetailNum As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _currentStartDate As DateTime
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _currentEndDate As DateTime
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _currentPeriodNo As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _taxCode As Int16
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _currencyConversionRate As Double
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _purchasingEntityID As Int64
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _stocktakeInventoryUpdateAll As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _polledItemSales_IncludeGST As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _systemCurrencyID As Int64
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _accSystemID As Int64
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _timeZoneOffsetHours As Double
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _languageId As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _longDateFormat As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _shortDateFormat As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _cultureID As Int64
    ''' <summary>
    ''' The explicit False initialiser matches the reader and dictionary fallbacks. Empty's later
    ''' assignment of False is therefore not a change and raises no notification.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _enforcePasswordExpiry As Boolean = False
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _passwordExpiresAfterDays As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _maxLogonsAfterExpiry As Int32
#End Region

    ''' <summary>
    ''' Leaves every field at its .NET default (0, Nothing, DateTime.MinValue, False), not at the
    ''' MinValue and DATETIME_NULL sentinels that the other constructors and Empty use. So 0 here
    ''' does not mean the value is absent.
    ''' </summary>
    Public Sub New()
        ' Leave Default
    End Sub

    ''' <summary>
    ''' Copies each argument straight into its field rather than through the setters, so no
    ''' property-changed notifications fire. _items stays Nothing until Items is first read.
    ''' </summary>
    Public Sub New(
                systemID As Int64,
                currentFiscalYear As String,
                currentPeriodDetailNum As Int32,
                currentStartDate As DateTime,
                currentEndDate As DateTime,
                currentPeriodNo As Int32,
                taxCode As Int16,
                currencyConversionRate As Double,
                purchasingEntityID As Int64,
                stocktakeInventoryUpdateAll As Int32,
                polledItemSales_IncludeGST As Int32,
                systemCurrencyID As Int64,
                accSystemID As Int64,
                timeZoneOffsetHours As Double,
                languageId As Int32,
                longDateFormat As String,
                shortDateFormat As String,
                cultureID As Int64,
                enforcePasswordExpiry As Boolean,
                passwordExpiresAfterDays As Int32,
                maxLogonsAfterExpiry As Int32)

        _systemID = systemID
        _currentFiscalYear = currentFiscalYear
        _currentPeriodDetailNum = currentPeriodDetailNum
        _currentStartDate = currentStartDate
        _currentEndDate = currentEndDate
        _currentPeriodNo = currentPeriodNo
        _taxCode = taxCode
        _currencyConversionRate = currencyConversionRate
        _purchasingEntityID = purchasingEntityID
        _stocktakeInventoryUpdateAll = stocktakeInventoryUpdateAll
        _polledItemSales_IncludeGST = polledItemSales_IncludeGST
        _systemCurrencyID = systemCurrencyID
        _accSystemID = accSystemID
        _timeZoneOffsetHours = timeZoneOffsetHours
        _languageId = languageId
        _longDateFormat = longDateFormat
        _shortDateFormat = shortDateFormat
        _cultureID = cultureID
        _enforcePasswordExpiry = enforcePasswordExpiry
        _passwordExpiresAfterDays = passwordExpiresAfterDays
        _maxLogonsAfterExpiry = maxLogonsAfterExpiry
    End Sub

    Public Sub New(reader As IDataReader)
        ' Passes closeAfterRead True, so the reader is closed after this one row. The caller
        ' cannot read further rows from it afterwards.
        Me.New(reader, True)
    End Sub

    Public Sub New(reader As IDataReader, closeAfterRead As Boolean)
        ' Each field is fetched by a column name equal to its property name, with a type-specific
        ' sentinel passed as the fallback argument. For example, SystemID gets Int64.MinValue, the
        ' same sentinel Empty assigns.
        _systemID = DataHelper.TryGetValueFromReader(Of Int64)(reader, "SystemID", Int64.MinValue)
        ' String fallbacks here are Nothing, whereas the dictionary constructor and Empty use
        ' String.Empty. Code testing whether a fiscal year or date format is unset has to treat
        ' both as absent.
        _currentFiscalYear = DataHelper.TryGetValueFromReader(Of String)(reader, "CurrentFiscalYear", Nothing)
        _currentPeriodDetailNum = DataHelper.TryGetValueFromReader(Of Int32)(reader, "CurrentPeriodDetailNum", Int32.MinValue)
        _currentStartDate = DataHelper.TryGetValueFromReader(Of DateTime)(reader, "CurrentStartDate", MxConstants.DATETIME_NULL)
        _currentEndDate = DataHelper.TryGetValueFromReader(Of DateTime)(reader, "CurrentEndDate", MxConstants.DATETIME_NULL)
        _currentPeriodNo = DataHelper.TryGetValueFromReader(Of Int32)(reader, "CurrentPeriodNo", Int32.MinValue)
        _taxCode = DataHelper.TryGetValueFromReader(Of Int16)(reader, "TaxCode", Int16.MinValue)
        _currencyConversionRate = DataHelper.TryGetValueFromReader(Of Double)(reader, "CurrencyConversionRate", Double.MinValue)
        _purchasingEntityID = DataHelper.TryGetValueFromReader(Of Int64)(reader, "PurchasingEntityID", Int64.MinValue)
        _stocktakeInventoryUpdateAll = DataHelper.TryGetValueFromReader(Of Int32)(reader, "StocktakeInventoryUpdateAll", Int32.MinValue)
        _polledItemSales_IncludeGST = DataHelper.TryGetValueFromReader(Of Int32)(reader, "PolledItemSales_IncludeGST", Int32.MinValue)
        _systemCurrencyID = DataHelper.TryGetValueFromReader(Of Int64)(reader, "SystemCurrencyID", Int64.MinValue)
        _accSystemID = DataHelper.TryGetValueFromReader(Of Int64)(reader, "AccSystemID", Int64.MinValue)
        _timeZoneOffsetHours = DataHelper.TryGetValueFromReader(Of Double)(reader, "TimeZoneOffsetHours", Double.MinValue)
        _languageId = DataHelper.TryGetValueFromReader(Of Int32)(reader, "LanguageId", Int32.MinValue)
        _longDateFormat = DataHelper.TryGetValueFromReader(Of String)(reader, "LongDateFormat", Nothing)
        _shortDateFormat = DataHelper.TryGetValueFromReader(Of String)(reader, "ShortDateFormat", Nothing)
        _cultureID = DataHelper.TryGetValueFromReader(Of Int64)(reader, "CultureID", Int64.MinValue)
        ' The Boolean fallback is False, which cannot be told apart from a stored False.
        _enforcePasswordExpiry = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "EnforcePasswordExpiry", False)
        _passwordExpiresAfterDays = DataHelper.TryGetValueFromReader(Of Int32)(reader, "PasswordExpiresAfterDays", Int32.MinValue)
        _maxLogonsAfterExpiry = DataHelper.TryGetValueFromReader(Of Int32)(reader, "MaxLogonsAfterExpiry", Int32.MinValue)

        ' All fields are read before the optional close. Nothing in this constructor calls Read,
        ' so the caller must already have moved the reader onto the wanted row.
        If (closeAfterRead) Then
            reader.Close()
        End If
    End Sub

    Public Sub New(dictionary As IDictionary)
        ' Uses exactly the keys that Items writes, so a dictionary taken from another instance's
        ' Items supplies every field this constructor looks for.
        _systemID = DataHelper.TryGetValueFromDictionary(Of Int64)(dictionary, "SystemID", Int64.MinValue)
        _currentFiscalYear = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "CurrentFiscalYear", String.Empty)
        _currentPeriodDetailNum = DataHelper.TryGetValueFromDictionary(Of Int32)(dictionary, "CurrentPeriodDetailNum", Int32.MinValue)
        _currentStartDate = DataHelper.TryGetValueFromDictionary(Of DateTime)(dictionary, "CurrentStartDate", MxConstants.DATETIME_NULL)
        _currentEndDate = DataHelper.TryGetValueFromDictionary(Of DateTime)(dictionary, "CurrentEndDate", MxConstants.DATETIME_NULL)
        _currentPeriodNo = DataHelper.TryGetValueFromDictionary(Of Int32)(dictionary, "CurrentPeriodNo", Int32.MinValue)
        _taxCode = DataHelper.TryGetValueFromDictionary(Of Int16)(dictionary, "TaxCode", Int16.MinValue)
        _currencyConversionRate = DataHelper.TryGetValueFromDictionary(Of Double)(dictionary, "CurrencyConversionRate", Double.MinValue)
        _purchasingEntityID = DataHelper.TryGetValueFromDictionary(Of Int64)(dictionary, "PurchasingEntityID", Int64.MinValue)
        _stocktakeInventoryUpdateAll = DataHelper.TryGetValueFromDictionary(Of Int32)(dictionary, "StocktakeInventoryUpdateAll", Int32.MinValue)
        _polledItemSales_IncludeGST = DataHelper.TryGetValueFromDictionary(Of Int32)(dictionary, "PolledItemSales_IncludeGST", Int32.MinValue)
        _systemCurrencyID = DataHelper.TryGetValueFromDictionary(Of Int64)(dictionary, "SystemCurrencyID", Int64.MinValue)
        _accSystemID = DataHelper.TryGetValueFromDictionary(Of Int64)(dictionary, "AccSystemID", Int64.MinValue)
        _timeZoneOffsetHours = DataHelper.TryGetValueFromDictionary(Of Double)(dictionary, "TimeZoneOffsetHours", Double.MinValue)
        _languageId = DataHelper.TryGetValueFromDictionary(Of Int32)(dictionary, "LanguageId", Int32.MinValue)
        _longDateFormat = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "LongDateFormat", String.Empty)
        _shortDateFormat = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "ShortDateFormat", String.Empty)
        _cultureID = DataHelper.TryGetValueFromDictionary(Of Int64)(dictionary, "CultureID", Int64.MinValue)
        _enforcePasswordExpiry = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "EnforcePasswordExpiry", False)
        _passwordExpiresAfterDays = DataHelper.TryGetValueFromDictionary(Of Int32)(dictionary, "PasswordExpiresAfterDays", Int32.MinValue)
        _maxLogonsAfterExpiry = DataHelper.TryGetValueFromDictionary(Of Int32)(dictionary, "MaxLogonsAfterExpiry", Int32.MinValue)
    End Sub

#Region " Properties "

    Public Overridable Property SystemID As Int64
        Get
            Return _systemID
        End Get
        Set(value As Int64)
            ' The three OrElse clauses test null-to-value, differing values, and value-to-null. A
            ' boxed Int64 is never Nothing, so only the Equals test decides. For example, setting
            ' 5 when the field already holds 5 skips the assignment and raises no event.
            If CObj(_systemID) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse
                CObj(value) IsNot Nothing AndAlso Not _systemID.Equals(value) OrElse
                CObj(value) Is Nothing AndAlso CObj(_systemID) IsNot Nothing Then
                _systemID = value
                ' Notifies through the base class using the literal property name, which listeners
                ' presumably match against.
                OnPropertyChanged("SystemID")

                ' Clearing the cache is what keeps Items in step with the fields. Without it,
                ' Items would go on returning the old boxed value.
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property CurrentFiscalYear As String
        Get
            Return _currentFiscalYear
        End Get
        Set(value As String)
            ' When the field is Nothing the first clause is already true, and OrElse skips the
            ' second. So Equals is never called on a Nothing field. The comparison is ordinal and
            ' case-sensitive, so changing only the letter case counts as a change, and so does
            ' Nothing to String.Empty.
            If _currentFiscalYear Is Nothing AndAlso value IsNot Nothing OrElse
                value IsNot Nothing AndAlso Not _currentFiscalYear.Equals(value) OrElse
                value Is Nothing AndAlso _currentFiscalYear IsNot Nothing Then
                _currentFiscalYear = value
                OnPropertyChanged("CurrentFiscalYear")

                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property CurrentPeriodDetailNum As Int32
        Get
            Return _currentPeriodDetailNum
        End Get
        Set(value As Int32)
            ' Same change test as SystemID. Int32.Equals is exact, so assigning Int32.MinValue
            ' over Int32.MinValue does nothing.
            If CObj(_currentPeriodDetailNum) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse
                CObj(value) IsNot Nothing AndAlso Not _currentPeriodDetailNum.Equals(value) OrElse
                CObj(value) Is Nothing AndAlso CObj(_currentPeriodDetailNum) IsNot Nothing Then
                _currentPeriodDetailNum = value
                OnPropertyChanged("CurrentPeriodDetailNum")

                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property CurrentStartDate As DateTime
        Get
            Return _currentStartDate
        End Get
        Set(value As DateTime)
            ' DateTime.Equals compares ticks only and ignores Kind. A Utc and a Local value with
            ' the same ticks therefore count as unchanged, and no event is raised.
            If CObj(_currentStartDate) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse
                CObj(value) IsNot Nothing AndAlso Not _currentStartDate.Equals(value) OrElse
                CObj(value) Is Nothing AndAlso CObj(_currentStartDate) IsNot Nothing Then
                _currentStartDate = value
                OnPropertyChanged("CurrentStartDate")

                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property CurrentEndDate As DateTime
        Get
            Return _currentEndDate
        End Get
        Set(value As DateTime)
            ' Same tick comparison as CurrentStartDate. The start and end dates are set
            ' independently, each raising its own notification and each clearing _items.
            If CObj(_currentEndDate) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse
                CObj(value) IsNot Nothing AndAlso Not _currentEndDate.Equals(value) OrElse
                CObj(value) Is Nothing AndAlso CObj(_currentEndDate) IsNot Nothing Then
                _currentEndDate = value
                OnPropertyChanged("CurrentEndDate")

                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property CurrentPeriodNo As Int32
        Get
            Return _currentPeriodNo
        End Get
        Set(value As Int32)
            ' Exact Int32 comparison. Only a differing value notifies and invalidates the Items
            ' snapshot.
            If CObj(_currentPeriodNo) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse
                CObj(value) IsNot Nothing AndAlso Not _currentPeriodNo.Equals(value) OrElse
                CObj(value) Is Nothing AndAlso CObj(_currentPeriodNo) IsNot Nothing Then
                _currentPeriodNo = value
                OnPropertyChanged("CurrentPeriodNo")

                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property TaxCode As Int16
        Get
            Return _taxCode
        End Get
        Set(value As Int16)
            ' Int16.Equals is exact. This field's sentinel is Int16.MinValue (-32768), narrower
            ' than the Int32 and Int64 sentinels used for the other numeric fields.
            If CObj(_taxCode) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse
                CObj(value) IsNot Nothing AndAlso Not _taxCode.Equals(value) OrElse
                CObj(value) Is Nothing AndAlso CObj(_taxCode) IsNot Nothing Then
                _taxCode = value
                OnPropertyChanged("TaxCode")

                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property CurrencyConversionRate As Double
        Get
            Return _currencyConversionRate
        End Get
        Set(value As Double)
            ' Double.Equals is exact, so storing 0.1 + 0.2 over 0.3 counts as a change. Unlike the
            ' = operator, Equals treats NaN as equal to NaN, so assigning NaN twice raises only
            ' one event.
            If CObj(_currencyConversionRate) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse
                CObj(value) IsNot Nothing AndAlso Not _currencyConversionRate.Equals(value) OrElse
                CObj(value) Is Nothing AndAlso CObj(_currencyConversionRate) IsNot Nothing Then
                _currencyConversionRate = value
                OnPropertyChanged("CurrencyConversionRate")

                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property PurchasingEntityID As Int64
        Get
            Return _purchasingEntityID
        End Get
        Set(value As Int64)
            ' Int64 change test as for SystemID. An unchanged ID leaves the Items cache intact.
            If CObj(_purchasingEntityID) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse
                CObj(value) IsNot Nothing AndAlso Not _purchasingEntityID.Equals(value) OrElse
                CObj(value) Is Nothing AndAlso CObj(_purchasingEntityID) IsNot Nothing Then
                _purchasingEntityID = value
                OnPropertyChanged("PurchasingEntityID")

                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property StocktakeInventoryUpdateAll As Int32
        Get
            Return _stocktakeInventoryUpdateAll
        End Get
        Set(value As Int32)
            ' Held as Int32 rather than Boolean, so any integer is accepted and compared exactly.
            ' For example, 1 and 2 are different values here.
            If CObj(_stocktakeInventoryUpdateAll) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse
                CObj(value) IsNot Nothing AndAlso Not _stocktakeInventoryUpdateAll.Equals(value) OrElse
                CObj(value) Is Nothing AndAlso CObj(_stocktakeInventoryUpdateAll) IsNot Nothing Then
                _stocktakeInventoryUpdateAll = value
                OnPropertyChanged("StocktakeInventoryUpdateAll")

                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property PolledItemSales_IncludeGST As Int32
        Get
            Return _polledItemSales_IncludeGST
        End Get
        Set(value As Int32)
            ' Same exact Int32 test. The fallback when reading is Int32.MinValue, not 0.
            If CObj(_polledItemSales_IncludeGST) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse
                CObj(value) IsNot Nothing AndAlso Not _polledItemSales_IncludeGST.Equals(value) OrElse
                CObj(value) Is Nothing AndAlso CObj(_polledItemSales_IncludeGST) IsNot Nothing Then
                _polledItemSales_IncludeGST = value
                OnPropertyChanged("PolledItemSales_IncludeGST")

                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property SystemCurrencyID As Int64
        Get
            Return _systemCurrencyID
        End Get
        Set(value As Int64)
            ' Int64 change test. The only side effects are the notification and clearing _items.
            If CObj(_systemCurrencyID) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse
                CObj(value) IsNot Nothing AndAlso Not _systemCurrencyID.Equals(value) OrElse
                CObj(value) Is Nothing AndAlso CObj(_systemCurrencyID) IsNot Nothing Then
                _systemCurrencyID = value
                OnPropertyChanged("SystemCurrencyID")

                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property AccSystemID As Int64
        Get
            Return _accSystemID
        End Get
        Set(value As Int64)
            ' Same Int64 pattern. Assigning Int64.MinValue marks the value as absent, consistent
            ' with Empty.
            If CObj(_accSystemID) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse
                CObj(value) IsNot Nothing AndAlso Not _accSystemID.Equals(value) OrElse
                CObj(value) Is Nothing AndAlso CObj(_accSystemID) IsNot Nothing Then
                _accSystemID = value
                OnPropertyChanged("AccSystemID")

                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property TimeZoneOffsetHours As Double
        Get
            Return _timeZoneOffsetHours
        End Get
        Set(value As Double)
            ' Same Double.Equals test as CurrencyConversionRate. A fractional offset such as 5.5
            ' is stored as given, with no rounding or range check.
            If CObj(_timeZoneOffsetHours) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse
                CObj(value) IsNot Nothing AndAlso Not _timeZoneOffsetHours.Equals(value) OrElse
                CObj(value) Is Nothing AndAlso CObj(_timeZoneOffsetHours) IsNot Nothing Then
                _timeZoneOffsetHours = value
                OnPropertyChanged("TimeZoneOffsetHours")

                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property LanguageId As Int32
        Get
            Return _languageId
        End Get
        Set(value As Int32)
            ' Exact Int32 test. The sentinel for an unread value is Int32.MinValue.
            If CObj(_languageId) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse
                CObj(value) IsNot Nothing AndAlso Not _languageId.Equals(value) OrElse
                CObj(value) Is Nothing AndAlso CObj(_languageId) IsNot Nothing Then
                _languageId = value
                OnPropertyChanged("LanguageId")

                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property LongDateFormat As String
        Get
            Return _longDateFormat
        End Get
        Set(value As String)
            ' Same null-guarded, ordinal, case-sensitive string comparison as CurrentFiscalYear.
            If _longDateFormat Is Nothing AndAlso value IsNot Nothing OrElse
                value IsNot Nothing AndAlso Not _longDateFormat.Equals(value) OrElse
                value Is Nothing AndAlso _longDateFormat IsNot Nothing Then
                _longDateFormat = value
                OnPropertyChanged("LongDateFormat")

                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShortDateFormat As String
        Get
            Return _shortDateFormat
        End Get
        Set(value As String)
            ' Same string comparison. Nothing and String.Empty count as different values, so
            ' switching between them notifies.
            If _shortDateFormat Is Nothing AndAlso value IsNot Nothing OrElse
                value IsNot Nothing AndAlso Not _shortDateFormat.Equals(value) OrElse
                value Is Nothing AndAlso _shortDateFormat IsNot Nothing Then
                _shortDateFormat = value
                OnPropertyChanged("ShortDateFormat")

                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property CultureID As Int64
        Get
            Return _cultureID
        End Get
        Set(value As Int64)
            ' Int64 change test. The reader and dictionary fallback is Int64.MinValue.
            If CObj(_cultureID) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse
                CObj(value) IsNot Nothing AndAlso Not _cultureID.Equals(value) OrElse
                CObj(value) Is Nothing AndAlso CObj(_cultureID) IsNot Nothing Then
                _cultureID = value
                OnPropertyChanged("CultureID")

                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property EnforcePasswordExpiry As Boolean
        Get
            Return _enforcePasswordExpiry
        End Get
        Set(value As Boolean)
            ' A boxed Boolean is never Nothing, so only a True/False flip passes. Empty's
            ' assignment of False on a fresh object is therefore a no-op.
            If CObj(_enforcePasswordExpiry) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse
                CObj(value) IsNot Nothing AndAlso Not _enforcePasswordExpiry.Equals(value) OrElse
                CObj(value) Is Nothing AndAlso CObj(_enforcePasswordExpiry) IsNot Nothing Then
                _enforcePasswordExpiry = value
                OnPropertyChanged("EnforcePasswordExpiry")

                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property PasswordExpiresAfterDays As Int32
        Get
            Return _passwordExpiresAfterDays
        End Get
        Set(value As Int32)
            ' Exact Int32 test. A negative value such as the Int32.MinValue sentinel is accepted
            ' without any range check.
            If CObj(_passwordExpiresAfterDays) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse
                CObj(value) IsNot Nothing AndAlso Not _passwordExpiresAfterDays.Equals(value) OrElse
                CObj(value) Is Nothing AndAlso CObj(_passwordExpiresAfterDays) IsNot Nothing Then
                _passwordExpiresAfterDays = value
                OnPropertyChanged("PasswordExpiresAfterDays")

                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property MaxLogonsAfterExpiry As Int32
        Get
            Return _maxLogonsAfterExpiry
        End Get
        Set(value As Int32)
            ' Same Int32 pattern as PasswordExpiresAfterDays, including the Int32.MinValue
            ' sentinel.
            If CObj(_maxLogonsAfterExpiry) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse
                CObj(value) IsNot Nothing AndAlso Not _maxLogonsAfterExpiry.Equals(value) OrElse
                CObj(value) Is Nothing AndAlso CObj(_maxLogonsAfterExpiry) IsNot Nothing Then
                _maxLogonsAfterExpiry = value
                OnPropertyChanged("MaxLogonsAfterExpiry")

                _items = Nothing
            End If
        End Set
    End Property
#End Region


#Region " Dictionary Access "
    ''' <summary>
    ''' A lazily built snapshot of all fields keyed by property name. Nothing means either not built
    ''' yet or stale, and every setter resets it to Nothing.
    ''' </summary>
    Private _items As Dictionary(Of String, Object)
    ''' <summary>
    ''' XmlIgnore keeps this derived dictionary out of XML serialization; XmlSerializer cannot
    ''' serialize a Dictionary in any case.
    ''' </summary>
    <XmlIgnore()> _
    Public Overrides ReadOnly Property Items As Dictionary(Of String, Object)
        Get
            ' Rebuilt only after a setter has cleared it. Because the constructors leave _items
            ' Nothing, their direct field writes still show up on the first read.
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)
                ' Add throws on a duplicate key, so each name may appear only once. The order
                ' matches PropertyInformation.
                _items.Add("SystemID", _systemID)
                _items.Add("CurrentFiscalYear", _currentFiscalYear)
                _items.Add("CurrentPeriodDetailNum", _currentPeriodDetailNum)
                _items.Add("CurrentStartDate", _currentStartDate)
                _items.Add("CurrentEndDate", _currentEndDate)
                _items.Add("CurrentPeriodNo", _currentPeriodNo)
                _items.Add("TaxCode", _taxCode)
                _items.Add("CurrencyConversionRate", _currencyConversionRate)
                _items.Add("PurchasingEntityID", _purchasingEntityID)
                _items.Add("StocktakeInventoryUpdateAll", _stocktakeInventoryUpdateAll)
                _items.Add("PolledItemSales_IncludeGST", _polledItemSales_IncludeGST)
                _items.Add("SystemCurrencyID", _systemCurrencyID)
                _items.Add("AccSystemID", _accSystemID)
                _items.Add("TimeZoneOffsetHours", _timeZoneOffsetHours)
                _items.Add("LanguageId", _languageId)
                _items.Add("LongDateFormat", _longDateFormat)
                _items.Add("ShortDateFormat", _shortDateFormat)
                _items.Add("CultureID", _cultureID)
                _items.Add("EnforcePasswordExpiry", _enforcePasswordExpiry)
                _items.Add("PasswordExpiresAfterDays", _passwordExpiresAfterDays)
                _items.Add("MaxLogonsAfterExpiry", _maxLogonsAfterExpiry)
            End If
            ' The same dictionary instance is returned until a setter clears it. Editing the
            ' returned dictionary changes the cache but not the fields behind the properties.
            Return _items
        End Get
    End Property
#End Region

#Region " Static Members "
    ''' <summary>
    ''' One instance shared by all callers, created on the first read of Empty.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private Shared _empty As MxSystem
    Public Shared ReadOnly Property Empty As MxSystem
        Get
            ' Created only on first use; afterwards the same object is returned. Changing a
            ' property on Empty changes it for every later caller.
            If _empty Is Nothing Then
                _empty = New MxSystem
                ' Assigning through the setters means each real change raises OnPropertyChanged
                ' and clears _items on the new object. For example, SystemID moves from the
                ' default 0 to Int64.MinValue and notifies, while EnforcePasswordExpiry stays
                ' False and does not.
                With _empty
                    ' Set all properties to sentinel values
                    .SystemID = Int64.MinValue
                    ' Strings use String.Empty here, matching the dictionary constructor rather
                    ' than the reader constructor's Nothing.
                    .CurrentFiscalYear = String.Empty
                    .CurrentPeriodDetailNum = Int32.MinValue
                    .CurrentStartDate = MxConstants.DATETIME_NULL
                    .CurrentEndDate = MxConstants.DATETIME_NULL
                    .CurrentPeriodNo = Int32.MinValue
                    .TaxCode = Int16.MinValue
                    .CurrencyConversionRate = Double.MinValue
                    .PurchasingEntityID = Int64.MinValue
                    .StocktakeInventoryUpdateAll = Int32.MinValue
                    .PolledItemSales_IncludeGST = Int32.MinValue
                    .SystemCurrencyID = Int64.MinValue
                    .AccSystemID = Int64.MinValue
                    .TimeZoneOffsetHours = Double.MinValue
                    .LanguageId = Int32.MinValue
                    .LongDateFormat = String.Empty
                    .ShortDateFormat = String.Empty
                    .CultureID = Int64.MinValue
                    .EnforcePasswordExpiry = False
                    .PasswordExpiresAfterDays = Int32.MinValue
                    .MaxLogonsAfterExpiry = Int32.MinValue
                End With
            End If
            Return _empty
        End Get
    End Property

    ''' <summary>
    ''' Builds a new collection on every call by looking up each public property by name through
    ''' reflection, in the same order as Items. GetProperty returns Nothing for a name that no
    ''' longer matches, and that Nothing is what would reach Add.
    ''' </summary>
    Public Shared Function PropertyInformation() As PropertyInfoCollection
        Dim piColl As New PropertyInfoCollection()

        Dim objType As Type = GetType(MxSystem)
        piColl.Add(objType.GetProperty("SystemID"))
        piColl.Add(objType.GetProperty("CurrentFiscalYear"))
        piColl.Add(objType.GetProperty("CurrentPeriodDetailNum"))
        piColl.Add(objType.GetProperty("CurrentStartDate"))
        piColl.Add(objType.GetProperty("CurrentEndDate"))
        piColl.Add(objType.GetProperty("CurrentPeriodNo"))
        piColl.Add(objType.GetProperty("TaxCode"))
        piColl.Add(objType.GetProperty("CurrencyConversionRate"))
        piColl.Add(objType.GetProperty("PurchasingEntityID"))
        piColl.Add(objType.GetProperty("StocktakeInventoryUpdateAll"))
        piColl.Add(objType.GetProperty("PolledItemSales_IncludeGST"))
        piColl.Add(objType.GetProperty("SystemCurrencyID"))
        piColl.Add(objType.GetProperty("AccSystemID"))
        piColl.Add(objType.GetProperty("TimeZoneOffsetHours"))
        piColl.Add(objType.GetProperty("LanguageId"))
        piColl.Add(objType.GetProperty("LongDateFormat"))
        piColl.Add(objType.GetProperty("ShortDateFormat"))
        piColl.Add(objType.GetProperty("CultureID"))
        piColl.Add(objType.GetProperty("EnforcePasswordExpiry"))
        piColl.Add(objType.GetProperty("PasswordExpiresAfterDays"))
        piColl.Add(objType.GetProperty("MaxLogonsAfterExpiry"))


        Return piColl
    End Function

    ''' <summary>
    ''' Returns exactly the PropertyInformation list, so the reader-facing property set is every
    ''' property of the class.
    ''' </summary>
    Public Shared Function ReaderPropertyInformation() As PropertyInfoCollection

        Return PropertyInformation()
    End Function

#End Region

End Class
