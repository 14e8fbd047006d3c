/*
 * Runs the ACTAtek clock program under mono on a free loopback port, serving a CSV of clock logs,
 * and points FingerScannerConfiguration at it. Each fact then runs FingerScanner.ProcessData for a
 * fresh entity id and reads that entity's tbSalesMain rows. xUnit builds a new instance per fact,
 * so each fact gets its own temp directory, logs file and clock process, and Dispose kills the
 * process and removes the directory. The constructor writes the address, user name and password
 * after the port accepts connections, which also undoes a password changed by an earlier fact.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using Brinofen.Configuration;
using Brinofen.POS.ACTAtek;
using LiveLink.Tests.ServicesLiveLink;
using Xunit;

namespace LiveLink.Tests.ACTAtek
{
    /// <summary>
    /// 031: the ACTAtek clock import as the core's CompositePOS runs it (new FingerScanner(); ProcessData(entity)),
    /// reading the clock logs from the clock stand-in (stubs/ACTAtek) into tbSalesMain through the SQL stand-in.
    /// </summary>
    public class FingerScannerTests : IClassFixture<LiveLinkDatabase>, IDisposable
    {
        /// <summary>
        /// A GUID without hyphens makes the directory unique per instance, so facts do not share a
        /// logs file.
        /// </summary>
        private readonly string _directory = Path.Combine(Path.GetTempPath(), "actatek031_" + Guid.NewGuid().ToString("N"));
        private readonly Process _clock;
        /// <summary>
        /// This counter is static and each fact increments it, so facts write to entities 311, 312
        /// and so on. Rows therefore reads only the rows of the fact that wrote them, even though
        /// all facts share one database.
        /// </summary>
        private static int _entity = 310;
        // The logs lie on yesterday, inside the days a poll reaches back.
        private static readonly DateTime Yesterday = DateTime.Today.AddDays(-1);
        private static readonly string Day = Yesterday.ToString("yyyy-MM-dd");
        private static readonly string Stamp = Yesterday.ToString("yyyyMMdd");

        public FingerScannerTests()
        {
            Directory.CreateDirectory(_directory);
            // Each line holds a log id, an employee number, a time and a direction. Log 9004 has
            // "visitor" as its employee number, and the first fact expects no row for it.
            File.WriteAllLines(Path.Combine(_directory, "logs.csv"), new[] {
                "9001,1234," + Day + " 08:00:00,IN",
                "9002,77," + Day + " 08:10:00,IN",
                "9003,1234," + Day + " 17:00:00,OUT",
                "9004,visitor," + Day + " 09:00:00,IN" });
            // Binding to port 0 lets the system pick a free port, and the listener stops at once
            // so that the clock program can bind that port itself.
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            int port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();
            // The arguments, in order, are the program path, the port, the logs file, the clock's
            // own log file, the user name and the password.
            _clock = Process.Start(new ProcessStartInfo("mono", string.Format("\"{0}\" {1} \"{2}\" \"{3}\" admin secret",
                FindStandIn(), port, Path.Combine(_directory, "logs.csv"), Path.Combine(_directory, "clock.log"))) { UseShellExecute = false });
            // The loop polls up to 100 times, 100 ms apart, so the constructor waits about ten
            // seconds at most for the clock to listen.
            for (int i = 0; i < 100 && !Accepts(port); i++)
                Thread.Sleep(100);

            FingerScannerConfiguration.ACTAtekFingerScannerIPAddress = "127.0.0.1:" + port;
            FingerScannerConfiguration.ACTAtekFingerScannerUserName = "admin";
            FingerScannerConfiguration.ACTAtekFingerScannerPassword = "secret";
        }

        public void Dispose()
        {
            // Calling Kill on a process that has already exited throws, hence the check.
            // WaitForExit lets the process end before the directory is deleted recursively.
            if (!_clock.HasExited)
                _clock.Kill();
            _clock.WaitForExit();
            Directory.Delete(_directory, true);
        }

        /// <summary>
        /// A refused connection raises SocketException, which counts as not yet listening; a
        /// successful connection is closed at once.
        /// </summary>
        private static bool Accepts(int port)
        {
            try
            {
                using (new TcpClient("127.0.0.1", port))
                    return true;
            }
            catch (SocketException)
            {
                return false;
            }
        }

        /// <summary>
        /// Walks up from the test binary's directory through each parent until it finds the built
        /// ACTAtek.exe, and throws once it passes the root without finding it.
        /// </summary>
        private static string FindStandIn()
        {
            for (var dir = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory); dir != null; dir = dir.Parent)
            {
                string exe = Path.Combine(dir.FullName, "stubs", "ACTAtek", "bin", "Debug", "ACTAtek.exe");
                if (File.Exists(exe))
                    return exe;
            }
            throw new FileNotFoundException("stubs/ACTAtek/bin/Debug/ACTAtek.exe is not built.");
        }

        /// <summary>The entity's rows as RecordType|RecordSubType|ClerkID|TransactionID|POSTransactionID|BusinessDay.</summary>
        private static string[] Rows(int entity)
        {
            var rows = new List<string>();
            using (var connection = new SqlConnection(MxAppSettings.ConnectionString))
            {
                connection.Open();
                var command = new SqlCommand("SELECT RecordType, RecordSubType, ClerkID, TransactionID, POSTransactionID, BusinessDay FROM tbSalesMain WHERE EntityID = @entity ORDER BY SalesMainID", connection);
                command.Parameters.AddWithValue("@entity", entity);
                using (var reader = command.ExecuteReader())
                    while (reader.Read())
                        rows.Add(string.Format("{0}|{1}|{2}|{3}|{4}|{5:yyyy-MM-dd HH:mm}", reader[0], reader[1], reader[2], reader[3], reader[4], reader[5]));
            }
            return rows.ToArray();
        }

        [Fact]
        public void ClockLogs_BecomeStartAndEndPunches_ALogOfNoEmployeeNumberIsLeftOut()
        {
            int entity = ++_entity;

            new FingerScanner().ProcessData(entity);

            // IN logs are expected as subtype S and OUT logs as E, with the employee number as
            // ClerkID and the log id as POSTransactionID. TransactionID is the day stamp followed
            // by HHmmss, for example 080000 for the 08:00 log.
            Assert.Equal(new[] {
                "UserDefined1|S|1234|" + Stamp + "080000|9001|" + Day + " 08:00", "UserDefined1|S|77|" + Stamp + "081000|9002|" + Day + " 08:10",
                "UserDefined1|E|1234|" + Stamp + "170000|9003|" + Day + " 17:00" }, Rows(entity));
        }

        [Fact]
        public void ALogOlderThanTheDaysToRecover_IsNotImported()
        {
            int entity = ++_entity;
            // A log from thirty days ago lies outside the days a poll reaches back, so only the
            // three rows from yesterday's logs are expected.
            File.AppendAllLines(Path.Combine(_directory, "logs.csv"), new[] { "9005,55," + DateTime.Today.AddDays(-30).ToString("yyyy-MM-dd") + " 08:00:00,IN" });

            new FingerScanner().ProcessData(entity);

            Assert.Equal(3, Rows(entity).Length);
        }

        [Fact]
        public void LogsPolledAgain_AreNotStoredTwice()
        {
            int entity = ++_entity;
            var scanner = new FingerScanner();

            // The same scanner polls the unchanged logs twice; a count of three means the second
            // poll stored nothing again.
            scanner.ProcessData(entity);
            scanner.ProcessData(entity);

            Assert.Equal(3, Rows(entity).Length);
        }

        [Fact]
        public void RefusedLogin_StoresNothing()
        {
            int entity = ++_entity;
            // This is a static setting, and the next fact's constructor sets the right password
            // back.
            FingerScannerConfiguration.ACTAtekFingerScannerPassword = "wrong";

            new FingerScanner().ProcessData(entity);

            Assert.Empty(Rows(entity));
        }
    }
}
