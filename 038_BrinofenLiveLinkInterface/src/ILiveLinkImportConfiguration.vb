''' <summary>
''' ILiveLinkCore.ImportConfigurationList is keyed by ImportType, so it holds at most one
''' configuration per type. Start, Stop and KeepAlive take an Integer entity ID while the core's
''' EntityID is Long. Values above 2147483647 overflow when narrowed.
''' </summary>
Public Interface ILiveLinkImportConfiguration

    ''' <summary>
    ''' ImportConfigurationBase raises this from SetStatusMessage.
    ''' </summary>
    Event StatusMessageEvent(sender As Object, args As ImportEventArgs)
    ''' <summary>
    ''' ImportConfigurationBase raises this from SetProcessDate with its own import type.
    ''' </summary>
    Event ProcessDateUpdateEvent(sender As Object, args As ProcessDateEventArgs)

    ''' <summary>Import type</summary>
    ReadOnly Property ImportType As LiveLinkImportType
    ''' <summary>Enabled</summary>
    ReadOnly Property Enabled As Boolean
    ''' <summary>Poll interval</summary>
    ReadOnly Property PollInterval As Integer
    ''' <summary>Last poll time</summary>
    Property LastPoll As Date
    ''' <summary>Flag whether first Poll Complete </summary>
    Property FirstPollComplete As Boolean
    ''' <summary>Flag whether gateway interface is enabled </summary>
    Property GatewayEnabled As Boolean
    ''' <summary>Set status message</summary>
    ''' <param name="status"></param>
    Sub SetStatusMessage(status As String)
    ''' <summary>Set process date </summary>
    ''' <param name="processDate"></param>
    Sub SetProcessDate(processDate As Date)
    ''' <summary>Start polling </summary>
    ''' <param name="entityID"></param>
    ''' <param name="sessionKey"></param>
    ''' <param name="identity"></param>
    ''' <returns></returns>
    Function Start(entityID As Integer, sessionKey As String, identity As String) As Boolean
    ''' <summary>Stop polling </summary>
    ''' <param name="entityID"></param>
    ''' <returns></returns>
    Function [Stop](entityID As Integer) As Boolean

    ''' <summary>Keep alive entity</summary>
    ''' <param name="entityID"></param>
    ''' <returns></returns>
    Function KeepAlive(entityID As Integer) As Boolean

End Interface
