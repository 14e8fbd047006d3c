''' <summary>
''' Base for import configurations. Subclasses fill the protected fields. LastPoll starts at
''' DateTime.MinValue and FirstPollComplete starts at False until a poll is recorded.
''' </summary>
Public MustInherit Class ImportConfigurationBase
    Implements ILiveLinkImportConfiguration

    ''' <summary>Type of import </summary>
    Protected _importType As LiveLinkImportType
    ''' <summary>Flag whether import is enabled </summary>
    Protected _enabled As Boolean
    ''' <summary>
    ''' Unlike Enabled, this can also be changed from outside through GatewayEnabled.
    ''' </summary>
    Protected _gatewayEnabled As Boolean

    ''' <summary>Last import poll DateTime </summary>
    Protected _lastPoll As DateTime = DateTime.MinValue
    ''' <summary>Flag whether first poll has been done </summary>
    Protected _firstPollComplete As Boolean = False
    ''' <summary>Poll interval </summary>
    Protected _pollInterval As Integer
    ''' <summary>Import type</summary>
    Public ReadOnly Property ImportType As LiveLinkImportType Implements ILiveLinkImportConfiguration.ImportType
        Get
            Return _importType
        End Get
    End Property
    ''' <summary>Enabled</summary>
    Public ReadOnly Property Enabled As Boolean Implements ILiveLinkImportConfiguration.Enabled
        Get
            Return _enabled
        End Get
    End Property
    ''' <summary>Poll interval</summary>
    Public ReadOnly Property PollInterval As Integer Implements ILiveLinkImportConfiguration.PollInterval
        Get
            Return _pollInterval
        End Get
    End Property
    ''' <summary>Flag whether first Poll Complete </summary>
    Public Property FirstPollComplete As Boolean Implements ILiveLinkImportConfiguration.FirstPollComplete
        Get
            Return _firstPollComplete
        End Get
        Set(value As Boolean)
            _firstPollComplete = value
        End Set
    End Property

    ''' <summary>Flag whether gateway interface enabled </summary>
    Public Property GatewayEnabled As Boolean Implements ILiveLinkImportConfiguration.GatewayEnabled
        Get
            Return _gatewayEnabled
        End Get
        Set(value As Boolean)
            _gatewayEnabled = value
        End Set
    End Property

    ''' <summary>Last poll time</summary>
    Public Property LastPoll As Date Implements ILiveLinkImportConfiguration.LastPoll
        Get
            ' Returns DateTime.MinValue until a poll time has been assigned.
            Return _lastPoll
        End Get
        Set(value As Date)
            _lastPoll = value
        End Set
    End Property
    ''' <summary>Raise status message event </summary>
    ''' <param name="status"></param>
    Public Sub SetStatusMessage(status As String) Implements ILiveLinkImportConfiguration.SetStatusMessage
        ' The args carry this instance's _importType, so one handler attached to several
        ' imports can tell them apart. With no subscribers, RaiseEvent does nothing. The
        ' status is passed through as given, including Nothing.
        RaiseEvent StatusMessageEvent(Me, New ImportEventArgs(_importType, status))
    End Sub
    ''' <summary>Raise process date event </summary>
    ''' <param name="processDate"></param>
    Public Sub SetProcessDate(processDate As Date) Implements ILiveLinkImportConfiguration.SetProcessDate
        ' Uses the two-argument ProcessDateEventArgs constructor so that ImportType is filled
        ' in.
        RaiseEvent ProcessDateUpdateEvent(Me, New ProcessDateEventArgs(_importType, processDate))
    End Sub

    ''' <summary>Status message event</summary>
    ''' <param name="sender"></param>
    ''' <param name="args"></param>
    Public Event StatusMessageEvent(sender As Object, args As ImportEventArgs) Implements ILiveLinkImportConfiguration.StatusMessageEvent
    ''' <summary>Process date update event</summary>
    ''' <param name="sender"></param>
    ''' <param name="args"></param>
    Public Event ProcessDateUpdateEvent(sender As Object, args As ProcessDateEventArgs) Implements ILiveLinkImportConfiguration.ProcessDateUpdateEvent

    ''' <summary>Start polling </summary>
    ''' <param name="entityID"></param>
    ''' <param name="sessionKey"></param>
    ''' <param name="identity"></param>
    ''' <returns></returns>
    Public Overridable Function Start(entityID As Integer, sessionKey As String, identity As String) As Boolean Implements ILiveLinkImportConfiguration.Start

    End Function

    ''' <summary>
    ''' Start, Stop and KeepAlive have empty bodies, so unless overridden they return False, the
    ''' Boolean default.
    ''' </summary>
    Public Overridable Function [Stop](entityID As Integer) As Boolean Implements ILiveLinkImportConfiguration.Stop

    End Function

    Public Overridable Function KeepAlive(entityID As Integer) As Boolean Implements ILiveLinkImportConfiguration.KeepAlive

    End Function


End Class
