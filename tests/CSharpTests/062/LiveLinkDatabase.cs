using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using Brinofen.Configuration;
using Brinofen.Data.LiveLink;
using Brinofen.Services.LiveLink;

namespace LiveLink.Tests.ServicesLiveLink
{
    /// <summary>
    /// A fresh LiveLink database for a test class: the SQL Server stand-in (stubs/SqlServer, built
    /// with the solution) on a free port over a new file, its schema installed by the program's
    /// own InstallSchema and its repositories registered as the program's start registers them.
    /// </summary>
    public sealed class LiveLinkDatabase : IDisposable
    {
        private readonly Process _server;
        private readonly string _directory = Path.Combine(Path.GetTempPath(), "livelink062_" + Guid.NewGuid().ToString("N"));

        public LiveLinkDatabase()
        {
            Directory.CreateDirectory(_directory);
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            int port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();

            _server = Process.Start(new ProcessStartInfo("mono", string.Format("\"{0}\" {1} \"{2}\" \"{3}\"", FindStandIn(), port, Path.Combine(_directory, "livelink.db"), Path.Combine(_directory, "sql.log"))) { UseShellExecute = false });
            for (int i = 0; i < 100 && !Accepts(port); i++)
                Thread.Sleep(100);

            MxAppSettings.ConnectionString = string.Format("Data Source=127.0.0.1,{0};Initial Catalog=LiveLink;User ID=livelink;Password=livelink", port);
            LiveLinkService.InstallSchema(MxAppSettings.ConnectionString);
            LiveLinkFactory.RegisterRepositories();
        }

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

        private static string FindStandIn()
        {
            for (var dir = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory); dir != null; dir = dir.Parent)
            {
                string exe = Path.Combine(dir.FullName, "stubs", "SqlServer", "bin", "Debug", "SqlServer.exe");
                if (File.Exists(exe))
                    return exe;
            }
            throw new FileNotFoundException("stubs/SqlServer/bin/Debug/SqlServer.exe is not built.");
        }

        public void Dispose()
        {
            if (!_server.HasExited)
                _server.Kill();
            _server.WaitForExit();
            System.Data.SqlClient.SqlConnection.ClearAllPools(); // a later stand-in may be given this port: no pooled connection to this one may be reused
            Directory.Delete(_directory, true);
        }
    }
}
