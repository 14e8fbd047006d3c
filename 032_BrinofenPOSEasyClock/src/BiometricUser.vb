' Pairs a business user with a DPFP fingerprint template rebuilt from the user's Base64
' fingerprint string. EncodeFingerprint produces that string from raw template bytes, and
' DecodeFingerprint reverses it.
Imports System.IO
Imports DPFP
Imports RENVATEC.Utilities
Imports Brinofen.BusinessObjects

Public Class BiometricUser
    Public UserId As Long
    Public User As BusinessUser
    Public Fingerprint As Template

    Public Sub New(user As BusinessUser)
        Me.UserId = user.UserID
        Me.User = user

        ' A string that fails to decode is logged and rethrown, so construction fails rather than
        ' producing a user with no template.
        Dim bytes As Byte() = DecodeFingerprint(user.Fingerprint)
        Using fs As New MemoryStream(bytes)
            fs.Seek(0, SeekOrigin.Begin)
            Me.Fingerprint = New Template(fs)
        End Using
    End Sub

    Public Shared Function EncodeFingerprint(input As Byte()) As String
        Return Convert.ToBase64String(input)
    End Function

    Private Shared Function DecodeFingerprint(input As String) As Byte()
        Try
            Return Convert.FromBase64String(input)
        Catch ex As Exception
            MxLogger.LogInformation(MxLogger.LogCategory.TimeClockApp, String.Format("BiometricUser DecodeString error: {0} Fingerprint: {1} {0} Exception: {2}", Environment.NewLine, input, ex.ToString()))
            Throw
        End Try
    End Function

End Class
