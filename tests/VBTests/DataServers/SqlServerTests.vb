Imports System.Data
Imports System.Data.SqlClient
Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports Xunit

Namespace DataServers

    ''' <summary>
    ''' The SQL Server data server (006 over 037) as 009's RENVATECGeneric_* functions call it, on the
    ''' SQL Server stand-in (stubs/SqlServer, built with the solution) started on a free port over a
    ''' new database file.
    ''' </summary>
    Public Class SqlServerTests
        Implements IDisposable

        ''' <summary>
        ''' Each test instance gets its own temporary folder, so one test's database file and log
        ''' never meet another's; Dispose deletes the folder recursively.
        ''' </summary>
        Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "sql_" & Guid.NewGuid().ToString("N"))
        Private ReadOnly _standIn As Process
        Private ReadOnly _connect As String
        ''' <summary>
        ''' The constructor creates the table through this object, and the tests call their svrMX_*
        ''' functions on it.
        ''' </summary>
        Private ReadOnly _server As New MXServer.MXServer

        Public Sub New()
            Directory.CreateDirectory(_folder)
            ' Binding to port 0 lets the operating system pick a free port. The listener is
            ' stopped at once so the server process can bind that port itself.
            Dim listener As New TcpListener(IPAddress.Loopback, 0)
            listener.Start()
            Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
            listener.Stop()
            ' Runs SqlServer.exe under mono with three arguments: the port, the database file path
            ' and the log path. Each path is quoted so that spaces in the temp folder survive.
            _standIn = Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" {1} ""{2}"" ""{3}""", FindStandIn(), port, Path.Combine(_folder, "livelink.db"), Path.Combine(_folder, "sql.log"))) With {.UseShellExecute = False})
            ' Polls up to 100 times at 100 ms intervals, about ten seconds, until a TCP connect
            ' succeeds. If none does, the loop simply ends and the constructor goes on.
            For i As Integer = 1 To 100
                Try
                    Using New TcpClient("127.0.0.1", port)
                    End Using
                    Exit For
                Catch ex As SocketException
                    Thread.Sleep(100)
                End Try
            Next
            ' The "host,port" form of Data Source is how SqlClient reaches a server on a
            ' non-default port.
            _connect = String.Format("Data Source=127.0.0.1,{0};Initial Catalog=LiveLink;User ID=livelink;Password=livelink", port)

            Dim sError As String = ""
            ' Every test starts with the single row North. Because the IDENTITY begins at 1, that
            ' row has StoreID 1, so the insert test expects 2 next.
            Assert.True(_server.svrMX_Execute(_connect, "CREATE TABLE tbStoreInfo (StoreID int IDENTITY(1,1) PRIMARY KEY, StoreName varchar(40))", sError), sError)
            Assert.True(_server.svrMX_Execute(_connect, "INSERT INTO tbStoreInfo (StoreName) VALUES ('North')", sError), sError)
        End Sub

        ''' <summary>
        ''' Walks up from the test binary's folder one parent at a time until it finds a directory
        ''' holding the built SqlServer.exe. Passing the root throws.
        ''' </summary>
        Private Shared Function FindStandIn() As String
            Dim dir As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
            Do Until dir Is Nothing
                Dim exe As String = Path.Combine(dir.FullName, "stubs", "SqlServer", "bin", "Debug", "SqlServer.exe")
                If File.Exists(exe) Then Return exe
                dir = dir.Parent
            Loop
            Throw New FileNotFoundException("stubs/SqlServer/bin/Debug/SqlServer.exe is not built.")
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            ' The process is killed only if it is still running. WaitForExit then blocks until it
            ' has ended, before the folder is deleted.
            If Not _standIn.HasExited Then _standIn.Kill()
            _standIn.WaitForExit()
            SqlConnection.ClearAllPools() ' a later stand-in may be given this port: no pooled connection to this one may be reused
            Directory.Delete(_folder, True)
        End Sub

        <Fact>
        Public Sub ListAll_FillsTheNamedTable()
            Dim ds As DataSet = Nothing
            Dim sError As String = ""

            ' The fourth argument names the DataTable filled inside ds, and the assertion reads it
            ' back by that name.
            Assert.True(_server.svrMX_ListAll(_connect, "SELECT StoreID, StoreName FROM tbStoreInfo", "tbStoreInfo", ds, sError), sError)

            Assert.Equal("North", ds.Tables("tbStoreInfo").Rows(0)("StoreName"))
        End Sub

        ''' <summary>With Share_DB_Connection on, 009 hands in one connection that the calls open once and leave open.</summary>
        <Fact>
        Public Sub Execute_OnTheSharedConnection_ChangesTheRowsAndLeavesItOpen()
            Dim connection As SqlConnection = Nothing
            Dim ds As DataSet = Nothing
            Dim sError As String = ""

            ' connection starts as Nothing. The call hands back the connection it opened in that
            ' variable, and the ListAll call reuses it.
            Assert.True(_server.svrMX_Execute(_connect, "UPDATE tbStoreInfo SET StoreName = 'South'", sError, connection), sError)
            Dim first As SqlConnection = connection
            Assert.True(_server.svrMX_ListAll(_connect, "SELECT StoreName FROM tbStoreInfo", "tbStoreInfo", ds, sError, connection), sError)

            Assert.Equal("South", ds.Tables("tbStoreInfo").Rows(0)("StoreName"))
            Assert.Same(first, connection)
            Assert.Equal(ConnectionState.Open, connection.State)
            ' The test closes the connection itself, since the calls leave it open.
            connection.Close()
        End Sub

        <Fact>
        Public Sub Insert_ReturnsTheNewId()
            Dim sID As String = ""
            Dim sError As String = ""

            ' The batch ends with select SCOPE_IDENTITY(), and its value comes back in sID as
            ' text. North holds 1, so East gets 2.
            Assert.True(_server.svrMX_Insert(_connect, "INSERT INTO tbStoreInfo (StoreName) VALUES ('East') select SCOPE_IDENTITY()", sID, sError), sError)

            Assert.Equal("2", sID)
        End Sub

        <Fact>
        Public Sub SProc_HandsBackTheProceduresRows()
            Dim ds As DataSet = Nothing
            Dim sError As String = ""
            Assert.True(_server.svrMX_Execute(_connect, "CREATE PROCEDURE spStoreName @StoreID int AS SELECT StoreName FROM tbStoreInfo WHERE StoreID = @StoreID", sError), sError)

            ' Parameter names and values go as parallel arrays, and "Store" names the result
            ' table.
            Assert.True(_server.svrMX_SProc(_connect, "spStoreName", 1, {"@StoreID"}, {"1"}, "Store", ds, sError), sError)

            Assert.Equal("North", ds.Tables("Store").Rows(0)("StoreName"))
        End Sub

        ''' <summary>Each call opens a connection of its own and gives it back, whether it fails or not: a pool of one serves them all.</summary>
        <Fact>
        Public Sub ExecQueryDataset_GivesBackItsConnection()
            Dim dataServer As New MXDataServer.MXDataServer
            ' With Max Pool Size=1, a connection not returned to the pool would block the next
            ' call. Connect Timeout=3 bounds that wait, so the test fails rather than hangs.
            Dim connect As String = _connect & ";Max Pool Size=1;Connect Timeout=3"
            Dim sError As String = ""

            ' The failing query returns Nothing and must still give back its connection, or the
            ' next two calls could not get one.
            Assert.Null(dataServer.dbsMX_ExecQueryDataset(connect, "SELECT StoreName FROM tbNoSuchTable", sError))
            Assert.NotNull(dataServer.dbsMX_ExecQueryDataset(connect, "SELECT StoreName FROM tbStoreInfo", sError))
            ' sError is reset because the failed call left text in it, and the final call must
            ' leave it empty.
            sError = ""
            Dim ds As DataSet = dataServer.dbsMX_ExecQueryDataset(connect, "SELECT StoreName FROM tbStoreInfo", sError)

            Assert.Equal("", sError)
            Assert.Equal("North", ds.Tables(0).Rows(0)("StoreName"))
        End Sub

        <Fact>
        Public Sub BadStatement_ReturnsFalseWithTheServerText()
            Dim sError As String = ""

            Assert.False(_server.svrMX_Execute(_connect, "UPDATE tbNoSuchTable SET x = 1", sError))

            ' The message carries a fixed prefix followed by the server's text, which names the
            ' missing table.
            Assert.StartsWith("Error generated by object", sError)
            Assert.Contains("tbNoSuchTable", sError)
        End Sub

    End Class

End Namespace
