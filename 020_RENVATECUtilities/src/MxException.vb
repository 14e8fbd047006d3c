''' <summary>
''' Defines the application's exception type, whose parameterless constructor supplies a fixed
''' message, and a class of string constants naming the exception policies for the data, service, UI
''' and MxQrouter layers.
''' </summary>
Public Class MxException
    Inherits Exception

#Region " Public Methods "


    Public Sub New()
        MyBase.New("Mx Exception Raised")

    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub

#End Region

End Class

Public Class MxExceptionPolicy
    Public Const Data As String = "Data Policy"
    Public Const Service As String = "Service Policy"
    Public Const UI As String = "UI Policy"
    Public Const MxQrouter As String = "MxQrouter Policy"
End Class
