Imports IniParser
Imports IniParser.Model

''' <summary>
''' Reads and writes values of an INI file (such as the ProTouch macro file) through ini-parser.
''' A missing file, section or key, or a value that is not a number, reads as the default.
''' </summary>
Public Class IniFile
    Private ReadOnly _fileName As String

    Public Sub New(ByVal fileName As String)
        _fileName = fileName
    End Sub

    Public Function GetInteger(ByVal section As String, ByVal key As String, ByVal defaultValue As String) As Integer
        Dim value As Integer
        If IO.File.Exists(_fileName) Then
            Dim keys As KeyDataCollection = New FileIniDataParser().ReadFile(_fileName)(section)
            If keys IsNot Nothing AndAlso Integer.TryParse(keys(key), value) Then Return value
        End If
        Return CInt(defaultValue)
    End Function

    Public Sub WriteInteger(ByVal section As String, ByVal key As String, ByVal value As Integer)
        Dim parser As New FileIniDataParser()
        Dim data As IniData = If(IO.File.Exists(_fileName), parser.ReadFile(_fileName), New IniData())
        data.Sections.AddSection(section)
        data(section)(key) = value.ToString()
        parser.WriteFile(_fileName, data)
    End Sub
End Class
