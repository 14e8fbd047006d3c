''' <summary>The interface to the LiveLink Core</summary>
Public Interface ILiveLinkCore
    ''' <summary>Raise restart event</summary>
    Event RestartEvent(sender As Object, args As EventArgs)
    ''' <summary>Raise shutdown event</summary>
    Event ShutdownEvent(sender As Object, args As EventArgs)
    ''' <summary>Raise version update event </summary>
    Event VersionUpdateEvent(sender As Object, updateArgs As VersionUpdateEventArgs)
    ''' <summary>Raise ping event </summary>
    Event PingStatusEvent(sender As Object, pingArgs As PingEventArgs)
    ''' <summary>Raise import event </summary>
    Event ImportBeginEvent(sender As Object, importArgs As ImportEventArgs)
    ''' <summary>Raise import message event </summary>
    Event ImportMessageEvent(sender As Object, importArgs As ImportEventArgs)
    ''' <summary>Raise import complete event </summary>
    Event ImportCompleteEvent(sender As Object, importArgs As ImportEventArgs)
    ''' <summary>raise send begin event </summary>
    Event SendBeginEvent(sender As Object, args As EventArgs)
    ''' <summary>Raise send complete event </summary>
    Event SendCompleteEvent(sender As Object, args As EventArgs)
    ''' <summary>Raise process date updated event </summary>
    Event ProcessDateChangedEvent(sender As Object, args As ProcessDateEventArgs)
    ''' <summary>Raise access event </summary>
    Event AccessEvent(sender As Object, args As AccessEventArgs)

    ''' <summary>Raise flow changed event</summary>
    Event FlowChangedEvent(sender As Object, args As EventArgs)

    ''' <summary>Initialised and ready to run </summary>
    ReadOnly Property Initialised As Boolean
    ''' <summary>Live Link ID</summary>
    ReadOnly Property LiveLinkID As String
    ''' <summary>Current session key value </summary>
    ReadOnly Property SessionKey As String
    ''' <summary>List of entities to send data for </summary>
    ReadOnly Property StoreList As List(Of EntityListItem)
    ''' <summary>List of import configurations </summary>
    ReadOnly Property ImportConfigurationList As Dictionary(Of LiveLinkImportType, ILiveLinkImportConfiguration)
    ''' <summary>Get import type enabled</summary>
    ReadOnly Property ImportEnabled(importType As LiveLinkImportType) As Boolean
    ''' <summary>Configured proxy object for use where local settings cause isues</summary>
    ReadOnly Property Proxy As Net.IWebProxy
    ''' <summary>Name of current entity</summary>
    ReadOnly Property EntityName As String
    ''' <summary>ID of current entity</summary>
    ReadOnly Property EntityID As Long
    ''' <summary>Ping site flag </summary>
    Property PingEnabled As Boolean
    ''' <summary>Process date </summary>
    Property ProcessDate As Date
    ''' <summary>Flow test timer elapse (in seconds) </summary>
    Property FlowInterval As Integer
    ''' <summary>Load entity awake check interval</summary>
    Property AwakeInterval As Integer
    ''' <summary>Delayed Initialise to autostart import services</summary>
    Sub DelayedInitialiseAutoStart()
    ''' <summary> Initialise LiveLink</summary>
    Function Initialise() As Boolean
    ''' <summary>Start live link Services</summary>
    Sub Start()
    ''' <summary>Stop service</summary>
    Sub [Stop]()
    ''' <summary>Cancel current processing</summary>
    Sub CancelProcesing()
    ''' <summary>Start import processing immediately</summary>
    Sub ForceProcessing()
    ''' <summary>Send available data </summary>
    Sub SendData()
    ''' <summary>Send system information for current entity</summary>
    Sub SendSystemInfo()
    ''' <summary>Retrieve a message</summary>
    Sub RetrieveMessage()
    ''' <summary>Refresh the EntityID by requesting from server </summary>
    Sub RefreshEntityID()
    ''' <summary>Refresh the SiteConfiguration from server</summary>
    Sub RefreshConfiguration()
    ''' <summary>Recreate the LiveLink ID value</summary>
    Function RecreateLiveLinkID() As Boolean
    ''' <summary>Force import poll</summary>
    Sub ForceImport()
    ''' <summary>Force import poll</summary>
    Sub ForceImport(importType As LiveLinkImportType)
    ''' <summary>Toggle enabled state and polling for specified import type </summary>
    ''' <param name="importType"></param>
    ''' <param name="enabled"></param>
    Sub ToggleImportEnabled(importType As LiveLinkImportType, enabled As Boolean)
    ''' <summary>Get a lease </summary>
    Sub GetLease(Optional siteNotConfiguredBackOff As Boolean = True)
    ''' <summary>Sync local users</summary>
    Function SyncLocalUsers() As Boolean
    ''' <summary>Raise alert when lease expires or fails to refresh</summary>
    Sub ExpireLease()
    ''' <summary>Send an error log entry for current entity</summary>
    Function SendErrorLogInfo(messageName As String, messageDescription As String) As Boolean
    ''' <summary>Send startup information for current entity</summary>
    Function SendStartupInfo() As Boolean
    ''' <summary>Create or update the local database</summary>
    Sub SetupDatabase()
    ''' <summary>Apply the configured security protocol to the service point manager</summary>
    Sub InitialiseServicePointManagerSecurityProtocol()
    ''' <summary>Initialise the SignalR client</summary>
    Sub InitialiseSignalR(getLease As Action)
    ''' <summary>Set the proxy the SignalR client uses</summary>
    Sub SetSignalRProxy(myProxy As Net.IWebProxy)
    ''' <summary>Start the SignalR client</summary>
    Sub SignalRStart()
    ''' <summary>Stop the SignalR client</summary>
    Sub SignalRStop()
    ''' <summary>Pass the current lease to the SignalR client</summary>
    Sub SetSignalRLease(sessionKey As String)
    ''' <summary>Initialise the local SignalR hub</summary>
    Sub InitialiseSignalRHub(getLease As Action)
    ''' <summary>Broadcast the lease to the clients of the local hub</summary>
    Sub BroadcastLease(livelinkId As String, sessionKey As String)
End Interface
