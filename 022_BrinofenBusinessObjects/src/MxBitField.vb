''' <summary>
''' The values of the integer bit columns (Active, Authorised ...).
''' </summary>
Public NotInheritable Class MxBitField

    Public Const BitON As Integer = 1
    Public Const BitOFF As Integer = 0

    Private Sub New()
    End Sub

End Class
