Imports Brinofen.POS.Common


''' ***************************************************************************
''' Namespace:		Brinofen.POS.PAR
''' Module:    ParFile
''' Purpose:      Contains utilities for processing DRS Exalt Par Files into the Brinofen
''' database as Event log records. this is NOT a minimats xml file.
'''	**************************************************************************
''' <summary>
''' Reads an exported PAR file line by line through ParImport and raises ParImport's record
''' events again as its own.
''' </summary>
Public Class ParFile
    Public FileName As String
    Public WithEvents MyParImport As ParImport
    Public Event RecordImported()
    Public Event RecordSkipped()

#Region "Methods"

    Public Sub New(ByVal ConnectionString As String)
        MyParImport = New [ParImport](ConnectionString)
    End Sub

    Public Function Import(ByVal FilePath As String) As Boolean
        Dim sr As IO.StreamReader = Nothing
        Dim importLine As String
        Dim Counter As Integer = 0

        Try
            FileName = FilePath
            ' Open the file for reading

            sr = New IO.StreamReader(FileName)

            ' ImportStart before the first line and ImportEnd after the last one bracket the
            ' whole run.
            MyParImport.ImportStart(True, False, 5)

            ' Loop until it can read no more.

            importLine = sr.ReadLine()
            ' Counter is the 1-based line number used in logs. A line that fails is logged and
            ' reading continues.
            Do Until importLine Is Nothing
                Counter += 1
                If Not MyParImport.ImportLine(importLine, "", False) Then
                    LogEvent("Error parsing line " & Counter & " in file:[" & FileName & "]", EventLogEntryType.Error, 0)
                End If
                importLine = sr.ReadLine()
            Loop

            sr.Close()
            ' Close the file

            MyParImport.ImportEnd(True)

            ' True means the whole file was read, even if some lines failed to parse.
            Return True

        Catch ex As Exception
            ' Counter is the last line read before the exception. It is 0 if opening the file
            ' failed.
            LogEvent("PARFile.Import error: " & ex.Message & vbCrLf & "File: '" & FileName & "' - line " & Counter.ToString & "]", EventLogEntryType.Error, 0)
            If sr IsNot Nothing Then sr.Close()
            Return False
        End Try
    End Function

#End Region
#Region "Event Handlers"


    ''' <summary>
    ''' Register when the par importer processes a skipped record
    ''' </summary>
    Private Sub ParImport_RecordSkipped() Handles MyParImport.RecordSkipped
        RaiseEvent RecordSkipped()
    End Sub


    ''' <summary>
    ''' register when the par importer has processed a new record
    ''' </summary>
    Private Sub ParImport_RecordImported() Handles MyParImport.RecordImported
        RaiseEvent RecordImported()

    End Sub

#End Region
#Region "Properties"



#End Region
End Class
