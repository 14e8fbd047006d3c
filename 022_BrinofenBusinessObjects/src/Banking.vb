' Holds one banking record as a flat set of fields and moves it between data rows, dictionaries
' and copies. A Banking can be filled from the current row of an IDataReader, from an IDictionary
' keyed by column name, from explicit arguments or from another Banking. Fields that get no value
' take a sentinel: the type's MinValue for numbers, MxConstants.DATETIME_NULL for dates, and
' Nothing or String.Empty for strings. Items exposes the same fields as a name-to-value dictionary
' that is built on demand and cached, and every property setter drops that cache. BankingList
' reads every row of a reader into Banking objects, keeping the reader open between rows and
' closing it once at the end.
Imports System
Imports System.Data
Imports System.Collections
Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports System.Xml.Serialization

Imports RENVATEC.Utilities


''' <summary>
''' Business object for a single banking record, one private field per column. The sentinel values
''' chosen by the constructors and by Empty stand for "no value", so a caller testing whether a
''' field is set must compare it with the sentinel for that field's type.
''' </summary>
<Serializable()> Public Class Banking
    Inherits MxBusinessObject

    'declare internals
    Private _bankingID As Long
    Private _entityID As Long
    Private _createDate As DateTime
    Private _lastModified As DateTime
    Private _startDatetime As DateTime
    Private _endDatetime As DateTime
    Private _transactionDate As DateTime
    Private _periodNo As Integer
    Private _fiscalYear As String
    Private _bEDEnvelopeNumber As String
    Private _preparedByName As String
    Private _preparedByAuthorised As Boolean
    Private _verifiedByName As String
    Private _verifiedByAuthorised As Boolean
    Private _bankedByName As String
    Private _bankedByAuthorised As Boolean
    Private _witnessedByName As String
    Private _witnessedByAuthorised As Boolean
    Private _completed As Boolean
    Private _bankingTypeID As Long
    ''' <summary>
    ''' The two deposit totals are Double while the other three totals are Decimal. Their unset
    ''' sentinels therefore differ: Double.MinValue here, Decimal.MinValue for the others.
    ''' </summary>
    Private _expectedDepositTotal As Double
    Private _actualDepositTotal As Double
    Private _rebankedTotal As Decimal
    Private _cashDropsTotal As Decimal
    Private _actualBankedTotal As Decimal
    Private _hOComments As String
    Private _hOAuthorisedByID As Long
    Private _cashCountID As Long

    'declare properties
    Public Property BankingID As Long
        Get
            Return _bankingID
        End Get
        Set(value As Long)
            _bankingID = value
            ' Every setter in this class clears the cached Items dictionary after storing the
            ' value. For example, if PeriodNo is 5 and Items has already been read, setting
            ' PeriodNo to 6 makes the next Items read rebuild the dictionary with 6. Without this
            ' step, Items would keep returning 5.
            _items = Nothing
        End Set
    End Property
    Public Property EntityID As Long
        Get
            Return _entityID
        End Get
        Set(value As Long)
            _entityID = value
            _items = Nothing
        End Set
    End Property
    Public Property CreateDate As DateTime
        Get
            Return _createDate
        End Get
        Set(value As DateTime)
            _createDate = value
            _items = Nothing
        End Set
    End Property
    Public Property LastModified As DateTime
        Get
            Return _lastModified
        End Get
        Set(value As DateTime)
            _lastModified = value
            _items = Nothing
        End Set
    End Property
    Public Property StartDatetime As DateTime
        Get
            Return _startDatetime
        End Get
        Set(value As DateTime)
            _startDatetime = value
            _items = Nothing
        End Set
    End Property
    Public Property EndDatetime As DateTime
        Get
            Return _endDatetime
        End Get
        Set(value As DateTime)
            _endDatetime = value
            _items = Nothing
        End Set
    End Property
    Public Property TransactionDate As DateTime
        Get
            Return _transactionDate
        End Get
        Set(value As DateTime)
            _transactionDate = value
            _items = Nothing
        End Set
    End Property
    Public Property PeriodNo As Integer
        Get
            Return _periodNo
        End Get
        Set(value As Integer)
            _periodNo = value
            _items = Nothing
        End Set
    End Property
    Public Property FiscalYear As String
        Get
            Return _fiscalYear
        End Get
        Set(value As String)
            _fiscalYear = value
            _items = Nothing
        End Set
    End Property
    Public Property BEDEnvelopeNumber As String
        Get
            Return _bEDEnvelopeNumber
        End Get
        Set(value As String)
            _bEDEnvelopeNumber = value
            _items = Nothing
        End Set
    End Property
    Public Property PreparedByName As String
        Get
            Return _preparedByName
        End Get
        Set(value As String)
            _preparedByName = value
            _items = Nothing
        End Set
    End Property
    Public Property PreparedByAuthorised As Boolean
        Get
            Return _preparedByAuthorised
        End Get
        Set(value As Boolean)
            _preparedByAuthorised = value
            _items = Nothing
        End Set
    End Property
    Public Property VerifiedByName As String
        Get
            Return _verifiedByName
        End Get
        Set(value As String)
            _verifiedByName = value
            _items = Nothing
        End Set
    End Property
    Public Property VerifiedByAuthorised As Boolean
        Get
            Return _verifiedByAuthorised
        End Get
        Set(value As Boolean)
            _verifiedByAuthorised = value
            _items = Nothing
        End Set
    End Property
    Public Property BankedByName As String
        Get
            Return _bankedByName
        End Get
        Set(value As String)
            _bankedByName = value
            _items = Nothing
        End Set
    End Property
    Public Property BankedByAuthorised As Boolean
        Get
            Return _bankedByAuthorised
        End Get
        Set(value As Boolean)
            _bankedByAuthorised = value
            _items = Nothing
        End Set
    End Property
    Public Property WitnessedByName As String
        Get
            Return _witnessedByName
        End Get
        Set(value As String)
            _witnessedByName = value
            _items = Nothing
        End Set
    End Property
    Public Property WitnessedByAuthorised As Boolean
        Get
            Return _witnessedByAuthorised
        End Get
        Set(value As Boolean)
            _witnessedByAuthorised = value
            _items = Nothing
        End Set
    End Property
    Public Property Completed As Boolean
        Get
            Return _completed
        End Get
        Set(value As Boolean)
            _completed = value
            _items = Nothing
        End Set
    End Property
    Public Property BankingTypeID As Long
        Get
            Return _bankingTypeID
        End Get
        Set(value As Long)
            _bankingTypeID = value
            _items = Nothing
        End Set
    End Property
    ''' <summary>
    ''' Stored as Double, unlike the Decimal totals below, so arithmetic that mixes this value with
    ''' those totals needs an explicit conversion.
    ''' </summary>
    Public Property ExpectedDepositTotal As Double
        Get
            Return _expectedDepositTotal
        End Get
        Set(value As Double)
            _expectedDepositTotal = value
            _items = Nothing
        End Set
    End Property
    Public Property ActualDepositTotal As Double
        Get
            Return _actualDepositTotal
        End Get
        Set(value As Double)
            _actualDepositTotal = value
            _items = Nothing
        End Set
    End Property
    Public Property RebankedTotal As Decimal
        Get
            Return _rebankedTotal
        End Get
        Set(value As Decimal)
            _rebankedTotal = value
            _items = Nothing
        End Set
    End Property
    Public Property CashDropsTotal As Decimal
        Get
            Return _cashDropsTotal
        End Get
        Set(value As Decimal)
            _cashDropsTotal = value
            _items = Nothing
        End Set
    End Property
    Public Property ActualBankedTotal As Decimal
        Get
            Return _actualBankedTotal
        End Get
        Set(value As Decimal)
            _actualBankedTotal = value
            _items = Nothing
        End Set
    End Property
    Public Property HOComments As String
        Get
            Return _hOComments
        End Get
        Set(value As String)
            _hOComments = value
            _items = Nothing
        End Set
    End Property
    Public Property HOAuthorisedByID As Long
        Get
            Return _hOAuthorisedByID
        End Get
        Set(value As Long)
            _hOAuthorisedByID = value
            _items = Nothing
        End Set
    End Property
    Public Property CashCountID As Long
        Get
            Return _cashCountID
        End Get
        Set(value As Long)
            _cashCountID = value
            _items = Nothing
        End Set
    End Property

    'declare constructor
    Public Sub New()
        ' Leaves every field at the language default: 0, Nothing, False, or DateTime.MinValue.
        ' These are not the sentinels that Empty and the other constructors use.
        MyBase.New()
    End Sub

''' <summary>
''' Assigns the private fields directly, bypassing the setters, with no checks on any value. The
''' Items cache starts out Nothing, so it is built from these values on first use.
''' </summary>
Public Sub New(ByVal bankingID As Long, ByVal entityID As Long, ByVal createDate As DateTime, ByVal lastModified As DateTime, ByVal startDatetime As DateTime, ByVal endDatetime As DateTime, ByVal transactionDate As DateTime, ByVal periodNo As Integer, ByVal fiscalYear As String, ByVal bEDEnvelopeNumber As String, ByVal preparedByName As String, ByVal preparedByAuthorised As Boolean, ByVal verifiedByName As String, ByVal verifiedByAuthorised As Boolean, ByVal bankedByName As String, ByVal bankedByAuthorised As Boolean, ByVal witnessedByName As String, ByVal witnessedByAuthorised As Boolean, ByVal completed As Boolean, ByVal bankingTypeID As Long, ByVal expectedDepositTotal As Double, ByVal actualDepositTotal As Double, ByVal rebankedTotal As Decimal, ByVal cashDropsTotal As Decimal, ByVal actualBankedTotal As Decimal, ByVal hOComments As String, ByVal hOAuthorisedByID As Long, ByVal cashCountID As Long)

_bankingID = bankingID
_entityID = entityID
_createDate = createDate
_lastModified = lastModified
_startDatetime = startDatetime
_endDatetime = endDatetime
_transactionDate = transactionDate
_periodNo = periodNo
_fiscalYear = fiscalYear
_bEDEnvelopeNumber = bEDEnvelopeNumber
_preparedByName = preparedByName
_preparedByAuthorised = preparedByAuthorised
_verifiedByName = verifiedByName
_verifiedByAuthorised = verifiedByAuthorised
_bankedByName = bankedByName
_bankedByAuthorised = bankedByAuthorised
_witnessedByName = witnessedByName
_witnessedByAuthorised = witnessedByAuthorised
_completed = completed
_bankingTypeID = bankingTypeID
_expectedDepositTotal = expectedDepositTotal
_actualDepositTotal = actualDepositTotal
_rebankedTotal = rebankedTotal
_cashDropsTotal = cashDropsTotal
_actualBankedTotal = actualBankedTotal
_hOComments = hOComments
_hOAuthorisedByID = hOAuthorisedByID
_cashCountID = cashCountID
End Sub

    ''' <summary>
    ''' Reads only the row the reader is currently on and never calls Read, so the caller must
    ''' already have advanced the reader to a row. BankingList passes False for closeAfterRead so
    ''' that the same reader can go on to later rows.
    ''' </summary>
    Public Sub New (ByVal reader as IDataReader, Optional byVal closeAfterRead As Boolean = true)

        ' The third argument of each call is the fallback value for this field, given to the
        ' helper alongside the column name.
        _bankingID = MxDataUtility.TryGetValueFromReader(Of Long) (reader, "BankingID", Long.MinValue )
        _entityID = MxDataUtility.TryGetValueFromReader(Of Long) (reader, "EntityID", Long.MinValue )
        _createDate = MxDataUtility.TryGetValueFromReader(Of DateTime) (reader, "CreateDate", MxConstants.DATETIME_NULL )
        _lastModified = MxDataUtility.TryGetValueFromReader(Of DateTime) (reader, "LastModified", MxConstants.DATETIME_NULL )
        _startDatetime = MxDataUtility.TryGetValueFromReader(Of DateTime) (reader, "StartDatetime", MxConstants.DATETIME_NULL )
        _endDatetime = MxDataUtility.TryGetValueFromReader(Of DateTime) (reader, "EndDatetime", MxConstants.DATETIME_NULL )
        _transactionDate = MxDataUtility.TryGetValueFromReader(Of DateTime) (reader, "TransactionDate", MxConstants.DATETIME_NULL )
        _periodNo = MxDataUtility.TryGetValueFromReader(Of Integer) (reader, "PeriodNo", Integer.MinValue )
        ' For string columns this constructor passes Nothing as the fallback, whereas the
        ' dictionary constructor and Empty use String.Empty. A Banking built here can therefore
        ' carry Nothing in its string fields.
        _fiscalYear = MxDataUtility.TryGetValueFromReader(Of String) (reader, "FiscalYear", Nothing )
        _bEDEnvelopeNumber = MxDataUtility.TryGetValueFromReader(Of String) (reader, "BEDEnvelopeNumber", Nothing )
        _preparedByName = MxDataUtility.TryGetValueFromReader(Of String) (reader, "PreparedByName", Nothing )
        ' In Visual Basic, Nothing passed as a Boolean is False. As a result, an authorisation
        ' flag that gets no value cannot be told apart from one explicitly set to False.
        _preparedByAuthorised = MxDataUtility.TryGetValueFromReader(Of Boolean) (reader, "PreparedByAuthorised", Nothing )
        _verifiedByName = MxDataUtility.TryGetValueFromReader(Of String) (reader, "VerifiedByName", Nothing )
        _verifiedByAuthorised = MxDataUtility.TryGetValueFromReader(Of Boolean) (reader, "VerifiedByAuthorised", Nothing )
        _bankedByName = MxDataUtility.TryGetValueFromReader(Of String) (reader, "BankedByName", Nothing )
        _bankedByAuthorised = MxDataUtility.TryGetValueFromReader(Of Boolean) (reader, "BankedByAuthorised", Nothing )
        _witnessedByName = MxDataUtility.TryGetValueFromReader(Of String) (reader, "WitnessedByName", Nothing )
        _witnessedByAuthorised = MxDataUtility.TryGetValueFromReader(Of Boolean) (reader, "WitnessedByAuthorised", Nothing )
        _completed = MxDataUtility.TryGetValueFromReader(Of Boolean) (reader, "Completed", Nothing )
        _bankingTypeID = MxDataUtility.TryGetValueFromReader(Of Long) (reader, "BankingTypeID", Long.MinValue )
        ' Double.MinValue is the unset marker for this Double column. It is not the same value as
        ' the Decimal.MinValue used for the Decimal totals.
        _expectedDepositTotal = MxDataUtility.TryGetValueFromReader(Of Double) (reader, "ExpectedDepositTotal", Double.MinValue )
        _actualDepositTotal = MxDataUtility.TryGetValueFromReader(Of Double) (reader, "ActualDepositTotal", Double.MinValue )
        _rebankedTotal = MxDataUtility.TryGetValueFromReader(Of Decimal) (reader, "RebankedTotal", Decimal.MinValue )
        _cashDropsTotal = MxDataUtility.TryGetValueFromReader(Of Decimal) (reader, "CashDropsTotal", Decimal.MinValue )
        _actualBankedTotal = MxDataUtility.TryGetValueFromReader(Of Decimal) (reader, "ActualBankedTotal", Decimal.MinValue )
        _hOComments = MxDataUtility.TryGetValueFromReader(Of String) (reader, "HOComments", Nothing )
        _hOAuthorisedByID = MxDataUtility.TryGetValueFromReader(Of Long) (reader, "HOAuthorisedByID", Long.MinValue )
        _cashCountID = MxDataUtility.TryGetValueFromReader(Of Long) (reader, "CashCountID", Long.MinValue )

        ' With the default of True, the reader is closed after the first row is read, so any rows
        ' after it are never reached through this reader.
        If closeAfterRead Then
            reader.Close
        End If

    End Sub

    ''' <summary>
    ''' Fills the fields from a dictionary using the same key names that Items produces. Passing
    ''' another object's Items dictionary here therefore gives a Banking with the same field values.
    ''' </summary>
    Public Sub New (ByVal dictionary as IDictionary )

        _bankingID = MxDataUtility.TryGetValueFromDictionary(Of Long) (dictionary, "BankingID", Long.MinValue )
        _entityID = MxDataUtility.TryGetValueFromDictionary(Of Long) (dictionary, "EntityID", Long.MinValue )
        _createDate = MxDataUtility.TryGetValueFromDictionary(Of DateTime) (dictionary, "CreateDate", MxConstants.DATETIME_NULL )
        _lastModified = MxDataUtility.TryGetValueFromDictionary(Of DateTime) (dictionary, "LastModified", MxConstants.DATETIME_NULL )
        _startDatetime = MxDataUtility.TryGetValueFromDictionary(Of DateTime) (dictionary, "StartDatetime", MxConstants.DATETIME_NULL )
        _endDatetime = MxDataUtility.TryGetValueFromDictionary(Of DateTime) (dictionary, "EndDatetime", MxConstants.DATETIME_NULL )
        _transactionDate = MxDataUtility.TryGetValueFromDictionary(Of DateTime) (dictionary, "TransactionDate", MxConstants.DATETIME_NULL )
        _periodNo = MxDataUtility.TryGetValueFromDictionary(Of Integer) (dictionary, "PeriodNo", Integer.MinValue )
        ' Missing strings become String.Empty here, matching Empty, rather than the Nothing used
        ' by the reader constructor.
        _fiscalYear = MxDataUtility.TryGetValueFromDictionary(Of String) (dictionary, "FiscalYear", String.Empty )
        _bEDEnvelopeNumber = MxDataUtility.TryGetValueFromDictionary(Of String) (dictionary, "BEDEnvelopeNumber", String.Empty )
        _preparedByName = MxDataUtility.TryGetValueFromDictionary(Of String) (dictionary, "PreparedByName", String.Empty )
        _preparedByAuthorised = MxDataUtility.TryGetValueFromDictionary(Of Boolean) (dictionary, "PreparedByAuthorised", Nothing )
        _verifiedByName = MxDataUtility.TryGetValueFromDictionary(Of String) (dictionary, "VerifiedByName", String.Empty )
        _verifiedByAuthorised = MxDataUtility.TryGetValueFromDictionary(Of Boolean) (dictionary, "VerifiedByAuthorised", Nothing )
        _bankedByName = MxDataUtility.TryGetValueFromDictionary(Of String) (dictionary, "BankedByName", String.Empty )
        _bankedByAuthorised = MxDataUtility.TryGetValueFromDictionary(Of Boolean) (dictionary, "BankedByAuthorised", Nothing )
        _witnessedByName = MxDataUtility.TryGetValueFromDictionary(Of String) (dictionary, "WitnessedByName", String.Empty )
        _witnessedByAuthorised = MxDataUtility.TryGetValueFromDictionary(Of Boolean) (dictionary, "WitnessedByAuthorised", Nothing )
        _completed = MxDataUtility.TryGetValueFromDictionary(Of Boolean) (dictionary, "Completed", Nothing )
        _bankingTypeID = MxDataUtility.TryGetValueFromDictionary(Of Long) (dictionary, "BankingTypeID", Long.MinValue )
        _expectedDepositTotal = MxDataUtility.TryGetValueFromDictionary(Of Double) (dictionary, "ExpectedDepositTotal", Double.MinValue )
        _actualDepositTotal = MxDataUtility.TryGetValueFromDictionary(Of Double) (dictionary, "ActualDepositTotal", Double.MinValue )
        _rebankedTotal = MxDataUtility.TryGetValueFromDictionary(Of Decimal) (dictionary, "RebankedTotal", Decimal.MinValue )
        _cashDropsTotal = MxDataUtility.TryGetValueFromDictionary(Of Decimal) (dictionary, "CashDropsTotal", Decimal.MinValue )
        _actualBankedTotal = MxDataUtility.TryGetValueFromDictionary(Of Decimal) (dictionary, "ActualBankedTotal", Decimal.MinValue )
        _hOComments = MxDataUtility.TryGetValueFromDictionary(Of String) (dictionary, "HOComments", String.Empty )
        _hOAuthorisedByID = MxDataUtility.TryGetValueFromDictionary(Of Long) (dictionary, "HOAuthorisedByID", Long.MinValue )
        _cashCountID = MxDataUtility.TryGetValueFromDictionary(Of Long) (dictionary, "CashCountID", Long.MinValue )

    End Sub

''' <summary>
''' Copies the fields through the public properties. Each setter clears the new object's Items
''' cache, which is still Nothing at this point, so the copy builds its own dictionary when Items is
''' first read. Strings are immutable, so sharing their references with the source is harmless.
''' </summary>
Public Sub New(ByVal source as Banking)

Me.BankingID = source.BankingID
Me.EntityID = source.EntityID
Me.CreateDate = source.CreateDate
Me.LastModified = source.LastModified
Me.StartDatetime = source.StartDatetime
Me.EndDatetime = source.EndDatetime
Me.TransactionDate = source.TransactionDate
Me.PeriodNo = source.PeriodNo
Me.FiscalYear = source.FiscalYear
Me.BEDEnvelopeNumber = source.BEDEnvelopeNumber
Me.PreparedByName = source.PreparedByName
Me.PreparedByAuthorised = source.PreparedByAuthorised
Me.VerifiedByName = source.VerifiedByName
Me.VerifiedByAuthorised = source.VerifiedByAuthorised
Me.BankedByName = source.BankedByName
Me.BankedByAuthorised = source.BankedByAuthorised
Me.WitnessedByName = source.WitnessedByName
Me.WitnessedByAuthorised = source.WitnessedByAuthorised
Me.Completed = source.Completed
Me.BankingTypeID = source.BankingTypeID
Me.ExpectedDepositTotal = source.ExpectedDepositTotal
Me.ActualDepositTotal = source.ActualDepositTotal
Me.RebankedTotal = source.RebankedTotal
Me.CashDropsTotal = source.CashDropsTotal
Me.ActualBankedTotal = source.ActualBankedTotal
Me.HOComments = source.HOComments
Me.HOAuthorisedByID = source.HOAuthorisedByID
Me.CashCountID = source.CashCountID

End Sub

    ''' <summary>
    ''' Cache behind Items. It is excluded from binary serialization, so a deserialized object
    ''' starts with Nothing here and rebuilds the dictionary on its first Items access.
    ''' </summary>
    <XmlIgnore(), NonSerialized()> _
    Private _items As Dictionary(Of String, Object)

    ''' <summary>
    ''' Returns the current field values keyed by the same names the constructors read. That key
    ''' match is what lets this dictionary be passed straight to the dictionary constructor.
    ''' </summary>
    <XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As System.Collections.Generic.Dictionary(Of String, Object)
        Get
            ' The dictionary is built only when the cache has been cleared, either at construction
            ' or by a setter. Between setter calls, repeated reads return the same dictionary.
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)()
                ' Value-type fields are boxed as they are added. Changing an entry in this
                ' dictionary does not change the field, and a setter call discards such changes
                ' because the dictionary is then rebuilt from the fields.
                _items.Add("BankingID", _bankingID)
                _items.Add("EntityID", _entityID)
                _items.Add("CreateDate", _createDate)
                _items.Add("LastModified", _lastModified)
                _items.Add("StartDatetime", _startDatetime)
                _items.Add("EndDatetime", _endDatetime)
                _items.Add("TransactionDate", _transactionDate)
                _items.Add("PeriodNo", _periodNo)
                _items.Add("FiscalYear", _fiscalYear)
                _items.Add("BEDEnvelopeNumber", _bEDEnvelopeNumber)
                _items.Add("PreparedByName", _preparedByName)
                _items.Add("PreparedByAuthorised", _preparedByAuthorised)
                _items.Add("VerifiedByName", _verifiedByName)
                _items.Add("VerifiedByAuthorised", _verifiedByAuthorised)
                _items.Add("BankedByName", _bankedByName)
                _items.Add("BankedByAuthorised", _bankedByAuthorised)
                _items.Add("WitnessedByName", _witnessedByName)
                _items.Add("WitnessedByAuthorised", _witnessedByAuthorised)
                _items.Add("Completed", _completed)
                _items.Add("BankingTypeID", _bankingTypeID)
                _items.Add("ExpectedDepositTotal", _expectedDepositTotal)
                _items.Add("ActualDepositTotal", _actualDepositTotal)
                _items.Add("RebankedTotal", _rebankedTotal)
                _items.Add("CashDropsTotal", _cashDropsTotal)
                _items.Add("ActualBankedTotal", _actualBankedTotal)
                _items.Add("HOComments", _hOComments)
                _items.Add("HOAuthorisedByID", _hOAuthorisedByID)
                _items.Add("CashCountID", _cashCountID)
            End If
            ' Returns the cached instance itself, not a copy, so every caller holding this
            ' dictionary sees the same entries until the cache is replaced.
            Return _items
        End Get
    End Property

    ' Empty property
    Public Shared ReadOnly Property Empty() As Banking
        Get
            ' Created on the first read only, then kept in the shared field _empty.
            If _empty Is Nothing Then
                _empty = New Banking()
                With _empty
                    ' These values match the fallbacks of the dictionary constructor field for
                    ' field. A Banking built from a dictionary with none of the keys therefore
                    ' holds the same values as Empty.
                    .BankingID = Long.MinValue
                    .EntityID = Long.MinValue
                    .CreateDate = MxConstants.DATETIME_NULL
                    .LastModified = MxConstants.DATETIME_NULL
                    .StartDatetime = MxConstants.DATETIME_NULL
                    .EndDatetime = MxConstants.DATETIME_NULL
                    .TransactionDate = MxConstants.DATETIME_NULL
                    .PeriodNo = Integer.MinValue
                    .FiscalYear = String.Empty
                    .BEDEnvelopeNumber = String.Empty
                    .PreparedByName = String.Empty
                    ' Nothing assigned to a Boolean property is stored as False.
                    .PreparedByAuthorised = Nothing
                    .VerifiedByName = String.Empty
                    .VerifiedByAuthorised = Nothing
                    .BankedByName = String.Empty
                    .BankedByAuthorised = Nothing
                    .WitnessedByName = String.Empty
                    .WitnessedByAuthorised = Nothing
                    .Completed = Nothing
                    .BankingTypeID = Long.MinValue
                    .ExpectedDepositTotal = Double.MinValue
                    .ActualDepositTotal = Double.MinValue
                    .RebankedTotal = Decimal.MinValue
                    .CashDropsTotal = Decimal.MinValue
                    .ActualBankedTotal = Decimal.MinValue
                    .HOComments = String.Empty
                    .HOAuthorisedByID = Long.MinValue
                    .CashCountID = Long.MinValue
                End With
            End If
            ' The same shared object is returned on every call. Anything changed through its
            ' setters is seen by every later caller of Empty.
            Return _empty
        End Get
    End Property
    ''' <summary>
    ''' Backing store for Empty. It is shared by all instances and set once, on the first Empty
    ''' read.
    ''' </summary>
    Private Shared _empty As Banking

End Class
''' <summary>
''' Typed list of Banking objects, with a constructor that loads them from a reader.
''' </summary>
<Serializable()> Public Class BankingList
    Inherits List (Of Banking)

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Calls Read in a loop and builds one Banking from each row. For an empty result set the list
    ''' simply stays empty.
    ''' </summary>
    Public Sub New(ByVal reader as IDataReader)
        With reader
            While .Read()
                ' Passing False keeps the Banking constructor from closing the reader after the
                ' first row, which would end the loop early.
                Me.Add(New Banking(reader, false))
            End While
            ' The reader is closed here once all rows have been read, unless it is already closed.
            If Not .IsClosed Then _
                .Close()
        End With
    End Sub

    ''' <summary>
    ''' Returns a new list that holds the same Banking objects, typed as their MxBusinessObject
    ''' base. Adding to or removing from the returned list does not affect this list.
    ''' </summary>
    Public function ToBusinessObjectList() as List(Of MxBusinessObject)
        ' ToArray gives a Banking array, which array covariance lets the List constructor take as
        ' a sequence of MxBusinessObject.
        return New List(Of MxBusinessObject)(Me.ToArray())
    End function

End Class
