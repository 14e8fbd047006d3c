' Holds a scheduling settings row for an entity (historical window, labour cost and time targets,
' block sizes, pay targets and break rules) as a business object, and ScheduleList turns a whole
' result set into a list of them. A Schedule is filled from the reader's current row, from a
' dictionary keyed by column name, or through a 26-argument constructor, and each data-driven read
' passes a per-type fallback such as Int32.MinValue, Double.MinValue, Decimal.MinValue or False.
' Items exposes all 26 values as a cached name-to-value dictionary that every setter invalidates,
' and the shared Empty instance holds the sentinel values. ScheduleList calls Read itself, builds
' one Schedule per row without letting it close the reader, and closes the reader once the rows
' run out.
Option Explicit On
Option Strict On

Imports System.Xml.Serialization
Imports System.Data.SqlClient
Imports RENVATEC.Utilities
Imports System.Collections.Generic

<Serializable()>
Public Class Schedule
  Inherits MxBusinessObject

#Region "ctor"

  ''' <summary>
  ''' Leaves fields at language defaults (0, False, and Nothing for AutoAssignRuleOrder), not the
  ''' sentinels that Empty assigns.
  ''' </summary>
  Public Sub New()
    MyBase.New()
  End Sub

  ''' <summary>
  ''' Stores every argument as given with no range or consistency checks, so, for example, a
  ''' TargetBlockMinimum larger than TargetBlockMaximum is accepted; _items is still Nothing, so
  ''' nothing needs invalidating.
  ''' </summary>
  Public Sub New(ByVal scheduleID As Int64,
                 ByVal entityID As Int64,
                 ByVal historicalWeeks As Int32,
                 ByVal historicalBlockSize As Int32,
                 ByVal targetLabourCost As Double,
                 ByVal targetBlockMinimum As Int32,
                 ByVal targetBlockMaximum As Int32,
                 ByVal targetPayDay As Decimal,
                 ByVal targetPayWeek As Decimal,
                 ByVal startDay As Byte,
                 ByVal barStyle As Int32,
                 ByVal targetMinutesDay As Int32,
                 ByVal targetMinutesWeek As Int32,
                 ByVal autoAssignRuleOrder As String,
                 ByVal scheduleRule As Int32,
                 ByVal targetLabourTime As Double,
                 ByVal scheduleProjection As Int32,
                 ByVal showGroups As Boolean,
                 ByVal targetBlockLarge As Int32,
                 ByVal targetBlockLargeCount As Int32,
                 ByVal targetMaximumGap As Int32,
                 ByVal templateCalculatePayroll As Boolean,
                 ByVal breakRequired As Int32,
                 ByVal breakStart As Int32,
                 ByVal breakDuration As Int32,
                 ByVal breakMiddle As Int32)
    _scheduleID = scheduleID
    _entityID = entityID
    _historicalWeeks = historicalWeeks
    _historicalBlockSize = historicalBlockSize
    _targetLabourCost = targetLabourCost
    _targetBlockMinimum = targetBlockMinimum
    _targetBlockMaximum = targetBlockMaximum
    _targetPayDay = targetPayDay
    _targetPayWeek = targetPayWeek
    _startDay = startDay
    _barStyle = barStyle
    _targetMinutesDay = targetMinutesDay
    _targetMinutesWeek = targetMinutesWeek
    _autoAssignRuleOrder = autoAssignRuleOrder
    _scheduleRule = scheduleRule
    _targetLabourTime = targetLabourTime
    _scheduleProjection = scheduleProjection
    _showGroups = showGroups
    _targetBlockLarge = targetBlockLarge
    _targetBlockLargeCount = targetBlockLargeCount
    _targetMaximumGap = targetMaximumGap
    _templateCalculatePayroll = templateCalculatePayroll
    _breakRequired = breakRequired
    _breakStart = breakStart
    _breakDuration = breakDuration
    _breakMiddle = breakMiddle
  End Sub

  ''' <summary>
  ''' Reads only the row the reader is already on and never calls Read; ScheduleList relies on this
  ''' by calling Read itself and passing closeAfterRead as False.
  ''' </summary>
  Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
    _scheduleID = MxDataUtility.TryGetValueFromReader(reader, "ScheduleID", Long.MinValue)
    _entityID = MxDataUtility.TryGetValueFromReader(reader, "EntityID", Long.MinValue)
    _historicalWeeks = MxDataUtility.TryGetValueFromReader(reader, "HistoricalWeeks", Int32.MinValue)
    _historicalBlockSize = MxDataUtility.TryGetValueFromReader(reader, "HistoricalBlockSize", Int32.MinValue)
    _targetLabourCost = MxDataUtility.TryGetValueFromReader(reader, "TargetLabourCost", Double.MinValue)
    _targetBlockMinimum = MxDataUtility.TryGetValueFromReader(reader, "TargetBlockMinimum", Int32.MinValue)
    _targetBlockMaximum = MxDataUtility.TryGetValueFromReader(reader, "TargetBlockMaximum", Int32.MinValue)
    _targetPayDay = MxDataUtility.TryGetValueFromReader(reader, "TargetPayDay", Decimal.MinValue)
    _targetPayWeek = MxDataUtility.TryGetValueFromReader(reader, "TargetPayWeek", Decimal.MinValue)
    ' Byte.MinValue is 0, so a StartDay that falls back here is indistinguishable from a stored 0;
    ' likewise ShowGroups and TemplateCalculatePayroll fall back to False, which is also a real
    ' value.
    _startDay = MxDataUtility.TryGetValueFromReader(reader, "StartDay", Byte.MinValue)
    _barStyle = MxDataUtility.TryGetValueFromReader(reader, "BarStyle", Int32.MinValue)
    _targetMinutesDay = MxDataUtility.TryGetValueFromReader(reader, "TargetMinutesDay", Int32.MinValue)
    _targetMinutesWeek = MxDataUtility.TryGetValueFromReader(reader, "TargetMinutesWeek", Int32.MinValue)
    ' The fallback passed for this String column is Nothing.
    _autoAssignRuleOrder = MxDataUtility.TryGetValueFromReader(Of String)(reader, "AutoAssignRuleOrder", Nothing)
    _scheduleRule = MxDataUtility.TryGetValueFromReader(reader, "ScheduleRule", Int32.MinValue)
    _targetLabourTime = MxDataUtility.TryGetValueFromReader(reader, "TargetLabourTime", Double.MinValue)
    _scheduleProjection = MxDataUtility.TryGetValueFromReader(reader, "ScheduleProjection", Int32.MinValue)
    _showGroups = MxDataUtility.TryGetValueFromReader(reader, "ShowGroups", False)
    _targetBlockLarge = MxDataUtility.TryGetValueFromReader(reader, "TargetBlockLarge", Int32.MinValue)
    _targetBlockLargeCount = MxDataUtility.TryGetValueFromReader(reader, "TargetBlockLargeCount", Int32.MinValue)
    _targetMaximumGap = MxDataUtility.TryGetValueFromReader(reader, "TargetMaximumGap", Int32.MinValue)
    _templateCalculatePayroll = MxDataUtility.TryGetValueFromReader(reader, "TemplateCalculatePayroll", False)
    _breakRequired = MxDataUtility.TryGetValueFromReader(reader, "BreakRequired", Int32.MinValue)
    _breakStart = MxDataUtility.TryGetValueFromReader(reader, "BreakStart", Int32.MinValue)
    _breakDuration = MxDataUtility.TryGetValueFromReader(reader, "BreakDuration", Int32.MinValue)
    _breakMiddle = MxDataUtility.TryGetValueFromReader(reader, "BreakMiddle", Int32.MinValue)
    ' Closing here after one row would end a multi-row read, which is why ScheduleList passes
    ' False.
    If closeAfterRead Then reader.Close()
  End Sub

  ''' <summary>
  ''' Keys are the same names that Items writes, one per field.
  ''' </summary>
  Public Sub New(ByVal dictionary As IDictionary)
    _scheduleID = MxDataUtility.TryGetValueFromDictionary(dictionary, "ScheduleID", Long.MinValue)
    _entityID = MxDataUtility.TryGetValueFromDictionary(dictionary, "EntityID", Long.MinValue)
    _historicalWeeks = MxDataUtility.TryGetValueFromDictionary(dictionary, "HistoricalWeeks", Int32.MinValue)
    _historicalBlockSize = MxDataUtility.TryGetValueFromDictionary(dictionary, "HistoricalBlockSize", Int32.MinValue)
    _targetLabourCost = MxDataUtility.TryGetValueFromDictionary(dictionary, "TargetLabourCost", Double.MinValue)
    _targetBlockMinimum = MxDataUtility.TryGetValueFromDictionary(dictionary, "TargetBlockMinimum", Int32.MinValue)
    _targetBlockMaximum = MxDataUtility.TryGetValueFromDictionary(dictionary, "TargetBlockMaximum", Int32.MinValue)
    _targetPayDay = MxDataUtility.TryGetValueFromDictionary(dictionary, "TargetPayDay", Decimal.MinValue)
    _targetPayWeek = MxDataUtility.TryGetValueFromDictionary(dictionary, "TargetPayWeek", Decimal.MinValue)
    _startDay = MxDataUtility.TryGetValueFromDictionary(dictionary, "StartDay", Byte.MinValue)
    _barStyle = MxDataUtility.TryGetValueFromDictionary(dictionary, "BarStyle", Int32.MinValue)
    _targetMinutesDay = MxDataUtility.TryGetValueFromDictionary(dictionary, "TargetMinutesDay", Int32.MinValue)
    _targetMinutesWeek = MxDataUtility.TryGetValueFromDictionary(dictionary, "TargetMinutesWeek", Int32.MinValue)
    ' Here the fallback passed is String.Empty, the same value Empty assigns to
    ' AutoAssignRuleOrder.
    _autoAssignRuleOrder = MxDataUtility.TryGetValueFromDictionary(dictionary, "AutoAssignRuleOrder", String.Empty)
    _scheduleRule = MxDataUtility.TryGetValueFromDictionary(dictionary, "ScheduleRule", Int32.MinValue)
    _targetLabourTime = MxDataUtility.TryGetValueFromDictionary(dictionary, "TargetLabourTime", Double.MinValue)
    _scheduleProjection = MxDataUtility.TryGetValueFromDictionary(dictionary, "ScheduleProjection", Int32.MinValue)
    _showGroups = MxDataUtility.TryGetValueFromDictionary(dictionary, "ShowGroups", False)
    _targetBlockLarge = MxDataUtility.TryGetValueFromDictionary(dictionary, "TargetBlockLarge", Int32.MinValue)
    _targetBlockLargeCount = MxDataUtility.TryGetValueFromDictionary(dictionary, "TargetBlockLargeCount", Int32.MinValue)
    _targetMaximumGap = MxDataUtility.TryGetValueFromDictionary(dictionary, "TargetMaximumGap", Int32.MinValue)
    _templateCalculatePayroll = MxDataUtility.TryGetValueFromDictionary(dictionary, "TemplateCalculatePayroll", False)
    _breakRequired = MxDataUtility.TryGetValueFromDictionary(dictionary, "BreakRequired", Int32.MinValue)
    _breakStart = MxDataUtility.TryGetValueFromDictionary(dictionary, "BreakStart", Int32.MinValue)
    _breakDuration = MxDataUtility.TryGetValueFromDictionary(dictionary, "BreakDuration", Int32.MinValue)
    _breakMiddle = MxDataUtility.TryGetValueFromDictionary(dictionary, "BreakMiddle", Int32.MinValue)
  End Sub

#End Region

#Region "Properties"

#Region "Fields"

  ''' <summary>
  ''' Each field below is paired with a property whose getter only returns the field and whose
  ''' setter also clears _items.
  ''' </summary>
  Private _scheduleID As Int64
  Public Property ScheduleID() As Int64
    Get
      Return _scheduleID
    End Get
    Set(ByVal value As Int64)
      _scheduleID = value
      ' Without this reset, Items would keep returning the value captured before the change; for
      ' example, if Items is read while ScheduleID is 7 and ScheduleID is then set to 9, the next
      ' Items read rebuilds with 9.
      _items = Nothing
    End Set
  End Property

  Private _entityID As Int64
  Public Property EntityID() As Int64
    Get
      Return _entityID
    End Get
    Set(ByVal value As Int64)
      _entityID = value
      _items = Nothing
    End Set
  End Property

  Private _historicalWeeks As Int32
  Public Property HistoricalWeeks() As Int32
    Get
      Return _historicalWeeks
    End Get
    Set(ByVal value As Int32)
      _historicalWeeks = value
      _items = Nothing
    End Set
  End Property

  Private _historicalBlockSize As Int32
  Public Property HistoricalBlockSize() As Int32
    Get
      Return _historicalBlockSize
    End Get
    Set(ByVal value As Int32)
      _historicalBlockSize = value
      _items = Nothing
    End Set
  End Property

  Private _targetLabourCost As Double
  Public Property TargetLabourCost() As Double
    Get
      Return _targetLabourCost
    End Get
    Set(ByVal value As Double)
      _targetLabourCost = value
      _items = Nothing
    End Set
  End Property

  Private _targetBlockMinimum As Int32
  Public Property TargetBlockMinimum() As Int32
    Get
      Return _targetBlockMinimum
    End Get
    Set(ByVal value As Int32)
      _targetBlockMinimum = value
      _items = Nothing
    End Set
  End Property

  Private _targetBlockMaximum As Int32
  Public Property TargetBlockMaximum() As Int32
    Get
      Return _targetBlockMaximum
    End Get
    Set(ByVal value As Int32)
      _targetBlockMaximum = value
      _items = Nothing
    End Set
  End Property

  Private _targetPayDay As Decimal
  Public Property TargetPayDay() As Decimal
    Get
      Return _targetPayDay
    End Get
    Set(ByVal value As Decimal)
      _targetPayDay = value
      _items = Nothing
    End Set
  End Property

  Private _targetPayWeek As Decimal
  Public Property TargetPayWeek() As Decimal
    Get
      Return _targetPayWeek
    End Get
    Set(ByVal value As Decimal)
      _targetPayWeek = value
      _items = Nothing
    End Set
  End Property

  ''' <summary>
  ''' Byte holds 0 to 255, and both the data-driven fallback and Empty use 0.
  ''' </summary>
  Private _startDay As Byte
  Public Property StartDay() As Byte
    Get
      Return _startDay
    End Get
    Set(ByVal value As Byte)
      _startDay = value
      _items = Nothing
    End Set
  End Property

  Private _barStyle As Int32
  Public Property BarStyle() As Int32
    Get
      Return _barStyle
    End Get
    Set(ByVal value As Int32)
      _barStyle = value
      _items = Nothing
    End Set
  End Property

  Private _targetMinutesDay As Int32
  Public Property TargetMinutesDay() As Int32
    Get
      Return _targetMinutesDay
    End Get
    Set(ByVal value As Int32)
      _targetMinutesDay = value
      _items = Nothing
    End Set
  End Property

  Private _targetMinutesWeek As Int32
  Public Property TargetMinutesWeek() As Int32
    Get
      Return _targetMinutesWeek
    End Get
    Set(ByVal value As Int32)
      _targetMinutesWeek = value
      _items = Nothing
    End Set
  End Property

  ''' <summary>
  ''' The only reference-typed field, so it is the only one that can hold Nothing; Items stores
  ''' whatever it holds, Nothing included.
  ''' </summary>
  Private _autoAssignRuleOrder As String
  Public Property AutoAssignRuleOrder() As String
    Get
      Return _autoAssignRuleOrder
    End Get
    Set(ByVal value As String)
      _autoAssignRuleOrder = value
      _items = Nothing
    End Set
  End Property

  Private _scheduleRule As Int32
  Public Property ScheduleRule() As Int32
    Get
      Return _scheduleRule
    End Get
    Set(ByVal value As Int32)
      _scheduleRule = value
      _items = Nothing
    End Set
  End Property

  Private _targetLabourTime As Double
  Public Property TargetLabourTime() As Double
    Get
      Return _targetLabourTime
    End Get
    Set(ByVal value As Double)
      _targetLabourTime = value
      _items = Nothing
    End Set
  End Property

  Private _scheduleProjection As Int32
  Public Property ScheduleProjection() As Int32
    Get
      Return _scheduleProjection
    End Get
    Set(ByVal value As Int32)
      _scheduleProjection = value
      _items = Nothing
    End Set
  End Property

  Private _showGroups As Boolean
  Public Property ShowGroups() As Boolean
    Get
      Return _showGroups
    End Get
    Set(ByVal value As Boolean)
      _showGroups = value
      _items = Nothing
    End Set
  End Property

  Private _targetBlockLarge As Int32
  Public Property TargetBlockLarge() As Int32
    Get
      Return _targetBlockLarge
    End Get
    Set(ByVal value As Int32)
      _targetBlockLarge = value
      _items = Nothing
    End Set
  End Property

  Private _targetBlockLargeCount As Int32
  Public Property TargetBlockLargeCount() As Int32
    Get
      Return _targetBlockLargeCount
    End Get
    Set(ByVal value As Int32)
      _targetBlockLargeCount = value
      _items = Nothing
    End Set
  End Property

  Private _targetMaximumGap As Int32
  Public Property TargetMaximumGap() As Int32
    Get
      Return _targetMaximumGap
    End Get
    Set(ByVal value As Int32)
      _targetMaximumGap = value
      _items = Nothing
    End Set
  End Property

  Private _templateCalculatePayroll As Boolean
  Public Property TemplateCalculatePayroll() As Boolean
    Get
      Return _templateCalculatePayroll
    End Get
    Set(ByVal value As Boolean)
      _templateCalculatePayroll = value
      _items = Nothing
    End Set
  End Property

  Private _breakRequired As Int32
  Public Property BreakRequired() As Int32
    Get
      Return _breakRequired
    End Get
    Set(ByVal value As Int32)
      _breakRequired = value
      _items = Nothing
    End Set
  End Property

  Private _breakStart As Int32
  Public Property BreakStart() As Int32
    Get
      Return _breakStart
    End Get
    Set(ByVal value As Int32)
      _breakStart = value
      _items = Nothing
    End Set
  End Property

  Private _breakDuration As Int32
  Public Property BreakDuration() As Int32
    Get
      Return _breakDuration
    End Get
    Set(ByVal value As Int32)
      _breakDuration = value
      _items = Nothing
    End Set
  End Property

  Private _breakMiddle As Int32
  Public Property BreakMiddle() As Int32
    Get
      Return _breakMiddle
    End Get
    Set(ByVal value As Int32)
      _breakMiddle = value
      _items = Nothing
    End Set
  End Property

#End Region

#End Region

  ''' <summary>
  ''' Cache of the 26 values, which is Nothing until the first read of Items and again after any
  ''' setter runs.
  ''' </summary>
  Private _items As Dictionary(Of String, Object)
  ''' <summary>
  ''' Keeps XmlSerializer from processing this derived dictionary; the individual properties already
  ''' carry every value.
  ''' </summary>
  <XmlIgnore()> _
  Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
    Get
      ' Value-type fields are boxed into the dictionary when it is built, so changing an entry in
      ' the returned dictionary leaves the fields untouched. A changed field only shows after a
      ' setter's reset forces a rebuild. The 26 keys are distinct literals, so Add never meets a
      ' duplicate.
      If _items Is Nothing Then
        _items = New Dictionary(Of String, Object)
        _items.Add("ScheduleID", _scheduleID)
        _items.Add("EntityID", _entityID)
        _items.Add("HistoricalWeeks", _historicalWeeks)
        _items.Add("HistoricalBlockSize", _historicalBlockSize)
        _items.Add("TargetLabourCost", _targetLabourCost)
        _items.Add("TargetBlockMinimum", _targetBlockMinimum)
        _items.Add("TargetBlockMaximum", _targetBlockMaximum)
        _items.Add("TargetPayDay", _targetPayDay)
        _items.Add("TargetPayWeek", _targetPayWeek)
        _items.Add("StartDay", _startDay)
        _items.Add("BarStyle", _barStyle)
        _items.Add("TargetMinutesDay", _targetMinutesDay)
        _items.Add("TargetMinutesWeek", _targetMinutesWeek)
        _items.Add("AutoAssignRuleOrder", _autoAssignRuleOrder)
        _items.Add("ScheduleRule", _scheduleRule)
        _items.Add("TargetLabourTime", _targetLabourTime)
        _items.Add("ScheduleProjection", _scheduleProjection)
        _items.Add("ShowGroups", _showGroups)
        _items.Add("TargetBlockLarge", _targetBlockLarge)
        _items.Add("TargetBlockLargeCount", _targetBlockLargeCount)
        _items.Add("TargetMaximumGap", _targetMaximumGap)
        _items.Add("TemplateCalculatePayroll", _templateCalculatePayroll)
        _items.Add("BreakRequired", _breakRequired)
        _items.Add("BreakStart", _breakStart)
        _items.Add("BreakDuration", _breakDuration)
        _items.Add("BreakMiddle", _breakMiddle)
      End If
      Return _items
    End Get
  End Property

  ''' <summary>
  ''' A single instance shared by every caller and created on first access; setting a property on
  ''' Empty changes the one instance everyone gets.
  ''' </summary>
  Private Shared _empty As Schedule
  Public Shared ReadOnly Property [Empty]() As Schedule
    Get
      If _empty Is Nothing Then
        _empty = New Schedule
        With _empty
          .ScheduleID = Int64.MinValue
          .EntityID = Int64.MinValue
          .HistoricalWeeks = Int32.MinValue
          .HistoricalBlockSize = Int32.MinValue
          .TargetLabourCost = Double.MinValue
          .TargetBlockMinimum = Int32.MinValue
          .TargetBlockMaximum = Int32.MinValue
          .TargetPayDay = Decimal.MinValue
          .TargetPayWeek = Decimal.MinValue
          ' StartDay is 0 here, the same as any stored 0.
          .StartDay = Byte.MinValue
          .BarStyle = Int32.MinValue
          .TargetMinutesDay = Int32.MinValue
          .TargetMinutesWeek = Int32.MinValue
          ' AutoAssignRuleOrder is String.Empty on Empty, so a comparison against Empty's value
          ' checks for String.Empty, not Nothing.
          .AutoAssignRuleOrder = String.Empty
          .ScheduleRule = Int32.MinValue
          .TargetLabourTime = Double.MinValue
          .ScheduleProjection = Int32.MinValue
          .ShowGroups = False
          .TargetBlockLarge = Int32.MinValue
          .TargetBlockLargeCount = Int32.MinValue
          .TargetMaximumGap = Int32.MinValue
          .TemplateCalculatePayroll = False
          .BreakRequired = Int32.MinValue
          .BreakStart = Int32.MinValue
          .BreakDuration = Int32.MinValue
          .BreakMiddle = Int32.MinValue
        End With
      End If
      Return _empty
    End Get
  End Property

End Class

''' <summary>
''' A list of Schedule objects filled row by row from a reader, with a conversion to the base
''' business-object type.
''' </summary>
<System.Serializable()>
Public Class ScheduleList
  Inherits System.Collections.Generic.List(Of Schedule)

  Public Sub New()
    MyBase.New()
  End Sub

  ''' <summary>
  ''' Consumes every remaining row from the reader's current position, so an empty result set yields
  ''' an empty list.
  ''' </summary>
  Public Sub New(ByVal reader As IDataReader)
    While (reader.Read())
      ' False stops the Schedule constructor from closing the reader; with True, the next Read in
      ' this loop would be called on a closed reader.
      MyBase.Add(New Schedule(reader, False))
    End While
    ' The reader ends up closed whether or not any row was read, so the caller cannot reuse it
    ' afterwards.
    If reader.IsClosed = False Then reader.Close()
  End Sub

  ''' <summary>
  ''' Builds a separate list of the base type holding the same Schedule references, for code that
  ''' takes List(Of MxBusinessObject); adding to or removing from the result leaves this list
  ''' unchanged.
  ''' </summary>
  Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
    Return New List(Of MxBusinessObject)(Me.ToArray())
  End Function

End Class
