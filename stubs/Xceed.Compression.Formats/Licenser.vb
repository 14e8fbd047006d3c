' Stand-in for the Xceed.Compression.Formats assembly (commercial, not served): its licence key.
' No key is valid here, so every compressed stream refuses to open, as the library does with an
' invalid key.
Imports System.ComponentModel

Namespace Xceed.Compression.Formats
    Public NotInheritable Class Licenser
        Public Shared Property LicenseKey As String

        Friend Shared Function Refuse(type As Type, instance As Object) As LicenseException
            Return New LicenseException(type, instance, String.Format("The license key '{0}' is not valid for {1}.", LicenseKey, type.FullName))
        End Function
    End Class
End Namespace
