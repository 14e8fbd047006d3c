Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports Brinofen.POS.Common
Imports Brinofen.POS.ZKSoftware
Imports Brinofen.POS.ZKSoftware.zkCommunications
Imports LiveLink.VBTests.PosImports
Imports Xunit

Namespace ZKSoftware

    ''' <summary>
    ''' The ZK clock jobs as 056 runs them: the attendance import (New zkFingerPrint(...).ExecuteRequest)
    ''' on the clock of stubs/zkemkeeper, whose users and logs are the file named by ZKEMKEEPER_DEVICE,
    ''' and the validation server (zkServer.StartServer) answering a clock over TCP.
    ''' </summary>
    Public Class ZKSoftwareTests
        Implements IDisposable

        ''' <summary>
        ''' xunit builds a new instance for each test, so each test gets its own database and
        ''' scratch folder; Dispose removes both.
        ''' </summary>
        Private ReadOnly _database As New SalesDatabase()
        ''' <summary>
        ''' The device file sits in the database folder, so it is deleted along with it.
        ''' </summary>
        Private ReadOnly _device As String = Path.Combine(_database.Folder, "zkdevice.txt")
        ''' <summary>
        ''' Log lines are dated today in yyyy-MM-dd so the punches fall on the current day.
        ''' </summary>
        Private ReadOnly _today As String = Date.Today.ToString("yyyy-MM-dd")

        Public Sub New()
            ' The variable names the file the zkemkeeper clock reads and writes; Dispose clears
            ' it.
            Environment.SetEnvironmentVariable("ZKEMKEEPER_DEVICE", _device)
            ' Local user 501 has EmployeeId 11, so clock user 11 is shown as Ann Lee, and the
            ' remote validation test expects userId 501 to be sent for clock user 11.
            _database.Execute("INSERT INTO tbLocalUsers (UserId, UserName, FirstName, LastName, POSIDName, EmployeeId) VALUES (501, 'ann', 'Ann', 'Lee', '11', 11)")
        End Sub

        Private Function Punches() As String()
            ' Each time punch (RecordType 'T') of entity 42, as ClerkID|RecordSubType|ClerkName in
            ' insertion order.
            Return _database.Rows("SELECT ClerkID, RecordSubType, ClerkName FROM tbSalesMain WHERE RecordType='T' AND EntityID=42 ORDER BY SalesMainID").Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", SalesDatabase.Fields(r))).ToArray()
        End Function

        Private Function DeviceLogs() As Integer
            ' Counts only the attendance log lines still on the device after an import.
            Return File.ReadAllLines(_device).Count(Function(line) line.StartsWith("log|"))
        End Function

        <Fact>
        Public Sub ClockLogsBecomeTimePunchesAndTheClockIsClearedWhenNoShiftIsOpen()
            ' Clock user 11 has logs with fourth field 0 at 08:00 and 1 at 16:00, and user 99, who
            ' has no local user, has one log at 09:00.
            File.WriteAllLines(_device, {"product|U260", "user|11|Ann|1234|0|1|11",
                                         "log|11|1|0|" & _today & " 08:00:00|0", "log|11|1|1|" & _today & " 16:00:00|0", "log|99|1|1|" & _today & " 09:00:00|0"})

            Assert.True(New zkFingerPrint(42, "127.0.0.1", 4370, 1).ExecuteRequest(zkFingerPrint.RequestType.RetrieveTA))

            ' The assertion shows mode 0 stored as S and mode 1 as E. User 99's punch is still
            ' stored, with an empty clerk name.
            Assert.Equal({"11|S|Ann Lee", "11|E|Ann Lee", "99|E|"}, Punches())
            ' Ann's shift is closed by the E punch, so the device's logs are cleared.
            Assert.Equal(0, DeviceLogs())
        End Sub

        <Fact>
        Public Sub U260CBreakCodesAreSwappedPunchesAreStoredOnceAndAnOpenShiftKeepsTheLog()
            ' Only a start at 08:00 and a mode 2 log at 12:00, on a U260-C/ID clock.
            File.WriteAllLines(_device, {"product|U260-C/ID", "log|11|1|0|" & _today & " 08:00:00|0", "log|11|1|2|" & _today & " 12:00:00|0"})

            Assert.True(New zkFingerPrint(42, "127.0.0.1", 4370, 1).ExecuteRequest(zkFingerPrint.RequestType.RetrieveTA))
            ' The same two logs are imported a second time; the assertion below shows that each is
            ' stored only once.
            Assert.True(New zkFingerPrint(42, "127.0.0.1", 4370, 1).ExecuteRequest(zkFingerPrint.RequestType.RetrieveTA))

            ' On this product, mode 2 is stored as B.
            Assert.Equal({"11|S|Ann Lee", "11|B|Ann Lee"}, Punches())
            ' S then B leaves the shift open, so both logs stay on the device.
            Assert.Equal(2, DeviceLogs())
        End Sub

        <Fact>
        Public Sub APunchImportedOnTheCoresCultureKeepsTheSecondsOfItsPollDate()
            ' Seconds of 45 are used so that a date round trip which dropped them would show.
            File.WriteAllLines(_device, {"product|U260", "log|11|1|0|" & _today & " 08:15:45|0"})
            Dim culture As Globalization.CultureInfo = Thread.CurrentThread.CurrentCulture
            ' The import runs under en-AU, a day-first culture; the Finally restores the thread's
            ' culture for later tests.
            Thread.CurrentThread.CurrentCulture = RENVATEC.Utilities.General.CreateCulture("en-AU")
            Try
                Assert.True(New zkFingerPrint(42, "127.0.0.1", 4370, 1).ExecuteRequest(zkFingerPrint.RequestType.RetrieveTA))
            Finally
                Thread.CurrentThread.CurrentCulture = culture
            End Try

            ' PollDate must match to the second: 08:15:45 today.
            Assert.Equal(Date.Today.Add(New TimeSpan(8, 15, 45)), CDate(_database.Rows("SELECT PollDate FROM tbSalesMain WHERE EntityID=42").Rows(0)(0)))
        End Sub

        <Fact>
        Public Sub DeleteUserCommandRemovesTheUserAndAnUnknownRequestIsRefused()
            File.WriteAllLines(_device, {"product|U260", "user|11|Ann|1234|0|1|11", "user|12|Bob|5678|0|1|12"})
            Dim clock As New zkFingerPrint(42, "127.0.0.1", 4370, 1)

            ' The lowercase prefix is accepted and user 12 is removed, which leaves only Ann's
            ' user line.
            Assert.True(clock.ProcessCommand("zkfingerprint;DeleteUser;12"))
            ' The prefix is upper case, but Reboot is not a request the clock handles, so it
            ' returns False.
            Assert.False(clock.ProcessCommand("ZKFINGERPRINT;Reboot"))

            Assert.Equal({"user|11|Ann|1234|0|1|11"}, File.ReadAllLines(_device).Where(Function(line) line.StartsWith("user|")).ToArray())
        End Sub

        ''' <summary>
        ''' Frames a message as a 4-byte big-endian length followed by the ASCII body; a 20-byte
        ''' body gets the header 00 00 00 14.
        ''' </summary>
        Private Shared Sub Send(stream As NetworkStream, body As String)
            Dim bytes As Byte() = Encoding.ASCII.GetBytes(body)
            stream.Write(BitConverter.GetBytes(IPAddress.HostToNetworkOrder(bytes.Length)), 0, 4)
            stream.Write(bytes, 0, bytes.Length)
        End Sub

        ''' <summary>
        ''' Reads exactly the 4-byte header and then that many body bytes, looping because Read may
        ''' return fewer bytes than asked; it returns Nothing if the peer closes at any point.
        ''' </summary>
        Private Shared Function Receive(stream As NetworkStream) As String
            Dim header(3) As Byte
            Dim read As Integer = 0
            Do While read < 4
                Dim count As Integer = stream.Read(header, read, 4 - read)
                If count = 0 Then Return Nothing
                read += count
            Loop
            ' A VB array bound is the last index, so a length of L allocates L bytes.
            Dim body(IPAddress.NetworkToHostOrder(BitConverter.ToInt32(header, 0)) - 1) As Byte
            read = 0
            Do While read < body.Length
                Dim count As Integer = stream.Read(body, read, body.Length - read)
                If count = 0 Then Return Nothing
                read += count
            Loop
            Return Encoding.ASCII.GetString(body)
        End Function

        ''' <summary>
        ''' Starts the central server stand-in and the validation server on free ports, connects to the
        ''' validation server as a clock does (the first address of this host) and hands the stream on.
        ''' </summary>
        Private Sub WithServer(test As Action(Of NetworkStream))
            ' The eRetailer server starts first, with its log in the database folder, and the URL
            ' is set before Serve so that zkServer's central calls reach it.
            Using central As New StandIn("eRetailer", """" & Path.Combine(_database.Folder, "eRetailer.log") & """")
                LiveLinkConfiguration.WebService_URL = String.Format("http://127.0.0.1:{0}/eRetailer.asmx", central.Port)
                Serve(test)
            End Using
        End Sub

        Private Shared Sub Serve(test As Action(Of NetworkStream))
            ' Picks a free port the same way StandIn does.
            Dim listener As New TcpListener(IPAddress.Loopback, 0)
            listener.Start()
            Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
            listener.Stop()
            ' zkServer answers for entity 42 on that port; StartServer blocks, so it runs on its
            ' own thread.
            Dim server As New zkServer("machine-1", "session", 42, port)
            Dim thread As New Thread(AddressOf server.StartServer)
            thread.Start()
            Try
                Using client As New TcpClient()
                    For i As Integer = 1 To 50
                        Try
                            ' The client connects to the host's first DNS address rather than
                            ' loopback, retrying up to 50 times at 100 ms while the server thread
                            ' starts listening.
                            client.Connect(Dns.GetHostByName(Dns.GetHostName()).AddressList(0), port)
                            Exit For
                        Catch ex As SocketException
                            Thread.Sleep(100)
                        End Try
                    Next
                    ' With a 20-second read timeout, a missing answer fails the test instead of
                    ' hanging it.
                    client.ReceiveTimeout = 20000
                    test(client.GetStream())
                End Using
            Finally
                ' The server is stopped even if the test throws, and Join waits at most 5 seconds
                ' for its thread.
                server.StopServer()
                thread.Join(5000)
            End Try
        End Sub

        Private Shared Function Punch(requestId As Integer, userId As Integer, inOutMode As Integer) As String
            ' Seconds since 1970-01-01, counted from local Now.
            Dim seconds As Long = CLng((Date.Now - New Date(1970, 1, 1)).TotalSeconds)
            ' Builds CRLF-terminated key=value lines. Punch(5, 11, 0) gives RequestID=5, the
            ' Timestamp, UserID=11 and InOutMode=0, followed by a line the server does not
            ' recognise.
            Return String.Format("RequestID={1}{0}Timestamp={2}{0}UserID={3}{0}InOutMode={4}{0}Junk line{0}", vbCrLf, requestId, seconds, userId, inOutMode)
        End Function

        <Fact>
        Public Sub ServerAnswersAHeartBeatAndAPunchUnderLocalRules()
            WithServer(Sub(stream)
                           ' A zero length header is a heartbeat, and the server answers it with
                           ' four zero bytes.
                           stream.Write(New Byte() {0, 0, 0, 0}, 0, 4)
                           Dim heartBeat(3) As Byte
                           Assert.Equal(4, stream.Read(heartBeat, 0, 4))
                           Assert.Equal(0, BitConverter.ToInt32(heartBeat, 0))

                           Send(stream, Punch(5, 11, 0))
                           ' The reply keys are lower case; a punch under local rules gets status
                           ' 3 and displaytime 5.
                           Assert.Equal("requestid=5" & vbCrLf & "status=3" & vbCrLf & "statusmsg=" & vbCrLf & "displaytime=5" & vbCrLf, Receive(stream))
                       End Sub)
        End Sub

        <Fact>
        Public Sub ServerAnswersAPunchWhoseBodyArrivesInTwoSegments()
            WithServer(Sub(stream)
                           Dim body As Byte() = Encoding.ASCII.GetBytes(Punch(7, 11, 0))
                           stream.Write(BitConverter.GetBytes(IPAddress.HostToNetworkOrder(body.Length)), 0, 4)
                           ' The header and the first 10 body bytes are sent, then a 500 ms pause,
                           ' then the rest, so the server must wait for the whole body before
                           ' answering.
                           stream.Write(body, 0, 10)
                           Thread.Sleep(500)
                           stream.Write(body, 10, body.Length - 10)
                           Assert.Equal("requestid=7" & vbCrLf & "status=3" & vbCrLf & "statusmsg=" & vbCrLf & "displaytime=5" & vbCrLf, Receive(stream))
                       End Sub)
        End Sub

        <Fact>
        Public Sub RemoteValidationAsksTheCentralServerAndTheCompressionLicenceStopsTheAnswer()
            ' Remote validation is a shared setting, so it is switched on for this test only and
            ' reset in the Finally.
            LiveLinkConfiguration.ZKRemoteValidation = True
            Try
                WithServer(Sub(stream)
                               Send(stream, Punch(6, 11, 0))
                               ' No reply comes; the connection closes and Receive returns
                               ' Nothing.
                               Assert.Null(Receive(stream))
                           End Sub)
            Finally
                LiveLinkConfiguration.ZKRemoteValidation = False
            End Try
            ' The central log shows clock user 11 was sent as local user 501, with mode 0 as
            ' ClockIn.
            Assert.Contains("<userId>501</userId><type>ClockIn</type>", File.ReadAllText(Path.Combine(_database.Folder, "eRetailer.log")))
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Clears the device variable, then disposes the database, which stops its server and
            ' deletes the folder with the device file and the logs.
            Environment.SetEnvironmentVariable("ZKEMKEEPER_DEVICE", Nothing)
            _database.Dispose()
        End Sub

    End Class

End Namespace
