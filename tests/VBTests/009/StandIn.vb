Imports System.IO
Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' A stand-in server of stubs/ (built with the solution), started under mono on a free port of
''' this machine; the arguments after the port are the test's.
''' </summary>
Public Class StandIn
    Implements IDisposable

    Private ReadOnly _process As Process
    Public ReadOnly Property Port As Integer

    Public Sub New(name As String, arguments As String)
        ' Binding to port 0 lets the OS pick a free loopback port; the listener is stopped
        ' straight away so the child process can bind that port itself.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Port = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        ' The command line is the quoted exe path, the port, then the caller's arguments
        ' unchanged; standard output is redirected, not shown.
        _process = Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" {1} {2}", Find(name), Port, arguments)) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' Polls up to 100 times, 100 ms apart (about 10 seconds), until a connection is accepted;
        ' if none ever is, the constructor still returns and the test's own calls fail.
        For i As Integer = 1 To 100
            Try
                Using New TcpClient("127.0.0.1", Port)
                End Using
                Exit For
            Catch ex As SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Walks from the test's base directory up through each parent and returns the first
    ''' stubs/name/bin/Debug/name.exe found; it throws once it passes the root.
    ''' </summary>
    Private Shared Function Find(name As String) As String
        Dim dir As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Do Until dir Is Nothing
            Dim exe As String = Path.Combine(dir.FullName, "stubs", name, "bin", "Debug", name & ".exe")
            If File.Exists(exe) Then Return exe
            dir = dir.Parent
        Loop
        Throw New FileNotFoundException("stubs/" & name & "/bin/Debug/" & name & ".exe is not built.")
    End Function

    ''' <summary>
    ''' Kills the process only if it is still running, then waits until it has fully exited so its
    ''' port and log file are released.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Not _process.HasExited Then _process.Kill()
        _process.WaitForExit()
    End Sub
End Class
