' Holds one record of twenty typed fields, filled from explicit arguments, the current row of a
' data reader, a dictionary, or another instance. Every property setter discards the cached Items
' dictionary, so the next Items read rebuilds it from current field values. The reader and
' dictionary constructors pass sentinel fallbacks (Long.MinValue, Integer.MinValue,
' MxConstants.DATETIME_NULL, False), which are the markers the shared Empty instance is given. For
' strings, the reader constructor falls back to Nothing where the dictionary constructor and Empty
' use String.Empty. PropertyInformation lists the same twenty properties by reflection for the
' list's data reader.
Imports RENVATEC.Utilities
Imports System.Xml.Serialization
Imports System.ComponentModel

''' <summary>
''' Marked Serializable for runtime serialization; the base MxBusinessObject declares the Items
''' property overridden here.
''' </summary>
<Serializable()> _
Public Class WorkflowTaskInstance
   Inherits MxBusinessObject

   ''' <summary>
   ''' Every property follows this pattern: the getter returns the backing field, and the setter
   ''' stores the value and sets _items to Nothing, forcing the next Items read to rebuild. The
   ''' properties are Overridable, so an override that skips the base setter leaves the Items cache
   ''' holding old values.
   ''' </summary>
   Public Overridable Property [WorkFlowStatusID] As Long
      Get
         Return _workFlowStatusID
      End Get
      Set(value As Long)
         _workFlowStatusID = value
         _items = Nothing
      End Set
   End Property
   ''' <summary>
   ''' DebuggerBrowsable Never hides the backing field from debugger variable windows, so each value
   ''' shows once, under its property.
   ''' </summary>
   <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _workFlowStatusID As Long


   Public Overridable Property [TaskID] As Long
      Get
         Return _taskID
      End Get
      Set(value As Long)
         _taskID = value
         _items = Nothing
      End Set
   End Property
   <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _taskID As Long


   Public Overridable Property [InstanceID] As Long
      Get
         Return _instanceID
      End Get
      Set(value As Long)
         _instanceID = value
         _items = Nothing
      End Set
   End Property
   <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _instanceID As Long


   Public Overridable Property [StatusID] As Integer
      Get
         Return _statusID
      End Get
      Set(value As Integer)
         _statusID = value
         _items = Nothing
      End Set
   End Property
   <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _statusID As Integer


   ''' <summary>
   ''' Override, OverrideReason and OverrideUserID are independent fields; nothing in this class
   ''' ties the reason or user to Override being True.
   ''' </summary>
   Public Overridable Property [Override] As Boolean
      Get
         Return _override
      End Get
      Set(value As Boolean)
         _override = value
         _items = Nothing
      End Set
   End Property
   <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _override As Boolean


   Public Overridable Property [OverrideReason] As String
      Get
         Return _overrideReason
      End Get
      Set(value As String)
         _overrideReason = value
         _items = Nothing
      End Set
   End Property
   <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _overrideReason As String


   Public Overridable Property [OverrideUserID] As Long
      Get
         Return _overrideUserID
      End Get
      Set(value As Long)
         _overrideUserID = value
         _items = Nothing
      End Set
   End Property
   <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _overrideUserID As Long


   Public Overridable Property [UserID] As Long
      Get
         Return _userID
      End Get
      Set(value As Long)
         _userID = value
         _items = Nothing
      End Set
   End Property
   <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _userID As Long


   ''' <summary>
   ''' ActionDate, StartTime and EndTime take MxConstants.DATETIME_NULL as their no-value marker in
   ''' the reader, dictionary and Empty paths, not the Date default the parameterless constructor
   ''' leaves.
   ''' </summary>
   Public Overridable Property [ActionDate] As Date
      Get
         Return _actionDate
      End Get
      Set(value As Date)
         _actionDate = value
         _items = Nothing
      End Set
   End Property
   <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _actionDate As Date


   Public Overridable Property [StartTime] As Date
      Get
         Return _startTime
      End Get
      Set(value As Date)
         _startTime = value
         _items = Nothing
      End Set
   End Property
   <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _startTime As Date


   Public Overridable Property [EndTime] As Date
      Get
         Return _endTime
      End Get
      Set(value As Date)
         _endTime = value
         _items = Nothing
      End Set
   End Property
   <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _endTime As Date


   Public Overridable Property [WorkFlowStatusParentID] As Long
      Get
         Return _workFlowStatusParentID
      End Get
      Set(value As Long)
         _workFlowStatusParentID = value
         _items = Nothing
      End Set
   End Property
   <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _workFlowStatusParentID As Long


   Public Overridable Property [ConfirmComplete] As Boolean
      Get
         Return _confirmComplete
      End Get
      Set(value As Boolean)
         _confirmComplete = value
         _items = Nothing
      End Set
   End Property
   <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _confirmComplete As Boolean


   ''' <summary>
   ''' PropertyInformation looks properties up with case-sensitive reflection, so the lower-case
   ''' names scheduleID and isHolder must be matched exactly there; the reader, dictionary and Items
   ''' keys use the same spelling.
   ''' </summary>
   Public Overridable Property [scheduleID] As Long
      Get
         Return _scheduleID
      End Get
      Set(value As Long)
         _scheduleID = value
         _items = Nothing
      End Set
   End Property
   <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _scheduleID As Long


   Public Overridable Property [isHolder] As Boolean
      Get
         Return _isHolder
      End Get
      Set(value As Boolean)
         _isHolder = value
         _items = Nothing
      End Set
   End Property
   <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _isHolder As Boolean


   Public Overridable Property [ActionItemID] As Long
      Get
         Return _actionItemID
      End Get
      Set(value As Long)
         _actionItemID = value
         _items = Nothing
      End Set
   End Property
   <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _actionItemID As Long


   ''' <summary>
   ''' HolderStartTime and HolderEndTime are kept as strings, unlike StartTime and EndTime, and this
   ''' class does no parsing or checking of them.
   ''' </summary>
   Public Overridable Property [HolderStartTime] As String
      Get
         Return _holderStartTime
      End Get
      Set(value As String)
         _holderStartTime = value
         _items = Nothing
      End Set
   End Property
   <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _holderStartTime As String


   Public Overridable Property [HolderEndTime] As String
      Get
         Return _holderEndTime
      End Get
      Set(value As String)
         _holderEndTime = value
         _items = Nothing
      End Set
   End Property
   <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _holderEndTime As String


   Public Overridable Property [TaskDescription] As String
      Get
         Return _taskDescription
      End Get
      Set(value As String)
         _taskDescription = value
         _items = Nothing
      End Set
   End Property
   <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _taskDescription As String


   Public Overridable Property [EntityID] As Long
      Get
         Return _entityID
      End Get
      Set(value As Long)
         _entityID = value
         _items = Nothing
      End Set
   End Property
   <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _entityID As Long


   ''' <summary>
   ''' Leaves every field at its language default (0, False, Nothing, Date.MinValue) rather than at
   ''' the markers Empty uses; Empty starts from this and then sets each property.
   ''' </summary>
   Public Sub New()
   End Sub

   ''' <summary>
   ''' Assigns the fields directly with no checks; _items needs no clearing because it is still
   ''' Nothing on a new object.
   ''' </summary>
   Public Sub New(ByVal workFlowStatusID As Long, ByVal taskID As Long, ByVal instanceID As Long, ByVal statusID As Integer, ByVal [override] As Boolean, ByVal overrideReason As String, ByVal overrideUserID As Long, ByVal userID As Long, ByVal actionDate As Date, ByVal startTime As Date, ByVal endTime As Date, ByVal workFlowStatusParentID As Long, ByVal confirmComplete As Boolean, ByVal scheduleID As Long, ByVal isHolder As Boolean, ByVal actionItemID As Long, ByVal holderStartTime As String, ByVal holderEndTime As String, ByVal taskDescription As String, ByVal entityID As Long)
      _workFlowStatusID = workFlowStatusID
      _taskID = taskID
      _instanceID = instanceID
      _statusID = statusID
      _override = [override]
      _overrideReason = overrideReason
      _overrideUserID = overrideUserID
      _userID = userID
      _actionDate = actionDate
      _startTime = startTime
      _endTime = endTime
      _workFlowStatusParentID = workFlowStatusParentID
      _confirmComplete = confirmComplete
      _scheduleID = scheduleID
      _isHolder = isHolder
      _actionItemID = actionItemID
      _holderStartTime = holderStartTime
      _holderEndTime = holderEndTime
      _taskDescription = taskDescription
      _entityID = entityID
   End Sub

   ''' <summary>
   ''' Reads only the row the reader is already positioned on and never calls Read, so the caller
   ''' must advance it first. With closeAfterRead True (the default) the reader is closed
   ''' afterwards, which is why WorkflowTaskInstanceList passes False while looping over rows.
   ''' </summary>
   Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
      _workFlowStatusID = MxDataUtility.TryGetValueFromReader(reader, "WorkFlowStatusID", Long.MinValue)
      _taskID = MxDataUtility.TryGetValueFromReader(reader, "TaskID", Long.MinValue)
      _instanceID = MxDataUtility.TryGetValueFromReader(reader, "InstanceID", Long.MinValue)
      _statusID = MxDataUtility.TryGetValueFromReader(reader, "StatusID", Integer.MinValue)
      _override = MxDataUtility.TryGetValueFromReader(reader, "Override", False)
      ' Of String is given explicitly because the Nothing fallback carries no type for the generic
      ' call to infer from.
      _overrideReason = MxDataUtility.TryGetValueFromReader(Of String)(reader, "OverrideReason", Nothing)
      _overrideUserID = MxDataUtility.TryGetValueFromReader(reader, "OverrideUserID", Long.MinValue)
      _userID = MxDataUtility.TryGetValueFromReader(reader, "UserID", Long.MinValue)
      _actionDate = MxDataUtility.TryGetValueFromReader(reader, "ActionDate", MxConstants.DATETIME_NULL)
      _startTime = MxDataUtility.TryGetValueFromReader(reader, "StartTime", MxConstants.DATETIME_NULL)
      _endTime = MxDataUtility.TryGetValueFromReader(reader, "EndTime", MxConstants.DATETIME_NULL)
      _workFlowStatusParentID = MxDataUtility.TryGetValueFromReader(reader, "WorkFlowStatusParentID", Long.MinValue)
      _confirmComplete = MxDataUtility.TryGetValueFromReader(reader, "ConfirmComplete", False)
      _scheduleID = MxDataUtility.TryGetValueFromReader(reader, "scheduleID", Long.MinValue)
      _isHolder = MxDataUtility.TryGetValueFromReader(reader, "isHolder", False)
      _actionItemID = MxDataUtility.TryGetValueFromReader(reader, "ActionItemID", Long.MinValue)
      _holderStartTime = MxDataUtility.TryGetValueFromReader(Of String)(reader, "HolderStartTime", Nothing)
      _holderEndTime = MxDataUtility.TryGetValueFromReader(Of String)(reader, "HolderEndTime", Nothing)
      _taskDescription = MxDataUtility.TryGetValueFromReader(Of String)(reader, "TaskDescription", Nothing)
      _entityID = MxDataUtility.TryGetValueFromReader(reader, "EntityID", Long.MinValue)
      If closeAfterRead Then reader.Close()
   End Sub

   ''' <summary>
   ''' Uses the same keys and non-string fallbacks as the reader constructor, but strings fall back
   ''' to String.Empty, and the dictionary is left untouched.
   ''' </summary>
   Public Sub New(ByVal dictionary As IDictionary)
      _workFlowStatusID = MxDataUtility.TryGetValueFromDictionary(dictionary, "WorkFlowStatusID", Long.MinValue)
      _taskID = MxDataUtility.TryGetValueFromDictionary(dictionary, "TaskID", Long.MinValue)
      _instanceID = MxDataUtility.TryGetValueFromDictionary(dictionary, "InstanceID", Long.MinValue)
      _statusID = MxDataUtility.TryGetValueFromDictionary(dictionary, "StatusID", Integer.MinValue)
      _override = MxDataUtility.TryGetValueFromDictionary(dictionary, "Override", False)
      _overrideReason = MxDataUtility.TryGetValueFromDictionary(dictionary, "OverrideReason", String.Empty)
      _overrideUserID = MxDataUtility.TryGetValueFromDictionary(dictionary, "OverrideUserID", Long.MinValue)
      _userID = MxDataUtility.TryGetValueFromDictionary(dictionary, "UserID", Long.MinValue)
      _actionDate = MxDataUtility.TryGetValueFromDictionary(dictionary, "ActionDate", MxConstants.DATETIME_NULL)
      _startTime = MxDataUtility.TryGetValueFromDictionary(dictionary, "StartTime", MxConstants.DATETIME_NULL)
      _endTime = MxDataUtility.TryGetValueFromDictionary(dictionary, "EndTime", MxConstants.DATETIME_NULL)
      _workFlowStatusParentID = MxDataUtility.TryGetValueFromDictionary(dictionary, "WorkFlowStatusParentID", Long.MinValue)
      _confirmComplete = MxDataUtility.TryGetValueFromDictionary(dictionary, "ConfirmComplete", False)
      _scheduleID = MxDataUtility.TryGetValueFromDictionary(dictionary, "scheduleID", Long.MinValue)
      _isHolder = MxDataUtility.TryGetValueFromDictionary(dictionary, "isHolder", False)
      _actionItemID = MxDataUtility.TryGetValueFromDictionary(dictionary, "ActionItemID", Long.MinValue)
      _holderStartTime = MxDataUtility.TryGetValueFromDictionary(dictionary, "HolderStartTime", String.Empty)
      _holderEndTime = MxDataUtility.TryGetValueFromDictionary(dictionary, "HolderEndTime", String.Empty)
      _taskDescription = MxDataUtility.TryGetValueFromDictionary(dictionary, "TaskDescription", String.Empty)
      _entityID = MxDataUtility.TryGetValueFromDictionary(dictionary, "EntityID", Long.MinValue)
   End Sub

   ''' <summary>
   ''' Copies through the properties rather than the fields, so any overriding setters run and each
   ''' assignment clears _items on the new object. Strings end up shared by reference, but .NET
   ''' strings are immutable, so later property changes on either object don't affect the other. A
   ''' Nothing source raises NullReferenceException on the first line.
   ''' </summary>
   Public Sub New(ByVal source As WorkflowTaskInstance)
      [WorkFlowStatusID] = source.[WorkFlowStatusID]
      [TaskID] = source.[TaskID]
      [InstanceID] = source.[InstanceID]
      [StatusID] = source.[StatusID]
      [Override] = source.[Override]
      [OverrideReason] = source.[OverrideReason]
      [OverrideUserID] = source.[OverrideUserID]
      [UserID] = source.[UserID]
      [ActionDate] = source.[ActionDate]
      [StartTime] = source.[StartTime]
      [EndTime] = source.[EndTime]
      [WorkFlowStatusParentID] = source.[WorkFlowStatusParentID]
      [ConfirmComplete] = source.[ConfirmComplete]
      [scheduleID] = source.[scheduleID]
      [isHolder] = source.[isHolder]
      [ActionItemID] = source.[ActionItemID]
      [HolderStartTime] = source.[HolderStartTime]
      [HolderEndTime] = source.[HolderEndTime]
      [TaskDescription] = source.[TaskDescription]
      [EntityID] = source.[EntityID]
   End Sub

   ''' <summary>
   ''' XmlIgnore keeps XmlSerializer away from the dictionary, which it cannot serialize; the values
   ''' reach XML through the public read-write properties instead.
   ''' </summary>
   <XmlIgnore()> _
   Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
      Get
         ' Built on the first read after construction or after any setter call, then the same
         ' instance is returned. Its values are snapshots taken here, so edits to the dictionary
         ' are not written back to the fields and are lost when a setter next clears it.
         If _items Is Nothing Then
            _items = New Dictionary(Of String, Object)
            ' Keys and order match PropertyInformation; Add throws ArgumentException on a
            ' duplicate key, so each name may appear only once.
            _items.Add("WorkFlowStatusID", _workFlowStatusID)
            _items.Add("TaskID", _taskID)
            _items.Add("InstanceID", _instanceID)
            _items.Add("StatusID", _statusID)
            _items.Add("Override", _override)
            _items.Add("OverrideReason", _overrideReason)
            _items.Add("OverrideUserID", _overrideUserID)
            _items.Add("UserID", _userID)
            _items.Add("ActionDate", _actionDate)
            _items.Add("StartTime", _startTime)
            _items.Add("EndTime", _endTime)
            _items.Add("WorkFlowStatusParentID", _workFlowStatusParentID)
            _items.Add("ConfirmComplete", _confirmComplete)
            _items.Add("scheduleID", _scheduleID)
            _items.Add("isHolder", _isHolder)
            _items.Add("ActionItemID", _actionItemID)
            _items.Add("HolderStartTime", _holderStartTime)
            _items.Add("HolderEndTime", _holderEndTime)
            _items.Add("TaskDescription", _taskDescription)
            _items.Add("EntityID", _entityID)
         End If
         Return _items
      End Get
   End Property
   ''' <summary>
   ''' Cache for Items; Nothing means not yet built or cleared by a setter.
   ''' </summary>
   Private _items As Dictionary(Of String, Object)

   ''' <summary>
   ''' Created on first access and then returned on every call, so all callers share one instance
   ''' and a property set on it is seen by all of them.
   ''' </summary>
   Public Shared ReadOnly Property Empty() As WorkflowTaskInstance
      Get
         If _empty Is Nothing Then
            _empty = New WorkflowTaskInstance()
            With _empty
               .[WorkFlowStatusID] = Long.MinValue
               .[TaskID] = Long.MinValue
               .[InstanceID] = Long.MinValue
               .[StatusID] = Integer.MinValue
               .[Override] = False
               .[OverrideReason] = String.Empty
               .[OverrideUserID] = Long.MinValue
               .[UserID] = Long.MinValue
               .[ActionDate] = MxConstants.DATETIME_NULL
               .[StartTime] = MxConstants.DATETIME_NULL
               .[EndTime] = MxConstants.DATETIME_NULL
               .[WorkFlowStatusParentID] = Long.MinValue
               .[ConfirmComplete] = False
               .[scheduleID] = Long.MinValue
               .[isHolder] = False
               .[ActionItemID] = Long.MinValue
               .[HolderStartTime] = String.Empty
               .[HolderEndTime] = String.Empty
               .[TaskDescription] = String.Empty
               .[EntityID] = Long.MinValue
            End With
         End If
         Return _empty
      End Get
   End Property

   ''' <summary>
   ''' Backing store for Empty, Nothing until its first access.
   ''' </summary>
   <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private Shared _empty As WorkflowTaskInstance

   ''' <summary>
   ''' Builds a new collection on each call, listing the twenty properties in Items order.
   ''' Type.GetProperty matches names case-sensitively and returns Nothing for a name with no match,
   ''' so these strings must follow any property rename.
   ''' </summary>
   Public Shared Function PropertyInformation() As PropertyInfoCollection
      Dim info As New PropertyInfoCollection
      Dim objectType As Type = GetType(WorkflowTaskInstance)
      info.Add(objectType.GetProperty("WorkFlowStatusID"))
      info.Add(objectType.GetProperty("TaskID"))
      info.Add(objectType.GetProperty("InstanceID"))
      info.Add(objectType.GetProperty("StatusID"))
      info.Add(objectType.GetProperty("Override"))
      info.Add(objectType.GetProperty("OverrideReason"))
      info.Add(objectType.GetProperty("OverrideUserID"))
      info.Add(objectType.GetProperty("UserID"))
      info.Add(objectType.GetProperty("ActionDate"))
      info.Add(objectType.GetProperty("StartTime"))
      info.Add(objectType.GetProperty("EndTime"))
      info.Add(objectType.GetProperty("WorkFlowStatusParentID"))
      info.Add(objectType.GetProperty("ConfirmComplete"))
      info.Add(objectType.GetProperty("scheduleID"))
      info.Add(objectType.GetProperty("isHolder"))
      info.Add(objectType.GetProperty("ActionItemID"))
      info.Add(objectType.GetProperty("HolderStartTime"))
      info.Add(objectType.GetProperty("HolderEndTime"))
      info.Add(objectType.GetProperty("TaskDescription"))
      info.Add(objectType.GetProperty("EntityID"))
      Return info
   End Function

   ''' <summary>
   ''' Returns exactly the PropertyInformation list; WorkflowTaskInstanceList.CreateReader hands it
   ''' to MxBusinessObjectDataReader.
   ''' </summary>
   Public Shared Function ReaderPropertyInformation() As PropertyInfoCollection
      Return PropertyInformation()
   End Function
End Class
