' Sets up the ZK fingerprint import from LiveLink settings and, when the authentication server
' setting is on, runs a zkServer on its own background thread. Start creates the server once and
' reuses it on later calls. It starts a new thread only while the server reports Stopped. Stop
' asks that same server to stop. Errors in either path are logged as warnings rather than thrown.
Imports System.Threading
Imports Brinofen.LiveLink.Interface
Imports Brinofen.POS.Common
Imports Brinofen.POS.ZKSoftware.zkCommunications

Public Class ZKFingerprintConfiguration
    Inherits ImportConfigurationBase
    Public Property ServerThread As Thread
        Get
            Return _serverThread
        End Get
        Set(value As Thread)
            _serverThread = value
        End Set
    End Property

    Public Property Server As zkServer
        Get
            Return _server
        End Get
        Set(value As zkServer)
            _server = value
        End Set
    End Property

    Public Property Fingerprint As zkFingerPrint
        Get
            Return _fingerprint
        End Get
        Set(value As zkFingerPrint)
            _fingerprint = value
        End Set
    End Property

    Private _serverThread As Thread
    Private _server As zkServer
    Private _fingerprint As zkFingerPrint

    ''' <summary>
    ''' Settings are read once here, so later changes to LiveLinkConfiguration do not reach an
    ''' existing instance.
    ''' </summary>
    Public Sub New()
        _importType = LiveLinkImportType.ZKFingerprint
        _enabled = LiveLinkConfiguration.ZKFingerprintEnabled
        _gatewayEnabled = LiveLinkConfiguration.ZKFingerprintGatewayEnabled
        _pollInterval = LiveLinkConfiguration.ZKFingerprintPollInterval
    End Sub


    Public Overrides Function Start(entityID As Integer, sessionKey As String, identity As String) As Boolean
        If LiveLinkConfiguration.ZKFingerprintAuthServerEnabled Then
            Try
                ' Identity, entity ID and port come from the first Start call only; later calls
                ' refresh just the session key.
                If _server Is Nothing Then
                    _server = New zkServer(identity, sessionKey, entityID, LiveLinkConfiguration.ZKFingerprintAuthServerPort)
                End If

                ' Checking the state keeps a second thread from running the same server if Start
                ' is called while it is already running.
                If _server.GetState() = zkServer.ServerState.Stopped Then
                    _server.SessionKey = sessionKey
                    ' StartServer runs on the new thread, so Start returns without waiting for the
                    ' server.
                    _serverThread = New Thread(AddressOf _server.StartServer)
                    _serverThread.Name = "ZKServer"
                    _serverThread.Start()
                End If
            Catch ex As Exception
                modLiveLink.LogEvent(EventLogEntryType.Warning, "Error creating new thread for ZK validation server. Exception: {0}", ex.ToString)
            End Try
        End If
    End Function

    Public Overrides Function [Stop](entityID As Integer) As Boolean
        If LiveLinkConfiguration.ZKFingerprintAuthServerEnabled Then
            Try
                ' If Start never created a server, Stop does nothing. The object is kept so a
                ' later Start can restart it.
                If _server IsNot Nothing Then
                    _server.StopServer()
                End If
            Catch ex As Exception
                modLiveLink.LogEvent(EventLogEntryType.Warning, "Error stopping ZK validation server. Exception: {0}", ex.ToString)
            End Try
        End If
    End Function
End Class
