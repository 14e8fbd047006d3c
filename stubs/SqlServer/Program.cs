// Stands in for SQL Server, the local database of the program: a small TDS server on 127.0.0.1
// that System.Data.SqlClient reaches with a SQL login (no encryption, any user and password).
// Reached over FreeTDS's ODBC driver, it also stands in for the MICROS 3700's Sybase SQL Anywhere
// database (POSType MICROS), its owners micros and custom held in the same file.
// Every statement runs on one SQLite database file (Mono.Data.Sqlite); every statement, its
// parameter values and the answer given are written to the log file.
// Start: mono SqlServer.exe <port> <sqlite-db-file> [<log-file>]
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;

namespace SqlServerStandIn
{
    static class Program
    {
        static int Main(string[] args)
        {
            int port;
            if (args.Length < 2 || !int.TryParse(args[0], out port))
            {
                Console.Error.WriteLine("usage: mono SqlServer.exe <port> <sqlite-db-file> [<log-file>]");
                return 2;
            }
            Log.Open(args.Length > 2 ? args[2] : null);
            SqlRunner.Init(Path.GetFullPath(args[1]));
            var listener = new TcpListener(IPAddress.Loopback, port);
            listener.Start();
            Log.Write(0, "listening on 127.0.0.1," + port + " with SQLite file " + SqlRunner.DbFile);
            while (true)
            {
                var client = listener.AcceptTcpClient();
                new Thread(new TdsSession(client).Run) { IsBackground = true }.Start();
            }
        }
    }

    /// <summary>The statement log: one line per event, flushed at once so a run can read it.</summary>
    static class Log
    {
        static TextWriter writer = Console.Out;
        static readonly object gate = new object();

        public static void Open(string path)
        {
            if (path != null) writer = new StreamWriter(path, true) { AutoFlush = true };
        }

        public static void Write(int session, string text)
        {
            lock (gate)
            {
                writer.WriteLine("{0:yyyy-MM-dd HH:mm:ss.fff} [{1}] {2}", DateTime.Now, session, text);
                writer.Flush();
            }
        }
    }
}
