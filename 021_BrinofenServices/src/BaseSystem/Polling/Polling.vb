Imports System.Text

Namespace BaseSystem.Polling

''' <summary>
''' The hashes behind the LiveLink machine id and the lease handshake with the central server.
''' A key is the SHA1 of its text as 40 upper-case hex digits. A session key sent by the server is
''' the digit of its SessionServiceType followed by such a key.
''' </summary>
Public NotInheritable Class Polling

    Private Const KeyLength As Integer = 40

    Private Sub New()
    End Sub

    ''' <summary>
    ''' SHA1 of the UTF-8 text as 40 upper-case hex digits.
    ''' </summary>
    Public Shared Function SHA1(ByVal text As String) As String
        Using hasher As System.Security.Cryptography.SHA1 = System.Security.Cryptography.SHA1.Create()
            Dim hash As Byte() = hasher.ComputeHash(Encoding.UTF8.GetBytes(If(text, String.Empty)))
            Return BitConverter.ToString(hash).Replace("-", String.Empty)
        End Using
    End Function

    ''' <summary>
    ''' The answer to a challenge that only a holder of both codes can give: the key of the
    ''' challenge, client code and security code joined by "-".
    ''' </summary>
    Public Shared Function ChallengeResponse(ByVal challenge As String, ByVal clientCode As String, ByVal securityCode As String) As String
        Return SHA1(challenge & "-" & clientCode & "-" & securityCode)
    End Function

    ''' <summary>
    ''' Splits a session key into its service type and key. With withServiceType the first
    ''' character is the SessionServiceType digit; without it the whole text is the key.
    ''' Returns 0 when parsed, 1 when the text has the wrong length, 2 when the service type is
    ''' unknown and 3 when the key is not hex. key and serviceType are set only on success.
    ''' </summary>
    Public Shared Function ParseKey(ByVal sessionKey As String, ByVal withServiceType As Boolean, ByRef key As String, ByRef serviceType As SessionServiceType) As Int32
        Dim prefix As Integer = If(withServiceType, 1, 0)
        If sessionKey Is Nothing OrElse sessionKey.Length <> KeyLength + prefix Then Return 1

        Dim type As SessionServiceType = SessionServiceType.LiveLink
        If withServiceType Then
            Dim digit As Integer
            If Not Integer.TryParse(sessionKey.Substring(0, 1), digit) OrElse Not [Enum].IsDefined(GetType(SessionServiceType), digit) Then Return 2
            type = CType(digit, SessionServiceType)
        End If

        Dim body As String = sessionKey.Substring(prefix).ToUpperInvariant()
        For Each c As Char In body
            If Not (Char.IsDigit(c) OrElse (c >= "A"c AndAlso c <= "F"c)) Then Return 3
        Next

        key = body
        serviceType = type
        Return 0
    End Function

End Class

End Namespace
