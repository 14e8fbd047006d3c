' Reads and writes whole files, as text or bytes, retrying when the open or the transfer throws an
' IOException such as a sharing violation. Each method makes up to retries + 1 attempts, sleeping
' retryDelayMilliseconds between them, and rethrows the last IOException; with retries 2, the
' third failure is thrown after two sleeps. Files are opened with FileShare.None, so no other
' opener can get in while a call holds the file, and exception types other than IOException are
' not retried. A negative retries value makes no attempt at all: writes do nothing and reads
' return Nothing.
Imports System.IO
Imports System.Threading

Public Class FileUtilities

    Public Shared Sub WriteAllText(path As String, contents As String, retries As Integer,
                               retryDelayMilliseconds As Integer)
        Dim file As New FileInfo(path)
        Dim tries = 0
        Do While tries <= retries
            Try
                tries += 1
                ' FileMode.Create makes the file or truncates an existing one, so contents replace
                ' the old file completely.
                Using stream As FileStream = file.Open(FileMode.Create, FileAccess.Write, FileShare.None)
                    Using writer As New StreamWriter(stream)
                        writer.Write(contents)
                    End Using
                End Using
                Exit Do
            Catch ex As IOException
                If tries > retries Then
                    Throw
                End If
                Thread.Sleep(retryDelayMilliseconds)
            End Try
        Loop
    End Sub

    Public Shared Function ReadAllText(path As String, retries As Integer, retryDelayMilliseconds As Integer) As String
        Dim file As New FileInfo(path)
        Dim tries = 0
        Do While tries <= retries
            Try
                tries += 1
                Using stream As FileStream = file.Open(FileMode.Open, FileAccess.Read, FileShare.None)
                    Using reader As New StreamReader(stream)
                        Return reader.ReadToEnd()
                    End Using
                End Using
            Catch ex As IOException
                If tries > retries Then
                    Throw
                End If
                Thread.Sleep(retryDelayMilliseconds)
            End Try
        Loop
        ' Reached only when retries is negative, since each attempt either returns or, on the last
        ' try, throws.
        Return Nothing
    End Function

    Public Shared Sub WriteAllBytes(path As String, contents As Byte(), retries As Integer,
                                retryDelayMilliseconds As Integer)
        Dim file As New FileInfo(path)
        Dim tries = 0
        Do While tries <= retries
            Try
                tries += 1
                Using stream As FileStream = file.Open(FileMode.Create, FileAccess.Write, FileShare.None)
                    stream.Write(contents, 0, contents.Length)
                End Using
                Exit Do
            Catch ex As IOException
                If tries > retries Then
                    Throw
                End If
                Thread.Sleep(retryDelayMilliseconds)
            End Try
        Loop
    End Sub

    Public Shared Function ReadAllBytes(path As String, retries As Integer, retryDelayMilliseconds As Integer) As Byte()

        Dim file As New FileInfo(path)

        Dim tries = 0
        Do While tries <= retries
            Try
                tries += 1
                Using stream As FileStream = file.Open(FileMode.Open, FileAccess.Read, FileShare.None)
                    Dim bytesRead As Integer = 0
                    Dim bytesToRead As Integer = CInt(stream.Length)
                    Dim bytes = New Byte(bytesToRead - 1) {}
                    Dim count As Integer

                    ' Read can return fewer bytes than asked, so the loop keeps reading at the
                    ' advanced offset until the length measured at open is filled; an empty file
                    ' gives an empty array.
                    Do While (bytesToRead) > 0
                        count = stream.Read(bytes, bytesRead, bytesToRead)
                        bytesRead += count
                        bytesToRead -= count
                    Loop

                    Return bytes
                End Using
            Catch ex As IOException
                If tries > retries Then
                    Throw
                End If
                Thread.Sleep(retryDelayMilliseconds)
            End Try
        Loop
        Return Nothing
    End Function

End Class
