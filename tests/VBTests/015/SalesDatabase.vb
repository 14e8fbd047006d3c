Imports System.Data.SqlClient
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Runtime.CompilerServices
Imports System.Threading
Imports Brinofen.POS.Common

Namespace PosImports

    ''' <summary>
    ''' A fresh local LiveLink database for one test: the SQL Server stand-in (stubs/SqlServer) on a
    ''' free port over a new file, the schema installed by the program's own InstallSchema, and
    ''' LiveLinkConfiguration.ConnectionString pointed at it. Also hands out a scratch folder.
    ''' Shared by the import tests of parts 015, 017, 024, 033, 035, 039 and 048.
    ''' </summary>
    Public NotInheritable Class SalesDatabase
        Implements IDisposable

        Private ReadOnly _server As Process
        Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "livelinkpos_" & Guid.NewGuid().ToString("N"))
        Public ReadOnly ConnectionString As String

        Public Sub New(<CallerFilePath> Optional sourceFile As String = "")
            Directory.CreateDirectory(Folder)
            Dim listener As New TcpListener(IPAddress.Loopback, 0)
            listener.Start()
            Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
            listener.Stop()

            Dim standIn As String = Path.Combine(RepositoryRoot(sourceFile), "stubs", "SqlServer", "bin", "Debug", "SqlServer.exe")
            _server = Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" {1} ""{2}"" ""{3}""", standIn, port, Path.Combine(Folder, "livelink.db"), Path.Combine(Folder, "sql.log"))) With {.UseShellExecute = False})
            For i As Integer = 1 To 100
                If Accepts(port) Then Exit For
                Thread.Sleep(100)
            Next

            ConnectionString = String.Format("Data Source=127.0.0.1,{0};Initial Catalog=ObleTia;User ID=livelink;Password=livelink", port)
            LiveLinkConfiguration.ConnectionString = ConnectionString
            Brinofen.Services.LiveLink.LiveLinkService.InstallSchema(ConnectionString)
        End Sub

        ''' <summary>The repository root, three folders above this source file (tests/VBTests/015).</summary>
        Public Shared Function RepositoryRoot(<CallerFilePath> Optional sourceFile As String = "") As String
            Return Path.GetFullPath(Path.Combine(Path.GetDirectoryName(sourceFile), "..", "..", ".."))
        End Function

        Public Function Rows(sql As String) As DataTable
            Using connection As New SqlConnection(ConnectionString), adapter As New SqlDataAdapter(sql, connection)
                Dim table As New DataTable
                adapter.Fill(table)
                Return table
            End Using
        End Function

        ''' <summary>A row's values as invariant text, money without trailing zeros (12.5, not 12.5000).</summary>
        Public Shared Function Fields(row As DataRow) As String()
            Return row.ItemArray.Select(Function(value) If(TypeOf value Is Decimal, CDec(value).ToString("0.####", Globalization.CultureInfo.InvariantCulture), Convert.ToString(value, Globalization.CultureInfo.InvariantCulture))).ToArray()
        End Function

        Public Sub Execute(sql As String)
            Using connection As New SqlConnection(ConnectionString)
                connection.Open()
                Using command As New SqlCommand(sql, connection)
                    command.ExecuteNonQuery()
                End Using
            End Using
        End Sub

        Private Shared Function Accepts(port As Integer) As Boolean
            Try
                Using New TcpClient("127.0.0.1", port)
                    Return True
                End Using
            Catch ex As SocketException
                Return False
            End Try
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            If Not _server.HasExited Then _server.Kill()
            _server.WaitForExit()
            SqlConnection.ClearAllPools() ' a later stand-in may be given this port: no pooled connection to this one may be reused
            Directory.Delete(Folder, True)
        End Sub

    End Class

End Namespace
