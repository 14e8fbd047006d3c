' Holds one employee's assignment to a job as an EntityBase entity: ids, job name, pay rate,
' primary flag, priority, age, frequency and schedule pay-scale type. Instances are filled in one
' of four ways: from a data reader row, from a dictionary, from explicit values, or one property
' at a time through setters. Each setter that changes a value raises OnPropertyChanged and drops
' the cached Items dictionary, so the next read rebuilds it. A missing number is held as its
' type's MinValue. EmployeeJobList reads every row of a reader into entities and exposes them
' again as a reader, using the property order from PropertyInformation.
Imports Brinofen.Common.Domain
Imports Brinofen.Common.Data
Imports RENVATEC.Utilities

<Serializable()>
Public Class EmployeeJob
    Inherits EntityBase
    ''' <summary>
    ''' The backing fields are hidden from the debugger so each value shows once, through its
    ''' property.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _employeeJobID As Long
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _employeeID As Long
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _jobID As Long
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _job As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _payRate As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _isPrimary As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _priority As Integer
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _age As Integer
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _frequency As Integer
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _schedulePayScaleType As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _schedulePayScaleTypeID As Long
    ''' <summary>
    ''' Created on the first call to Empty and returned on every later call, so all callers share
    ''' this one instance.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private Shared _empty As EmployeeJob
    ''' <summary>
    ''' Name/value cache built by Items; every setter that changes a value sets it back to Nothing
    ''' so the next read reflects the new value.
    ''' </summary>
    Private _items As Dictionary(Of String, Object)

    Public Overridable Property EmployeeJobID As Long
        Get
            Return _employeeJobID
        End Get
        Set(value As Long)
            ' Boxing a Long never gives Nothing, so the null tests cannot hold and the condition
            ' reduces to Not _employeeJobID.Equals(value). Assigning the current value again
            ' therefore raises no notification and keeps the Items cache. The numeric and Boolean
            ' setters below follow the same pattern.
            If CObj(_employeeJobID) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse (CObj(value) IsNot Nothing AndAlso Not _employeeJobID.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_employeeJobID) IsNot Nothing) Then
                _employeeJobID = value
                OnPropertyChanged("EmployeeJobID")
                _items = Nothing
            End If
        End Set
    End Property
    Public Overridable Property EmployeeID As Long
        Get
            Return _employeeID
        End Get
        Set(value As Long)
            If CObj(_employeeID) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse (CObj(value) IsNot Nothing AndAlso Not _employeeID.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_employeeID) IsNot Nothing) Then
                _employeeID = value
                OnPropertyChanged("EmployeeID")
                _items = Nothing
            End If
        End Set
    End Property
    Public Overridable Property JobID As Long
        Get
            Return _jobID
        End Get
        Set(value As Long)
            If CObj(_jobID) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse (CObj(value) IsNot Nothing AndAlso Not _jobID.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_jobID) IsNot Nothing) Then
                _jobID = value
                OnPropertyChanged("JobID")
                _items = Nothing
            End If
        End Set
    End Property
    Public Overridable Property Job As String
        Get
            Return _job
        End Get
        Set(value As String)
            ' For strings the three clauses cover Nothing to text, text to different text, and
            ' text to Nothing, while Nothing to Nothing changes nothing. _job.Equals is reached
            ' only when _job is not Nothing, and it compares ordinally, so "a" to "A" counts as a
            ' change.
            If _job Is Nothing AndAlso value IsNot Nothing OrElse (value IsNot Nothing AndAlso Not _job.Equals(value) OrElse value Is Nothing AndAlso _job IsNot Nothing) Then
                _job = value
                OnPropertyChanged("Job")
                _items = Nothing
            End If
        End Set
    End Property
    Public Overridable Property PayRate As Decimal
        Get
            Return _payRate
        End Get
        Set(value As Decimal)
            ' Decimal.Equals compares numeric value, so changing 1.0 to 1.00 raises no
            ' notification.
            If CObj(_payRate) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse (CObj(value) IsNot Nothing AndAlso Not _payRate.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_payRate) IsNot Nothing) Then
                _payRate = value
                OnPropertyChanged("PayRate")
                _items = Nothing
            End If
        End Set
    End Property
    Public Overridable Property IsPrimary As Boolean
        Get
            Return _isPrimary
        End Get
        Set(value As Boolean)
            If CObj(_isPrimary) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse (CObj(value) IsNot Nothing AndAlso Not _isPrimary.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_isPrimary) IsNot Nothing) Then
                _isPrimary = value
                OnPropertyChanged("IsPrimary")
                _items = Nothing
            End If
        End Set
    End Property
    Public Overridable Property Priority As Integer
        Get
            Return _priority
        End Get
        Set(value As Integer)
            ' Example: with Priority at 3, setting 3 does nothing; setting 5 stores 5, notifies
            ' "Priority" and clears the cache.
            If CObj(_priority) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse (CObj(value) IsNot Nothing AndAlso Not _priority.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_priority) IsNot Nothing) Then
                _priority = value
                OnPropertyChanged("Priority")
                _items = Nothing
            End If
        End Set
    End Property
    Public Overridable Property Age As Integer
        Get
            Return _age
        End Get
        Set(value As Integer)
            If CObj(_age) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse (CObj(value) IsNot Nothing AndAlso Not _age.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_age) IsNot Nothing) Then
                _age = value
                OnPropertyChanged("Age")
                _items = Nothing
            End If
        End Set
    End Property
    Public Overridable Property Frequency As Integer
        Get
            Return _frequency
        End Get
        Set(value As Integer)
            If CObj(_frequency) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse (CObj(value) IsNot Nothing AndAlso Not _frequency.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_frequency) IsNot Nothing) Then
                _frequency = value
                OnPropertyChanged("Frequency")
                _items = Nothing
            End If
        End Set
    End Property
    Public Overridable Property SchedulePayScaleType As String
        Get
            Return _schedulePayScaleType
        End Get
        Set(value As String)
            ' Uses the same three-clause null handling as Job.
            If _schedulePayScaleType Is Nothing AndAlso value IsNot Nothing OrElse (value IsNot Nothing AndAlso Not _schedulePayScaleType.Equals(value) OrElse value Is Nothing AndAlso _schedulePayScaleType IsNot Nothing) Then
                _schedulePayScaleType = value
                OnPropertyChanged("SchedulePayScaleType")
                _items = Nothing
            End If
        End Set
    End Property
    Public Overridable Property SchedulePayScaleTypeID As Long
        Get
            Return _schedulePayScaleTypeID
        End Get
        Set(value As Long)
            If CObj(_schedulePayScaleTypeID) Is Nothing AndAlso CObj(value) IsNot Nothing OrElse (CObj(value) IsNot Nothing AndAlso Not _schedulePayScaleTypeID.Equals(value) OrElse CObj(value) Is Nothing AndAlso CObj(_schedulePayScaleTypeID) IsNot Nothing) Then
                _schedulePayScaleTypeID = value
                OnPropertyChanged("SchedulePayScaleTypeID")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Leaves numbers at 0, strings at Nothing and IsPrimary False, not the MinValue markers that
    ''' Empty and the reader path use.
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Assigns the backing fields directly, so no change notifications are raised; Items is built
    ''' from these values on its first read.
    ''' </summary>
    Public Sub New(employeeJobID As Long, employeeID As Long, jobID As Long, job As String, payRate As Decimal, isPrimary As Boolean, priority As Integer, age As Integer, frequency As Integer, schedulePayScaleType As String, schedulePayScaleTypeID As Long)
        Me._employeeJobID = employeeJobID
        Me._employeeID = employeeID
        Me._jobID = jobID
        Me._job = job
        Me._payRate = payRate
        Me._isPrimary = isPrimary
        Me._priority = priority
        Me._age = age
        Me._frequency = frequency
        Me._schedulePayScaleType = schedulePayScaleType
        Me._schedulePayScaleTypeID = schedulePayScaleTypeID
    End Sub
    ''' <summary>
    ''' Closes the reader after taking the current row; use the overload with False when more rows
    ''' are to be read.
    ''' </summary>
    Public Sub New(reader As IDataReader)
        Me.New(reader, True)
    End Sub
    ''' <summary>
    ''' Reads only the row the reader is already on and never calls Read. When TryGetValueFromReader
    ''' falls back to the default given here, a number becomes its MinValue and a string becomes
    ''' Nothing.
    ''' </summary>
    Public Sub New(reader As IDataReader, closeAfterRead As Boolean)
        _employeeJobID = DataHelper.TryGetValueFromReader(Of Long)(reader, "EmployeeJobID", Long.MinValue)
        _employeeID = DataHelper.TryGetValueFromReader(Of Long)(reader, "EmployeeID", Long.MinValue)
        _jobID = DataHelper.TryGetValueFromReader(Of Long)(reader, "JobID", Long.MinValue)
        _job = DataHelper.TryGetValueFromReader(Of String)(reader, "Job", Nothing)
        _payRate = DataHelper.TryGetValueFromReader(Of Decimal)(reader, "PayRate", Decimal.MinValue)
        _isPrimary = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "IsPrimary", False)
        _priority = DataHelper.TryGetValueFromReader(Of Integer)(reader, "Priority", Integer.MinValue)
        _age = DataHelper.TryGetValueFromReader(Of Integer)(reader, "Age", Integer.MinValue)
        _frequency = DataHelper.TryGetValueFromReader(Of Integer)(reader, "Frequency", Integer.MinValue)
        _schedulePayScaleType = DataHelper.TryGetValueFromReader(Of String)(reader, "SchedulePayScaleType", Nothing)
        _schedulePayScaleTypeID = DataHelper.TryGetValueFromReader(Of Long)(reader, "SchedulePayScaleTypeID", Long.MinValue)
        ' Closing here ends the caller's use of the reader, which is why EmployeeJobList passes
        ' False.
        If closeAfterRead Then
            reader.Close()
        End If
    End Sub
    ''' <summary>
    ''' Same mapping from a dictionary, except that a missing Job becomes String.Empty rather than
    ''' Nothing, matching Empty; a missing SchedulePayScaleType is still Nothing.
    ''' </summary>
    Public Sub New(dictionary As IDictionary)
        _employeeJobID = DataHelper.TryGetValueFromDictionary(Of Long)(dictionary, "EmployeeJobID", Long.MinValue)
        _employeeID = DataHelper.TryGetValueFromDictionary(Of Long)(dictionary, "EmployeeID", Long.MinValue)
        _jobID = DataHelper.TryGetValueFromDictionary(Of Long)(dictionary, "JobID", Long.MinValue)
        _job = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "Job", String.Empty)
        _payRate = DataHelper.TryGetValueFromDictionary(Of Decimal)(dictionary, "PayRate", Decimal.MinValue)
        _isPrimary = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "IsPrimary", False)
        _priority = DataHelper.TryGetValueFromDictionary(Of Integer)(dictionary, "Priority", Integer.MinValue)
        _age = DataHelper.TryGetValueFromDictionary(Of Integer)(dictionary, "Age", Integer.MinValue)
        _frequency = DataHelper.TryGetValueFromDictionary(Of Integer)(dictionary, "Frequency", Integer.MinValue)
        _schedulePayScaleType = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "SchedulePayScaleType", Nothing)
        _schedulePayScaleTypeID = DataHelper.TryGetValueFromDictionary(Of Long)(dictionary, "SchedulePayScaleTypeID", Long.MinValue)
    End Sub
    ''' <summary>
    ''' XmlIgnore keeps this derived dictionary out of XML serialization.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()>
    Public Overrides ReadOnly Property Items As Dictionary(Of String, Object)
        Get
            ' Built from the fields on the first read after construction or after any changing
            ' setter; later reads return the same instance, so a caller's edits to it persist
            ' until the next property change.
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)
                ' Keys match the property names used in PropertyInformation; Add throws on a
                ' repeated key, so each name may appear only once.
                _items.Add("EmployeeJobID", _employeeJobID)
                _items.Add("EmployeeID", _employeeID)
                _items.Add("JobID", _jobID)
                _items.Add("Job", _job)
                _items.Add("PayRate", _payRate)
                _items.Add("IsPrimary", _isPrimary)
                _items.Add("Priority", _priority)
                _items.Add("Age", _age)
                _items.Add("Frequency", _frequency)
                _items.Add("SchedulePayScaleType", _schedulePayScaleType)
                _items.Add("SchedulePayScaleTypeID", _schedulePayScaleTypeID)
            End If
            Return _items
        End Get
    End Property

    ''' <summary>
    ''' Supplies a marker entity: MinValue for each number, String.Empty for Job, Nothing for
    ''' SchedulePayScaleType and False for IsPrimary.
    ''' </summary>
    Public Shared ReadOnly Property Empty() As EmployeeJob
        Get
            If _empty Is Nothing Then
                ' Values go through the setters, so notifications fire and the cache is cleared.
                ' Because the fields start at 0, each MinValue assignment and the Job assignment
                ' count as changes, while IsPrimary False and SchedulePayScaleType Nothing do not.
                _empty = New EmployeeJob()
                With _empty
                    .EmployeeJobID = Long.MinValue
                    .EmployeeID = Long.MinValue
                    .JobID = Long.MinValue
                    .Job = String.Empty
                    .PayRate = Decimal.MinValue
                    .IsPrimary = False
                    .Priority = Integer.MinValue
                    .Age = Integer.MinValue
                    .Frequency = Integer.MinValue
                    .SchedulePayScaleType = Nothing
                    .SchedulePayScaleTypeID = Long.MinValue
                End With
            End If
            Return _empty
        End Get
    End Property
    ''' <summary>
    ''' This order fixes the order of properties handed to the reader in
    ''' EmployeeJobList.CreateReader. GetProperty returns Nothing for a name that no longer exists,
    ''' so a renamed property must be renamed here too.
    ''' </summary>
    Public Shared Function PropertyInformation() As PropertyInfoCollection
        Dim result As New PropertyInfoCollection
        With GetType(EmployeeJob)
            result.Add(.GetProperty("EmployeeJobID"))
            result.Add(.GetProperty("EmployeeID"))
            result.Add(.GetProperty("JobID"))
            result.Add(.GetProperty("Job"))
            result.Add(.GetProperty("PayRate"))
            result.Add(.GetProperty("IsPrimary"))
            result.Add(.GetProperty("Priority"))
            result.Add(.GetProperty("Age"))
            result.Add(.GetProperty("Frequency"))
            result.Add(.GetProperty("SchedulePayScaleType"))
            result.Add(.GetProperty("SchedulePayScaleTypeID"))
        End With
        Return result
    End Function
    ''' <summary>
    ''' Returns the same set as PropertyInformation; EmployeeJobList.CreateReader uses it.
    ''' </summary>
    Public Shared Function ReaderPropertyInformation() As PropertyInfoCollection
        Return PropertyInformation()
    End Function
End Class
<Serializable()>
Public Class EmployeeJobList
    Inherits System.Collections.Generic.List(Of EmployeeJob)
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(reader As IDataReader)
        Me.New(reader, True)
    End Sub
    ''' <summary>
    ''' Each row is built with closeAfterRead False so the reader stays open for the next Read;
    ''' closing waits until the loop ends.
    ''' </summary>
    Public Sub New(reader As IDataReader, closeAfterRead As Boolean)
        MyBase.New()
        While reader.Read
            Me.Add(New EmployeeJob(reader, False))
        End While
        ' Close is skipped when the reader is already closed; with closeAfterRead False the caller
        ' keeps the open reader.
        If Not reader.IsClosed Then
            If closeAfterRead Then
                reader.Close()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Copies the references into a new List(Of EntityBase), so adding or removing there leaves
    ''' this list unchanged, but both lists hold the same entities.
    ''' </summary>
    Public Function ToBaseList() As List(Of EntityBase)
        Return New List(Of EntityBase)(ToArray)
    End Function
    ''' <summary>
    ''' Wraps this list with EmployeeJob's property information, so its properties are exposed in
    ''' PropertyInformation order.
    ''' </summary>
    Public Function CreateReader() As MxBusinessObjectDataReader(Of EmployeeJob)
        Return New MxBusinessObjectDataReader(Of EmployeeJob)(Me, EmployeeJob.ReaderPropertyInformation)
    End Function
End Class
