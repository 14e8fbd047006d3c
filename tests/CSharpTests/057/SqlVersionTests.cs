/*
 * Runs the SqlVersion task against a SQL Server compatible server process that each test instance
 * starts for itself, with its own database file, log file and script folder under a fresh temp
 * directory. The constructor finds a free port, launches the server under mono and polls until it
 * accepts connections; Dispose kills the server and clears the connection pools. Script writes
 * files under sql, Run executes the task over a Setup folder run once and a Changes folder run
 * always, and Scalar reads results back over the same connection string. The tests cover script
 * order, version records, rollback, retries, culture-independent dates and metadata export.
 */
using System;
using System.Data.SqlClient;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using Brinofen.MSBuild.SqlServerTarget;
using Microsoft.Build.Framework;
using Microsoft.Build.Utilities;
using Xunit;

namespace LiveLink.Tests.MSBuild
{
    /// <summary>
    /// Each test gets the SQL Server stand-in (stubs/SqlServer, built with the solution) on a free
    /// port over a new database file, and a folder of sql scripts.
    /// </summary>
    public class SqlVersionTests : IDisposable
    {
        readonly string _dir = Path.Combine(Path.GetTempPath(), "sqlversion057_" + Guid.NewGuid().ToString("N"));
        readonly Process _server;
        readonly string _connectionString;
        readonly TestBuildEngine _engine = new TestBuildEngine();

        public SqlVersionTests()
        {
            Directory.CreateDirectory(_dir);
            // Binding to port 0 lets the operating system pick a free port; the listener is
            // stopped at once so the server process can bind that port itself.
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            int port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();
            string exe = null;
            // Walks up from the test binary folder, one parent at a time, and stops at the first
            // ancestor that holds the built server executable.
            for (var d = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory); d != null && exe == null; d = d.Parent)
                if (File.Exists(Path.Combine(d.FullName, "stubs/SqlServer/bin/Debug/SqlServer.exe")))
                    exe = Path.Combine(d.FullName, "stubs/SqlServer/bin/Debug/SqlServer.exe");
            // The arguments are the executable, the port, the database file and the log file, with
            // each path quoted.
            _server = Process.Start(new ProcessStartInfo("mono", string.Format("\"{0}\" {1} \"{2}\" \"{3}\"", exe, port, Path.Combine(_dir, "db.sqlite"), Path.Combine(_dir, "sql.log"))) { UseShellExecute = false });
            // Tries to connect up to 100 times, 100 ms apart, which is about ten seconds in all,
            // and leaves on the first connection that succeeds; after the last try the loop simply
            // ends.
            for (int i = 0; i < 100; i++)
            {
                try { using (new TcpClient("127.0.0.1", port)) break; }
                catch (SocketException) { Thread.Sleep(100); }
            }
            _connectionString = string.Format("Server=127.0.0.1,{0};Database=LiveLink;User ID=sa;Password=x", port);
        }

        public void Dispose()
        {
            // Kill runs only if the server is still running, and the wait lets the process end
            // fully before its folder is deleted.
            if (!_server.HasExited) _server.Kill();
            _server.WaitForExit();
            SqlConnection.ClearAllPools(); // a later stand-in may be given this port: no pooled connection to this one may be reused
            Directory.Delete(_dir, true);
        }

        /// <summary>
        /// name may include a subfolder such as Setup/01_tables.sql; that subfolder is created
        /// under sql before the file is written.
        /// </summary>
        void Script(string name, string sql)
        {
            Directory.CreateDirectory(Path.Combine(_dir, "sql", Path.GetDirectoryName(name)));
            File.WriteAllText(Path.Combine(_dir, "sql", name), sql);
        }

        /// <summary>
        /// Setup gets ProcessOption RunOnce and Changes gets RunAlways; retryMissingObjects is set
        /// only on Changes and is empty by default.
        /// </summary>
        bool Run(string version, bool transactional = false, string retryMissingObjects = "")
        {
            return new SqlVersion
            {
                BuildEngine = _engine,
                BasePath = Path.Combine(_dir, "sql"),
                ConnectionString = _connectionString,
                VersionStamp = version,
                Transactional = transactional,
                FolderSpec = new ITaskItem[] { new TaskItem("Setup", new System.Collections.Generic.Dictionary<string, string> { { "ProcessOption", "RunOnce" } }),
                                               new TaskItem("Changes", new System.Collections.Generic.Dictionary<string, string> { { "ProcessOption", "RunAlways" }, { "RetryMissingObjects", retryMissingObjects } }) },
            }.Execute();
        }

        /// <summary>
        /// Opens a new connection for each query and returns the first column of the first row.
        /// </summary>
        object Scalar(string sql)
        {
            using (var connection = new SqlConnection(_connectionString))
            {
                connection.Open();
                return new SqlCommand(sql, connection).ExecuteScalar();
            }
        }

        [Fact]
        public void AppliesFoldersInOrder_RecordsTheVersion_AndRerunsOnlyChangedScripts()
        {
            // The Changes scripts are written with 02 before 01; the expected Name b shows they
            // run in file name order, so the insert runs before the update.
            Script("Setup/01_tables.sql", "CREATE TABLE tbWidget (Id int NOT NULL, Name varchar(50) NULL)\nGO\n");
            Script("Changes/02_rename.sql", "UPDATE tbWidget SET Name = 'b' WHERE Id = 1");
            Script("Changes/01_add.sql", "INSERT INTO tbWidget (Id, Name) VALUES (1, 'a')");

            Assert.True(Run("1.0.0.1"));
            Assert.Equal("b", Scalar("SELECT Name FROM tbWidget"));
            Assert.Equal("1.0.0.1", SqlVersion.GetCurrentVersion(_connectionString));

            // The second run changes both scripts. The single row with Name c shows that Setup,
            // being RunOnce, does not run again despite its new text, and that the changed update
            // reruns while the unchanged insert does not.
            Script("Setup/01_tables.sql", "CREATE TABLE tbWidget (Id int NOT NULL)");
            Script("Changes/02_rename.sql", "UPDATE tbWidget SET Name = 'c' WHERE Id = 1");
            Assert.True(Run("1.0.0.2"));

            Assert.Equal("c", Scalar("SELECT Name FROM tbWidget"));
            Assert.Equal(1, Convert.ToInt32(Scalar("SELECT COUNT(*) FROM tbWidget")));
            Assert.Equal("1.0.0.2", SqlVersion.GetCurrentVersion(_connectionString));
            Assert.True(SqlVersion.IsVersionInstalled("1.0.0.1", "LiveLink", _connectionString));
            Assert.False(SqlVersion.IsVersionInstalled("1.0.0.3", "LiveLink", _connectionString));
        }

        [Fact]
        public void ABadScriptFailsTheBuildWithItsMessage_AndRollsBackTheRun()
        {
            Script("Setup/01_tables.sql", "CREATE TABLE tbWidget (Id int NOT NULL)");
            Script("Changes/01_add.sql", "INSERT INTO tbWidget (Id) VALUES (1)");
            Script("Changes/02_bad.sql", "INSERT INTO tbMissing (Id) VALUES (2)");

            // With Transactional set, the failing third script must fail the run and roll back
            // every script and every control row, so the control table ends up empty.
            Assert.False(Run("1.0.0.1", transactional: true));

            // The single error names the task, the full path of the failing file and the server's
            // message.
            Assert.Equal("[SqlServerTarget.SqlVersion]: \"File:" + Path.Combine(_dir, "sql", "Changes", "02_bad.sql") + "\" Message: no such table: tbMissing", Assert.Single(_engine.Errors));
            Assert.Equal(0, Convert.ToInt32(Scalar("SELECT COUNT(*) FROM __SqlVersion_ChangeControl")));
        }

        [Fact]
        public void AFailureThatStopsTheFolder_IsNotHiddenByALaterSuccessfulRetry()
        {
            // 01 inserts into a table that 02 creates, so 01 hits a missing object and is retried.
            // The second batch of 02 inserts NULL into a NOT NULL column and fails, and the run
            // must report that failure even if the retry of 01 later succeeds.
            Script("Changes/01_fill.sql", "INSERT INTO tbLater (Id) VALUES (1)");
            Script("Changes/02_make.sql", "CREATE TABLE tbLater (Id int NOT NULL)\nGO\nINSERT INTO tbLater (Id) VALUES (NULL)");
            Script("Changes/03_after.sql", "INSERT INTO tbLater (Id) VALUES (3)");

            Assert.False(Run("1.0.0.1", retryMissingObjects: "2"));
        }

        [Fact]
        public void ControlRowsRecordARunDateTheServerReads_UnderANonEnglishCulture()
        {
            Script("Changes/01_add.sql", "CREATE TABLE tbWidget (Id int NOT NULL)");
            var culture = Thread.CurrentThread.CurrentCulture;
            try
            {
                // ru-RU formats dates differently from the invariant culture, yet the run date
                // stored in the control table must still convert to datetime on the server.
                Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo("ru-RU");
                Assert.True(Run("1.0.0.1"));
            }
            finally
            {
                Thread.CurrentThread.CurrentCulture = culture;
            }

            Assert.IsType<DateTime>(Scalar("SELECT CONVERT(datetime, RunDate) FROM __SqlVersion_ChangeControl"));
        }

        [Fact]
        public void RefreshMetaExport_ReplacesALargerEarlierArchive()
        {
            Script("Changes/01_add.sql", "CREATE TABLE tbWidget (Id int NOT NULL)");
            string export = Path.Combine(_dir, "meta");
            // A 64 KB zero-filled archive is placed where the export goes; afterwards its size
            // must be between 14 and 4096 bytes, which shows the run overwrote the larger file.
            File.WriteAllBytes(export + ".7z", new byte[64 * 1024]);

            Assert.True(new SqlVersion
            {
                BuildEngine = _engine,
                BasePath = Path.Combine(_dir, "sql"),
                ConnectionString = _connectionString,
                VersionStamp = "1.0.0.1",
                RefreshMeta = true,
                RefreshMetaFile = export,
                FolderSpec = new ITaskItem[] { new TaskItem("Changes", new System.Collections.Generic.Dictionary<string, string> { { "ProcessOption", "RunAlways" } }) },
            }.Execute());

            Assert.InRange(new FileInfo(export + ".7z").Length, 14, 4096);
        }
    }
}
