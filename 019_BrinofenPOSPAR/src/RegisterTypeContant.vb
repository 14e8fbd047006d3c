''' <summary>
''' Holds register type constants; Training is type code 5.
''' </summary>
Public Class RegisterTypeContant
    ' Type
    Public Const Training As Integer = 5
End Class
