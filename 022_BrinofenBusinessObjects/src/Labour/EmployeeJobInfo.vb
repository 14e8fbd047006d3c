' Holds one employee-to-job assignment: linking IDs, job name, optional pay rate, primary flag,
' priority, age and frequency, pay-scale type, break-pay settings and an employed-since date. The
' loading constructors fill it from a value list, the current row of a data reader or a
' dictionary, assigning fields directly so that loading raises no notifications. After that, each
' setter acts only on a real change: it raises OnPropertyChanged and drops the cached Items
' dictionary that Items rebuilds on demand. Empty supplies a shared placeholder of sentinel
' values, and PropertyInformation lists the properties for CreateReader on EmployeeJobInfoList.
Imports RENVATEC.Utilities
Imports System.ComponentModel

Namespace Labour
    <Serializable()> _
    Public Class EmployeeJobInfo
        Inherits Common.Domain.EntityBase

#Region " Private Members "

        ''' <summary>
        ''' Loaders pass Long.MinValue as the fallback and Empty sets it too, as with the other Long
        ''' fields. The parameterless constructor leaves 0, so either value can mean unset.
        ''' </summary>
        <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)> _
        Private _entityId As Long

        <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)> _
        Private _employeeJobID As Long

        <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)> _
        Private _employeeID As Long

        <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)> _
        Private _jobID As Long

        <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)> _
        Private _jobName As String

        ''' <summary>
        ''' Nullable, so no value can be told apart from a rate of zero; both loaders fall back to
        ''' no value, as they do for the other nullable fields.
        ''' </summary>
        <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)> _
        Private _payRate As Nullable(Of Decimal)

        <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)> _
        Private _isPrimary As Nullable(Of Boolean)

        <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)> _
        Private _priority As Nullable(Of Integer)

        <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)> _
        Private _age As Nullable(Of Integer)

        <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)> _
        Private _frequency As Nullable(Of Integer)

        <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)> _
        Private _schedulePayScaleTypeID As Long

        <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)> _
        Private _payAllBreaks As Boolean

        ''' <summary>
        ''' Not nullable: loaders and Empty mark an unset date with MxConstants.DATETIME_NULL, while
        ''' the parameterless constructor leaves the default DateTime, so an unset date may hold
        ''' either value.
        ''' </summary>
        <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)> _
        Private _employedSince As DateTime

        ''' <summary>
        ''' Nullable, unlike EmployedSince, so an unset value is no value rather than a sentinel
        ''' date.
        ''' </summary>
        <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)> _
        Private _payAllBreaksFrom As Nullable(Of DateTime)

        <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)> _
        Private Shared _empty As EmployeeJobInfo

#End Region 'Private Members

#Region " Public Properties "

        Public Overridable Property EntityId() As Long
            Get
                Return _entityId
            End Get
            Set(ByVal value As Long)
                ' Boxing a Long never gives Nothing, so only Not Equals decides, here and in the
                ' other Long, Boolean and DateTime setters. Writing 42 over 42 leaves the field,
                ' the event and the cache untouched, while 43 stores it, raises OnPropertyChanged
                ' and clears Items.
                If CObj(_entityId) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse CObj(value) IsNot Nothing AndAlso Not _entityId.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_entityId) IsNot Nothing Then
                    _entityId = value
                    OnPropertyChanged("EntityId")
                    ' Dropping the cache forces Items to rebuild from the fields, so the
                    ' dictionary reflects the new value.
                    _items = Nothing
                End If
            End Set
        End Property

        Public Overridable Property EmployeeJobID() As Long
            Get
                Return _employeeJobID
            End Get
            Set(ByVal value As Long)
                If CObj(_employeeJobID) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse CObj(value) IsNot Nothing AndAlso Not _employeeJobID.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_employeeJobID) IsNot Nothing Then
                    _employeeJobID = value
                    OnPropertyChanged("EmployeeJobID")
                    _items = Nothing
                End If
            End Set
        End Property

        Public Overridable Property EmployeeID() As Long
            Get
                Return _employeeID
            End Get
            Set(ByVal value As Long)
                If CObj(_employeeID) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse CObj(value) IsNot Nothing AndAlso Not _employeeID.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_employeeID) IsNot Nothing Then
                    _employeeID = value
                    OnPropertyChanged("EmployeeID")
                    _items = Nothing
                End If
            End Set
        End Property

        Public Overridable Property JobID() As Long
            Get
                Return _jobID
            End Get
            Set(ByVal value As Long)
                If CObj(_jobID) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse CObj(value) IsNot Nothing AndAlso Not _jobID.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_jobID) IsNot Nothing Then
                    _jobID = value
                    OnPropertyChanged("JobID")
                    _items = Nothing
                End If
            End Set
        End Property

        Public Overridable Property JobName() As String
            Get
                Return _jobName
            End Get
            Set(ByVal value As String)
                ' The first clause handles a Nothing field, so Equals only runs on a non-Nothing
                ' _jobName. The comparison is ordinal and case-sensitive, and going from
                ' String.Empty to Nothing counts as a change through the third clause.
                If _jobName Is Nothing AndAlso value IsNot Nothing OrElse value IsNot Nothing AndAlso Not _jobName.Equals(value) OrElse value Is Nothing AndAlso _jobName IsNot Nothing Then
                    _jobName = value
                    OnPropertyChanged("JobName")
                    _items = Nothing
                End If
            End Set
        End Property

        Public Overridable Property PayRate() As Nullable(Of Decimal)
            Get
                Return _payRate
            End Get
            Set(ByVal value As Nullable(Of Decimal))
                ' The HasValue clauses catch a change to or from Nothing. Lifted <> returns
                ' Nothing when either operand is Nothing, and If treats that as False.
                If Not _payRate.HasValue() AndAlso value.HasValue() OrElse _payRate.HasValue() AndAlso Not value.HasValue() OrElse _payRate <> value Then
                    _payRate = value
                    OnPropertyChanged("PayRate")
                    _items = Nothing
                End If
            End Set
        End Property

        Public Overridable Property IsPrimary() As Nullable(Of Boolean)
            Get
                Return _isPrimary
            End Get
            Set(ByVal value As Nullable(Of Boolean))
                ' Going from no value to False is a change and raises the event, False to True is
                ' a change, and True to True is not.
                If Not _isPrimary.HasValue() AndAlso value.HasValue() OrElse _isPrimary.HasValue() AndAlso Not value.HasValue() OrElse _isPrimary <> value Then
                    _isPrimary = value
                    OnPropertyChanged("IsPrimary")
                    _items = Nothing
                End If
            End Set
        End Property

        Public Overridable Property Priority() As Nullable(Of Integer)
            Get
                Return _priority
            End Get
            Set(ByVal value As Nullable(Of Integer))
                ' For example, no value to 3 and 3 to 5 are changes, while 3 to 3 and no value to
                ' no value are not.
                If Not _priority.HasValue() AndAlso value.HasValue() OrElse _priority.HasValue() AndAlso Not value.HasValue() OrElse _priority <> value Then
                    _priority = value
                    OnPropertyChanged("Priority")
                    _items = Nothing
                End If
            End Set
        End Property

        Public Overridable Property Age() As Nullable(Of Integer)
            Get
                Return _age
            End Get
            Set(ByVal value As Nullable(Of Integer))
                If Not _age.HasValue() AndAlso value.HasValue() OrElse _age.HasValue() AndAlso Not value.HasValue() OrElse _age <> value Then
                    _age = value
                    OnPropertyChanged("Age")
                    _items = Nothing
                End If
            End Set
        End Property

        Public Overridable Property Frequency() As Nullable(Of Integer)
            Get
                Return _frequency
            End Get
            Set(ByVal value As Nullable(Of Integer))
                If Not _frequency.HasValue() AndAlso value.HasValue() OrElse _frequency.HasValue() AndAlso Not value.HasValue() OrElse _frequency <> value Then
                    _frequency = value
                    OnPropertyChanged("Frequency")
                    _items = Nothing
                End If
            End Set
        End Property

        Public Overridable Property SchedulePayScaleTypeID() As Long
            Get
                Return _schedulePayScaleTypeID
            End Get
            Set(ByVal value As Long)
                If CObj(_schedulePayScaleTypeID) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse CObj(value) IsNot Nothing AndAlso Not _schedulePayScaleTypeID.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_schedulePayScaleTypeID) IsNot Nothing Then
                    _schedulePayScaleTypeID = value
                    OnPropertyChanged("SchedulePayScaleTypeID")
                    _items = Nothing
                End If
            End Set
        End Property

        Public Overridable Property PayAllBreaks() As Boolean
            Get
                Return _payAllBreaks
            End Get
            Set(ByVal value As Boolean)
                If CObj(_payAllBreaks) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse CObj(value) IsNot Nothing AndAlso Not _payAllBreaks.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_payAllBreaks) IsNot Nothing Then
                    _payAllBreaks = value
                    OnPropertyChanged("PayAllBreaks")
                    _items = Nothing
                End If
            End Set
        End Property

        Public Overridable Property EmployedSince() As DateTime
            Get
                Return _employedSince
            End Get
            Set(ByVal value As DateTime)
                ' DateTime.Equals compares ticks only, so a value that differs just in Kind is
                ' treated as unchanged and is not stored.
                If CObj(_employedSince) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse CObj(value) IsNot Nothing AndAlso Not _employedSince.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_employedSince) IsNot Nothing Then
                    _employedSince = value
                    OnPropertyChanged("EmployedSince")
                    _items = Nothing
                End If
            End Set
        End Property

        Public Overridable Property PayAllBreaksFrom() As Nullable(Of DateTime)
            Get
                Return _payAllBreaksFrom
            End Get
            Set(ByVal value As Nullable(Of DateTime))
                ' Clearing a set date to Nothing is caught by the second clause, so it is stored
                ' and raises the event.
                If Not _payAllBreaksFrom.HasValue() AndAlso value.HasValue() OrElse _payAllBreaksFrom.HasValue() AndAlso Not value.HasValue() OrElse _payAllBreaksFrom <> value Then
                    _payAllBreaksFrom = value
                    OnPropertyChanged("PayAllBreaksFrom")
                    _items = Nothing
                End If
            End Set
        End Property

#End Region 'Public Properties

#Region " Constructors "

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Takes every field in declaration order and assigns them directly, so nothing is raised
        ''' and Items starts unbuilt; the nullable parameters accept Nothing for an unknown value.
        ''' </summary>
        Public Sub New(ByVal entityId As Long, ByVal employeeJobID As Long, ByVal employeeID As Long, ByVal jobID As Long, ByVal jobName As String, ByVal payRate As Nullable(Of Decimal), ByVal isPrimary As Nullable(Of Boolean), ByVal priority As Nullable(Of Integer), ByVal age As Nullable(Of Integer), ByVal frequency As Nullable(Of Integer), ByVal schedulePayScaleTypeID As Long, ByVal payAllBreaks As Boolean, ByVal employedSince As DateTime, ByVal payAllBreaksFrom As Nullable(Of DateTime))
            _entityId = entityId
            _employeeJobID = employeeJobID
            _employeeID = employeeID
            _jobID = jobID
            _jobName = jobName
            _payRate = payRate
            _isPrimary = isPrimary
            _priority = priority
            _age = age
            _frequency = frequency
            _schedulePayScaleTypeID = schedulePayScaleTypeID
            _payAllBreaks = payAllBreaks
            _employedSince = employedSince
            _payAllBreaksFrom = payAllBreaksFrom
        End Sub

        ''' <summary>
        ''' Reads only the current row and then closes the reader; call Read first, and use the
        ''' two-argument form when more rows follow.
        ''' </summary>
        Public Sub New(ByVal reader As IDataReader)
            Me.New(reader, True)
        End Sub

        Public Sub New(ByVal reader As IDataReader, ByVal closeAfterRead As Boolean)
            ' Each third argument is the fallback passed to MxDataUtility: Long.MinValue for IDs,
            ' no value for nullable columns, False for PayAllBreaks and MxConstants.DATETIME_NULL
            ' for EmployedSince.
            _entityId = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "EntityId", Long.MinValue)
            _employeeJobID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "EmployeeJobID", Long.MinValue)
            _employeeID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "EmployeeID", Long.MinValue)
            _jobID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "JobID", Long.MinValue)
            ' Falls back to Nothing, whereas the dictionary constructor uses String.Empty, so the
            ' same absent name loads differently depending on the source.
            _jobName = MxDataUtility.TryGetValueFromReader(Of String)(reader, "JobName", Nothing)
            _payRate = MxDataUtility.TryGetValueFromReader(Of Nullable(Of Decimal))(reader, "PayRate", Nothing)
            _isPrimary = MxDataUtility.TryGetValueFromReader(Of Nullable(Of Boolean))(reader, "IsPrimary", Nothing)
            _priority = MxDataUtility.TryGetValueFromReader(Of Nullable(Of Integer))(reader, "Priority", Nothing)
            _age = MxDataUtility.TryGetValueFromReader(Of Nullable(Of Integer))(reader, "Age", Nothing)
            _frequency = MxDataUtility.TryGetValueFromReader(Of Nullable(Of Integer))(reader, "Frequency", Nothing)
            _schedulePayScaleTypeID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "SchedulePayScaleTypeID", Long.MinValue)
            _payAllBreaks = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "PayAllBreaks", False)
            _employedSince = MxDataUtility.TryGetValueFromReader(Of DateTime)(reader, "EmployedSince", RENVATEC.Utilities.MxConstants.DATETIME_NULL)
            _payAllBreaksFrom = MxDataUtility.TryGetValueFromReader(Of Nullable(Of DateTime))(reader, "PayAllBreaksFrom", Nothing)

            ' EmployeeJobInfoList passes False here so it can keep calling Read, and then closes
            ' the reader once itself.
            If closeAfterRead Then
                reader.Close()
            End If
        End Sub

        ''' <summary>
        ''' Mirrors the reader constructor key for key, with the same fallbacks except for JobName;
        ''' the dictionary is only read, not changed.
        ''' </summary>
        Public Sub New(ByVal dictionary As IDictionary)
            _entityId = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "EntityId", Long.MinValue)
            _employeeJobID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "EmployeeJobID", Long.MinValue)
            _employeeID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "EmployeeID", Long.MinValue)
            _jobID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "JobID", Long.MinValue)
            _jobName = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "JobName", String.Empty)
            _payRate = MxDataUtility.TryGetValueFromDictionary(Of Nullable(Of Decimal))(dictionary, "PayRate", Nothing)
            _isPrimary = MxDataUtility.TryGetValueFromDictionary(Of Nullable(Of Boolean))(dictionary, "IsPrimary", Nothing)
            _priority = MxDataUtility.TryGetValueFromDictionary(Of Nullable(Of Integer))(dictionary, "Priority", Nothing)
            _age = MxDataUtility.TryGetValueFromDictionary(Of Nullable(Of Integer))(dictionary, "Age", Nothing)
            _frequency = MxDataUtility.TryGetValueFromDictionary(Of Nullable(Of Integer))(dictionary, "Frequency", Nothing)
            _schedulePayScaleTypeID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "SchedulePayScaleTypeID", Long.MinValue)
            _payAllBreaks = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "PayAllBreaks", False)
            _employedSince = MxDataUtility.TryGetValueFromDictionary(Of DateTime)(dictionary, "EmployedSince", RENVATEC.Utilities.MxConstants.DATETIME_NULL)
            _payAllBreaksFrom = MxDataUtility.TryGetValueFromDictionary(Of Nullable(Of DateTime))(dictionary, "PayAllBreaksFrom", Nothing)
        End Sub

        ''' <summary>
        ''' Cached name-to-value snapshot of the fields, rebuilt after any setter clears it;
        ''' XmlIgnore keeps it out of XML serialization.
        ''' </summary>
        Private _items As Dictionary(Of String, Object)
        <Xml.Serialization.XmlIgnore()> _
        Public Overrides ReadOnly Property Items() As System.Collections.Generic.Dictionary(Of String, Object)
            Get
                If _items Is Nothing Then
                    _items = New Dictionary(Of String, Object)
                    _items.Add("EntityId", _entityId)
                    _items.Add("EmployeeJobID", _employeeJobID)
                    _items.Add("EmployeeID", _employeeID)
                    _items.Add("JobID", _jobID)
                    _items.Add("JobName", _jobName)
                    ' Boxing a Nullable with no value stores Nothing, so this entry is Nothing
                    ' when there is no rate and a boxed Decimal otherwise; the other nullable
                    ' entries behave the same way.
                    _items.Add("PayRate", _payRate)
                    _items.Add("IsPrimary", _isPrimary)
                    _items.Add("Priority", _priority)
                    _items.Add("Age", _age)
                    _items.Add("Frequency", _frequency)
                    _items.Add("SchedulePayScaleTypeID", _schedulePayScaleTypeID)
                    _items.Add("PayAllBreaks", _payAllBreaks)
                    _items.Add("EmployedSince", _employedSince)
                    _items.Add("PayAllBreaksFrom", _payAllBreaksFrom)
                End If
                Return _items
            End Get
        End Property

#End Region 'Constructors

#Region " Public Methods "

        ''' <summary>
        ''' Created on first access, after which the same instance is returned each time, so a
        ''' change made to it is seen by every later caller.
        ''' </summary>
        Public Shared ReadOnly Property Empty() As EmployeeJobInfo
            Get
                If _empty Is Nothing Then
                    _empty = New EmployeeJobInfo
                    With _empty
                        ' Set through the properties, so only values that differ from a fresh
                        ' instance raise notifications: Long.MinValue over 0 does, while the
                        ' Nothing and False assignments below do not.
                        .EntityId = Long.MinValue
                        .EmployeeJobID = Long.MinValue
                        .EmployeeID = Long.MinValue
                        .JobID = Long.MinValue
                        .JobName = String.Empty
                        .PayRate = Nothing
                        .IsPrimary = Nothing
                        .Priority = Nothing
                        .Age = Nothing
                        .Frequency = Nothing
                        .SchedulePayScaleTypeID = Long.MinValue
                        .PayAllBreaks = False
                        .EmployedSince = RENVATEC.Utilities.MxConstants.DATETIME_NULL
                        .PayAllBreaksFrom = Nothing
                    End With
                End If
                Return _empty
            End Get
        End Property

        ''' <summary>
        ''' Lists the properties by name in the same order as the constructors and Items.
        ''' GetProperty returns Nothing for an unknown name, so renaming a property means updating
        ''' its string here.
        ''' </summary>
        Public Shared Function PropertyInformation() As PropertyInfoCollection
            Dim col As New PropertyInfoCollection()
            Dim t As Type = GetType(EmployeeJobInfo)
            col.Add(t.GetProperty("EntityId"))
            col.Add(t.GetProperty("EmployeeJobID"))
            col.Add(t.GetProperty("EmployeeID"))
            col.Add(t.GetProperty("JobID"))
            col.Add(t.GetProperty("JobName"))
            col.Add(t.GetProperty("PayRate"))
            col.Add(t.GetProperty("IsPrimary"))
            col.Add(t.GetProperty("Priority"))
            col.Add(t.GetProperty("Age"))
            col.Add(t.GetProperty("Frequency"))
            col.Add(t.GetProperty("SchedulePayScaleTypeID"))
            col.Add(t.GetProperty("PayAllBreaks"))
            col.Add(t.GetProperty("EmployedSince"))
            col.Add(t.GetProperty("PayAllBreaksFrom"))
            Return col
        End Function

        ''' <summary>
        ''' Returns the complete list unchanged; EmployeeJobInfoList.CreateReader passes it to the
        ''' data reader it builds.
        ''' </summary>
        Public Shared Function ReaderPropertyInformation() As PropertyInfoCollection
            Return PropertyInformation()
        End Function

#End Region 'Methods

    End Class
End Namespace
