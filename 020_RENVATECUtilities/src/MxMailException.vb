''' <summary>
''' Exception for failed mail sending; the parameterless form uses a fixed message, and the others
''' pass the message and inner exception to MxException.
''' </summary>
Public Class MxMailException
    Inherits MxException

    Public Sub New()
        MyBase.New("Could not send mail")
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub

End Class
