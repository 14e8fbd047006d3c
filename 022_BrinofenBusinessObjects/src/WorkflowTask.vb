' Holds a workflow task definition: identifiers for the task, role, notification, parent task and
' schedule, display text and a link, start and end times kept as strings, and a set of Boolean
' flags. Objects come from explicit values, the current row of an IDataReader, or an IDictionary,
' and every Overridable setter clears the cached Items dictionary so the next read rebuilds it.
' Empty is a shared instance filled with Long.MinValue, empty strings and False.
' PropertyInformation lists the same eighteen properties by reflection, in the order Items uses,
' and ReaderPropertyInformation returns its result.
Imports System
Imports System.Data
Imports System.Collections
Imports System.Collections.Generic
Imports RENVATEC.Utilities

<Serializable()> _
Public Class WorkflowTask
    Inherits MxBusinessObject

#Region "Properties"

    ''' <summary>
    ''' DebuggerBrowsable Never hides each backing field from debugger variable windows so only the
    ''' properties show there; every field in this class carries the same attribute.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _taskID As Long
    ''' <summary>
    ''' Properties are Overridable; an override that does not call the base setter would leave
    ''' _items untouched, so Items could keep returning an older value.
    ''' </summary>
    Public Overridable Property TaskID() As Long
        Get
            Return _taskID
        End Get
        Set(ByVal Value As Long)
            _taskID = Value
            _items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _description As String
    Public Overridable Property Description() As String
        Get
            Return _description
        End Get
        Set(ByVal Value As String)
            _description = Value
            _items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _roleID As Long
    Public Overridable Property RoleID() As Long
        Get
            Return _roleID
        End Get
        Set(ByVal Value As Long)
            _roleID = Value
            _items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _actionLink As String
    Public Overridable Property ActionLink() As String
        Get
            Return _actionLink
        End Get
        Set(ByVal Value As String)
            _actionLink = Value
            _items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _notificationID As Long
    Public Overridable Property NotificationID() As Long
        Get
            Return _notificationID
        End Get
        Set(ByVal Value As Long)
            _notificationID = Value
            _items = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Long.MinValue is what Empty and the reader and dictionary constructors supply when no value
    ''' is given.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _taskParentID As Long
    Public Overridable Property TaskParentID() As Long
        Get
            Return _taskParentID
        End Get
        Set(ByVal Value As Long)
            _taskParentID = Value
            _items = Nothing
        End Set
    End Property

    ''' <summary>
    ''' A Boolean flag defaults to False in the reader and dictionary constructors and in Empty, the
    ''' same as the type's own default.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _repeatEnabled As Boolean
    Public Overridable Property RepeatEnabled() As Boolean
        Get
            Return _repeatEnabled
        End Get
        Set(ByVal Value As Boolean)
            _repeatEnabled = Value
            _items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _rollbackDisabled As Boolean
    Public Overridable Property RollbackDisabled() As Boolean
        Get
            Return _rollbackDisabled
        End Get
        Set(ByVal Value As Boolean)
            _rollbackDisabled = Value
            _items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _confirmComplete As Boolean
    Public Overridable Property ConfirmComplete() As Boolean
        Get
            Return _confirmComplete
        End Get
        Set(ByVal Value As Boolean)
            _confirmComplete = Value
            _items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _scheduleID As Long
    Public Overridable Property ScheduleID() As Long
        Get
            Return _scheduleID
        End Get
        Set(ByVal Value As Long)
            _scheduleID = Value
            _items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _notCompleteMessage As String
    Public Overridable Property NotCompleteMessage() As String
        Get
            Return _notCompleteMessage
        End Get
        Set(ByVal Value As String)
            _notCompleteMessage = Value
            _items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _isHolder As Boolean
    Public Overridable Property IsHolder() As Boolean
        Get
            Return _isHolder
        End Get
        Set(ByVal Value As Boolean)
            _isHolder = Value
            _items = Nothing
        End Set
    End Property

    ''' <summary>
    ''' StartTime and EndTime are strings, not DateTime, so no parsing or range check happens here;
    ''' an unset time is Nothing from a reader and String.Empty from a dictionary or Empty.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _startTime As String
    Public Overridable Property StartTime() As String
        Get
            Return _startTime
        End Get
        Set(ByVal Value As String)
            _startTime = Value
            _items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _endTime As String
    Public Overridable Property EndTime() As String
        Get
            Return _endTime
        End Get
        Set(ByVal Value As String)
            _endTime = Value
            _items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _runOnce As Boolean
    Public Overridable Property RunOnce() As Boolean
        Get
            Return _runOnce
        End Get
        Set(ByVal Value As Boolean)
            _runOnce = Value
            _items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _disableClickAfterComplete As Boolean
    Public Overridable Property DisableClickAfterComplete() As Boolean
        Get
            Return _disableClickAfterComplete
        End Get
        Set(ByVal Value As Boolean)
            _disableClickAfterComplete = Value
            _items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _newBrowserWindow As Boolean
    Public Overridable Property NewBrowserWindow() As Boolean
        Get
            Return _newBrowserWindow
        End Get
        Set(ByVal Value As Boolean)
            _newBrowserWindow = Value
            _items = Nothing
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _reportInDashboard As Boolean
    Public Overridable Property ReportInDashboard() As Boolean
        Get
            Return _reportInDashboard
        End Get
        Set(ByVal Value As Boolean)
            _reportInDashboard = Value
            _items = Nothing
        End Set
    End Property

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Leaves all fields at type defaults: 0 for the IDs, Nothing for strings and False for flags,
    ''' which differs from Empty's Long.MinValue IDs.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Parameters are positional and many share a type, five Longs, five Strings and eight
    ''' Booleans, so two swapped arguments of the same type still compile. Fields are set directly,
    ''' bypassing the setters.
    ''' </summary>
    Public Sub New(  ByVal taskID as Long,  ByVal description as String,  ByVal roleID as Long,  ByVal actionLink as String,  ByVal notificationID as Long,  ByVal taskParentID as Long,  ByVal repeatEnabled as Boolean,  ByVal rollbackDisabled as Boolean,  ByVal confirmComplete as Boolean,  ByVal scheduleID as Long,  ByVal notCompleteMessage as String,  ByVal isHolder as Boolean,  ByVal startTime as String,  ByVal endTime as String,  ByVal runOnce as Boolean,  ByVal disableClickAfterComplete as Boolean,  ByVal newBrowserWindow as Boolean,  ByVal reportInDashboard as Boolean     )

        _taskID = taskID
        _description = description
        _roleID = roleID
        _actionLink = actionLink
        _notificationID = notificationID
        _taskParentID = taskParentID
        _repeatEnabled = repeatEnabled
        _rollbackDisabled = rollbackDisabled
        _confirmComplete = confirmComplete
        _scheduleID = scheduleID
        _notCompleteMessage = notCompleteMessage
        _isHolder = isHolder
        _startTime = startTime
        _endTime = endTime
        _runOnce = runOnce
        _disableClickAfterComplete = disableClickAfterComplete
        _newBrowserWindow = newBrowserWindow
        _reportInDashboard = reportInDashboard

    End Sub

    ''' <summary>
    ''' Reads the reader's current row, so Read must already have returned True. Defaults passed in
    ''' are Long.MinValue for IDs, Nothing for strings via the Of String overload, and False for
    ''' flags.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)

        _taskID = MxDataUtility.TryGetValueFromReader(reader, "TaskID", Long.MinValue)
        _description = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Description", Nothing)
        _roleID = MxDataUtility.TryGetValueFromReader(reader, "RoleID", Long.MinValue)
        _actionLink = MxDataUtility.TryGetValueFromReader(Of String)(reader, "ActionLink", Nothing)
        _notificationID = MxDataUtility.TryGetValueFromReader(reader, "NotificationID", Long.MinValue)
        _taskParentID = MxDataUtility.TryGetValueFromReader(reader, "TaskParentID", Long.MinValue)
        _repeatEnabled = MxDataUtility.TryGetValueFromReader(reader, "RepeatEnabled", False)
        _rollbackDisabled = MxDataUtility.TryGetValueFromReader(reader, "RollbackDisabled", False)
        _confirmComplete = MxDataUtility.TryGetValueFromReader(reader, "ConfirmComplete", False)
        _scheduleID = MxDataUtility.TryGetValueFromReader(reader, "ScheduleID", Long.MinValue)
        _notCompleteMessage = MxDataUtility.TryGetValueFromReader(Of String)(reader, "NotCompleteMessage", Nothing)
        _isHolder = MxDataUtility.TryGetValueFromReader(reader, "IsHolder", False)
        _startTime = MxDataUtility.TryGetValueFromReader(Of String)(reader, "StartTime", Nothing)
        _endTime = MxDataUtility.TryGetValueFromReader(Of String)(reader, "EndTime", Nothing)
        _runOnce = MxDataUtility.TryGetValueFromReader(reader, "RunOnce", False)
        _disableClickAfterComplete = MxDataUtility.TryGetValueFromReader(reader, "DisableClickAfterComplete", False)
        _newBrowserWindow = MxDataUtility.TryGetValueFromReader(reader, "NewBrowserWindow", False)
        _reportInDashboard = MxDataUtility.TryGetValueFromReader(reader, "ReportInDashboard", False)

        ' Pass False for closeAfterRead when more rows will be read from the same reader;
        ' otherwise it is closed here.
        If closeAfterRead Then
            reader.Close()
        End If

    End Sub

    ''' <summary>
    ''' Takes the same keys as the reader constructor, but strings default to String.Empty rather
    ''' than Nothing, matching Empty.
    ''' </summary>
    Public Sub New(ByVal dictionary As IDictionary)

        _taskID = MxDataUtility.TryGetValueFromDictionary(dictionary, "TaskID", Long.MinValue)
        _description = MxDataUtility.TryGetValueFromDictionary(dictionary, "Description", String.Empty)
        _roleID = MxDataUtility.TryGetValueFromDictionary(dictionary, "RoleID", Long.MinValue)
        _actionLink = MxDataUtility.TryGetValueFromDictionary(dictionary, "ActionLink", String.Empty)
        _notificationID = MxDataUtility.TryGetValueFromDictionary(dictionary, "NotificationID", Long.MinValue)
        _taskParentID = MxDataUtility.TryGetValueFromDictionary(dictionary, "TaskParentID", Long.MinValue)
        _repeatEnabled = MxDataUtility.TryGetValueFromDictionary(dictionary, "RepeatEnabled", False)
        _rollbackDisabled = MxDataUtility.TryGetValueFromDictionary(dictionary, "RollbackDisabled", False)
        _confirmComplete = MxDataUtility.TryGetValueFromDictionary(dictionary, "ConfirmComplete", False)
        _scheduleID = MxDataUtility.TryGetValueFromDictionary(dictionary, "ScheduleID", Long.MinValue)
        _notCompleteMessage = MxDataUtility.TryGetValueFromDictionary(dictionary, "NotCompleteMessage", String.Empty)
        _isHolder = MxDataUtility.TryGetValueFromDictionary(dictionary, "IsHolder", False)
        _startTime = MxDataUtility.TryGetValueFromDictionary(dictionary, "StartTime", String.Empty)
        _endTime = MxDataUtility.TryGetValueFromDictionary(dictionary, "EndTime", String.Empty)
        _runOnce = MxDataUtility.TryGetValueFromDictionary(dictionary, "RunOnce", False)
        _disableClickAfterComplete = MxDataUtility.TryGetValueFromDictionary(dictionary, "DisableClickAfterComplete", False)
        _newBrowserWindow = MxDataUtility.TryGetValueFromDictionary(dictionary, "NewBrowserWindow", False)
        _reportInDashboard = MxDataUtility.TryGetValueFromDictionary(dictionary, "ReportInDashboard", False)

    End Sub

#End Region

#Region "Functions and Subs"

    ' Items property
    ' A convenience property that builds a collection of all the
    ' business object's properties and their values and returns them as a dictionary.

    <System.Xml.Serialization.XmlIgnore()> _
    Public Overrides ReadOnly Property Items As Dictionary(Of String, Object)
        Get

            ' Filled in the same key order as PropertyInformation; Add throws on a repeated key,
            ' so each of the eighteen names must stay unique. Long and Boolean values are boxed
            ' when added, so the dictionary shows the fields only as they were at build time,
            ' which is why every setter resets _items.
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)
                _items.Add("TaskID", _taskID)
                _items.Add("Description", _description)
                _items.Add("RoleID", _roleID)
                _items.Add("ActionLink", _actionLink)
                _items.Add("NotificationID", _notificationID)
                _items.Add("TaskParentID", _taskParentID)
                _items.Add("RepeatEnabled", _repeatEnabled)
                _items.Add("RollbackDisabled", _rollbackDisabled)
                _items.Add("ConfirmComplete", _confirmComplete)
                _items.Add("ScheduleID", _scheduleID)
                _items.Add("NotCompleteMessage", _notCompleteMessage)
                _items.Add("IsHolder", _isHolder)
                _items.Add("StartTime", _startTime)
                _items.Add("EndTime", _endTime)
                _items.Add("RunOnce", _runOnce)
                _items.Add("DisableClickAfterComplete", _disableClickAfterComplete)
                _items.Add("NewBrowserWindow", _newBrowserWindow)
                _items.Add("ReportInDashboard", _reportInDashboard)

            End If

            ' The same dictionary object is returned on every read until a setter runs.
            Return _items

        End Get
    End Property
    ''' <summary>
    ''' Nothing after construction and after any setter; filled only by Items.
    ''' </summary>
    Private _items As Dictionary(Of String, Object) = Nothing

    ''' <summary>
    ''' One instance shared by every caller of Empty, hidden from debugger views like the instance
    ''' fields.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private Shared _empty As WorkflowTask

    Public Shared ReadOnly Property Empty As WorkflowTask
        Get

            ' Built on the first read only. Each assignment runs a setter, which also clears this
            ' instance's _items, so Items on Empty reflects these values. Later reads return this
            ' same object, so a caller that changes it changes Empty for everyone.
            If _empty Is Nothing Then
                _empty = New WorkflowTask()

                With _empty
                    .TaskID = Long.MinValue
                    .Description = String.Empty
                    .RoleID = Long.MinValue
                    .ActionLink = String.Empty
                    .NotificationID = Long.MinValue
                    .TaskParentID = Long.MinValue
                    .RepeatEnabled = False
                    .RollbackDisabled = False
                    .ConfirmComplete = False
                    .ScheduleID = Long.MinValue
                    .NotCompleteMessage = String.Empty
                    .IsHolder = False
                    .StartTime = String.Empty
                    .EndTime = String.Empty
                    .RunOnce = False
                    .DisableClickAfterComplete = False
                    .NewBrowserWindow = False
                    .ReportInDashboard = False
                End With
            End If

            Return _empty
        End Get
    End Property

    ''' <summary>
    ''' Shared Shadows hides any base member of the same name: calls through the WorkflowTask name
    ''' reach this version, while calls through the base type name reach the base one. Each call
    ''' builds a new collection by reflection; Type.GetProperty returns Nothing when no public
    ''' property has the given name, so renaming a property without editing its string here puts
    ''' Nothing in the collection.
    ''' </summary>
    Public Shared Shadows Function PropertyInformation() As PropertyInfoCollection

        Dim pic As New PropertyInfoCollection

        Dim t As Type = GetType(WorkflowTask)

        ' Entries follow the same order as the Items keys and the constructor parameters.
        pic.Add(t.GetProperty("TaskID"))
        pic.Add(t.GetProperty("Description"))
        pic.Add(t.GetProperty("RoleID"))
        pic.Add(t.GetProperty("ActionLink"))
        pic.Add(t.GetProperty("NotificationID"))
        pic.Add(t.GetProperty("TaskParentID"))
        pic.Add(t.GetProperty("RepeatEnabled"))
        pic.Add(t.GetProperty("RollbackDisabled"))
        pic.Add(t.GetProperty("ConfirmComplete"))
        pic.Add(t.GetProperty("ScheduleID"))
        pic.Add(t.GetProperty("NotCompleteMessage"))
        pic.Add(t.GetProperty("IsHolder"))
        pic.Add(t.GetProperty("StartTime"))
        pic.Add(t.GetProperty("EndTime"))
        pic.Add(t.GetProperty("RunOnce"))
        pic.Add(t.GetProperty("DisableClickAfterComplete"))
        pic.Add(t.GetProperty("NewBrowserWindow"))
        pic.Add(t.GetProperty("ReportInDashboard"))

        Return pic

    End Function

    ''' <summary>
    ''' Delegates to PropertyInformation, so both methods yield the same eighteen properties in the
    ''' same order, and each call still builds a new collection.
    ''' </summary>
    Public Shared Shadows Function ReaderPropertyInformation() As PropertyInfoCollection
        Return PropertyInformation()
    End Function

#End Region

End Class
