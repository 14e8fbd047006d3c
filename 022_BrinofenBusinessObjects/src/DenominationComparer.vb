' Orders Denomination objects so that every Maj code sorts above every Min code with a suffix of
' up to five digits. Nothing sorts first. Each code is turned into an integer by ConvertToVal and
' the two integers are subtracted. The non-generic Compare casts both arguments and defers to the
' typed one.
Imports System.Text

Public Class DenominationComparer
    Implements IComparer(Of Denomination)
    Implements IComparer

    Public Function Compare(ByVal x As Denomination, ByVal y As Denomination) As Integer Implements IComparer(Of Denomination).Compare
        If ((x Is Nothing) And (y Is Nothing)) Then Return 0
        If ((x Is Nothing) And (y IsNot Nothing)) Then Return -1
        If ((x IsNot Nothing) And (y Is Nothing)) Then Return 1

        ' Convert the denomination codes to values (MajXXXXX to 200XXXXX, MinXX to 1XX)...so they can be ordered correctly
        Dim xVal As Integer = ConvertToVal(x.Code)
        Dim yVal As Integer = ConvertToVal(y.Code)

        ' For example, Maj100 becomes 200100 and Min50 becomes 150, so the result is positive and
        ' the major denomination sorts after the minor one.
        Return xVal - yVal
    End Function

    Private Function ConvertToVal(ByVal denomCode As String) As Integer
        Dim val As New StringBuilder
        If (denomCode.Contains("Maj")) Then
            val.Append("200")
        ElseIf (denomCode.Contains("Min")) Then
            val.Append("1")
        End If

        ' The part after the first three characters must be digits. Codes shorter than three
        ' characters make Substring throw, and other text makes Int32.Parse throw.
        val.Append(denomCode.Substring(3, denomCode.Length - 3))

        Return Int32.Parse(val.ToString())
    End Function

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Return Compare(CType(x, Denomination), CType(y, Denomination))
    End Function
End Class
