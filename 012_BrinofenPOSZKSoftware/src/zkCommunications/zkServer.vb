Imports System.Net.Sockets
Imports System.Xml.Serialization
Imports System.Threading
Imports System.Net
Imports System.IO
Imports System.Text

Imports Brinofen.POS.ZKSoftware.zkCommunications
Imports Brinofen.POS.Common
Imports Brinofen.POS.Common.eRetailer
Imports RENVATEC.Utilities

Namespace zkCommunications

    Public Class zkServer

        ''' <summary>
        ''' Machine-wide named mutex name. GetMutex asks for initial ownership under this name, so
        ''' when another process or instance already holds it, StartServer returns without ever
        ''' opening the listener.
        ''' </summary>
        Private Const _mutexName As String = "MX_ZK_COMMUNICATIONS"
        Private Const _eventName As String = "MX_ZK_EVENTS"
        ''' <summary>
        ''' Consecutive failed listener starts tolerated before StartServer gives up. The counter
        ''' goes back to zero after every successful start, so only an unbroken run of 100 failures
        ''' ends the server.
        ''' </summary>
        Private Const _maxServerStartFailures As Integer = 100

        Dim _serverFailureWait As TimeSpan
        Dim _mutexOwner As Boolean
        Dim _zkMutex As Mutex
        ''' <summary>
        ''' AutoResetEvent set by StopServer. Each Set releases a single wait, so either the accept
        ''' loop in StartServer or PollData sees it, never both. Whichever one catches it sets
        ''' _serverStop so the other loop ends too.
        ''' </summary>
        Dim _closeEvent As AutoResetEvent
        ''' <summary>
        ''' Set by UpdateFile and consumed by CheckUpdate when the connected terminal is idle. The
        ''' file name and flag it refers to are guarded by _updateLock.
        ''' </summary>
        Dim _updateEvent As AutoResetEvent
        ''' <summary>
        ''' Set by PostSendAction when the terminal reports a status-1 command after an update, and
        ''' waited on by UpdateCompleted.
        ''' </summary>
        Dim _updateCompleteEvent As AutoResetEvent
        Dim _statusEvent As AutoResetEvent
        ''' <summary>
        ''' Shared stop flag. StartServer and PollData set it when the close event fires, and the
        ''' accept loop, the client loop in AcceptClient and the restart loop all test it.
        ''' </summary>
        Dim _serverStop As Boolean
        Dim _startFailures As Integer
        ''' <summary>
        ''' Refreshed when a client connects and on every heartbeat request. AcceptClient drops the
        ''' client once this is older than _tcpClientHeartBeatTimeout.
        ''' </summary>
        Dim _lastHeartBeat As DateTime
        ''' <summary>
        ''' _stateLock guards _currentState. _updateLock guards _updateFile, _updateAvailable and
        ''' the ordering of the completion signal between the server thread and callers of
        ''' UpdateFile/UpdateCompleted.
        ''' </summary>
        Dim _stateLock As New ReaderWriterLock
        Dim _updateLock As New ReaderWriterLock

        ''' <summary>
        ''' Once the state is Stopping, SetState refuses further changes, so only ForceState can
        ''' move it on; StartServer's final Finally forces Stopped.
        ''' </summary>
        Enum ServerState
            Started = 0
            WaitingForConnection
            ActiveConnection
            ReStarting
            Stopping
            Stopped
        End Enum

        Private _currentState As ServerState
        Dim _authServerPort As Integer
        Dim _authServerIP As IPAddress
        Dim _ipAddress As IPAddress
        Dim _tcpEndpoint As IPEndPoint
        Dim _tcpClientHeartBeatTimeout As TimeSpan
        Dim _connectionWaitTimeout As TimeSpan
        Dim _writerLockTimeout As TimeSpan
        Dim _dataWaitTimeout As TimeSpan
        Dim _tcpListener As TcpListener
        Dim _updateFile As String
        Dim _updateAvailable As Boolean
        ''' <summary>
        ''' Response chain currently being fed to the terminal. CheckUpdate sets it to the update
        ''' message, and ProcessCommand replaces it with NextResponse each time the terminal
        ''' acknowledges with status 1.
        ''' </summary>
        Dim _lastMessage As IResponse

        ''' <summary>
        ''' Each incoming frame starts with a 4-byte big-endian signed length, read by GetMessage.
        ''' </summary>
        Const _messageLengthSize As Integer = 4

        Dim _entityID As Integer
        Dim _uniqueID As String
        Dim _sessionKey As String
        Dim _displayTime As Integer
        ''' <summary>
        ''' Seconds the terminal shows the manager-override prompt. The constructor also uses it as
        ''' the 10-second pause between server restart attempts.
        ''' </summary>
        Const _overrideDisplayTime As Integer = 10
        ''' <summary>
        ''' Default display seconds for every reply from ProcessTimePunch that does not ask for an
        ''' override.
        ''' </summary>
        Const _errorDisplayTime = 5

        ''' <summary>
        ''' Write-only so the session key sent with every web service call can be renewed while the
        ''' server keeps running.
        ''' </summary>
        Public WriteOnly Property SessionKey() As String
            Set(value As String)
                _sessionKey = value
            End Set
        End Property

        ''' <summary>
        ''' Each call makes a new Mutex handle. _mutexOwner receives whether this call created the
        ''' named mutex and so owns it. StartServer calls this on every restart pass, and
        ''' ReleaseMutex in its Finally frees the mutex so the next pass can take it again.
        ''' </summary>
        Private Function GetMutex() As Boolean

            Dim retVal As Boolean

            _zkMutex = New Mutex(True, _mutexName, _mutexOwner)

            If _mutexOwner = False Then
                retVal = False
            Else
                retVal = True
            End If

            Return retVal

        End Function

        ''' <summary>
        ''' Releases only when this instance owns the mutex, then closes the handle. Any exception
        ''' is swallowed and reported as False. The field is cleared, so a second call does nothing
        ''' and returns True.
        ''' </summary>
        Private Function ReleaseMutex() As Boolean

            Dim retVal As Boolean = True

            If _zkMutex IsNot Nothing Then

                Try
                    If _mutexOwner Then
                        _zkMutex.ReleaseMutex()
                    End If
                    _zkMutex.Close()
                Catch ex As Exception
                    retVal = False
                End Try

                _zkMutex = Nothing
            End If

            Return retVal

        End Function

        ''' <summary>
        ''' Ignores every change while the state is Stopping, so the running loops cannot overwrite
        ''' a stop request made by StopServer. AcquireWriterLock throws an ApplicationException if
        ''' the lock is not granted within 200 ms.
        ''' </summary>
        Private Sub SetState(state As ServerState)

            If GetState() <> ServerState.Stopping Then
                _stateLock.AcquireWriterLock(_connectionWaitTimeout)
                _currentState = state
                _stateLock.ReleaseWriterLock()
            End If

        End Sub

        ''' <summary>
        ''' Writes the state even when it is Stopping. It is used by the constructor, at the start
        ''' and end of StartServer, and by StopServer.
        ''' </summary>
        Private Sub ForceState(state As ServerState)

            _stateLock.AcquireWriterLock(_connectionWaitTimeout)
            _currentState = state
            _stateLock.ReleaseWriterLock()

        End Sub

        ''' <summary>
        ''' Readers share the lock. A 200 ms timeout throws rather than returning a stale value.
        ''' </summary>
        Public Function GetState() As ServerState

            Dim state As ServerState

            _stateLock.AcquireReaderLock(_connectionWaitTimeout)
            state = _currentState
            _stateLock.ReleaseReaderLock()

            Return state

        End Function

        ''' <summary>
        ''' Leaves the server Stopped; nothing listens until StartServer is called. The timeouts are
        ''' 200 ms for lock waits, event waits and idle polling, one minute for heartbeats, and one
        ''' second for writer locks.
        ''' </summary>
        Sub New(uniqueID As String, sessionKey As String, entityID As Integer, port As Integer)

            ForceState(ServerState.Stopped)

            _entityID = entityID
            _uniqueID = uniqueID
            _sessionKey = sessionKey
            _updateAvailable = False
            _updateFile = String.Empty

            _connectionWaitTimeout = New TimeSpan(0, 0, 0, 0, 200)
            _tcpClientHeartBeatTimeout = New TimeSpan(0, 1, 0)
            _writerLockTimeout = New TimeSpan(0, 0, 1)
            _dataWaitTimeout = New TimeSpan(0, 0, 0, 0, _maxServerStartFailures)
            _serverFailureWait = New TimeSpan(0, 0, _overrideDisplayTime)

            ' The listener binds to this single address rather than to all interfaces. When it is
            ' Nothing, building the endpoint in StartServer throws, and StartServer's outer
            ' handler logs the error and forces the state to Stopped.
            _authServerIP = GetLocalIPAddress()
            _authServerPort = port

            If _authServerIP Is Nothing Then
                LogEvent(System.Diagnostics.EventLogEntryType.Error, "Zk Communications: No address list retrieved from DNS host entry. Will not be able to start auth server...")
            End If

        End Sub

        ''' <summary>
        ''' Returns the first entry of the host's DNS address list, or Nothing when the list is
        ''' empty. Whichever address the resolver lists first is the one the server listens on.
        ''' </summary>
        Friend Shared Function GetLocalIPAddress() As IPAddress

            Dim localHostAddress As IPAddress
            Dim hostEntry As System.Net.IPHostEntry = Dns.GetHostByName(Dns.GetHostName())

            If hostEntry.AddressList IsNot Nothing AndAlso hostEntry.AddressList.Length > 0 Then
                localHostAddress = hostEntry.AddressList(0)
            Else
                localHostAddress = Nothing
            End If

            Return localHostAddress

        End Function

        ''' <summary>
        ''' Blocks the calling thread until the server stops or gives up. Each pass of the outer
        ''' loop takes the mutex, starts the listener and serves clients one at a time. An exception
        ''' restarts the pass after a 10-second wait, up to _maxServerStartFailures in a row.
        ''' </summary>
        Public Sub StartServer()

            Try
                ForceState(ServerState.Started)
                _serverStop = False
                _startFailures = 0
                ' All events are recreated on each start, so signals left over from an earlier run
                ' are discarded.
                _closeEvent = New AutoResetEvent(False)
                _updateEvent = New AutoResetEvent(False)
                _updateCompleteEvent = New AutoResetEvent(False)
                _statusEvent = New AutoResetEvent(False)
                _tcpEndpoint = New IPEndPoint(_authServerIP, _authServerPort)

                Do While _serverStop = False

                    Try

                        ' Returning here still runs the inner Finally, which releases the mutex,
                        ' and the outer Finally, which forces Stopped.
                        If GetMutex() = False Then
                            Return
                        End If

                        LogEvent(System.Diagnostics.EventLogEntryType.Information, "ZK Communications: Starting MX time clock server...")

                        _tcpListener = New TcpListener(_tcpEndpoint)
                        _tcpListener.ExclusiveAddressUse = False
                        _tcpListener.Start()

                        _startFailures = 0

                        SetState(ServerState.WaitingForConnection)
                        LogEvent(System.Diagnostics.EventLogEntryType.Information, "ZK Communications: Completed start of MX time clock server.")

                        ' Pending is polled instead of blocking on AcceptTcpClient, so the close
                        ' event is checked roughly every 200 ms. AcceptClient keeps control until
                        ' its client goes away, so a second terminal waits in the backlog.
                        Do While Not _serverStop

                            If _tcpListener.Pending Then
                                AcceptClient()
                            End If

                            ' This timed wait also serves as the pause between Pending checks.
                            If _closeEvent.WaitOne(_connectionWaitTimeout) Then
                                LogEvent(System.Diagnostics.EventLogEntryType.Information, "ZK Communications: Server close event received. Stopping MX time clock server...")
                                _serverStop = True
                            End If

                        Loop

                        _tcpListener.Stop()
                        LogEvent(System.Diagnostics.EventLogEntryType.Information, "ZK Communications: Completed shutdown of MX time clock server.")

                    Catch ex As Exception
                        ' Any failure while starting or serving counts toward _startFailures. For
                        ' example, the 100th exception in a row without a successful Start ends
                        ' the server.
                        LogEvent(System.Diagnostics.EventLogEntryType.Error, "ZK Communications: Exception occurred in Zk server, will attempt to re-start server {0}", ex.ToString())
                        _startFailures += 1
                    Finally
                        ' The mutex is released on every pass, whether the pass ended normally or
                        ' with an exception, and is retaken at the top of the next pass.
                        ReleaseMutex()
                    End Try

                    ' After a normal stop _serverStop is True, so the failure check and the sleep
                    ' are skipped and the loop condition ends the outer loop.
                    If _serverStop = False Then

                        If _startFailures >= _maxServerStartFailures Then

                            LogEvent(System.Diagnostics.EventLogEntryType.Error, "ZK Communications: Maximum number of server start errors reached ({0}). FATAL! Failing server start", _startFailures)
                            Return

                        Else
                            Thread.Sleep(_serverFailureWait)
                        End If

                    End If
                    ' If the state is already Stopping, SetState leaves it alone. The outer
                    ' Finally forces Stopped in every case.
                    SetState(ServerState.ReStarting)

                Loop

            Catch ex As Exception
                LogEvent(System.Diagnostics.EventLogEntryType.Error, "ZK Communications: Fatal exception occurred in Zk server! {0}", ex.ToString())
            Finally
                ForceState(ServerState.Stopped)
            End Try

        End Sub

        ''' <summary>
        ''' Sets Stopping first so the loop's SetState calls cannot undo it, then wakes whichever
        ''' wait is pending. If StartServer never ran, the event is Nothing and only the state
        ''' changes.
        ''' </summary>
        Public Sub StopServer()

            ForceState(ServerState.Stopping)

            If _closeEvent IsNot Nothing Then
                _closeEvent.Set()
            End If

        End Sub

        ''' <summary>
        ''' Queues a file for the connected terminal and returns True once it is queued, not once it
        ''' is delivered; UpdateCompleted waits for delivery. A second call before CheckUpdate runs
        ''' replaces the queued file name.
        ''' </summary>
        Public Function UpdateFile(fileName As String) As Boolean

            Dim retVal As Boolean

            ' The update event exists only after StartServer has run, so calls made before that
            ' fail here.
            If _updateEvent Is Nothing Then
                LogEvent(System.Diagnostics.EventLogEntryType.Error, "ZK Communications: Unable to send update of file:[{0}] to ZK device. Update event not initialised.", fileName)
                Return False
            End If

            If IO.File.Exists(fileName) = False Then
                LogEvent(System.Diagnostics.EventLogEntryType.Error, "ZK Communications: Unable to send update of file:[{0}] to ZK device. File does not exist.", fileName)
                Return False
            End If

            Try
                ' If the writer lock is not granted within one second, AcquireWriterLock throws.
                ' The handler logs it and returns False, and nothing is queued.
                _updateLock.AcquireWriterLock(_writerLockTimeout)
                _updateFile = fileName
                _updateAvailable = True
                LogEvent(System.Diagnostics.EventLogEntryType.Information, "ZK Communications: Update of file:[{0}] triggered. Waiting for action...", fileName)

                _updateEvent.Set()
            Catch ex As Exception
                LogEvent(System.Diagnostics.EventLogEntryType.Error, "ZK Communications: Unable to send update of file:[{0}] to ZK device. Exception: {1}", fileName, ex.ToString())
                retVal = False
                Return retVal
            Finally
                ' The lock is released only if it was actually taken, because releasing an unheld
                ' lock would throw.
                If _updateLock.IsWriterLockHeld Then
                    _updateLock.ReleaseWriterLock()
                End If
            End Try

            retVal = True
            Return retVal

        End Function

        'This code will ensure an update is only read once
        Function UpdateCompleted(timeoutMilliseconds As Integer) As Boolean

            ' Waits up to timeoutMilliseconds for PostSendAction's completion signal. For example,
            ' UpdateCompleted(5000) returns False if the terminal has not confirmed within 5
            ' seconds. Because the event is auto-reset, a True result consumes the signal, so each
            ' completion is reported once.
            Dim retVal As Boolean = True
            Dim hasLock As New LockCookie

            Try
                Dim timeout As New TimeSpan(0, 0, 0, 0, timeoutMilliseconds)

                If _updateCompleteEvent.WaitOne(timeout) = False Then
                    Return False
                End If

                ' The reader lock is taken first and then upgraded. The LockCookie lets
                ' DowngradeFromWriterLock restore the reader lock afterwards.
                _updateLock.AcquireReaderLock(_connectionWaitTimeout)

                If _updateLock.IsReaderLockHeld Then
                    hasLock = _updateLock.UpgradeToWriterLock(_writerLockTimeout)
                Else
                    _updateLock.AcquireWriterLock(_writerLockTimeout)
                End If

                Try
                    _updateCompleteEvent.Reset()
                Finally
                    ' Downgrading returns to the reader lock, which the outer Finally releases.
                    _updateLock.DowngradeFromWriterLock(hasLock)

                    If _updateLock.IsWriterLockHeld Then
                        _updateLock.ReleaseWriterLock()
                    End If
                End Try

            Catch ex As Exception
                ' A lock timeout or any other exception is reported as False, the same as no
                ' completion.
                LogEvent(System.Diagnostics.EventLogEntryType.Error, "ZK Communications: Exception occurred checking if update completed. Exception: {0}", ex.ToString())
                retVal = False
            Finally
                If _updateLock.IsReaderLockHeld Then
                    _updateLock.ReleaseReaderLock()
                End If
            End Try

            Return retVal

        End Function

        ''' <summary>
        ''' Serves one client until it disconnects, misses heartbeats, or the server stops. Each
        ''' pass either answers a framed request, or, when idle, gives a queued file update the
        ''' chance to go out.
        ''' </summary>
        Private Sub AcceptClient()

            Dim clientConnection As TcpClient
            Dim clientStream As NetworkStream

            Try

                LogEvent(System.Diagnostics.EventLogEntryType.Information, "ZK Communications: Accepting client connection...")
                SetState(ServerState.ActiveConnection)
                ' Called only after Pending returned True, so the accept does not block.
                clientConnection = _tcpListener.AcceptTcpClient
                clientStream = clientConnection.GetStream
                _lastHeartBeat = DateTime.Now

                Do While clientConnection.Connected AndAlso _serverStop = False

                    Dim request As zkRequest = Nothing
                    Dim status As PollStatus = PollData(clientConnection, clientStream, request)

                    Select Case status

                        ' Updates are pushed only between requests, never in the middle of a
                        ' reply.
                        Case PollStatus.NoDataAvailable 'Check for update

                            CheckUpdate(clientConnection, clientStream)

                        ' The reply is built, written, and then, if it is an update, followed by
                        ' PostSendAction, which watches the terminal's progress.
                        Case PollStatus.RequestReceived

                            Dim lastMessage As IResponse = Nothing
                            ProcessMessage(request, lastMessage)
                            SendResponse(clientStream, lastMessage)
                            PostSendAction(clientConnection, clientStream, lastMessage)

                        Case PollStatus.ConnectionLost

                            Exit Do

                    End Select

                    ' Only heartbeat requests refresh _lastHeartBeat. For example, with a last
                    ' heartbeat at 10:00:00 the connection is closed on the first pass after
                    ' 10:01:00, even if punches arrived in between.
                    If _lastHeartBeat.Add(_tcpClientHeartBeatTimeout) < Date.Now Then
                        CloseConnection(clientConnection)
                        Exit Do
                    End If

                Loop

            Catch ex As ObjectDisposedException
                LogEvent(System.Diagnostics.EventLogEntryType.Error, "ZK Communications: ObjectDisposedException, network stream is closed. Exception: {0}", ex.ToString())
            Catch ex As IOException
                LogEvent(System.Diagnostics.EventLogEntryType.Error, "ZK Communications: IOException, The underlying Socket is closed. Exception: {0}", ex.ToString())
            Catch ex As SocketException
                LogEvent(System.Diagnostics.EventLogEntryType.Error, "ZK Communications: SocketException - Error Code ({0}) Exception: {1}", ex.ErrorCode, ex.ToString())
            Catch ex As System.Exception
                LogEvent(System.Diagnostics.EventLogEntryType.Error, "ZK Communications: Error accepting client connection. Exception: {0}", ex.ToString())
            Finally
                ' Both objects are closed here even if CloseConnection or PollData already closed
                ' them.
                If clientStream IsNot Nothing Then
                    clientStream.Close()
                End If

                If clientConnection IsNot Nothing Then
                    clientConnection.Client.Close()
                    clientConnection.Close()
                End If

            End Try

        End Sub

        Private Shadows Enum PollStatus

            RequestReceived
            NoDataAvailable
            ConnectionLost

        End Enum

        ''' <summary>
        ''' Reads at most one framed request. With no data waiting, it spends up to 200 ms on the
        ''' close event, then uses Socket.Poll with a 1-microsecond timeout. A socket that reports
        ''' readable with no data means the peer closed, so the connection is dropped.
        ''' </summary>
        Private Function PollData(clientConnection As TcpClient, clientStream As NetworkStream, ByRef request As zkRequest) As PollStatus

            If clientStream.DataAvailable = False Then

                'First check if close event has been triggered
                If _closeEvent.WaitOne(_connectionWaitTimeout) Then
                    LogEvent(System.Diagnostics.EventLogEntryType.Information, "ZK Communications: Server close event received. Stopping MX time clock server...")
                    ' The close event has been consumed here, so the StartServer loop learns of
                    ' the stop only through this flag.
                    _serverStop = True
                End If

                'Check for data
                'http://blogs.msdn.com/b/spike/archive/2009/07/29/network-programming-in-c-network-sockets-explained.aspx
                If clientConnection.Client.Poll(1, SelectMode.SelectRead) AndAlso clientStream.DataAvailable = False Then
                    CloseConnection(clientConnection)
                    Return PollStatus.ConnectionLost
                Else
                    Return PollStatus.NoDataAvailable
                End If

            End If

            ' A malformed or truncated frame closes the connection rather than trying to
            ' resynchronise the stream.
            If GetMessage(clientStream, request) = False Then
                clientConnection.Close()
                Return PollStatus.ConnectionLost
            End If

            Return PollStatus.RequestReceived

        End Function

        ''' <summary>
        ''' Returns the state to WaitingForConnection so GetState reflects that the listener is idle
        ''' again.
        ''' </summary>
        Private Sub CloseConnection(clientConnection As TcpClient)

            clientConnection.Client.Close()
            clientConnection.Close()
            SetState(ServerState.WaitingForConnection)

        End Sub

        'If this is an update - respond to device status responses from ZK terminal on how the update is progressing
        Private Sub PostSendAction(clientConnection As TcpClient, clientStream As NetworkStream, response As IResponse)

            ' Runs only when the response just sent is a zkUpdate. For up to 30 seconds it reads
            ' further requests. The first command request ends the wait: status 1 signals
            ' completion to UpdateCompleted, and any other status logs a failure.
            If TypeOf (response) Is zkUpdate Then

                Dim request As zkRequest
                Dim updateCompleted As Boolean = False
                'Arbitrary 30 second wait for start of LVQ [version upgrade]
                Dim timeout As DateTime = DateTime.Now.AddSeconds(30)

                ' The deadline is inclusive, and the loop also ends as soon as the terminal
                ' confirms.
                Do While updateCompleted = False AndAlso DateTime.Compare(timeout, DateTime.Now) >= 0

                    Select Case PollData(clientConnection, clientStream, request)

                        Case PollStatus.ConnectionLost

                            Return

                        Case PollStatus.RequestReceived

                            ' Heartbeats or punches read in this loop get no reply and are
                            ' dropped.
                            If request.Type = zkRequest.RequestType.Command Then

                                If request.Status <> 1 Then
                                    LogEvent(System.Diagnostics.EventLogEntryType.Information, "ZK Communications: Update failed.")
                                    Return
                                End If

                                LogEvent(System.Diagnostics.EventLogEntryType.Information, "ZK Communications: Update completed.")
                                updateCompleted = True

                                Try
                                    ' The lock orders this Set against UpdateCompleted's handling.
                                    ' If the lock times out, the handler still sets the event so
                                    ' the waiter is not left hanging.
                                    _updateLock.AcquireWriterLock(_writerLockTimeout)
                                    _updateCompleteEvent.Set()
                                Catch ex As Exception
                                    LogEvent(System.Diagnostics.EventLogEntryType.Error, "ZK Communications: Exception occurred setting update completed event. Exception: {0}", ex.ToString())
                                    _updateCompleteEvent.Set()
                                Finally
                                    If _updateLock.IsWriterLockHeld Then
                                        _updateLock.ReleaseWriterLock()
                                    End If
                                End Try

                            End If


                    End Select

                Loop

            End If

        End Sub

        ''' <summary>
        ''' Runs only while the client is idle. The 200 ms wait consumes the update signal. The
        ''' update's first packet is then written directly, and later parts are driven by the
        ''' terminal's status-1 acknowledgements through ProcessCommand and _lastMessage.
        ''' </summary>
        Private Sub CheckUpdate(connection As TcpClient, stream As NetworkStream)

            Dim lockCookie As New LockCookie

            Try
                _updateLock.AcquireReaderLock(_connectionWaitTimeout)

                If _updateEvent.WaitOne(_connectionWaitTimeout) = False Then
                    Return
                End If

                ' A signal without a flag can happen when an earlier pass already consumed the
                ' queued file. It is logged and nothing is sent.
                If _updateAvailable = False Then
                    LogEvent(System.Diagnostics.EventLogEntryType.Error, "ZK Communications: Update signal triggered, but there is no updated available")
                    Return
                End If

                If (_updateLock.IsReaderLockHeld) Then
                    lockCookie = _updateLock.UpgradeToWriterLock(_writerLockTimeout)
                Else
                    _updateLock.AcquireWriterLock(_connectionWaitTimeout)
                End If

                Try

                    ' Any older response chain is dropped and the flag cleared before sending, so
                    ' the same file is never sent twice, even if the write below fails.
                    _lastMessage = Nothing
                    _updateAvailable = False

                    If String.IsNullOrEmpty(_updateFile) = True OrElse IO.File.Exists(_updateFile) = False Then
                        LogEvent(System.Diagnostics.EventLogEntryType.Error, "Error actioning file update: {0}. File does not exist", _updateFile)
                        _updateFile = String.Empty
                        Return
                    End If

                    ' This writes RequestData and leaves Sent alone. While Sent stays False, a
                    ' status-1 command makes ProcessCommand return this same object, and
                    ' SendResponse then writes its Data and marks it sent.
                    Dim updateRequest As New zkUpdate(_updateFile)
                    _updateFile = String.Empty
                    _lastMessage = updateRequest
                    stream.Write(updateRequest.RequestData, 0, updateRequest.RequestLength)

                Finally
                    _updateEvent.Reset()
                    _updateLock.DowngradeFromWriterLock(lockCookie)

                    If _updateLock.IsWriterLockHeld Then
                        _updateLock.ReleaseWriterLock()
                    End If
                End Try

            Catch ex As Exception
                LogEvent(System.Diagnostics.EventLogEntryType.Error, "ZK Communications: Error sending file update: {0}. Exception: {1}", _updateFile, ex.ToString())
            Finally
                If _updateLock.IsReaderLockHeld Then
                    _updateLock.ReleaseReaderLock()
                End If
            End Try

        End Sub

        ''' <summary>
        ''' Reads one frame: a 4-byte big-endian length, then that many ASCII bytes. For example,
        ''' header bytes 00 00 00 1A mean a 26-byte body. The header must arrive in a single Read;
        ''' fewer than 4 bytes returns False and the caller drops the connection.
        ''' </summary>
        Private Function GetMessage(stream As NetworkStream, ByRef request As zkRequest) As Boolean

            Dim sizeBuffer(_messageLengthSize - 1) As Byte
            Dim requestContentSize As Integer = 0
            Dim actualLengthRead As Integer = 0
            actualLengthRead = stream.Read(sizeBuffer, 0, _messageLengthSize)

            If actualLengthRead <> _messageLengthSize Then
                LogEvent(System.Diagnostics.EventLogEntryType.Error, "ZK Communications: Invalid length of data read for message header. Expected ({0}) Actual ({1}).", _messageLengthSize, actualLengthRead)
                Return False

            Else 'Read total message length received

                requestContentSize = BitConverter.ToInt32(sizeBuffer, 0)
                ' Converts the big-endian header to host order before the value is used.
                requestContentSize = IPAddress.NetworkToHostOrder(BitConverter.ToInt32(sizeBuffer, 0))

                'this is a heartbeat
                If requestContentSize = 0 Then
                    ' A zero length is a heartbeat. It carries no body and becomes a parameterless
                    ' zkRequest.
                    request = New zkRequest()
                    Return True
                End If

                If requestContentSize < 0 Then
                    LogEvent(System.Diagnostics.EventLogEntryType.Error, "ZK Communications: Invalid message length in message header ({0}).", requestContentSize)
                    Return False
                End If

                'Buffer the body as it arrives rather than allocating the declared length up front
                Dim contentBuffer As Byte()
                Dim message As String = String.Empty

                Using contentStream As New MemoryStream()
                    ' The body is gathered in pieces of at most 4096 bytes, and each Read asks
                    ' only for what is still missing. For a 10000-byte body the reads ask for
                    ' 4096, 4096 and then 1808 bytes.
                    Dim chunk(Math.Min(requestContentSize, 4096) - 1) As Byte
                    Dim chunkRead As Integer

                    Do
                        chunkRead = stream.Read(chunk, 0, Math.Min(chunk.Length, requestContentSize - CInt(contentStream.Length)))
                        contentStream.Write(chunk, 0, chunkRead)
                    Loop While chunkRead > 0 AndAlso contentStream.Length < requestContentSize

                    actualLengthRead = CInt(contentStream.Length)
                    contentBuffer = contentStream.ToArray()
                End Using

                If actualLengthRead = requestContentSize Then
                    message = Encoding.ASCII.GetString(contentBuffer)
                    request = New zkRequest(message)

                    ' A negative RequestID marks a body that zkRequest could not parse. Such a
                    ' request is rejected and the connection closed.
                    If request.RequestID >= 0 Then
                        Return True
                    Else
                        LogEvent(System.Diagnostics.EventLogEntryType.Error, "ZK Communications: Invalid request ID parsed from message: {0}", message)
                        Return False
                    End If

                Else
                    LogEvent(System.Diagnostics.EventLogEntryType.Error, "ZK Communications: Invalid length of data read for message body. Expected ({0}) Actual ({1}).", requestContentSize, actualLengthRead)
                    Return False
                End If

            End If

        End Function

        ''' <summary>
        ''' Heartbeats get an empty zkResponse and refresh the heartbeat clock. Commands and punches
        ''' fill the response through their own handlers. Any other type leaves the response
        ''' Nothing, and SendResponse then writes nothing.
        ''' </summary>
        Private Sub ProcessMessage(request As zkRequest, ByRef response As IResponse)

            Select Case request.Type

                Case zkRequest.RequestType.HeartBeat
                    response = New zkResponse()
                    _lastHeartBeat = DateTime.Now

                Case zkRequest.RequestType.Command
                    ProcessCommand(request, response)

                Case zkRequest.RequestType.TimePunch
                    ProcessTimePunch(request, response)

            End Select

        End Sub

        ''' <summary>
        ''' Marking Sent tells ProcessCommand that the next status-1 acknowledgement should advance
        ''' to the following response.
        ''' </summary>
        Private Sub SendResponse(stream As NetworkStream, response As IResponse)

            If response IsNot Nothing Then
                stream.Write(response.Data, 0, response.Length)
                response.Sent = True
            End If

        End Sub

        ''' <summary>
        ''' Status 1 is the terminal acknowledging the last message. If that message has not been
        ''' sent yet it is returned again; otherwise the chain moves on through NextResponse. With
        ''' status 2 or any other status, the response stays Nothing, so no reply is written.
        ''' </summary>
        Private Sub ProcessCommand(request As zkRequest, ByRef response As IResponse)

            Select Case request.Status

                Case 1
                    If _lastMessage Is Nothing Then
                        response = Nothing
                        Return
                    End If

                    'This is because we often receive the initial response of 01 twice - not sure why
                    If _lastMessage.Sent = False Then
                        response = _lastMessage
                    Else
                        ' The next response becomes the current one, so each acknowledgement moves
                        ' one step along the chain.
                        response = _lastMessage.NextResponse()
                        _lastMessage = response
                    End If

                Case 2
                    LogEvent(System.Diagnostics.EventLogEntryType.Error, "ZK Communications: Update rejected by device. Error: {0}", request.StatusMsg)

                Case Else
                    LogEvent(System.Diagnostics.EventLogEntryType.Error, "ZK Communications: Update rejected by device. Unknown response")

            End Select

        End Sub


        ''' <summary>
        ''' Decides the reply to a punch. UseLocalRules with a 5-second display hands the decision
        ''' back to the terminal: when remote validation is off, the web service call fails, or the
        ''' result cannot be read. Otherwise the first validation error drives an Invalid reply or a
        ''' manager-override step, followed by a shift-order check.
        ''' </summary>
        Private Sub ProcessTimePunch(request As zkRequest, ByRef response As IResponse)

            Dim localUserID As Long

            Dim ws As New LiveLinkWebService
            Dim validationResultString As LiveLinkResponse
            Dim validationResultList As Brinofen.BusinessObjects.Labour.TimePunchValidationResultList = Nothing
            Dim zkStatus As zkResponse.Status = zkResponse.Status.UseLocalRules
            Dim display As Integer = _errorDisplayTime
            ' Starts as the punch type's text and is later replaced by the warning text. It is the
            ' message shown on the terminal.
            Dim punchType As String = String.Format("{0}", request.PunchType)
            Dim breakLength As Int32 = 0
            ' Defaults to the punch time. Its date is sent as the labour day for validation.
            Dim timeToValidate As Date = request.Timestamp

            ws.Url = LiveLinkConfiguration.WebService_URL
            ws.Proxy = modLiveLink.ConfigProxy()

            'Using old java ws
            If Not LiveLinkConfiguration.ZKRemoteValidation Then
                'Just send old ws punches straight through
                response = New zkResponse(request.RequestID, zkStatus, String.Empty, display)
                Return
            End If

            ' BreakOut is never validated remotely.
            Select Case request.PunchType
                Case SimpleTimePunchType.BreakOut
                    'No remote validation - just send a valid time back and change control to local validation 
                    response = New zkResponse(request.RequestID, zkStatus, punchType, display)
                    Return

                ' Break length is the minutes since the user's last shift record of any type. For
                ' example, a last record at 12:00 and a punch at 12:30 give 30. Fractional minutes
                ' are rounded when assigned to the Int32.
                Case SimpleTimePunchType.BreakIn
                    'Need to validate from previous shift end to next shift start
                    Dim previousClockTime As Date = zkFingerPrint.GetLastShiftTime(request.UserID, Nothing)

                    If Date.Compare(previousClockTime, Date.MinValue) <> 0 Then
                        'If so, then include break-length
                        breakLength = request.Timestamp.Subtract(previousClockTime).TotalMinutes
                    End If

                    'Set the clock-in time to the last clock-out time (which in this case should be shift) 
                    'so we check from previous shift end (accounting for break length) to this clock-in time
                    timeToValidate = zkFingerPrint.GetLastShiftTime(request.UserID, "S")

                Case SimpleTimePunchType.ClockOut
                    timeToValidate = zkFingerPrint.GetLastShiftTime(request.UserID, "S")

            End Select


            ' Date.MinValue means no earlier shift record was found, so the punch time is used
            ' instead.
            If Date.Compare(timeToValidate, Date.MinValue) = 0 Then
                timeToValidate = request.Timestamp
            End If

            ' The terminal's user number is mapped to the local user ID expected by the web
            ' service.
            localUserID = zkFingerPrint.GetMxUserId(request.UserID)
            validationResultString = ws.ValidateTimeBandit(_uniqueID, _sessionKey, _entityID, LiveLinkConfiguration.POSType,
                                                           localUserID, request.PunchType, request.Timestamp, 0, breakLength, timeToValidate.Date)

            'If bad response then just send back message setting control back to time clock
            If validationResultString.ResponseCode <> 0 Then

                ' Any non-zero response code is logged with the full request context, and the
                ' terminal falls back to its own rules.
                LogEvent(System.Diagnostics.EventLogEntryType.Error,
                                         "ZK Communications: There was a failure communicating via webservice. eRetailer response failure. " _
                                         & "ValidateTimeBandit for POS ID:{0},UserID:{1},PunchType:{2},ClockTime:{3},BreakLength:{4},LaborDay:{5}",
                                         request.UserID, localUserID, request.PunchType, request.Timestamp, breakLength, timeToValidate.Date)

                response = New zkResponse(request.RequestID, zkStatus, punchType, display)
                Return

            End If

            'Deserialize validation result from (fragmented) eRetailer class
            validationResultList = Brinofen.BusinessObjects.Labour.TimePunchValidationResultList.Deserialise(validationResultString.ResponseCompressedData)

            'Good response but could not deserialise result - probably a rule that isn't configured correctly in renvatec - therefore just 
            'turn control back to the time-clock
            If validationResultList Is Nothing Then
                ' A good response that deserialises to Nothing is treated like a failed call: the
                ' terminal falls back to its own rules.
                LogEvent(System.Diagnostics.EventLogEntryType.Warning, "ZK Communications: Validation result is NULL - check configuration of rule in RENVATEC.")
                response = New zkResponse(request.RequestID, zkStatus, punchType, display)
                Return
            End If

            'Lets assume good response from web-service at this point - if there are no rules to check, give MX user their auth code and exit
            If validationResultList.Count = 0 Then
                ' An empty result list means no rule failed, so the terminal gets the normal
                ' UseLocalRules reply with the punch text.
                LogEvent(System.Diagnostics.EventLogEntryType.Information, "ZK Communications: Validation result returned no errors.")
                response = New zkResponse(request.RequestID, zkStatus, punchType, display)
                Return
            End If

            'So there IS a rule to check, and it has returned an error. 
            Dim validationResult As Brinofen.BusinessObjects.Labour.TimePunchValidationResult = validationResultList(0)

            ' Only the first validation result is used. Its short warning replaces the punch text,
            ' and it is empty for error types SetWarningMessage does not map.
            punchType = SetWarningMessage(validationResult, request)
            LogEvent(System.Diagnostics.EventLogEntryType.Information, "ZK Communications: Time Validation failed for User ID: {0}. " _
                     & "Fail message: {1}. Detail: {2}", request.UserID, punchType, validationResult.ErrorMessage)

            '(Still assuming good response from web-service) is the error overridable?
            'Our web service validation result doesn't know if it is from the website or an ZK terminal
            LogEvent(System.Diagnostics.EventLogEntryType.Information, "ZK Communications: Manager Override required for User ID: {0}", request.UserID)

            ' A ManagerID above 0 means the terminal re-sent the punch with manager credentials.
            ' ValidateManager then decides the status and may overwrite the display text. Without
            ' an ID, the reply asks for an override and shows it for 10 seconds.
            If validationResult.ManagerCanOverride Then

                'Is this 2nd pass on previously invalid code?
                If request.ManagerID > 0 Then

                    'Yes - 2nd-pass
                    'User has 2-passed override, handle it ....
                    zkStatus = ValidateManager(request, punchType, localUserID)

                Else
                    'No - 1st-pass and error needs override
                    zkStatus = zkResponse.Status.ManagerOverrideRequired
                    ' The reply is not sent yet: the shift-order check below still applies to both
                    ' the first and second pass.
                    display = _overrideDisplayTime

                End If

            Else
                'Not overridable - report error to ZK and go back to FPs
                response = New zkResponse(request.RequestID, zkResponse.Status.Invalid, punchType, display)
                ' A non-overridable error returns Invalid at once, without a shift-order check.
                Return

            End If

            'ZK VALID + WS VALID (or VALID with override) CHECK SHIFT ORDER
            If ValidateShiftOrder(request) <> zkResponse.Status.Valid Then
                'ZK not expecting UseLocalRules if last check was valid period
                response = New zkResponse(request.RequestID, zkResponse.Status.UseLocalRules, String.Empty, display)
                ' A failed shift order replaces the whole decision with UseLocalRules and empty
                ' text, so the terminal handles the mismatch itself.
                Return
            End If

            'At this point we should tell ZK terminal that our validation was successful / override was ok - if request comes back with successful we place the auth code
            response = New zkResponse(request.RequestID, zkStatus, punchType, display)

        End Sub


        'If the order of states is bad: Order should be ClockIn, (ClockOut/BreakIn), BreakOut, ClockOut
        Private Function ValidateShiftOrder(request As zkRequest) As zkResponse.Status
            'Defailt is Status Valid so we can safely manipulate down from there
            Dim returnStatus As zkResponse.Status = zkResponse.Status.Valid
            ' Compares the mode being punched with the previous one. Each sent mode accepts only
            ' the previous modes listed below, and anything else yields UseLocalRules. When
            ' TimeExpired is true, no order check is made and Valid is returned.
            Dim sentState As zkFingerPrint.InOutMode = request.InOutMode
            Dim prevState As zkFingerPrint.InOutMode = request.PreviousInOutMode

            If Not TimeExpired(request) Then

                Select Case sentState

                    Case zkFingerPrint.InOutMode.S ' ClockIn
                        'If the previous state is not ClockOut then go to ZK and detect/handle error locally
                        If prevState <> zkFingerPrint.InOutMode.E Then
                            returnStatus = zkResponse.Status.UseLocalRules
                        End If

                    Case zkFingerPrint.InOutMode.B ' BreakIn
                        'If the previous state is neither ClockIn nor BreakOut then go to ZK and detect/handle error locally
                        If prevState <> zkFingerPrint.InOutMode.S AndAlso prevState <> zkFingerPrint.InOutMode.K Then
                            returnStatus = zkResponse.Status.UseLocalRules
                        End If

                    Case zkFingerPrint.InOutMode.K ' BreakOut
                        'If the previous state is not BreakIn then go to ZK and detect/handle error locally
                        If prevState <> zkFingerPrint.InOutMode.B Then
                            returnStatus = zkResponse.Status.UseLocalRules
                        End If

                    Case zkFingerPrint.InOutMode.E ' ClockOut
                        'The previous state should be BreakOut or ClockIn but cannot be none/initial
                        If prevState <> zkFingerPrint.InOutMode.K AndAlso prevState <> zkFingerPrint.InOutMode.S Then
                            returnStatus = zkResponse.Status.UseLocalRules
                        End If

                End Select

            End If
            Return returnStatus

        End Function


        ''' <summary>
        ''' Hours since the previous punch, compared strictly with the configured limit. For
        ''' example, with a limit of 12, a previous punch 14 hours ago is expired, while exactly 12
        ''' hours is not.
        ''' </summary>
        Private Shared Function TimeExpired(request As zkRequest) As Boolean
            Dim timeElapsed As Double = DateTime.Now.Subtract(request.PreviousTimestamp).TotalHours
            Return timeElapsed > LiveLinkConfiguration.ZKFingerprintAuthorisationTimelapsHours
        End Function

        ''' <summary>
        ''' Returns Valid only when the manager exists locally, the override web call returns code
        ''' 0, and the deserialised result has error type None. Every other path returns
        ''' ManagerOverrideRequired. statusMsg is ByRef and overwrites the caller's display text.
        ''' </summary>
        Private Function ValidateManager(request As zkRequest, ByRef statusMsg As String, userId As Long) As zkResponse.Status

            Dim retVal As zkResponse.Status = zkResponse.Status.ManagerOverrideRequired

            'New Manager Validation is using web service

            Dim managerID As Integer = request.ManagerID
            Dim managerUserID As Long
            Dim overrideError As Brinofen.BusinessObjects.Labour.TimePunchOverrideResult = Nothing
            Dim managerResult As LiveLinkResponse

            'try getting manager userid from database
            Dim managerData As Brinofen.BusinessObjects.BusinessUser = zkFingerPrint.GetUserDetails(managerID)

            'did not get a user ID - no matches in the mx_latest_template_cache table. MGR is not a valid ZK user. Notify user and ask to try again
            If (managerData Is Nothing) Then
                'No manager ID returned
                LogEvent(System.Diagnostics.EventLogEntryType.Warning, "ZK Communications: manager override credentials not found in local DB. Manager POS ID : {0}, User POS ID : {1}",
                         request.ManagerID, request.UserID)
                ' The terminal shows the override prompt again so another manager can try.
                statusMsg = String.Format("Manager required")
                Return zkResponse.Status.ManagerOverrideRequired
            Else
                ' Following code is to check / validates manager details against the web service in LiveLinkWebService
                managerUserID = managerData.UserID

                'get manager ID from web service - calculate here whether punch time is valid (does not watch for existing punch state etc - just checks for valid time period)
                Dim ws As New LiveLinkWebService
                ' Both web service calls take their endpoint and proxy from configuration, on
                ' every call.
                ws.Url = LiveLinkConfiguration.WebService_URL
                ws.Proxy = modLiveLink.ConfigProxy()
                managerResult = ws.AttemptTimePunchOverrideZkServer(_uniqueID, _sessionKey, _entityID, LiveLinkConfiguration.POSType,
                                                                    managerUserID, userId, request.PunchType, request.Timestamp)

                If managerResult.ResponseCode <> 0 Then

                    'Manager is not valid - send back to override screen for another manager to authorise.	user tries to overrides the shift with an invalid manager id
                    LogEvent(System.Diagnostics.EventLogEntryType.Warning, "ZK Communications: manager override did not return " _
                             & "Success. Manager POS ID : {0}, Manager User Id: {1}, User POS ID : {2}", request.ManagerID, managerUserID, request.UserID)
                    statusMsg = String.Format("Manager required")
                    Return zkResponse.Status.ManagerOverrideRequired

                Else
                    'Get validation result from Response - Manager ID is validated

                    'Deserialize validation result from (fragmented) eRetailer class
                    Using overrideStream As MemoryStream = mod_RENVATEC_Compression.DecompressByteArray(managerResult.ResponseCompressedData, CompressionFormat.NorthropKingCompression)
                        ' The payload is decompressed, rewound to position 0 and XML-deserialised.
                        ' An exception here is not caught in this method; it reaches
                        ' AcceptClient's general handler, which closes the connection.
                        Dim xmlSerializer As New XmlSerializer(GetType(Brinofen.BusinessObjects.Labour.TimePunchOverrideResult))
                        overrideStream.Position = 0
                        overrideError = DirectCast(xmlSerializer.Deserialize(overrideStream), Brinofen.BusinessObjects.Labour.TimePunchOverrideResult)
                    End Using

                    'Good response but could not deserialise result - probably a rule that isn't configured correctly in renvatec - therefore just return manager override required messages 
                    If overrideError Is Nothing Then
                        LogEvent(System.Diagnostics.EventLogEntryType.Error, "ZK Communications: Error occurred checking manager override")
                        statusMsg = String.Format("Manager required")
                        Return zkResponse.Status.ManagerOverrideRequired
                    End If

                    ' if success - return valid response to CONOS with authorisation number to store the new row into mx_conos_time. If not successful the appropriate message is retrieved from web service LiveLinkResponse
                    If overrideError.ErrorType = BusinessObjects.Labour.TimePunchOverrideErrorType.None Then

                        ' Success clears the display text so no warning is shown with the Valid
                        ' reply.
                        LogEvent(System.Diagnostics.EventLogEntryType.SuccessAudit, "ZK Communications: success checking manager details for" _
                                 & " override")
                        retVal = zkResponse.Status.Valid
                        statusMsg = String.Empty
                    Else

                        LogEvent(System.Diagnostics.EventLogEntryType.FailureAudit, "ZK Communications: manager not authorised checking" _
                                 & " manager details for override")
                        ' retVal is still ManagerOverrideRequired here, so an unauthorised manager
                        ' leads back to the override prompt.
                        statusMsg = String.Format("Not authorised")    'Manager is not authorised for the time-clock itself"
                    End If
                    Return retVal
                End If
            End If
        End Function


        'Set up a message to display on LCD of ZK Terminal for a given fail/ invalid transaction
        Private Shared Function SetWarningMessage(validationResult As Brinofen.BusinessObjects.Labour.TimePunchValidationResult, request As zkRequest) As String

            'should return a string - not enough room on the LCD to show any other error messages
            Dim errMessage As String = String.Empty

            'errors are assigned from the POS database. We are checking if override is valid in the webservice LiveLinkWebService

            Select Case validationResult.ErrorType
                ' Maps the error type to a short text that fits the terminal's display. TooEarly
                ' and TooLate have text only for ClockIn and ClockOut punches, and unmapped types
                ' return an empty string. Formatting with "{0}" returns the given text unchanged.
                Case BusinessObjects.Labour.TimePunchValidationErrorType.NotRostered
                    errMessage = String.Format("{0}", "Not scheduled")

                Case BusinessObjects.Labour.TimePunchValidationErrorType.TooEarly
                    ' for this error we are using a different error message which depends on the punch type
                    If request.PunchType = SimpleTimePunchType.ClockIn Then
                        errMessage = String.Format("{0}", "Clock-in early")
                    ElseIf request.PunchType = SimpleTimePunchType.ClockOut Then
                        errMessage = String.Format("{0}", "Clock-out early")
                    End If

                Case BusinessObjects.Labour.TimePunchValidationErrorType.TooLate
                    ' for this error we are using a different error message which depends on the punch type
                    If request.PunchType = SimpleTimePunchType.ClockIn Then
                        errMessage = String.Format("{0}", "Clock-in late")
                    ElseIf request.PunchType = SimpleTimePunchType.ClockOut Then
                        errMessage = String.Format("{0}", "Clock-out late")
                    End If

                Case BusinessObjects.Labour.TimePunchValidationErrorType.EarlyFromBreakViolation
                    errMessage = String.Format("{0}", "Break-end early")

                Case BusinessObjects.Labour.TimePunchValidationErrorType.InvalidUser
                    errMessage = "Invalid employee"
            End Select

            ' An empty result leaves the terminal with no warning text.
            Return errMessage
        End Function
    End Class
End Namespace
