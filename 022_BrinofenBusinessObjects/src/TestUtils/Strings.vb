Namespace TestUtils

    ''' <summary>
    ''' Reads settings written as delimited name=value pairs, e.g. "Address=3;Name=Siren".
    ''' </summary>
    Public NotInheritable Class Strings

        Private Sub New()
        End Sub

        ''' <summary>
        ''' One entry for each expected name, holding its value; a name not in the data maps to an
        ''' empty string. Names match case-insensitively.
        ''' </summary>
        Public Shared Function ParseNameValueString(ByVal delimiter As Char, ByVal data As String, ByVal names As String()) As Hashtable
            Dim result As New Hashtable
            For Each name As String In names
                result(name) = String.Empty
            Next
            For Each pair As String In data.Split(delimiter)
                Dim equalsAt As Integer = pair.IndexOf("="c)
                If equalsAt > 0 Then
                    Dim pairName As String = pair.Substring(0, equalsAt).Trim()
                    For Each name As String In names
                        If String.Equals(name, pairName, StringComparison.OrdinalIgnoreCase) Then
                            result(name) = pair.Substring(equalsAt + 1).Trim()
                        End If
                    Next
                End If
            Next
            Return result
        End Function

    End Class

End Namespace
