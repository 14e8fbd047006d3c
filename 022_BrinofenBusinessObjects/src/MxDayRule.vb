' Holds one day rule's settings as a serializable entity, with typed properties over private
' fields. Values come from the field-wise constructor or from a DataRow, IDataReader or
' IDictionary keyed by column name, and each loader falls back to sentinel defaults. Each property
' setter raises OnPropertyChanged only on a real change and clears the cached Items dictionary, so
' the next Items read rebuilds it from the fields. Empty gives one shared instance holding the
' sentinels, and PropertyInformation lists the same thirteen properties, in the same order,
' through reflection.
Imports Brinofen.Common.Domain
Imports RENVATEC.Utilities

'<data-entity identity="MXDayRulesID">
'  <description>MxDayRule</description>
'  <elements>
'    <data-element name="MXDayRulesID">
'      <description>Identifier</description>
'    </data-element>
'    <data-element name="EntityID">
'      <description>Identifier, Type of (LaborLevelEntityID)</description>
'    </data-element>
'    <data-element name="Type">
'      <description>Type of rule (auto or FromPOS)</description>
'      <enumerations>
'        <item value="Auto" />
'        <item value="FromPOS" />
'      </enumerations>
'    </data-element>
'    <data-element name="StartTime">
'      <description>Day Start Time</description>
'    </data-element>
'    <data-element name="EndTime">
'      <description>Day End Time</description>
'    </data-element>
'    <data-element name="Continuous">
'      <description>Continuous</description>
'      <enumerations>
'        <item value="StartToStart" />
'        <item value="EndToEnd" />
'      </enumerations>
'    </data-element>
'    <data-element name="DaysInAdvance">
'      <description>Days In Advance</description>
'    </data-element>
'    <data-element name="MaxShiftsPerDay">
'      <description>Max Shifts Per Day</description>
'    </data-element>
'    <data-element name="CalendarDayRule">
'      <description>Calendar Day Rule</description>
'      <enumerations>
'        <item value="UseFirstDay" />
'        <item value="UseLastDay" />
'        <item value="UseMidPointStartBias" />
'        <item value="UseMidPointEndBias" />
'        <item value="UsePosCalendarDay" />
'        <item value="UsePosCalendarDayExtended" />
'      </enumerations>
'    </data-element>
'    <data-element name="ShiftNames">
'      <description>Shift Names</description>
'    </data-element>
'    <data-element name="CalendarDayOffset">
'      <description>Calendar Day Offset</description>
'    </data-element>
'    <data-element name="PopulateMissingMarkers">
'      <description>Populate Missing Markers</description>
'    </data-element>
'    <data-element name="PriorDaysToFix">
'      <description>Prior Days To Fix</description>
'    </data-element>
'   </elements>
'</data-entity>
''' <summary>
''' An Brinofen Day Rule.
''' </summary>
<Serializable()>
Public Class MxDayRule
  Inherits EntityBase
  ''' <summary>
  ''' A plain public flag outside the property pattern. Changing it raises no change notification
  ''' and leaves the Items cache alone. It appears in neither Items nor PropertyInformation, and
  ''' nothing here sets it to True.
  ''' </summary>
  Public IsNew As Boolean = False ' for convenience

  ''' <summary>
  ''' Maps the Continuous setting to the marker kind that bounds a day.
  ''' </summary>
  Public Function MarkerType() As MxDayShiftMarker.MxMarkerType

    ' Only StartToStart yields DayOpen. EndToEnd falls to DayClose, and so does the unset value 0
    ' that the loading constructors and Empty use. For example, a rule loaded from a row without a
    ' Continuous column returns DayClose.
    If Continuous = ContinuousType.StartToStart Then
      Return MxDayShiftMarker.MxMarkerType.DayOpen
    Else
      Return MxDayShiftMarker.MxMarkerType.DayClose
    End If

  End Function

#Region "Properties"


  ''' <summary>
  ''' Members start at 1, leaving 0 free. The loading constructors and Empty use CType(0, ...) as an
  ''' unset value that matches no named member, and its ToString gives "0".
  ''' </summary>
  Public Enum RuleType As Short
    Auto = 1
    FromPOS = 2
  End Enum
  Public Enum ContinuousType As Short
    StartToStart = 1
    EndToEnd = 2
  End Enum
  ''' <summary>
  ''' Explicit Short values 1 through 6. The fallback 0 used by the loaders and Empty matches none
  ''' of them, so code that switches on this value must handle it separately.
  ''' </summary>
  Public Enum CalendarDayRuleType As Short
    UseFirstDay = 1
    UseLastDay = 2
    UseMidPointStartBias = 3
    UseMidPointEndBias = 4
    UsePosCalendarDay = 5
    UsePosCalendarDayExtended = 6
  End Enum

  ''' <summary>
  ''' Primary key of the data structure.
  ''' </summary>
  Public Overridable Property MXDayRulesID() As Long
    Get
      Return _mXDayRulesID
    End Get
    Set(ByVal value As Long)
      ' Long is a value type, so CObj boxes it and never yields Nothing, and the three-part test
      ' reduces to Not _mXDayRulesID.Equals(value). Assigning the current value does nothing. A
      ' different value is stored, announced through OnPropertyChanged, and invalidates the Items
      ' cache. Every value-typed setter below follows this same pattern.
      If CObj(_mXDayRulesID) Is Nothing AndAlso (Not CObj(value) Is Nothing) OrElse (Not CObj(value) Is Nothing AndAlso Not _mXDayRulesID.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso Not CObj(_mXDayRulesID) Is Nothing) Then
        _mXDayRulesID = value
        OnPropertyChanged("MXDayRulesID")
        ' Clearing _items forces the next Items read to rebuild the dictionary; without it, Items
        ' would keep returning the old value. For example, Items("MXDayRulesID") reads 5, the ID
        ' is set to 7, and the next Items call builds a new dictionary that reads 7.
        _items = Nothing
      End If
    End Set
  End Property
  ''' <summary>
  ''' Hidden from debugger variable windows so only the property shows. Long.MinValue is stored here
  ''' when a loader finds no MXDayRulesID.
  ''' </summary>
  <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> Private _mXDayRulesID As Long
  ''' <summary>
  ''' LaborLevellID.
  ''' </summary>
  Public Overridable Property EntityID() As Long
    Get
      Return _entityID
    End Get
    Set(ByVal value As Long)
      ' Same change test as MXDayRulesID; setting an equal EntityID keeps the cached Items and
      ' raises nothing.
      If CObj(_entityID) Is Nothing AndAlso (Not CObj(value) Is Nothing) OrElse (Not CObj(value) Is Nothing AndAlso Not _entityID.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso Not CObj(_entityID) Is Nothing) Then
        _entityID = value
        OnPropertyChanged("EntityID")
        _items = Nothing
      End If
    End Set
  End Property
  <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> Private _entityID As Long
  ''' <summary>
  ''' Type of rule (auto or FromPOS)
  ''' </summary>
  Public Overridable Property Type() As RuleType
    Get
      Return _type
    End Get
    Set(ByVal value As RuleType)
      ' Compared with enum Equals, so reassigning the same member raises no event.
      If CObj(_type) Is Nothing AndAlso (Not CObj(value) Is Nothing) OrElse (Not CObj(value) Is Nothing AndAlso Not _type.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso Not CObj(_type) Is Nothing) Then
        _type = value
        OnPropertyChanged("Type")
        _items = Nothing
      End If
    End Set
  End Property
  <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> Private _type As RuleType
  ''' <summary>
  ''' Day Start Time
  ''' </summary>
  Public Overridable Property StartTime() As Date
    Get
      Return _startTime
    End Get
    Set(ByVal value As Date)
      ' Date.Equals compares ticks only. A time one tick later counts as a change, while a value
      ' differing only in DateTimeKind does not, so the event is not raised and the cache is kept.
      If CObj(_startTime) Is Nothing AndAlso (Not CObj(value) Is Nothing) OrElse (Not CObj(value) Is Nothing AndAlso Not _startTime.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso Not CObj(_startTime) Is Nothing) Then
        _startTime = value
        OnPropertyChanged("StartTime")
        _items = Nothing
      End If
    End Set
  End Property
  ''' <summary>
  ''' Holds MxConstants.DATETIME_NULL when loaded without a StartTime column, and in Empty.
  ''' </summary>
  <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> Private _startTime As Date
  ''' <summary>
  ''' Day End Time
  ''' </summary>
  Public Overridable Property EndTime() As Date
    Get
      Return _endTime
    End Get
    Set(ByVal value As Date)
      If CObj(_endTime) Is Nothing AndAlso (Not CObj(value) Is Nothing) OrElse (Not CObj(value) Is Nothing AndAlso Not _endTime.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso Not CObj(_endTime) Is Nothing) Then
        _endTime = value
        OnPropertyChanged("EndTime")
        _items = Nothing
      End If
    End Set
  End Property
  <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> Private _endTime As Date
  ''' <summary>
  ''' Continuous.
  ''' </summary>
  Public Overridable Property Continuous() As ContinuousType
    Get
      Return _continuous
    End Get
    Set(ByVal value As ContinuousType)
      ' Changing Continuous also changes what MarkerType returns, since that method reads this
      ' property on every call.
      If CObj(_continuous) Is Nothing AndAlso (Not CObj(value) Is Nothing) OrElse (Not CObj(value) Is Nothing AndAlso Not _continuous.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso Not CObj(_continuous) Is Nothing) Then
        _continuous = value
        OnPropertyChanged("Continuous")
        _items = Nothing
      End If
    End Set
  End Property
  <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> Private _continuous As ContinuousType
  ''' <summary>
  ''' Days In Advance.
  ''' </summary>
  Public Overridable Property DaysInAdvance() As Short
    Get
      Return _daysInAdvance
    End Get
    Set(ByVal value As Short)
      ' The loaders store Int16.MinValue, which is -32768, when the DaysInAdvance column is
      ' missing, so a negative value here means unset rather than a real count.
      If CObj(_daysInAdvance) Is Nothing AndAlso (Not CObj(value) Is Nothing) OrElse (Not CObj(value) Is Nothing AndAlso Not _daysInAdvance.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso Not CObj(_daysInAdvance) Is Nothing) Then
        _daysInAdvance = value
        OnPropertyChanged("DaysInAdvance")
        _items = Nothing
      End If
    End Set
  End Property
  <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> Private _daysInAdvance As Short
  ''' <summary>
  ''' Max Shifts Per Day.
  ''' </summary>
  Public Overridable Property MaxShiftsPerDay() As Short
    Get
      Return _maxShiftsPerDay
    End Get
    Set(ByVal value As Short)
      ' Same sentinel as DaysInAdvance: -32768 marks a MaxShiftsPerDay that was never loaded.
      If CObj(_maxShiftsPerDay) Is Nothing AndAlso (Not CObj(value) Is Nothing) OrElse (Not CObj(value) Is Nothing AndAlso Not _maxShiftsPerDay.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso Not CObj(_maxShiftsPerDay) Is Nothing) Then
        _maxShiftsPerDay = value
        OnPropertyChanged("MaxShiftsPerDay")
        _items = Nothing
      End If
    End Set
  End Property
  <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> Private _maxShiftsPerDay As Short
  ''' <summary>
  ''' Calendar Day Rule
  ''' </summary>
  Public Overridable Property CalendarDayRule() As CalendarDayRuleType
    Get
      Return _calendarDayRule
    End Get
    Set(ByVal value As CalendarDayRuleType)
      ' The setter checks only for a change, not for range, so any CalendarDayRuleType value is
      ' accepted, including undefined numbers such as 0.
      If CObj(_calendarDayRule) Is Nothing AndAlso (Not CObj(value) Is Nothing) OrElse (Not CObj(value) Is Nothing AndAlso Not _calendarDayRule.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso Not CObj(_calendarDayRule) Is Nothing) Then
        _calendarDayRule = value
        OnPropertyChanged("CalendarDayRule")
        _items = Nothing
      End If
    End Set
  End Property
  <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> Private _calendarDayRule As CalendarDayRuleType
  ''' <summary>
  ''' Shift Names
  ''' </summary>
  Public Overridable Property ShiftNames() As String
    Get
      Return _shiftNames
    End Get
    Set(ByVal value As String)
      ' For this reference type the nulls are real. Nothing to text, text to Nothing and differing
      ' text all count as changes, while Nothing to Nothing does not. The clauses short-circuit so
      ' Equals is only called when _shiftNames holds text. String.Equals is ordinal and
      ' case-sensitive, so "Day" to "day" is a change.
      If _shiftNames Is Nothing AndAlso (Not value Is Nothing) OrElse (Not value Is Nothing AndAlso Not _shiftNames.Equals(value)) OrElse (value Is Nothing AndAlso Not _shiftNames Is Nothing) Then
        _shiftNames = value
        OnPropertyChanged("ShiftNames")
        _items = Nothing
      End If
    End Set
  End Property
  ''' <summary>
  ''' Loaded as Nothing from rows and readers but as String.Empty from dictionaries and in Empty, so
  ''' callers may see either one for "no names".
  ''' </summary>
  <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> Private _shiftNames As String
  ''' <summary>
  ''' Calendar Day Offset
  ''' </summary>
  Public Overridable Property CalendarDayOffset() As Short
    Get
      Return _calendarDayOffset
    End Get
    Set(ByVal value As Short)
      If CObj(_calendarDayOffset) Is Nothing AndAlso (Not CObj(value) Is Nothing) OrElse (Not CObj(value) Is Nothing AndAlso Not _calendarDayOffset.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso Not CObj(_calendarDayOffset) Is Nothing) Then
        _calendarDayOffset = value
        OnPropertyChanged("CalendarDayOffset")
        _items = Nothing
      End If
    End Set
  End Property
  <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> Private _calendarDayOffset As Short
  ''' <summary>
  ''' Populate Missing Markers
  ''' </summary>
  Public Overridable Property PopulateMissingMarkers() As Boolean
    Get
      Return _populateMissingMarkers
    End Get
    Set(ByVal value As Boolean)
      ' The same pattern applies to Boolean: only a flip between True and False raises the event
      ' and clears the cache.
      If CObj(_populateMissingMarkers) Is Nothing AndAlso (Not CObj(value) Is Nothing) OrElse (Not CObj(value) Is Nothing AndAlso Not _populateMissingMarkers.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso Not CObj(_populateMissingMarkers) Is Nothing) Then
        _populateMissingMarkers = value
        OnPropertyChanged("PopulateMissingMarkers")
        _items = Nothing
      End If
    End Set
  End Property
  ''' <summary>
  ''' The initializer runs for every constructor, but each constructor except the parameterless one
  ''' then overwrites it.
  ''' </summary>
  <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> Private _populateMissingMarkers As Boolean = False
  ''' <summary>
  ''' Prior Days To Fix
  ''' </summary>
  Public Overridable Property PriorDaysToFix() As Short
    Get
      Return _priorDaysToFix
    End Get
    Set(ByVal value As Short)
      If CObj(_priorDaysToFix) Is Nothing AndAlso (Not CObj(value) Is Nothing) OrElse (Not CObj(value) Is Nothing AndAlso Not _priorDaysToFix.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso Not CObj(_priorDaysToFix) Is Nothing) Then
        _priorDaysToFix = value
        OnPropertyChanged("PriorDaysToFix")
        _items = Nothing
      End If
    End Set
  End Property
  ''' <summary>
  ''' Unlike the other Short fields, a missing PriorDaysToFix falls back to 0 rather than
  ''' Int16.MinValue in every loading constructor and in Empty.
  ''' </summary>
  <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> Private _priorDaysToFix As Short = 0
#End Region

#Region "Constructors"
  ''' <summary>
  ''' Creates a new instance of MxDayRule.
  ''' </summary>
  Public Sub New()
  End Sub

  ''' <summary>
  ''' Creates a Brinofen Day Rule.
  ''' </summary>
  Public Sub New(ByVal mXDayRulesID As Long, ByVal entityID As Long, ByVal type As RuleType, ByVal startTime As Date, ByVal endTime As Date, ByVal continuous As ContinuousType, ByVal daysInAdvance As Short, ByVal maxShiftsPerDay As Short, ByVal calendarDayRule As CalendarDayRuleType, ByVal shiftNames As String, ByVal calendarDayOffset As Short, ByVal populateMissingMarkers As Boolean, ByVal priorDaysToFix As Short)
    ' Fields are assigned directly, bypassing the setters, so construction raises no
    ' OnPropertyChanged. _items is still Nothing, so Items is built from these values on first
    ' read.
    Me._mXDayRulesID = mXDayRulesID
    Me._entityID = entityID
    Me._type = type
    Me._startTime = startTime
    Me._endTime = endTime
    Me._continuous = continuous
    Me._daysInAdvance = daysInAdvance
    Me._maxShiftsPerDay = maxShiftsPerDay
    Me._calendarDayRule = calendarDayRule
    Me._shiftNames = shiftNames
    Me._calendarDayOffset = calendarDayOffset
    Me._populateMissingMarkers = populateMissingMarkers
    Me._priorDaysToFix = priorDaysToFix
  End Sub

  ''' <summary>
  ''' Creates an Brinofen Day Rule from a DataRow.
  ''' </summary>
  Public Sub New(ByVal row As DataRow)
    ' Each column is read by name with a typed fallback. The fallbacks are Long.MinValue for the
    ' identifiers, Int16.MinValue for most Short settings, 0 for the enums and PriorDaysToFix,
    ' DATETIME_NULL for the times, Nothing for ShiftNames and False for the flag.
    Me._mXDayRulesID = MxDataUtility.TryGetValueFromRow(row, "MXDayRulesID", Long.MinValue)
    Me._entityID = MxDataUtility.TryGetValueFromRow(row, "EntityID", Long.MinValue)
    Me._type = MxDataUtility.TryGetValueFromRow(row, "Type", CType(0, RuleType))
    Me._startTime = MxDataUtility.TryGetValueFromRow(row, "StartTime", MxConstants.DATETIME_NULL)
    Me._endTime = MxDataUtility.TryGetValueFromRow(row, "EndTime", MxConstants.DATETIME_NULL)
    Me._continuous = MxDataUtility.TryGetValueFromRow(row, "Continuous", CType(0, ContinuousType))
    Me._daysInAdvance = MxDataUtility.TryGetValueFromRow(row, "DaysInAdvance", Int16.MinValue)
    Me._maxShiftsPerDay = MxDataUtility.TryGetValueFromRow(row, "MaxShiftsPerDay", Int16.MinValue)
    Me._calendarDayRule = MxDataUtility.TryGetValueFromRow(row, "CalendarDayRule", CType(0, CalendarDayRuleType))
    ' CType(Nothing, [String]) gives the fallback a String type, so the fallback here is Nothing,
    ' not an empty string.
    Me._shiftNames = MxDataUtility.TryGetValueFromRow(row, "ShiftNames", CType(Nothing, [String]))
    Me._calendarDayOffset = MxDataUtility.TryGetValueFromRow(row, "CalendarDayOffset", Int16.MinValue)
    Me._populateMissingMarkers = MxDataUtility.TryGetValueFromRow(row, "PopulateMissingMarkers", False)
    Me._priorDaysToFix = MxDataUtility.TryGetValueFromRow(row, "PriorDaysToFix", CType(0, Short))
  End Sub

  ''' <summary>
  ''' Creates an Brinofen Day Rule from a IDataReader.
  ''' </summary>
  Public Sub New(ByVal reader As IDataReader)
    ' Delegates with closeAfterRead True, so the reader is closed after this one record. Code that
    ' loops over a reader with several rows must call the two-argument form with False instead.
    Me.New(reader, True)
  End Sub

  ''' <summary>
  ''' Creates an Brinofen Day Rule from a IDataReader.
  ''' </summary>
  Public Sub New(ByVal reader As IDataReader, ByVal closeAfterRead As Boolean)
    ' Uses the same columns and fallbacks as the DataRow constructor, read from the reader's
    ' current record.
    Me._mXDayRulesID = MxDataUtility.TryGetValueFromReader(reader, "MXDayRulesID", Long.MinValue)
    Me._entityID = MxDataUtility.TryGetValueFromReader(reader, "EntityID", Long.MinValue)
    Me._type = MxDataUtility.TryGetValueFromReader(reader, "Type", CType(0, RuleType))
    Me._startTime = MxDataUtility.TryGetValueFromReader(reader, "StartTime", MxConstants.DATETIME_NULL)
    Me._endTime = MxDataUtility.TryGetValueFromReader(reader, "EndTime", MxConstants.DATETIME_NULL)
    Me._continuous = MxDataUtility.TryGetValueFromReader(reader, "Continuous", CType(0, ContinuousType))
    Me._daysInAdvance = MxDataUtility.TryGetValueFromReader(reader, "DaysInAdvance", Int16.MinValue)
    Me._maxShiftsPerDay = MxDataUtility.TryGetValueFromReader(reader, "MaxShiftsPerDay", Int16.MinValue)
    Me._calendarDayRule = MxDataUtility.TryGetValueFromReader(reader, "CalendarDayRule", CType(0, CalendarDayRuleType))
    Me._shiftNames = MxDataUtility.TryGetValueFromReader(reader, "ShiftNames", CType(Nothing, [String]))
    Me._calendarDayOffset = MxDataUtility.TryGetValueFromReader(reader, "CalendarDayOffset", Int16.MinValue)
    Me._populateMissingMarkers = MxDataUtility.TryGetValueFromReader(reader, "PopulateMissingMarkers", False)
    Me._priorDaysToFix = MxDataUtility.TryGetValueFromReader(reader, "PriorDaysToFix", CType(0, Short))
    ' Closing comes only after all thirteen fields are read. When False is passed, the caller
    ' keeps ownership of the reader and must close it.
    If closeAfterRead Then
      reader.Close()
    End If
  End Sub

  ''' <summary>
  ''' Creates an Brinofen Day Rule from an IDictionary type.
  ''' </summary>
  Public Sub New(ByVal dictionary As IDictionary)
    ' Uses the same keys and fallbacks as the other loaders, except for ShiftNames.
    Me._mXDayRulesID = MxDataUtility.TryGetValueFromDictionary(dictionary, "MXDayRulesID", Long.MinValue)
    Me._entityID = MxDataUtility.TryGetValueFromDictionary(dictionary, "EntityID", Long.MinValue)
    Me._type = MxDataUtility.TryGetValueFromDictionary(dictionary, "Type", CType(0, RuleType))
    Me._startTime = MxDataUtility.TryGetValueFromDictionary(dictionary, "StartTime", MxConstants.DATETIME_NULL)
    Me._endTime = MxDataUtility.TryGetValueFromDictionary(dictionary, "EndTime", MxConstants.DATETIME_NULL)
    Me._continuous = MxDataUtility.TryGetValueFromDictionary(dictionary, "Continuous", CType(0, ContinuousType))
    Me._daysInAdvance = MxDataUtility.TryGetValueFromDictionary(dictionary, "DaysInAdvance", Int16.MinValue)
    Me._maxShiftsPerDay = MxDataUtility.TryGetValueFromDictionary(dictionary, "MaxShiftsPerDay", Int16.MinValue)
    Me._calendarDayRule = MxDataUtility.TryGetValueFromDictionary(dictionary, "CalendarDayRule", CType(0, CalendarDayRuleType))
    ' Falls back to String.Empty here, where the row and reader constructors use Nothing.
    Me._shiftNames = MxDataUtility.TryGetValueFromDictionary(dictionary, "ShiftNames", [String].Empty)
    Me._calendarDayOffset = MxDataUtility.TryGetValueFromDictionary(dictionary, "CalendarDayOffset", Int16.MinValue)
    Me._populateMissingMarkers = MxDataUtility.TryGetValueFromDictionary(dictionary, "PopulateMissingMarkers", False)
    Me._priorDaysToFix = MxDataUtility.TryGetValueFromDictionary(dictionary, "PriorDaysToFix", CType(0, Short))
  End Sub

#End Region

#Region "Methods"

  ''' <summary>
  ''' XmlIgnore keeps this computed dictionary out of XML serialization, so the XML carries only the
  ''' properties themselves.
  ''' </summary>
  <System.Xml.Serialization.XmlIgnore()> _
  Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
    Get
      ' Built only on the first read after construction or after a setter cleared it; later reads
      ' return the same instance.
      If _items Is Nothing Then
        _items = New Dictionary(Of String, Object)()

        ' Keys match the property names, and their order matches PropertyInformation. The values
        ' are boxed snapshots of the fields and stay current only because each setter discards the
        ' dictionary.
        _items.Add("MXDayRulesID", _mXDayRulesID)
        _items.Add("EntityID", _entityID)
        _items.Add("Type", _type)
        _items.Add("StartTime", _startTime)
        _items.Add("EndTime", _endTime)
        _items.Add("Continuous", _continuous)
        _items.Add("DaysInAdvance", _daysInAdvance)
        _items.Add("MaxShiftsPerDay", _maxShiftsPerDay)
        _items.Add("CalendarDayRule", _calendarDayRule)
        _items.Add("ShiftNames", _shiftNames)
        _items.Add("CalendarDayOffset", _calendarDayOffset)
        _items.Add("PopulateMissingMarkers", _populateMissingMarkers)
        _items.Add("PriorDaysToFix", _priorDaysToFix)
      End If
      Return _items
    End Get
  End Property
  Private _items As Dictionary(Of String, Object)

  ''' <summary>
  ''' Creates one shared instance on first access and returns that same object afterwards, so any
  ''' change made to it is seen by every later caller.
  ''' </summary>
  Public Shared ReadOnly Property Empty() As MxDayRule
    Get
      If _empty Is Nothing Then
        _empty = New MxDayRule()
        ' Values go through the setters, so those that differ from the fresh defaults raise
        ' OnPropertyChanged, including ShiftNames going from Nothing to String.Empty. Type,
        ' Continuous, CalendarDayRule, PopulateMissingMarkers and PriorDaysToFix already equal
        ' their defaults and raise nothing.
        With _empty
          .MXDayRulesID = Long.MinValue
          .EntityID = Long.MinValue
          .Type = CType(0, RuleType)
          .StartTime = MxConstants.DATETIME_NULL
          .EndTime = MxConstants.DATETIME_NULL
          .Continuous = CType(0, ContinuousType)
          .DaysInAdvance = Int16.MinValue
          .MaxShiftsPerDay = Int16.MinValue
          .CalendarDayRule = CType(0, CalendarDayRuleType)
          .ShiftNames = [String].Empty
          .CalendarDayOffset = Int16.MinValue
          .PopulateMissingMarkers = False
          .PriorDaysToFix = 0
        End With
      End If
      Return _empty
    End Get
  End Property
  ''' <summary>
  ''' Cache for Empty; it stays Nothing until Empty is first read.
  ''' </summary>
  <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)> _
  Private Shared _empty As MxDayRule

  ''' <summary>
  ''' Looks up each property by name through reflection and returns a new collection on each call.
  ''' If a property is renamed but its string here is not, GetProperty returns Nothing, and that
  ''' Nothing is added to the list.
  ''' </summary>
  Public Shared Function PropertyInformation() As PropertyInfoCollection
    Dim propList As New PropertyInfoCollection()
    Dim dt As System.Type = GetType(MxDayRule)

    propList.Add(dt.GetProperty("MXDayRulesID"))
    propList.Add(dt.GetProperty("EntityID"))
    propList.Add(dt.GetProperty("Type"))
    propList.Add(dt.GetProperty("StartTime"))
    propList.Add(dt.GetProperty("EndTime"))
    propList.Add(dt.GetProperty("Continuous"))
    propList.Add(dt.GetProperty("DaysInAdvance"))
    propList.Add(dt.GetProperty("MaxShiftsPerDay"))
    propList.Add(dt.GetProperty("CalendarDayRule"))
    propList.Add(dt.GetProperty("ShiftNames"))
    propList.Add(dt.GetProperty("CalendarDayOffset"))
    propList.Add(dt.GetProperty("PopulateMissingMarkers"))
    propList.Add(dt.GetProperty("PriorDaysToFix"))

    Return propList
  End Function

  Public Shared Function ReaderPropertyInformation() As PropertyInfoCollection
    ' Readers use the same property set and order as the other sources, so this returns a fresh
    ' PropertyInformation list.
    Return PropertyInformation()
  End Function

#End Region

End Class
