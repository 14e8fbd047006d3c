Imports System.Data.SqlClient
Imports System.IO
Imports System.Windows.Forms
Imports Brinofen.LiveLink.Core
Imports Brinofen.LiveLink.Core.SignalR.Models
Imports Brinofen.LiveLink.Core.SignalR.Providers
Imports Brinofen.LiveLink.Interface
Imports Brinofen.POS.Common
Imports CommandType = Brinofen.Common.LiveLink.WindowsService.LiveLinkServiceCommandType
Imports Xunit

Namespace Core

    ''' <summary>
    ''' The hosts LiveLink.exe talks to (the SQL Server and eRetailer stand-ins), the settings its
    ''' .config gives it (Uniwell switched on, MRD labels) and one core initialised on them as
    ''' LiveLinkCoreService does.
    ''' </summary>
    Public NotInheritable Class CoreFixture
        Implements IDisposable

        Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "livelinkcore_" & Guid.NewGuid().ToString("N"))
        Public ReadOnly Core As LiveLinkCore
        Private ReadOnly _sql As StandIn
        Private ReadOnly _central As StandIn
        Private ReadOnly _settings As String()
        Private ReadOnly _config As RunningConfig

        Public Sub New()
            Directory.CreateDirectory(Folder)
            _sql = New StandIn("SqlServer", String.Format("""{0}"" ""{1}""", Path.Combine(Folder, "livelink.db"), Path.Combine(Folder, "sql.log")))
            _central = New StandIn("eRetailer", String.Format("""{0}"" LOCAL SECRET ""{1}""", CentralLog, CommandsFile))
            _settings = {"POSType", "ALOHA", "ConnectionString", Connection("LiveLink"), "MRDConnectionString", Connection("MRD"),
                "WebService_URL", String.Format("http://127.0.0.1:{0}/", _central.Port), "ClientCode", "LOCAL", "SecurityCode", "SECRET",
                "LiveLinkSchemaEnabled", "true", "PrintLabelProvider", "MRD", "UniwellEnabled", "true", "UniwellGatewayEnabled", "true",
                "UniwellPollInterval", "15", "UniwellReportFilePath", Folder & Path.DirectorySeparatorChar}
            _config = New RunningConfig(_settings)
            Brinofen.Data.LiveLink.LiveLinkFactory.RegisterRepositories()
            Core = New LiveLinkCore({"LiveLink.exe"}, "LiveLink.exe", "LiveLink.exe.config", Sub(status) Return, Sub(type, detail) Return)
            Core.Initialise()
        End Sub

        Public ReadOnly Property CentralLog As String
            Get
                Return Path.Combine(Folder, "eRetailer.log")
            End Get
        End Property

        ''' <summary>The central stand-in's hub pushes the lines of this file once a connection has called SetLease.</summary>
        Public ReadOnly Property CommandsFile As String
            Get
                Return Path.Combine(Folder, "commands.txt")
            End Get
        End Property

        ''' <summary>The fixture's settings with SignalRUrl at the central stand-in's hub, until disposed.</summary>
        Public Function HubConfig() As RunningConfig
            Return Config("SignalRUrl", String.Format("http://127.0.0.1:{0}/", _central.Port))
        End Function

        ''' <summary>The fixture's settings and the given ones (name, value, ...), until disposed.</summary>
        Public Function Config(ParamArray settings As String()) As RunningConfig
            Return New RunningConfig(_settings.Concat(settings).ToArray())
        End Function

        ''' <summary>The operations the central server received, in order.</summary>
        Public Function CentralCalls() As String()
            Return If(File.Exists(CentralLog), File.ReadAllLines(CentralLog).Select(Function(line) line.Split(ControlChars.Tab)(1)).ToArray(), {})
        End Function

        Private Function Connection(database As String) As String
            Return String.Format("Server=127.0.0.1,{0};Database={1};User ID=sa;Password=x;Encrypt=false", _sql.Port, database)
        End Function

        Public Function Scalar(sql As String) As Object
            Using connection As New SqlConnection(Me.Connection("LiveLink")), command As New SqlCommand(sql, connection)
                connection.Open()
                Return command.ExecuteScalar()
            End Using
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Core.Stop()
            _config.Dispose()
            _central.Dispose()
            _sql.Dispose()
        End Sub
    End Class

    ''' <summary>One test a job of the core, through LiveLinkCore (and the service) as LiveLink.exe runs it.</summary>
    <Collection("NLogConfiguration")>
    Public Class LiveLinkCoreTests
        Implements IClassFixture(Of CoreFixture)

        Private ReadOnly _fixture As CoreFixture

        Public Sub New(fixture As CoreFixture)
            _fixture = fixture
        End Sub

        <Fact>
        Public Sub InitialiseCreatesTheStoreAndMrdTables()
            Assert.True(_fixture.Core.Initialised)
            ' The tables answer (another test of the fixture may already have written rows).
            Assert.True(CInt(_fixture.Scalar("SELECT COUNT(*) FROM tbSalesMain")) >= 0)
            Assert.True(CInt(_fixture.Scalar("SELECT COUNT(*) FROM MPNC_TXN")) >= 0)
        End Sub

        <Fact>
        Public Sub GetLeaseTakesASessionKeyTheServerProves()
            _fixture.Core.ExpireLease()
            _fixture.Core.GetLease()
            Assert.NotEmpty(_fixture.Core.SessionKey)
            Assert.Contains("RequestLease", _fixture.CentralCalls())
        End Sub

        <Fact>
        Public Sub PollDataRunsTheEnabledImportForTheActivatedStore()
            _fixture.Core.EntityID = 1001
            File.WriteAllText(Path.Combine(_fixture.Folder, "Z06_0124045_20200301_000000.REP"), "@@,Z06" & vbCrLf & "31,48,3,12.50,2" & vbCrLf & "31,49,1,4.00,1" & vbCrLf & "@@" & vbCrLf)

            _fixture.Core.PollData(Nothing, Nothing)

            Assert.Equal(1001, CInt(_fixture.Scalar("SELECT StoreID FROM tbStoreInfo")))
            Assert.Equal(2, CInt(_fixture.Scalar("SELECT COUNT(*) FROM tbSalesMain WHERE PollAmount IN (12.5, 4)")))
            Assert.True(_fixture.Core.ImportConfigurationList(LiveLinkImportType.Uniwell).FirstPollComplete)
        End Sub

        <Fact>
        Public Sub TheAwakeLogStopsAtTheCompressionLicence()
            _fixture.Core.SendSystemInfo()

            ' The log is built and the lease taken, but Xceed refuses to compress it with the placeholder key.
            Assert.Equal("RequestLease", _fixture.CentralCalls().Last())
            Assert.DoesNotContain("SendPosDataCompressed", _fixture.CentralCalls())
        End Sub

        <Fact>
        Public Sub AForcedAwakeThatIsNotSentIsNotReportedAsSent()
            Dim statuses As New Concurrent.ConcurrentQueue(Of String)
            Dim core As New LiveLinkCore({"LiveLink.exe"}, "LiveLink.exe", "LiveLink.exe.config", Sub(status) Return, Sub(type, detail) statuses.Enqueue(detail))
            Threading.Tasks.Task.Run(Sub() core.Initialise()).Wait()
            ' The server does not answer one lease request, so sending is paused.
            Using _fixture.Config("WebService_URL", "http://127.0.0.1:1/")
                core.ExpireLease()
                core.GetLease()
            End Using

            core.SendSystemInfo()
            core.Stop()

            Assert.Contains(statuses, Function(status) status.StartsWith("Communications are still paused"))
            Assert.DoesNotContain("Heartbeat sent", statuses)
        End Sub

        <Fact>
        Public Sub APrintLabelCommandWritesTheMrdTransaction()
            Dim handler As New PrintLabelHandler(PrintLabelProviderFactory.CreateProvider())
            Dim request As New LiveLinkCommandRequest With {.Command = LiveLinkCommand.PrintLabel, .CommandId = 7,
                .Data = "{""Id"":5,""ItemCode"":""4011"",""ItemDescription"":""Chips"",""BatchNo"":2,""PrintQuantity"":3,""BusinessDay"":""2026-03-01T00:00:00"",""CookedTime"":""2026-03-01T10:15:00"",""HoldEndTime"":""2026-03-01T11:45:00""}"}

            Dim response As LiveLinkCommandResponse = handler.Run(request)

            Assert.Equal(LiveLinkCommandStatus.Success, response.Status)
            Assert.Equal("Chips|3|1015|1145|2", _fixture.Scalar("SELECT MRD || '|' || QTY || '|' || MADE_ON || '|' || EXPIRY_ON || '|' || LOT FROM MPNC_TXN WHERE RECID = 5"))
        End Sub

        <Fact>
        Public Sub AServiceCommandReachesTheRunningCore()
            Using service As New TestService()
                Dim leases As Integer = _fixture.CentralCalls().Count(Function(c) c = "RequestLease")
                service.Start()
                For i As Integer = 1 To 100
                    If _fixture.CentralCalls().Count(Function(c) c = "RequestLease") > leases Then Exit For
                    Threading.Thread.Sleep(100)
                Next

                service.Command(CommandType.RetrieveMessage)

                Assert.Equal("RetrieveMessage", _fixture.CentralCalls().Last())
            End Using
        End Sub

        <Fact>
        Public Sub TheStartOpensTheEnabledWindowItIsNamedAndItsStopClosesIt()
            LiveLinkConfiguration.TimeClockAvailable = True
            Try
                Using service As New TestService()
                    service.Start("/form:EasyClock", "/form:DORLEZAController")
                    Assert.True(Threading.SpinWait.SpinUntil(Function() Application.OpenForms.Count > 0, 30000))
                    Threading.Thread.Sleep(1000)
                    Assert.Equal({"TimeClock"}, Application.OpenForms.Cast(Of Form).Select(Function(f) f.GetType().Name).ToArray())
                End Using
                Assert.True(Threading.SpinWait.SpinUntil(Function() Application.OpenForms.Count = 0, 10000))
            Finally
                LiveLinkConfiguration.TimeClockAvailable = False
            End Try
        End Sub

        <Fact>
        Public Sub TwoCommandsPushedInOneConnectionAreBothHandledAndAnswered()
            File.WriteAllLines(_fixture.CommandsFile, {PrintLabelCommand(21), PrintLabelCommand(22)})
            Using _fixture.HubConfig()
                Dim core As New LiveLinkCore({"LiveLink.exe"}, "LiveLink.exe", "LiveLink.exe.config", Sub(status) Return, Sub(type, detail) Return)
                ' Off the test's synchronization context (LiveLink.exe has none), which would wait for the core's SignalR worker to end.
                Threading.Tasks.Task.Run(Sub() core.Initialise()).Wait()

                core.SignalRStart()
                For i As Integer = 1 To 100
                    If _fixture.CentralCalls().Count(Function(c) c = "LiveLinkCommandResponse") = 2 Then Exit For
                    Threading.Thread.Sleep(100)
                Next
                core.Stop()
            End Using

            Assert.Equal(2, _fixture.CentralCalls().Count(Function(c) c = "LiveLinkCommandResponse"))
            Assert.Equal(2, CInt(_fixture.Scalar("SELECT COUNT(*) FROM MPNC_TXN WHERE RECID IN (21, 22)")))
        End Sub

        <Fact>
        Public Sub APingTheServerDoesNotAnswerIsReportedAsFailed()
            Dim pings As New Concurrent.BlockingCollection(Of PingEventArgs)
            Dim ping As PingEventArgs = Nothing
            ' Pings run while offline cash-up is on and a ping interval is set, from the lease on (every 15 s at the least).
            Using _fixture.Config("UseOfflineCashup", "true", "PingInterval", "15")
                Dim core As New LiveLinkCore({"LiveLink.exe"}, "LiveLink.exe", "LiveLink.exe.config", Sub(status) Return, Sub(type, detail) Return)
                AddHandler core.PingStatusEvent, Sub(sender, args) pings.Add(args)
                core.Initialise()
                core.Start()
                ' The server goes away once the lease is taken.
                LiveLinkConfiguration.WebService_URL = "http://127.0.0.1:1/"
                pings.TryTake(ping, 30000)
                core.Stop()
            End Using

            Assert.NotNull(ping)
            Assert.False(ping.PingStatus)
            Assert.NotEmpty(ping.Message)
        End Sub

        <Fact>
        Public Sub ACommandsTableThatCannotBeReadIsLogged()
            Using log As New MemoryLog()
                Using _fixture.Config("ConnectionString", "Server=127.0.0.1,1;Database=LiveLink;User ID=sa;Password=x;Encrypt=false")
                    _fixture.Core.RunCommands()
                End Using

                Assert.Contains(log.Lines, Function(line) line.StartsWith("Warn|Error retreiving commands with Exception: System."))
            End Using
        End Sub

        <Fact>
        Public Sub EveryPurgeBatchThatCapsTheRowCountResetsIt()
            Dim sqlLog As String = Path.Combine(_fixture.Folder, "sql.log")
            Dim mark As Integer = File.ReadAllLines(sqlLog).Length

            _fixture.Core.PurgeAllOldData(False, 7, "ALOHA", True)
            _fixture.Core.PurgeOldMRDData(7)

            ' The sales purge, the extended POS data purge and the MRD purge: each cap is followed by SET ROWCOUNT 0.
            Dim counts As String() = File.ReadAllLines(sqlLog).Skip(mark).Where(Function(line) line.Contains("]   sql: SET ROWCOUNT")) _
                .Select(Function(line) If(line.EndsWith(" 0"), "reset", "cap")).ToArray()
            Assert.Equal({"cap", "reset", "cap", "reset", "cap", "reset"}, counts)
        End Sub

        <Fact>
        Public Sub AnIPOSDayThatFailsIsImportedOnTheNextPoll()
            ' Yesterday's order has a line of a type the import does not know, so that day fails; today's order is good.
            iPOSImport.iPOSImportTests.CreateTables(Sub(sql) _fixture.Scalar(sql))
            For Each order In {New With {.Key = 2001, .Day = Date.Today.AddDays(-1), .Type = "Z"}, New With {.Key = 2002, .Day = Date.Today, .Type = "S"}}
                _fixture.Scalar(String.Format("INSERT INTO Orders (OrderKey, WorkStation, Status, TotalSales, TotalTax, TotalTend, TotalCash, DriverKey, StaffKey, CustomerKey, OrderDteTme, PaidDteTme, OrderTypeKey, CompanyCar, StartTme, MakeTme, Monitor) " &
                                              "VALUES ({0}, 1, 1, 15, 1.5, 15, 0, 0, 5, 300, '{1:yyyy-MM-dd} 12:00:00', '{1:yyyy-MM-dd} 12:10:00', 3, 0, 0, 0, 2)", order.Key, order.Day))
                _fixture.Scalar(String.Format("INSERT INTO Transactions VALUES ({0}, {0}, 1, '{1}', '', 1, 15, 15, 0, 0, 10, 5)", order.Key, order.Type))
            Next

            Using _fixture.Config("iPOSEnabled", "true", "iPOSGatewayEnabled", "true", "iPOSPollInterval", "0", "iPOSDaysToRecover", "1", "iPOSSQLDataAccessEnabled", "true", "iPOSStandardMode", "true")
                Dim core As New LiveLinkCore({"LiveLink.exe"}, "LiveLink.exe", "LiveLink.exe.config", Sub(status) Return, Sub(type, detail) Return)
                Threading.Tasks.Task.Run(Sub() core.Initialise()).Wait()
                core.EntityID = 1001

                core.PollData(Nothing, Nothing)
                Assert.Equal(0, CInt(_fixture.Scalar("SELECT COUNT(*) FROM tbSalesMain WHERE TransactionID = 2001")))
                _fixture.Scalar("UPDATE Transactions SET TranType = 'S' WHERE OrderKey = 2001")
                core.PollData(Nothing, Nothing)
                core.Stop()
            End Using

            Assert.Equal("2001|2002", _fixture.Scalar("SELECT GROUP_CONCAT(TransactionID, '|') FROM (SELECT DISTINCT TransactionID FROM tbSalesMain WHERE RecordType = 'H' AND TransactionID IN (2001, 2002) ORDER BY TransactionID)"))
        End Sub

        <Fact>
        Public Sub AParDayWithADataErrorIsRecoveredAgainAtTheNextPoll()
            ' The TLD server stand-in holds today with orders 801 and 802; 802's item row is refused until the trigger goes.
            TLDServ.PARTld.DayFolder = Path.Combine(_fixture.Folder, "TLD")
            Directory.CreateDirectory(TLDServ.PARTld.DayFolder)
            File.WriteAllLines(Path.Combine(TLDServ.PARTld.DayFolder, Date.Today.ToString("yyyyMMdd") & ".tld"), {801, 802}.Select(Function(order) String.Format(
                "|90,1,1,20240315120000|111,1,{0},2,0,0,0|47,1,7,ANN|3,1,1,024,3,15,11,58,0|1,1,1,0,0,0,0,0,BURGER,7.50|8,1,7.50|9,1,7.50|11,1", order)))
            _fixture.Scalar("CREATE TABLE tbRefused (POSTransactionID int NOT NULL)")
            _fixture.Scalar("CREATE TRIGGER Refuse802 ON tbSalesMain FOR INSERT AS INSERT INTO tbRefused SELECT NULL FROM inserted WHERE POSTransactionID = 802 AND RecordType = 'I'")
            Dim stored As Func(Of Integer, Boolean) = Function(order) CInt(_fixture.Scalar("SELECT COUNT(*) FROM tbSalesMain WHERE RecordType = 'I' AND POSTransactionID = " & order)) = 1

            Using log As New MemoryLog(), settings As RunningConfig = _fixture.Config("POSType", "PAREXALT4", "PAREnabled", "true", "PARGatewayEnabled", "true", "PARPollInterval", "0", "PARTLDUseServer", "true", "PARTLDListen", "true", "PARRecoveryMinimumInterval", "0")
                Dim core As New LiveLinkCore({"LiveLink.exe"}, "LiveLink.exe", "LiveLink.exe.config", Sub(status) Return, Sub(type, detail) Return)
                Threading.Tasks.Task.Run(Sub() core.Initialise()).Wait()
                core.EntityID = 1001
                ' The start-up recovery stores 801 and flags the day's data error.
                core.Start()
                Assert.True(Threading.SpinWait.SpinUntil(Function() log.Lines.ToArray().Any(Function(line) line.StartsWith("Error|Recovery Event - error for day")), 30000))
                Assert.True(stored(801))
                _fixture.Scalar("DROP TRIGGER Refuse802")

                Assert.True(Threading.SpinWait.SpinUntil(Function()
                                                             core.PollData(Nothing, Nothing)
                                                             Return stored(802)
                                                         End Function, 20000))
                core.Stop()
            End Using
        End Sub

        <Fact>
        Public Sub AFingerprintWithAnEmptyPayloadDoesNotStopTheFingerprintSync()
            For Each payload In {"", "{""EntityId"":1001,""UserId"":77,""Fingerprint"":""AAEC""}"}
                _fixture.Scalar(String.Format("INSERT INTO tbExtendedPOSData (ActionTypeId, EntityId, POSTransactionId, BusinessDay, TransactionDate, DateAdded, POSData, Synced) " &
                                              "VALUES (2, 1001, 0, '{0:yyyy-MM-dd}', '{0:yyyy-MM-dd}', '{0:yyyy-MM-dd}', '{1}', 0)", Date.Today, payload))
            Next

            _fixture.Core.SendExtendedData(_fixture.Core.LiveLinkID, _fixture.Core.SessionKey, Brinofen.BusinessObjects.LiveLink.ExtendedPOSData.ActionTypeEnum.UserFingerprint)

            ' The empty one is set aside as failed and the next one is sent.
            Assert.Equal(0, CInt(_fixture.Scalar("SELECT COUNT(*) FROM tbExtendedPOSData WHERE ActionTypeId = 2 AND Synced = 0")))
            Assert.Contains("UpdateUserFingerprint", _fixture.CentralCalls())
        End Sub

        Private Shared Function PrintLabelCommand(id As Integer) As String
            Dim label As New PrintLabelRequest With {.Id = id, .ItemCode = "4011", .ItemDescription = "Chips", .BusinessDay = Date.Today}
            Return Newtonsoft.Json.JsonConvert.SerializeObject(New LiveLinkCommandRequest With {.CommandId = id, .Data = Newtonsoft.Json.JsonConvert.SerializeObject(label)})
        End Function

        Private Class PrintLabelHandler
            Inherits SignalRCommandHandler

            Public Sub New(provider As IPrintLabelProvider)
                MyBase.New("http://127.0.0.1:1/", provider, Sub(type, detail) Return)
            End Sub

            Public Function Run(command As LiveLinkCommandRequest) As LiveLinkCommandResponse
                Return Handle(command)
            End Function
        End Class

        Private Class TestService
            Inherits LiveLinkCoreService

            Public Sub Start(ParamArray args As String())
                OnStart(args)
            End Sub

            Public Sub Command(command As CommandType)
                OnCustomCommand(command)
            End Sub

            Protected Overrides Sub Dispose(disposing As Boolean)
                OnStop()
                MyBase.Dispose(disposing)
            End Sub
        End Class

    End Class

End Namespace
