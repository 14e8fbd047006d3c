''' <summary>
''' Converts a digit-string timestamp to display text: 12 characters are read as yyyyMMddHHmm and
''' give dd-MMM-yyyy HH:mm, 14 add seconds, and any other length returns Nothing.
''' </summary>
Public Class ParTldParse
    Public Shared Function DateTime(ByVal Value As String) As String
        Select Case Value.Length
            Case 12
                Return Format(New DateTime(Value.Substring(0, 4), Value.Substring(4, 2), Value.Substring(6, 2), Value.Substring(8, 2), Value.Substring(10, 2), 0), "dd-MMM-yyyy HH:mm")
            Case 14
                Return Format(New DateTime(Value.Substring(0, 4), Value.Substring(4, 2), Value.Substring(6, 2), Value.Substring(8, 2), Value.Substring(10, 2), Value.Substring(12, 2)), "dd-MMM-yyyy HH:mm:ss")
        End Select
        Return Nothing
    End Function
End Class
