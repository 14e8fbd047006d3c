Imports System.Net
Imports Brinofen.LiveLink.Core.SignalR.Models
Imports Microsoft.AspNet.SignalR.Client
Imports RENVATEC.Utilities

Namespace SignalR.Client
    ''' <summary>
    ''' Connection to the central server's SignalR hub. The server sends a LiveLinkCommandRequest,
    ''' the subclass handles it and the response goes back to the hub. Every member is called from
    ''' the core's SignalR work queue, one at a time.
    ''' </summary>
    Public MustInherit Class SignalRClient
        Private Const HubName As String = "LiveLinkHub"

        Private ReadOnly _baseUrl As String
        Private _connection As HubConnection
        Private _hubProxy As IHubProxy
        Private _traceLevel As TraceLevels = TraceLevels.None
        Private _stopTimeout As TimeSpan = TimeSpan.FromSeconds(30)
        Private _proxy As IWebProxy
        Private _getLease As Action
        Private _sessionKey As String = String.Empty
        Private ReadOnly _handOnLock As New Object()
        Private _handedOn As Threading.Tasks.Task = Threading.Tasks.Task.FromResult(0)

        Public Sub New(baseUrl As String)
            _baseUrl = baseUrl
        End Sub

        Protected MustOverride Function Handle(command As LiveLinkCommandRequest) As LiveLinkCommandResponse

        Public Sub SetTraceLevel(traceLevel As TraceLevels)
            _traceLevel = traceLevel
            If _connection IsNot Nothing Then _connection.TraceLevel = traceLevel
        End Sub

        Public Sub SetStopTimeout(timeout As TimeSpan)
            _stopTimeout = timeout
        End Sub

        Public Sub SetProxy(proxy As IWebProxy)
            _proxy = proxy
            If _connection IsNot Nothing Then _connection.Proxy = proxy
        End Sub

        ''' <summary>
        ''' Builds the connection and its handlers; getLease is called after each (re)connect so
        ''' the hub learns the current lease.
        ''' </summary>
        Public Sub InitialiseConnection(getLease As Action)
            _getLease = getLease
            _connection = New HubConnection(_baseUrl) With {.TraceLevel = _traceLevel, .TraceWriter = Console.Out}
            If _proxy IsNot Nothing Then _connection.Proxy = _proxy
            _hubProxy = _connection.CreateHubProxy(HubName)
            _hubProxy.On(Of LiveLinkCommandRequest)("LiveLinkCommandRequest", Sub(request) HandOn(Sub() OnCommandRequest(request)))
            AddHandler _connection.Reconnected, Sub() HandOn(AddressOf RequestLease)
        End Sub

        Public Sub Start()
            If _connection Is Nothing Then Return
            Try
                _connection.Start().Wait()
                MxLogger.LogInformation(MxLogger.LogCategory.LiveLink, "SignalR connected to {0}", _baseUrl)
                RequestLease()
            Catch ex As Exception
                MxLogger.LogError(MxLogger.LogCategory.LiveLink, "SignalR connection to {0} failed: {1}", _baseUrl, ex.Message)
            End Try
        End Sub

        Public Sub [Stop]()
            If _connection IsNot Nothing Then _connection.Stop(_stopTimeout)
        End Sub

        ''' <summary>
        ''' Tells the hub which lease this LiveLink holds; sent again after each reconnect.
        ''' </summary>
        Public Sub SetLease(sessionKey As String)
            _sessionKey = If(sessionKey, String.Empty)
            If _connection IsNot Nothing AndAlso _connection.State = ConnectionState.Connected Then
                _hubProxy.Invoke("SetLease", _sessionKey).Wait()
            End If
        End Sub

        Private Sub RequestLease()
            If _getLease IsNot Nothing Then _getLease()
            SetLease(_sessionKey)
        End Sub

        ''' <summary>
        ''' Runs work after all work handed on before it, off the client's receive queue: the client
        ''' runs its handlers on that queue and completes an invoke there, so waiting on it blocks.
        ''' </summary>
        Private Sub HandOn(work As Action)
            SyncLock _handOnLock
                _handedOn = _handedOn.ContinueWith(Sub(previous) work(), Threading.Tasks.TaskScheduler.Default)
            End SyncLock
        End Sub

        Private Sub OnCommandRequest(request As LiveLinkCommandRequest)
            Try
                Dim response As LiveLinkCommandResponse = Handle(request)
                If response IsNot Nothing Then _hubProxy.Invoke("LiveLinkCommandResponse", response).Wait()
            Catch ex As Exception
                MxLogger.LogError(MxLogger.LogCategory.LiveLink, "SignalR command failed: {0}", ex.Message)
            End Try
        End Sub
    End Class
End Namespace
