' Stand-in for the Xceed.Zip assembly (commercial, not served): the zip archive the project opens
' on a file. The constructor checks the licence, which accepts no key, so no archive is ever opened
' and the members below are never reached.
Imports Xceed.FileSystem

Namespace Xceed.Zip
    Public Class ZipArchive
        Inherits AbstractFolder

        Public Sub New(zipFile As AbstractFile)
            MyBase.New(zipFile.FullName)
            Throw Licenser.Refuse(GetType(ZipArchive), Me)
        End Sub

        Public Property DefaultDecryptionPassword As String

        Public Overrides Property Name As String
            Get
                Throw New NotSupportedException()
            End Get
            Set(value As String)
                Throw New NotSupportedException()
            End Set
        End Property

        Public Sub CopyFilesTo(destination As AbstractFolder, recursive As Boolean, replace As Boolean, fileMask As String)
            Throw New NotSupportedException()
        End Sub

        Public Function GetItems(recursive As Boolean) As FileSystemItem()
            Throw New NotSupportedException()
        End Function

        Public Function GetFile(name As String) As AbstractFile
            Throw New NotSupportedException()
        End Function
    End Class
End Namespace
