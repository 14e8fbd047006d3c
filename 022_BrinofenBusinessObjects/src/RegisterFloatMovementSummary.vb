' Holds one register float's movement figures for a trading day, filled from a data reader's
' current row, from a dictionary keyed by column name, or directly through the full constructor.
' Each column is read by name with a type-specific fallback: Long.MinValue, Integer.MinValue,
' Decimal.MinValue, MxConstants.DATETIME_NULL, or Nothing for the Guid. The shared Empty instance
' carries those same fallback values. Items exposes all eleven values as a name-to-value
' dictionary that is built on first read and cached, and every property setter drops that cache so
' the next read reflects the change.
Imports System.Xml.Serialization
Imports RENVATEC.Utilities

<Serializable()> _
Public Class RegisterFloatMovementSummary
  Inherits MxBusinessObject


  ''' <summary>
  ''' Leaves every field at its language default (0, Date.MinValue, Guid.Empty) rather than the
  ''' sentinel values that Empty and the data-driven constructors use, so properties must be
  ''' assigned afterwards to populate it.
  ''' </summary>
  Public Sub New()
    MyBase.New()
  End Sub

#Region "ctor"

  ''' <summary>
  ''' Assigns the fields directly instead of through the properties; no cache needs clearing because
  ''' _items is still Nothing on a new instance.
  ''' </summary>
  Public Sub New(ByVal registerFloatMovementSummaryID As System.Int64,
                 ByVal entityID As Long,
                 ByVal floatNumber As Integer,
                 ByVal tradingDay As Date,
                 ByVal lastClosingCount As Decimal,
                 ByVal lastUsed As Date,
                 ByVal openingCount As Decimal,
                 ByVal topup As Decimal,
                 ByVal skim As Decimal,
                 ByVal closingCount As Decimal,
                 ByVal syncId As Guid)
    _registerFloatMovementSummaryID = registerFloatMovementSummaryID
    _entityID = entityID
    _floatNumber = floatNumber
    _tradingDay = tradingDay
    _lastClosingCount = lastClosingCount
    _lastUsed = lastUsed
    _openingCount = openingCount
    _topup = topup
    _skim = skim
    _closingCount = closingCount
    _syncId = syncId
  End Sub

  ''' <summary>
  ''' Reads only the row the reader is already positioned on and never calls Read itself, so the
  ''' caller must advance the reader first; each fallback passed here matches the value Empty
  ''' assigns to the same field.
  ''' </summary>
  Public Sub New(ByVal reader As System.Data.IDataReader, Optional ByVal closeAfterRead As Boolean = True)
    _registerFloatMovementSummaryID = MxDataUtility.TryGetValueFromReader(reader, "RegisterFloatMovementSummaryID", Long.MinValue)
    _entityID = MxDataUtility.TryGetValueFromReader(reader, "EntityID", Long.MinValue)
    _floatNumber = MxDataUtility.TryGetValueFromReader(reader, "FloatNumber", Integer.MinValue)
    _tradingDay = MxDataUtility.TryGetValueFromReader(reader, "TradingDay", MxConstants.DATETIME_NULL)
    _lastClosingCount = MxDataUtility.TryGetValueFromReader(reader, "LastClosingCount", Decimal.MinValue)
    _lastUsed = MxDataUtility.TryGetValueFromReader(reader, "LastUsed", MxConstants.DATETIME_NULL)
    _openingCount = MxDataUtility.TryGetValueFromReader(reader, "OpeningCount", Decimal.MinValue)
    _topup = MxDataUtility.TryGetValueFromReader(reader, "Topup", Decimal.MinValue)
    _skim = MxDataUtility.TryGetValueFromReader(reader, "Skim", Decimal.MinValue)
    _closingCount = MxDataUtility.TryGetValueFromReader(reader, "ClosingCount", Decimal.MinValue)
    ' Nothing as a Guid is Guid.Empty, the same value Empty assigns to SyncId.
    _syncId = MxDataUtility.TryGetValueFromReader(Of Guid)(reader, "SyncId", Nothing)
    ' With the default True the reader is closed after this single row, so a caller that wants
    ' further rows from the same reader must pass False and close it itself.
    If closeAfterRead Then reader.Close()
  End Sub

  ''' <summary>
  ''' Uses the same key names that Items produces, with the same fallbacks as the reader
  ''' constructor.
  ''' </summary>
  Public Sub New(ByVal dictionary As IDictionary)
    _registerFloatMovementSummaryID = MxDataUtility.TryGetValueFromDictionary(dictionary, "RegisterFloatMovementSummaryID", Long.MinValue)
    _entityID = MxDataUtility.TryGetValueFromDictionary(dictionary, "EntityID", Long.MinValue)
    _floatNumber = MxDataUtility.TryGetValueFromDictionary(dictionary, "FloatNumber", Integer.MinValue)
    _tradingDay = MxDataUtility.TryGetValueFromDictionary(dictionary, "TradingDay", MxConstants.DATETIME_NULL)
    _lastClosingCount = MxDataUtility.TryGetValueFromDictionary(dictionary, "LastClosingCount", Decimal.MinValue)
    _lastUsed = MxDataUtility.TryGetValueFromDictionary(dictionary, "LastUsed", MxConstants.DATETIME_NULL)
    _openingCount = MxDataUtility.TryGetValueFromDictionary(dictionary, "OpeningCount", Decimal.MinValue)
    _topup = MxDataUtility.TryGetValueFromDictionary(dictionary, "Topup", Decimal.MinValue)
    _skim = MxDataUtility.TryGetValueFromDictionary(dictionary, "Skim", Decimal.MinValue)
    _closingCount = MxDataUtility.TryGetValueFromDictionary(dictionary, "ClosingCount", Decimal.MinValue)
    _syncId = MxDataUtility.TryGetValueFromDictionary(Of Guid)(dictionary, "SyncId", Nothing)
  End Sub

#End Region

#Region "Properties"

#Region "Fields"

  ''' <summary>
  ''' Hidden from the debugger so watch windows show each value once, through its property; the
  ''' other fields below are hidden the same way.
  ''' </summary>
  <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
  Private _registerFloatMovementSummaryID As Long
  Public Property RegisterFloatMovementSummaryID() As Long
    Get
      Return _registerFloatMovementSummaryID
    End Get
    Set(ByVal value As Long)
      _registerFloatMovementSummaryID = value
      ' Clearing the cached Items dictionary after each write keeps it from serving the old value,
      ' and every setter below does the same. For example, if Items is read, Topup is then set to
      ' 50, and Items is read again, the dictionary is rebuilt with Topup 50.
      _items = Nothing
    End Set
  End Property

  <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
  Private _entityID As Long
  Public Property EntityID() As Long
    Get
      Return _entityID
    End Get
    Set(ByVal value As Long)
      _entityID = value
      _items = Nothing
    End Set
  End Property

  <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
  Private _floatNumber As Integer
  Public Property FloatNumber() As Integer
    Get
      Return _floatNumber
    End Get
    Set(ByVal value As Integer)
      _floatNumber = value
      _items = Nothing
    End Set
  End Property

  <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
  Private _tradingDay As Date
  Public Property TradingDay() As Date
    Get
      Return _tradingDay
    End Get
    Set(ByVal value As Date)
      _tradingDay = value
      _items = Nothing
    End Set
  End Property

  <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
  Private _lastClosingCount As Decimal
  Public Property LastClosingCount() As Decimal
    Get
      Return _lastClosingCount
    End Get
    Set(ByVal value As Decimal)
      _lastClosingCount = value
      _items = Nothing
    End Set
  End Property

  <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
  Private _lastUsed As Date
  Public Property LastUsed() As Date
    Get
      Return _lastUsed
    End Get
    Set(ByVal value As Date)
      _lastUsed = value
      _items = Nothing
    End Set
  End Property

  <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
  Private _openingCount As Decimal
  Public Property OpeningCount() As Decimal
    Get
      Return _openingCount
    End Get
    Set(ByVal value As Decimal)
      _openingCount = value
      _items = Nothing
    End Set
  End Property

  <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
  Private _topup As Decimal
  Public Property Topup() As Decimal
    Get
      Return _topup
    End Get
    Set(ByVal value As Decimal)
      _topup = value
      _items = Nothing
    End Set
  End Property

  <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
  Private _skim As Decimal
  Public Property Skim() As Decimal
    Get
      Return _skim
    End Get
    Set(ByVal value As Decimal)
      _skim = value
      _items = Nothing
    End Set
  End Property

  <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
  Private _closingCount As Decimal
  Public Property ClosingCount() As Decimal
    Get
      Return _closingCount
    End Get
    Set(ByVal value As Decimal)
      _closingCount = value
      _items = Nothing
    End Set
  End Property

  <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
  Private _syncId As Guid
  Public Property SyncId() As Guid
    Get
      Return _syncId
    End Get
    Set(ByVal value As Guid)
      _syncId = value
      _items = Nothing
    End Set
  End Property

#End Region

#End Region

  ''' <summary>
  ''' Lazily built snapshot of the eleven field values; Nothing means it is rebuilt on the next read
  ''' of Items.
  ''' </summary>
  Private _items As Dictionary(Of String, Object)
  <XmlIgnore()> _
  Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
    Get
      ' Once built, the same dictionary instance is returned until a setter clears it, so a caller
      ' holding an earlier reference keeps the values as they were when that dictionary was built.
      If _items Is Nothing Then
        _items = New Dictionary(Of String, Object)
        _items.Add("RegisterFloatMovementSummaryID", _registerFloatMovementSummaryID)
        _items.Add("EntityID", _entityID)
        _items.Add("FloatNumber", _floatNumber)
        _items.Add("TradingDay", _tradingDay)
        _items.Add("LastClosingCount", _lastClosingCount)
        _items.Add("LastUsed", _lastUsed)
        _items.Add("OpeningCount", _openingCount)
        _items.Add("Topup", _topup)
        _items.Add("Skim", _skim)
        _items.Add("ClosingCount", _closingCount)
        _items.Add("SyncId", _syncId)
      End If
      Return _items
    End Get
  End Property

  ''' <summary>
  ''' A single instance shared by every caller, created on the first read of Empty.
  ''' </summary>
  <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
  Private Shared _empty As RegisterFloatMovementSummary
  Public Shared ReadOnly Property [Empty]() As RegisterFloatMovementSummary
    Get
      ' Because the instance is shared and its properties are writable, setting any property on
      ' Empty changes it for every later caller.
      If _empty Is Nothing Then
        _empty = New RegisterFloatMovementSummary()
        With _empty
          ' Each field gets the sentinel that the reader and dictionary constructors pass as their
          ' fallback; SyncId = Nothing below yields Guid.Empty.
          .RegisterFloatMovementSummaryID = Long.MinValue
          .EntityID = Long.MinValue
          .FloatNumber = Integer.MinValue
          .TradingDay = MxConstants.DATETIME_NULL
          .LastClosingCount = Decimal.MinValue
          .LastUsed = MxConstants.DATETIME_NULL
          .OpeningCount = Decimal.MinValue
          .Topup = Decimal.MinValue
          .Skim = Decimal.MinValue
          .ClosingCount = Decimal.MinValue
          .SyncId = Nothing
        End With
      End If
      Return _empty
    End Get
  End Property


End Class
