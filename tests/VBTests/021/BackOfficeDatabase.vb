Imports System.Data.SqlClient
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports Brinofen.BusinessObjects

''' <summary>
''' The back-office database on the SQL Server stand-in (stubs/SqlServer): a new SQLite file behind a
''' free port, MxAppSettings.ConnectionString pointed at it and 021's schema installed by the
''' program's own DatabaseIntallerService.
''' </summary>
Public NotInheritable Class BackOfficeDatabase
    Implements IDisposable

    ''' <summary>
    ''' Server process started by the constructor; Dispose kills it and waits for it to exit.
    ''' </summary>
    Private ReadOnly _server As Process
    ''' <summary>
    ''' A unique folder per instance holds the database file and the SQL log, and Dispose deletes
    ''' it.
    ''' </summary>
    Private ReadOnly _directory As String = Path.Combine(Path.GetTempPath(), "backoffice_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(_directory)
        ' Binding to port 0 lets the operating system choose a free port, and the listener is
        ' stopped at once so the server process can bind that port.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        ' Starts the built server executable under mono, passing the port, database file and log
        ' file as quoted arguments; UseShellExecute False starts the process directly.
        _server = Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" {1} ""{2}"" ""{3}""", FindStandIn(), port,
                                Path.Combine(_directory, "backoffice.db"), Path.Combine(_directory, "sql.log"))) With {.UseShellExecute = False})
        ' Polls up to 100 times, 100 ms apart (about ten seconds), until a TCP connection
        ' succeeds; if none succeeds, the loop simply ends without an error.
        For i As Integer = 0 To 99
            Try
                Using client As New TcpClient("127.0.0.1", port)
                    Exit For
                End Using
            Catch ex As SocketException
                Thread.Sleep(100)
            End Try
        Next
        ' Setting the application-wide connection string points every data-layer call in the tests
        ' at this server.
        Brinofen.Configuration.MxAppSettings.ConnectionString = String.Format("Data Source=127.0.0.1,{0};Initial Catalog=BackOffice;User ID=test;Password=test", port)
        ' The schema comes from the application's own installer, so tests run against the same
        ' tables and procedures the program creates.
        Brinofen.Services.DatabaseIntallerService.InstallMxClientDatabaseIfNotAlreadyInstalled(MxClientApplication.OfflineCashManager)
    End Sub

    ''' <summary>Runs the statement with the values as @p0, @p1 ...</summary>
    Public Sub Execute(ByVal sql As String, ByVal ParamArray values As Object())
        ' Each call opens and closes its own connection, so separate statements never share a
        ' transaction.
        Using connection As New SqlConnection(Brinofen.Configuration.MxAppSettings.ConnectionString)
            connection.Open()
            Using command As New SqlCommand(sql, connection)
                ' Parameters are bound by position, with values(0) as @p0 and values(1) as @p1, so
                ' the SQL text must use those names.
                For i As Integer = 0 To values.Length - 1
                    command.Parameters.AddWithValue("@p" & i, values(i))
                Next
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Public Function Scalar(ByVal sql As String) As Object
        Using connection As New SqlConnection(Brinofen.Configuration.MxAppSettings.ConnectionString)
            connection.Open()
            Using command As New SqlCommand(sql, connection)
                ' Returns the first column of the first row, or Nothing when there are no rows.
                Return command.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Walks up from the test's base directory until a folder holds the built executable, so the
    ''' tests work at any output depth, and throws once no parent folder is left.
    ''' </summary>
    Private Shared Function FindStandIn() As String
        Dim folder As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Do While folder IsNot Nothing
            Dim exe As String = Path.Combine(folder.FullName, "stubs", "SqlServer", "bin", "Debug", "SqlServer.exe")
            If File.Exists(exe) Then Return exe
            folder = folder.Parent
        Loop
        Throw New FileNotFoundException("stubs/SqlServer/bin/Debug/SqlServer.exe is not built.")
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Only a running process is killed, and WaitForExit makes sure the process has ended
        ' before the folder holding its files is deleted.
        If Not _server.HasExited Then _server.Kill()
        _server.WaitForExit()
        SqlConnection.ClearAllPools() ' a later stand-in may be given this port: no pooled connection to this one may be reused
        Directory.Delete(_directory, True)
    End Sub

End Class
