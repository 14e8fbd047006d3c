''' <summary>
''' Carries the lease state of a session: a SessionStatus, the time it stays offline until, a
''' session key, version text, an integer entity ID, and a message-waiting flag with a queue number.
''' An instance can be built from explicit values, from the current row of an IDataReader, or from a
''' dictionary keyed by the same names that Items emits. Empty supplies one shared instance holding
''' the fallback values. Items caches the seven fields as name/value pairs, and every property
''' setter discards that cache. PropertyInformation lists the same seven properties by reflection,
''' and ReaderPropertyInformation returns that list.
''' </summary>
<Serializable()> _
Public Class LeaseStatus
    Inherits MxBusinessObject

    ''' <summary>
    ''' Members carry explicit numbers 0 to 3, and Online is 0, which is also the value _status
    ''' holds on a parameterless instance; renumbering a member changes what any stored number maps
    ''' to when the constructors convert it.
    ''' </summary>
    Public Enum SessionStatus
        Online = 0 ' Client has LeaseStatus and is/was communicating with it.
        Offline = 1 ' Client has LeaseStatus but has disconnected.
        OfflineUntil = 2 ' The session has been closed until a specified DateTime.
        AwaitingActivation = 3 ' The session is awaiting activation.
    End Enum

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Sets the fields directly with no checks; _items is still Nothing, so the first Items read
    ''' reflects these values.
    ''' </summary>
    Public Sub New(ByVal status As SessionStatus, _
                   ByVal offLineUntil As DateTime, _
                   ByVal sessionKey As String, _
                   ByVal version As String, _
                   ByVal entityId As Integer, _
                   ByVal messageWaiting As Boolean, _
                   ByVal messageQueueNumber As Integer)
        _status = status
        _offLineUntil = offLineUntil
        _sessionKey = sessionKey
        _version = version
        _entityId = entityId
        _messageWaiting = messageWaiting
        _messageQueueNumber = messageQueueNumber
    End Sub

    ''' <summary>
    ''' Reads the row the reader is already positioned on without calling Read; with the default
    ''' closeAfterRead True the reader is closed after this one row.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, _
                   Optional ByVal closeAfterRead As Boolean = True)
        ' Fallbacks passed here: Online for the status, DATETIME_NULL for the time, Nothing for
        ' both strings, Integer.MinValue for both integers and False for the flag.
        _status = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of SessionStatus)(reader, "Status", LeaseStatus.SessionStatus.Online)
        _offLineUntil = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of DateTime)(reader, "OffLineUntil", RENVATEC.Utilities.MxConstants.DATETIME_NULL)
        _sessionKey = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of String)(reader, "SessionKey", Nothing)
        _version = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of String)(reader, "Version", Nothing)
        _entityId = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "EntityId", Integer.MinValue)
        _messageWaiting = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "MessageWaiting", False)
        _messageQueueNumber = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "MessageQueueNumber", Integer.MinValue)
        If closeAfterRead Then
            reader.Close()
        End If
    End Sub

    ''' <summary>
    ''' Keys are the names Items uses, so an Items dictionary can rebuild a LeaseStatus with equal
    ''' values; the string fallbacks here are String.Empty rather than the Nothing used by the
    ''' reader constructor.
    ''' </summary>
    Public Sub New(ByVal dictionary As IDictionary)
        _status = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of SessionStatus)(dictionary, "Status", SessionStatus.Online)
        _offLineUntil = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of DateTime)(dictionary, "OffLineUntil", RENVATEC.Utilities.MxConstants.DATETIME_NULL)
        _sessionKey = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "SessionKey", String.Empty)
        _version = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Version", String.Empty)
        _entityId = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "EntityId", Integer.MinValue)
        _messageWaiting = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "MessageWaiting", False)
        _messageQueueNumber = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "MessageQueueNumber", Integer.MinValue)
    End Sub

    ''' <summary>
    ''' Kept out of XML serialization because the dictionary is rebuilt from the fields whenever it
    ''' is needed.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()>
    Public Overrides ReadOnly Property Items As System.Collections.Generic.Dictionary(Of String, Object)
        Get
            ' Cached until a setter clears it. For example, setting MessageQueueNumber = 5 clears
            ' the cache, and the next read returns a new dictionary whose "MessageQueueNumber"
            ' entry is 5, alongside the other six current values.
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)
                _items.Add("Status", Me._status)
                _items.Add("OffLineUntil", Me._offLineUntil)
                _items.Add("SessionKey", Me._sessionKey)
                _items.Add("Version", Me._version)
                _items.Add("EntityId", Me._entityId)
                _items.Add("MessageWaiting", Me._messageWaiting)
                _items.Add("MessageQueueNumber", Me._messageQueueNumber)
            End If
            Return _items
        End Get
    End Property

    ''' <summary>
    ''' One lazily created instance is shared by every caller; since its setters are public, a
    ''' change to it would be seen by every later use of Empty.
    ''' </summary>
    Public Shared ReadOnly Property Empty() As LeaseStatus
        Get
            If _empty Is Nothing Then
                _empty = New LeaseStatus()
                With _empty
                    .Status = LeaseStatus.SessionStatus.Online
                    .OffLineUntil = RENVATEC.Utilities.MxConstants.DATETIME_NULL
                    .SessionKey = String.Empty
                    .Version = String.Empty
                    .EntityId = Integer.MinValue
                    .MessageWaiting = False
                    .MessageQueueNumber = Integer.MinValue
                End With
            End If
            Return _empty
        End Get
    End Property

    ''' <summary>
    ''' Shadows the inherited member; each property is found by its name string, so a renamed
    ''' property puts Nothing into this collection until its string is updated.
    ''' </summary>
    Public Shared Shadows Function PropertyInformation() As RENVATEC.Utilities.PropertyInfoCollection
        Dim properties As New RENVATEC.Utilities.PropertyInfoCollection()
        Dim type As Type = GetType(LeaseStatus)
        properties.Add(type.GetProperty("Status"))
        properties.Add(type.GetProperty("OffLineUntil"))
        properties.Add(type.GetProperty("SessionKey"))
        properties.Add(type.GetProperty("Version"))
        properties.Add(type.GetProperty("EntityId"))
        properties.Add(type.GetProperty("MessageWaiting"))
        properties.Add(type.GetProperty("MessageQueueNumber"))
        Return properties
    End Function

    Public Shared Function ReaderPropertyInformation() As RENVATEC.Utilities.PropertyInfoCollection
        Return LeaseStatus.PropertyInformation()
    End Function

#Region " Object Members "

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Dim _status As LeaseStatus.SessionStatus
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Dim _offLineUntil As DateTime
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Dim _sessionKey As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Dim _version As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Dim _entityId As Integer
    ''' <summary>
    ''' The False initializer equals the Boolean default, so a parameterless instance starts with
    ''' MessageWaiting False.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Dim _messageWaiting As Boolean = False
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Dim _messageQueueNumber As Integer
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private Shared _empty As LeaseStatus
    ''' <summary>
    ''' Cache behind Items; Nothing means the next Items read rebuilds it from the seven fields.
    ''' </summary>
    Private _items As Dictionary(Of String, Object)

#End Region

#Region " Object Properties "

    Public Overridable Property Status() As LeaseStatus.SessionStatus
        Get
            Return _status
        End Get
        Set(ByVal value As LeaseStatus.SessionStatus)
            _status = value
            ' reset the items collection
            _items = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Stored independently of Status; setting either one never changes the other.
    ''' </summary>
    Public Overridable Property OffLineUntil() As DateTime
        Get
            Return _offLineUntil
        End Get
        Set(ByVal value As DateTime)
            _offLineUntil = value
            ' reset the items collection
            _items = Nothing
        End Set
    End Property

    Public Overridable Property SessionKey() As String
        Get
            Return _sessionKey
        End Get
        Set(ByVal value As String)
            _sessionKey = value
            ' reset the items collection
            _items = Nothing
        End Set
    End Property

    Public Overridable Property Version() As String
        Get
            Return _version
        End Get
        Set(ByVal value As String)
            _version = value
            ' reset the items collection
            _items = Nothing
        End Set
    End Property

    Public Overridable Property EntityId() As Integer
        Get
            Return _entityId
        End Get
        Set(ByVal value As Integer)
            _entityId = value
            ' reset the items collection
            _items = Nothing
        End Set
    End Property

    Public Overridable Property MessageWaiting() As Boolean
        Get
            Return _messageWaiting
        End Get
        Set(ByVal value As Boolean)
            _messageWaiting = value
            ' reset the items collection
            _items = Nothing
        End Set
    End Property

    Public Overridable Property MessageQueueNumber() As Integer
        Get
            Return _messageQueueNumber
        End Get
        Set(ByVal value As Integer)
            _messageQueueNumber = value
            ' reset the items collection
            _items = Nothing
        End Set
    End Property

#End Region

End Class
