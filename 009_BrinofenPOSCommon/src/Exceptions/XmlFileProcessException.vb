Namespace Exceptions

    ''' <summary>
    ''' A POS export file that could not be read or processed; XmlPosCommonBase moves it to the
    ''' Error folder.
    ''' </summary>
    Public Class XmlFileProcessException
        Inherits Exception

        Public ReadOnly Property FileName As String

        Public Sub New(ByVal message As String, ByVal fileName As String)
            Me.New(message, fileName, Nothing)
        End Sub

        Public Sub New(ByVal message As String, ByVal fileName As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
            Me.FileName = fileName
        End Sub
    End Class

End Namespace
