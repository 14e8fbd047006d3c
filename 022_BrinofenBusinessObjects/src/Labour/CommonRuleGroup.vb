' Holds six labour rule settings in private fields and exposes them through change-notifying
' properties, a lazily built dictionary keyed by property name, and a reflection-based property
' list. Instances can be filled from defaults, explicit arguments, a data reader row, a
' dictionary, or another instance, and every path writes the same six fields. A setter changes its
' field only when the value differs; it then discards the cached Items dictionary and raises a
' change notification, so Items is rebuilt from the current fields on its next read. A lazily
' created shared Empty instance carries the default values.
#Region " Includes "

Imports System
Imports System.Data
Imports System.Collections
Imports System.Collections.Generic
Imports System.Reflection
Imports RENVATEC.Utilities
Imports Brinofen.BusinessObjects.BaseSystem.Rules
#End Region

#Region " CommonRuleGroup "

Namespace Labour

    <Serializable()>
    Public Class CommonRuleGroup
        Inherits RuleGroupBase

#Region " Declarations "

        ''' <summary>
        ''' Each field is mirrored in a property, a constructor parameter, a reader column and
        ''' dictionary key, an Items entry and a PropertyInformation entry, so adding or renaming
        ''' one means updating all of these by the same string name.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private _payRoundingInterval As Integer = 0
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private _payRoundingLimit As Integer = 0
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private _tradingDayLinking As TradingDayLinkMethod = TradingDayLinkMethod.UseThreshold
        ''' <summary>
        ''' The 67.77D default is repeated in the reader, dictionary and Empty paths, so a change
        ''' here must be made in those places too to keep them consistent.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private _tradingDayShiftThreshold As Decimal = 67.77D
        ''' <summary>
        ''' The default of 8 is likewise repeated in the reader, dictionary and Empty paths.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private _maxLeaveHoursPerDay As Decimal = 8
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private _reportingShowScheduledShiftsInAttendanceReport As Boolean = False

#End Region

#Region " Policies "

        Private Sub NewExtended(ByVal payRoundingInterval As Integer, ByVal payRoundingLimit As Integer, ByVal tradingDayShiftThreshold As Decimal)
        End Sub

        ''' <summary>
        ''' The override has an empty body, so no default policy is added for this group.
        ''' </summary>
        Public Overrides Sub AddDefaultPolicy()
        End Sub
#End Region

#Region " Properties "

        Public Overridable Property PayRoundingInterval() As Integer
            Set(ByVal value As Integer)
                ' Boxing an Integer never yields Nothing, so only the Equals test decides.
                ' Assigning the value already held, such as 0 over the default 0, leaves the field
                ' and the cache untouched and raises no event.
                If CObj(_payRoundingInterval) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse _
                    (CObj(value) IsNot Nothing AndAlso Not _payRoundingInterval.Equals(value)) OrElse _
                    (CObj(value) Is Nothing AndAlso CObj(_payRoundingInterval) IsNot Nothing) Then

                    ' The field is written before the cache is cleared and before the notification
                    ' is raised, so a handler that reads Items during the event gets a dictionary
                    ' rebuilt with the new value.
                    _payRoundingInterval = value
                    'Reset the internal dictionary
                    _items = Nothing
                    Me.OnPropertyChanged("PayRoundingInterval")
                End If
            End Set
            Get
                Return _payRoundingInterval
            End Get
        End Property

        Public Overridable Property PayRoundingLimit() As Integer
            Set(ByVal value As Integer)
                If CObj(_payRoundingLimit) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse _
                    (CObj(value) IsNot Nothing AndAlso Not _payRoundingLimit.Equals(value)) OrElse _
                    (CObj(value) Is Nothing AndAlso CObj(_payRoundingLimit) IsNot Nothing) Then

                    _payRoundingLimit = value
                    'Reset the internal dictionary
                    _items = Nothing
                    Me.OnPropertyChanged("PayRoundingLimit")
                End If
            End Set
            Get
                Return _payRoundingLimit
            End Get
        End Property

        Public Overridable Property TradingDayLinking() As TradingDayLinkMethod
            Set(ByVal value As TradingDayLinkMethod)
                ' The enum value is compared with Equals, so only a different member of
                ' TradingDayLinkMethod counts as a change.
                If CObj(_tradingDayLinking) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse _
                    (CObj(value) IsNot Nothing AndAlso Not _tradingDayLinking.Equals(value)) OrElse _
                    (CObj(value) Is Nothing AndAlso CObj(_tradingDayLinking) IsNot Nothing) Then

                    _tradingDayLinking = value
                    'Reset the internal dictionary
                    _items = Nothing
                    Me.OnPropertyChanged("TradingDayLinking")
                End If
            End Set
            Get
                Return _tradingDayLinking
            End Get
        End Property

        ''' <summary>
        ''' Gets/Sets the time that an employee can starts working early in the day and still be considered
        ''' to be working the next trading day.
        ''' </summary>
        Public Overridable Property TradingDayShiftThreshold() As Decimal
            Set(ByVal value As Decimal)
                ' A Decimal compares equal when its numeric value is equal, so 67.77D and 67.770D
                ' are treated as the same value and raise no event.
                If CObj(_tradingDayShiftThreshold) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse _
                    (CObj(value) IsNot Nothing AndAlso Not _tradingDayShiftThreshold.Equals(value)) OrElse _
                    (CObj(value) Is Nothing AndAlso CObj(_tradingDayShiftThreshold) IsNot Nothing) Then

                    _tradingDayShiftThreshold = value
                    'Reset the internal dictionary
                    _items = Nothing
                    Me.OnPropertyChanged("TradingDayShiftThreshold")
                End If
            End Set
            Get
                Return _tradingDayShiftThreshold
            End Get
        End Property

        ''' <summary>
        ''' Gets/Sets the maximum number of hours that an employee may take as leave for any single day.
        ''' </summary>
        Public Overridable Property MaxLeaveHoursPerDay() As Decimal
            Set(ByVal value As Decimal)
                If CObj(_maxLeaveHoursPerDay) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse _
                    (CObj(value) IsNot Nothing AndAlso Not _maxLeaveHoursPerDay.Equals(value)) OrElse _
                    (CObj(value) Is Nothing AndAlso CObj(_maxLeaveHoursPerDay) IsNot Nothing) Then

                    _maxLeaveHoursPerDay = value
                    'Reset the internal dictionary
                    _items = Nothing
                    Me.OnPropertyChanged("MaxLeaveHoursPerDay")
                End If
            End Set
            Get
                Return _maxLeaveHoursPerDay
            End Get
        End Property

        ''' <summary>Indicates that processed scheduled shifts should show in Attendance Report grid</summary>
        ''' <value>Boolean</value>
        ''' <returns>Boolean</returns>
        Public Overridable Property ReportingShowScheduledShiftsInAttendanceReport() As Boolean
            Set(ByVal value As Boolean)
                ' As in the other setters, toggling from False to True clears the cache and raises
                ' the notification, while assigning False again does nothing.
                If CObj(_reportingShowScheduledShiftsInAttendanceReport) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse _
                    (CObj(value) IsNot Nothing AndAlso Not _reportingShowScheduledShiftsInAttendanceReport.Equals(value)) OrElse _
                    (CObj(value) Is Nothing AndAlso CObj(_reportingShowScheduledShiftsInAttendanceReport) IsNot Nothing) Then

                    _reportingShowScheduledShiftsInAttendanceReport = value
                    'Reset the internal dictionary
                    _items = Nothing
                    Me.OnPropertyChanged("ReportingShowScheduledShiftsInAttendanceReport")
                End If
            End Set
            Get
                Return _reportingShowScheduledShiftsInAttendanceReport
            End Get
        End Property


#End Region

#Region " Constructors "

        ''' <summary>Initialises a new instance.</summary>
        Public Sub New()
            MyBase.New()
            ' This overload's body is empty, so a parameterless instance keeps the field
            ' initialiser values.
            NewExtended()
        End Sub

        ''' <summary>Initialises a new instance.</summary>
        Public Sub New(ByVal payRoundingInterval As Integer, _
            ByVal payRoundingLimit As Integer, _
            ByVal tradingDayLinking As TradingDayLinkMethod, _
            ByVal tradingDayShiftThreshold As Decimal, _
            ByVal maxLeaveHoursPerDay As Decimal, _
            ByVal reportingShowScheduledShiftsInAttendanceReport As Boolean)

            MyBase.New()

            ' The fields are written directly instead of through the properties, so no change
            ' notifications are raised during construction. The Items cache is still Nothing at
            ' this point, so nothing needs resetting.
            _payRoundingInterval = payRoundingInterval
            _payRoundingLimit = payRoundingLimit
            _tradingDayLinking = tradingDayLinking
            _tradingDayShiftThreshold = tradingDayShiftThreshold
            _maxLeaveHoursPerDay = maxLeaveHoursPerDay
            _reportingShowScheduledShiftsInAttendanceReport = reportingShowScheduledShiftsInAttendanceReport
        End Sub

        ''' <summary>
        ''' Initialises a new instance based on the values from the 
        ''' supplied data reader.
        ''' The reader is closed upon completion.
        ''' </summary>
        ''' <param name="reader">The data reader to extract the values from.</param>
        Public Sub New(ByVal reader As IDataReader)
            ' This overload always closes the reader after the values are read.
            Me.New(reader, True)
        End Sub

        ''' <summary>
        ''' Initialises a new instance based on the values from the 
        ''' supplied data reader.
        ''' </summary>
        ''' <param name="reader">The data reader to extract the values from.</param>
        ''' <param name="closeAfterRead">Closes the reader after reading the data if True.</param>
        Public Sub New(ByVal reader As IDataReader, ByVal closeAfterRead As Boolean)
            MyBase.New()

            ' Each fallback value matches the corresponding field initialiser, so a value taken
            ' from the fallback leaves the same state as the parameterless constructor.
            _payRoundingInterval = MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "PayRoundingInterval", 0)
            _payRoundingLimit = MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "PayRoundingLimit", 0)
            ' The column value is read as a TradingDayLinkMethod, and UseThreshold is the
            ' fallback, matching the field default.
            _tradingDayLinking = MxDataUtility.TryGetValueFromReader(Of TradingDayLinkMethod)(reader, "TradingDayLinking", TradingDayLinkMethod.UseThreshold)
            _tradingDayShiftThreshold = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "TradingDayShiftThreshold", 67.77D)
            _maxLeaveHoursPerDay = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "MaxLeaveHoursPerDay", 8)
            _reportingShowScheduledShiftsInAttendanceReport = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "ReportingShowScheduledShiftsInAttendanceReport", False)
            ' The extension hook runs before the optional Close, so any extra reading it does
            ' still has an open reader.
            NewExtended(reader)
            'Close the reader if specified
            If (closeAfterRead) Then reader.Close()

        End Sub

        ''' <summary>Initialises a new instance from the given dictionary.</summary>
        ''' <param name="dictionary">The dictionary object to initialise from.</param>
        Public Sub New(ByVal dictionary As IDictionary)
            MyBase.New()

            ' The keys used here are the same names that Items produces, so a dictionary taken
            ' from another instance's Items round-trips into an equivalent instance.
            _payRoundingInterval = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "PayRoundingInterval", 0)
            _payRoundingLimit = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "PayRoundingLimit", 0)
            _tradingDayLinking = MxDataUtility.TryGetValueFromDictionary(Of TradingDayLinkMethod)(dictionary, "TradingDayLinking", TradingDayLinkMethod.UseThreshold)
            _tradingDayShiftThreshold = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "TradingDayShiftThreshold", 67.77D)
            _maxLeaveHoursPerDay = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "MaxLeaveHoursPerDay", 8)
            _reportingShowScheduledShiftsInAttendanceReport = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "ReportingShowScheduledShiftsInAttendanceReport", False)

            ' This runs after the six typed reads, so whatever InitFromDictionary applies from the
            ' same dictionary is applied last.
            NewExtended(dictionary)
        End Sub

        ''' <summary>Initialises a new instance from the given source.</summary>
        ''' <param name="source">The data source to initialise from.</param>
        Public Sub New(ByVal source As CommonRuleGroup)
            ' The values that follow are copied through the property setters. Any value that
            ' differs from the default fires a notification; for example, a source
            ' PayRoundingInterval of 15 differs from 0 and raises one, while a source holding all
            ' defaults raises none.
            MyBase.New()
            'Use the Properties so as to not blat Read Only or Writable data.
            Me.PayRoundingInterval = source.PayRoundingInterval
            Me.PayRoundingLimit = source.PayRoundingLimit
            Me.TradingDayLinking = source.TradingDayLinking
            Me.TradingDayShiftThreshold = source.TradingDayShiftThreshold
            Me.MaxLeaveHoursPerDay = source.MaxLeaveHoursPerDay
            Me.ReportingShowScheduledShiftsInAttendanceReport = source.ReportingShowScheduledShiftsInAttendanceReport

            ' The source overload of the extension hook has an empty body, so the copy consists
            ' only of the six properties.
            NewExtended(source)
        End Sub

#End Region

#Region " New Extended "

        Private Sub NewExtended()

        End Sub

        Private Sub NewExtended(ByVal reader As IDataReader)

        End Sub

        Private Sub NewExtended(ByVal dictionary As IDictionary)
            'Use this overload over the Home-Grown InitFromDictionary method
            'as we are expecting the Dictionary object.
            InitFromDictionary(dictionary)
        End Sub

        Private Sub NewExtended(ByVal source As CommonRuleGroup)

        End Sub

#End Region

#Region " IPropertyCollection Methods "

        ''' <summary>
        ''' This holds the snapshot returned by Items. Nothing means it is stale, and every setter
        ''' sets it back to Nothing so the next read rebuilds it.
        ''' </summary>
        Private _items As Dictionary(Of String, Object)

        ''' <summary>Gets a dictionary of property values keyed on property names.</summary>
        <Xml.Serialization.XmlIgnore()>
        Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
            Get
                ' The dictionary is rebuilt only when the cache was cleared, so repeated reads
                ' between changes return the same dictionary object.
                If (_items Is Nothing) Then
                    _items = New Dictionary(Of String, Object)

                    'Add our values. Note that we don't alphabetically sort our property names,
                    'instead, we preserve the order in which they are defined in the original database table.

                    _items.Add("PayRoundingInterval", _payRoundingInterval)
                    ' The values are boxed copies of the fields at build time. Changing a property
                    ' afterwards does not alter this dictionary; it replaces it on the next read.
                    _items.Add("PayRoundingLimit", _payRoundingLimit)
                    _items.Add("TradingDayLinking", _tradingDayLinking)
                    _items.Add("TradingDayShiftThreshold", _tradingDayShiftThreshold)
                    _items.Add("MaxLeaveHoursPerDay", _maxLeaveHoursPerDay)
                    _items.Add("ReportingShowScheduledShiftsInAttendanceReport", _reportingShowScheduledShiftsInAttendanceReport)
                End If

                ' Callers that keep this reference across a property change still hold the old
                ' values, because the setter discards the cache rather than updating it.
                Return _items
            End Get
        End Property

#End Region

#Region " Overrides "

#Region " Objects "

        ''' <summary>Gets an empty CommonRuleGroup</summary>
        Public Shared ReadOnly Property Empty() As CommonRuleGroup
            Get
                ' The instance is created on first access and then shared by every caller, so any
                ' change made through one reference is seen by all.
                If (_empty Is Nothing) Then
                    _empty = New CommonRuleGroup()
                    With _empty
                        ' Each assigned value equals its field initialiser, so the setters detect
                        ' no change and no notifications are raised while Empty is being built.
                        .PayRoundingInterval = 0
                        .PayRoundingLimit = 0
                        .TradingDayLinking = TradingDayLinkMethod.UseThreshold
                        .TradingDayShiftThreshold = 67.77D
                        .MaxLeaveHoursPerDay = 8
                        .ReportingShowScheduledShiftsInAttendanceReport = False
                    End With
                End If
                Return _empty
            End Get
        End Property
        ''' <summary>
        ''' This is the shared backing instance for Empty; it stays Nothing until Empty is first
        ''' read.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private Shared _empty As CommonRuleGroup

#End Region

#End Region

#Region " Sorting and Filtering "

        ''' <summary>Obtains a list of PropertyInfo objects.</summary>
        ''' <returns>A PropertyInfoCollection.</returns>
        Public Shared Function PropertyInformation() As PropertyInfoCollection
            ' Properties are looked up by string name through reflection, so renaming a property
            ' without updating its string here makes GetProperty return Nothing for that entry.
            Dim result As New PropertyInfoCollection()
            Dim type As Type = GetType(CommonRuleGroup)
            ' The entries are added in the same order as the Items keys and the constructor
            ' parameters.
            result.Add(type.GetProperty("PayRoundingInterval"))
            result.Add(type.GetProperty("PayRoundingLimit"))
            result.Add(type.GetProperty("TradingDayLinking"))
            result.Add(type.GetProperty("TradingDayShiftThreshold"))
            result.Add(type.GetProperty("MaxLeaveHoursPerDay"))
            result.Add(type.GetProperty("ReportingShowScheduledShiftsInAttendanceReport"))
            Return result
        End Function

        ''' <summary>Obtains a list of PropertyInfo objects.</summary>
        ''' <returns>A PropertyInfoCollection.</returns>
        Public Shared Function ReaderPropertyInformation() As PropertyInfoCollection
            ' This returns the same six properties as PropertyInformation, so the reader columns
            ' and the sortable properties are treated as identical.
            Return PropertyInformation()
        End Function

#End Region

    End Class

#End Region

End Namespace
