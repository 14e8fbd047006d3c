' Stand-in for the Xceed.FileSystem assembly (commercial, not served): disk files and folders as
' the project uses them, over System.IO. The only destination the project copies them to is a
' Xceed.Zip archive, which its licence refuses to open.
Imports System.IO

Namespace Xceed.FileSystem
    Public MustInherit Class FileSystemItem
        Protected Sub New(fullName As String)
            Me.FullName = Path.GetFullPath(fullName)
        End Sub

        Public ReadOnly Property FullName As String

        Public MustOverride Property Name As String
    End Class

    Public MustInherit Class AbstractFile
        Inherits FileSystemItem

        Protected Sub New(fullName As String)
            MyBase.New(fullName)
        End Sub

        Public MustOverride Sub Delete()
    End Class

    Public MustInherit Class AbstractFolder
        Inherits FileSystemItem

        Protected Sub New(fullName As String)
            MyBase.New(fullName)
        End Sub
    End Class

    Public Class DiskFile
        Inherits AbstractFile

        Public Sub New(fullName As String)
            MyBase.New(fullName)
        End Sub

        Public ReadOnly Property Exists As Boolean
            Get
                Return File.Exists(FullName)
            End Get
        End Property

        Public ReadOnly Property Size As Long
            Get
                Return New FileInfo(FullName).Length
            End Get
        End Property

        Public Overrides Property Name As String
            Get
                Return Path.GetFileName(FullName)
            End Get
            Set(value As String)
                File.Move(FullName, Path.Combine(Path.GetDirectoryName(FullName), value))
            End Set
        End Property

        Public Sub CopyTo(destination As AbstractFolder, replace As Boolean)
            ' The copy is a plain File.Copy to a disk path built from destination.FullName, so
            ' every AbstractFolder, a zip archive included, is treated as a folder on disk. The
            ' library instead writes through the destination's own file system.
            File.Copy(FullName, Path.Combine(destination.FullName, Name), replace)
        End Sub

        Public Overrides Sub Delete()
            File.Delete(FullName)
        End Sub
    End Class

    Public Class DiskFolder
        Inherits AbstractFolder

        Public Sub New(fullName As String)
            MyBase.New(fullName)
        End Sub

        Public Overrides Property Name As String
            Get
                Return Path.GetFileName(FullName)
            End Get
            Set(value As String)
                Directory.Move(FullName, Path.Combine(Path.GetDirectoryName(FullName), value))
            End Set
        End Property

        Public Sub CopyFilesTo(destination As AbstractFolder, recursive As Boolean, replace As Boolean)
            For Each fileName As String In Directory.GetFiles(FullName)
                Call New DiskFile(fileName).CopyTo(destination, replace)
            Next
            If recursive Then
                For Each folderName As String In Directory.GetDirectories(FullName)
                    Dim target As New DiskFolder(Path.Combine(destination.FullName, Path.GetFileName(folderName)))
                    Directory.CreateDirectory(target.FullName)
                    Call New DiskFolder(folderName).CopyFilesTo(target, True, replace)
                Next
            End If
        End Sub
    End Class
End Namespace
