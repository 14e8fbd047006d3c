Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Encrypts text kept in the local database (such as fingerprint templates) with the site's
''' client code and security code: AES with a key derived from the client code, salted with a
''' hash of the security code. The result is Base64 text.
''' </summary>
Public NotInheritable Class RENVATECSecurity

    Private Sub New()
    End Sub

    Private Shared Function CreateAes(clientCode As String, securityCode As String) As Aes
        Dim salt As Byte()
        Using sha As SHA256 = SHA256.Create()
            salt = sha.ComputeHash(Encoding.UTF8.GetBytes(If(securityCode, String.Empty)))
        End Using
        Dim aes As Aes = Aes.Create()
        Using derived As New Rfc2898DeriveBytes(If(clientCode, String.Empty), salt, 1000)
            aes.Key = derived.GetBytes(32)
            aes.IV = derived.GetBytes(16)
        End Using
        Return aes
    End Function

    Public Shared Function EncryptStringV2(text As String, clientCode As String, securityCode As String) As String
        Using aes As Aes = CreateAes(clientCode, securityCode), encryptor As ICryptoTransform = aes.CreateEncryptor()
            Dim plain As Byte() = Encoding.UTF8.GetBytes(If(text, String.Empty))
            Return Convert.ToBase64String(encryptor.TransformFinalBlock(plain, 0, plain.Length))
        End Using
    End Function

    Public Shared Function DecryptStringV2(text As String, clientCode As String, securityCode As String) As String
        ' An unset value (e.g. no proxy password) decrypts to itself.
        If String.IsNullOrEmpty(text) Then Return String.Empty
        Using aes As Aes = CreateAes(clientCode, securityCode), decryptor As ICryptoTransform = aes.CreateDecryptor()
            Dim cipher As Byte() = Convert.FromBase64String(text)
            Return Encoding.UTF8.GetString(decryptor.TransformFinalBlock(cipher, 0, cipher.Length))
        End Using
    End Function

End Class
