''' <summary>
''' Describes one job: a name, a sort position, a payroll flag, four integer clock-in and clock-out
''' values, and a labour age category ID. A Job is filled from explicit values, a reader row, a
''' dictionary, or a copy of another Job. Every setter clears the cached Items dictionary, so the
''' next Items read rebuilds the name-to-value map from the current fields. The reader and
''' dictionary constructors pass Integer.MinValue or Int64.MinValue as numeric fallbacks and False
''' for the payroll flag, and the shared Empty instance holds the same values, so they serve as the
''' "unset" marker.
''' </summary>
<Serializable()> _
Public Class Job
    Inherits MxBusinessObject

#Region " Fields "

    ''' <summary>
    ''' Cache for Items. It is Nothing until first read and again after any setter runs.
    ''' </summary>
    Private _items As Dictionary(Of String, Object)

#End Region

#Region " Properties "

    Public Property JobID As Int64
        Get
            Return _jobID
        End Get
        Set(value As Int64)
            _jobID = value
            _items = Nothing
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _jobID As Int64

    Public Property Name As String
        Get
            Return _name
        End Get
        Set(value As String)
            _name = value
            _items = Nothing
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _name As String

    Public Property SortOrder As Integer
        Get
            Return _sortOrder
        End Get
        Set(value As Integer)
            _sortOrder = value
            _items = Nothing
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _sortOrder As Integer

    ''' <summary>
    ''' The payroll flag has no separate unset marker. The reader, the dictionary and Empty all use
    ''' False, so a False value cannot be told apart from one that was never supplied.
    ''' </summary>
    Public Property CalculatePayroll As Boolean
        Get
            Return _calculatePayroll
        End Get
        Set(value As Boolean)
            _calculatePayroll = value
            _items = Nothing
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _calculatePayroll As Boolean

    ''' <summary>
    ''' The four clock values are stored as given. This class applies no range check, so any
    ''' Integer, including MinValue, can be set.
    ''' </summary>
    Public Property EarlyClockIn As Integer
        Get
            Return _earlyClockIn
        End Get
        Set(value As Integer)
            _earlyClockIn = value
            _items = Nothing
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _earlyClockIn As Integer

    Public Property EarlyClockOut As Integer
        Get
            Return _earlyClockOut
        End Get
        Set(value As Integer)
            _earlyClockOut = value
            _items = Nothing
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _earlyClockOut As Integer

    Public Property LateClockIn As Integer
        Get
            Return _lateClockIn
        End Get
        Set(value As Integer)
            _lateClockIn = value
            _items = Nothing
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _lateClockIn As Integer

    Public Property LateClockOut As Integer
        Get
            Return _lateClockOut
        End Get
        Set(value As Integer)
            _lateClockOut = value
            _items = Nothing
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _lateClockOut As Integer

    Public Property LabourAgeCategoryID As Integer
        Get
            Return _labourAgeCategoryID
        End Get
        Set(value As Integer)
            _labourAgeCategoryID = value
            _items = Nothing
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _labourAgeCategoryID As Integer

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Instantiates a default job against which to bind a control and set its properties
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Instantiates a fully populated job entity/object
    ''' </summary>
    Public Sub New(jobID As Int64, name As String, sortOrder As Integer, calculatePayroll As Boolean, earlyClockIn As Integer, earlyClockOut As Integer, lateClockIn As Integer, lateClockOut As Integer, labourAgeCategoryID As Integer)
        ' Sets fields directly; no cache reset is needed because _items starts as Nothing.
        _jobID = jobID
        _name = name
        _sortOrder = sortOrder
        _calculatePayroll = calculatePayroll
        _earlyClockIn = earlyClockIn
        _earlyClockOut = earlyClockOut
        _lateClockIn = lateClockIn
        _lateClockOut = lateClockOut
        _labourAgeCategoryID = labourAgeCategoryID
    End Sub

    ''' <summary>
    ''' Instantiates a fully populated job entity/object using a reader
    ''' </summary>
    Public Sub New(reader As System.Data.IDataReader, Optional closeAfterRead As Boolean = True)
        ' Reads only the current row, so Read must already have been called. Column names must
        ' match these strings exactly.
        _jobID = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Int64)(reader, "JobID", Int64.MinValue)
        ' Name falls back to Nothing here, but to String.Empty in the dictionary constructor and
        ' in Empty.
        _name = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of String)(reader, "Name", Nothing)
        _sortOrder = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "SortOrder", Integer.MinValue)
        _calculatePayroll = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "CalculatePayroll", False)
        _earlyClockIn = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "EarlyClockIn", Integer.MinValue)
        _earlyClockOut = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "EarlyClockOut", Integer.MinValue)
        _lateClockIn = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "LateClockIn", Integer.MinValue)
        _lateClockOut = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "LateClockOut", Integer.MinValue)
        _labourAgeCategoryID = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "LabourAgeCategoryID", Integer.MinValue)
        ' Default closing suits a single-row read. Pass False when the caller will call Read again
        ' for more rows.
        If closeAfterRead Then
            reader.Close()
        End If
    End Sub

    ''' <summary>
    ''' Instantiates a fully populated job entity/object using a dictionary
    ''' </summary>
    Public Sub New(dictionary As IDictionary)
        ' Dictionary keys are the same strings as the reader columns. Nothing is closed, and Name
        ' falls back to String.Empty.
        _jobID = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of Int64)(dictionary, "JobID", Int64.MinValue)
        _name = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Name", String.Empty)
        _sortOrder = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "SortOrder", Integer.MinValue)
        _calculatePayroll = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "CalculatePayroll", False)
        _earlyClockIn = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "EarlyClockIn", Integer.MinValue)
        _earlyClockOut = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "EarlyClockOut", Integer.MinValue)
        _lateClockIn = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "LateClockIn", Integer.MinValue)
        _lateClockOut = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "LateClockOut", Integer.MinValue)
        _labourAgeCategoryID = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "LabourAgeCategoryID", Integer.MinValue)
    End Sub

    ''' <summary>
    ''' Instantiates a fully populated job entity/object using another
    ''' </summary>
    Public Sub New(source As Job)
        ' Copies through the setters, so each assignment clears _items. A Nothing source throws
        ' NullReferenceException here. The Name string is shared; every other field is a value
        ' type and is copied.
        Me.JobID = source.JobID
        Me.Name = source.Name
        Me.SortOrder = source.SortOrder
        Me.CalculatePayroll = source.CalculatePayroll
        Me.EarlyClockIn = source.EarlyClockIn
        Me.EarlyClockOut = source.EarlyClockOut
        Me.LateClockIn = source.LateClockIn
        Me.LateClockOut = source.LateClockOut
        Me.LabourAgeCategoryID = source.LabourAgeCategoryID
    End Sub

#End Region

#Region " Base Overrides/Implementations "

    ''' <summary>
    ''' Gets a collection containing the property name (Key), and value (Value) for each of the public properties in this object
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
        Get
            ' Rebuilt only when a setter has cleared it. Otherwise the same dictionary instance is
            ' returned again.
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)()
                ' Each value is a boxed snapshot of its field, so later changes reach Items only
                ' through the setter's cache reset. Keys match the property names.
                _items.Add("JobID", _jobID)
                _items.Add("Name", _name)
                _items.Add("SortOrder", _sortOrder)
                _items.Add("CalculatePayroll", _calculatePayroll)
                _items.Add("EarlyClockIn", _earlyClockIn)
                _items.Add("EarlyClockOut", _earlyClockOut)
                _items.Add("LateClockIn", _lateClockIn)
                _items.Add("LateClockOut", _lateClockOut)
                _items.Add("LabourAgeCategoryID", _labourAgeCategoryID)
            End If
            ' Returns the cached instance itself, so entries a caller alters remain until the next
            ' rebuild.
            Return _items
        End Get
    End Property

    ''' <summary>
    ''' Creates the placeholder on the first call and returns the same instance afterwards, so a
    ''' change made to it is seen by all callers.
    ''' </summary>
    Public Shared ReadOnly Property Empty() As Job
        Get
            If _empty Is Nothing Then
                _empty = New Job()
                With _empty
                    ' Going through the setters clears _items each time, which has no effect
                    ' before the cache is built.
                    .JobID = Int64.MinValue
                    .Name = String.Empty
                    .SortOrder = Integer.MinValue
                    .CalculatePayroll = False
                    .EarlyClockIn = Integer.MinValue
                    .EarlyClockOut = Integer.MinValue
                    .LateClockIn = Integer.MinValue
                    .LateClockOut = Integer.MinValue
                    .LabourAgeCategoryID = Integer.MinValue
                End With
            End If
            Return _empty
        End Get
    End Property
    ''' <summary>
    ''' Shared by all Job instances, and Nothing until Empty is first read.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private Shared _empty As Job

#End Region

End Class
