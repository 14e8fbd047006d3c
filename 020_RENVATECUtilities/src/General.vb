Imports System.Globalization
Imports System.IO

''' <summary>
''' Small text helpers for id lists, file names and audit details.
''' </summary>
Public NotInheritable Class General

    ''' <summary>
    ''' Joins the ids into one string, e.g. {1, 2, 3} gives "1,2,3".
    ''' </summary>
    Public Shared Function SplitIds(Of T)(ByVal ids As IEnumerable(Of T), Optional ByVal separator As String = ",") As String
        Return String.Join(separator, ids)
    End Function

    ''' <summary>
    ''' Reads a separated list of ids, e.g. "1, 2,,3" gives {1, 2, 3}. Nothing or empty text gives an
    ''' empty list.
    ''' </summary>
    Public Shared Function GetIdList(ByVal ids As String, ByVal separator As Char) As List(Of Long)
        Dim list As New List(Of Long)
        If String.IsNullOrEmpty(ids) Then Return list
        For Each id As String In ids.Split(separator)
            If id.Trim().Length > 0 Then list.Add(Long.Parse(id.Trim()))
        Next
        Return list
    End Function

    ''' <summary>
    ''' Replaces each character the file system does not allow in a file name.
    ''' </summary>
    Public Shared Function EliminateInvalidCharForFileName(ByVal fileName As String, ByVal replacement As String) As String
        For Each invalidChar As Char In Path.GetInvalidFileNameChars()
            fileName = fileName.Replace(invalidChar.ToString(), replacement)
        Next
        Return fileName
    End Function

    ''' <summary>
    ''' Pairs a comma separated list of keys with the values in the same order, e.g. ("a, b", 1, 2)
    ''' gives "a=1, b=2".
    ''' </summary>
    Public Shared Function BuildKeyValueString(ByVal keys As String, ByVal ParamArray values() As Object) As String
        Dim names As String() = keys.Split(","c)
        Dim pairs As New List(Of String)
        For i As Integer = 0 To names.Length - 1
            pairs.Add(String.Format("{0}={1}", names(i).Trim(), If(i < values.Length, values(i), Nothing)))
        Next
        Return String.Join(", ", pairs)
    End Function

    ''' <summary>
    ''' The culture of the given name, its abbreviated month names as Windows writes them: Mono's end
    ''' some in a dot (en-AU "Dec."), so "yyyy-MMM-dd" would grow by one character.
    ''' </summary>
    Public Shared Function CreateCulture(ByVal name As String) As CultureInfo
        Dim culture As New CultureInfo(name, False)
        culture.DateTimeFormat.AbbreviatedMonthNames = culture.DateTimeFormat.AbbreviatedMonthNames.Select(Function(month) month.TrimEnd("."c)).ToArray()
        culture.DateTimeFormat.AbbreviatedMonthGenitiveNames = culture.DateTimeFormat.AbbreviatedMonthGenitiveNames.Select(Function(month) month.TrimEnd("."c)).ToArray()
        Return culture
    End Function

End Class
