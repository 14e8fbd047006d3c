''' <summary>
''' Mx Unique Index Exception 
''' </summary>
Public Class MxUniqueIndexException
    Inherits MxException

    ''' <summary>
    ''' The parameterless form supplies a fixed default message instead of an empty one.
    ''' </summary>
    Public Sub New()
        MyBase.New("Mx Unique Index Exception Raised")
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub

End Class
