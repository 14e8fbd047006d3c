' Finds Compris poll files of one type in the configured poll folder and reads each file's header
' for a store number and business date. It then writes a temporary copy whose detail lines are
' prefixed with entity, store and date. Process drives the loop: a header parser chosen by the
' file type fills the ByRef store and date, AddDetailsToPollFile builds the copy, and SendUpdate
' uploads it compressed to the LiveLink web service. Afterwards each file is archived with status
' Archive or Errors, or left in place for the next run when only the upload failed.
Imports System.Data.SqlClient
Imports RENVATEC.Utilities
Imports Brinofen.POS.Common

Namespace MxCompris.Reports
Public Class PollFiles
    ''' <summary>
    ''' Parsers report through the ByRef storeNumber and businessDate; Process ignores the Boolean
    ''' result, and AddDetailsToPollFile later checks whether both values were actually set.
    ''' </summary>
    Private Delegate Function ParseHeader(ByVal fileName As String, ByRef storeNumber As String, ByRef businessDate As Date) As Boolean

    ''' <summary>
    ''' Copies end in this extension, so they never match either poll file mask and are not picked
    ''' up as poll files on a later run.
    ''' </summary>
    Private Const _temporaryFileExtension As String = ".tmp"

    ' file masks for different file types
    Private Const _fileMaskCOGS As String = "*COG.POL"
    Private Const _fileMaskTransfers As String = "*DLYXFR.POL"

    ' file header info - regarding storeNumber/businessDate
    Private Const _transferHeaderStoreNumber As String = "STORE#"
    Private Const _transferHeaderBusinessDate As String = "Business Date:"
    Private Const _transferHeaderDateFormat As String = "MM/dd/yyyy"
    ''' <summary>
    ''' A COGS header line holds a label and a value separated by one comma, and the label must
    ''' equal one of these entries exactly, case included.
    ''' </summary>
    Private Shared _cogsHeaderStoreNumber() As String = New String() {"STORE", "TIENDA"}
    Private Shared _cogsHeaderBusinessDate() As String = New String() {"DATE", "FECHA"}
    Private Const _cogsHeaderDateFormat As String = "yyyyMMdd"

    ''' <summary>
    ''' The member name ("Archive" or "Errors") is passed to the archiver as its last argument;
    ''' NoAction skips archiving and cleanup entirely.
    ''' </summary>
    Private Enum ArchiveStatus
        Archive = 0
        [Errors] = 1
        NoAction = 2
    End Enum

    ''' <summary>
    ''' Returns True when the type has no mask or no files are found, and False if any file failed;
    ''' a failure on one file does not stop the others.
    ''' </summary>
    Public Shared Function Process(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityId As Integer, ByVal type As PollFileType) As Boolean
        ' set properties according to file type
        Dim fileMask As String = String.Empty
        Dim headerParser As ParseHeader = Nothing
        Select Case type
            Case PollFileType.Transfers
                fileMask = _fileMaskTransfers
                headerParser = AddressOf ParseHeaderTransfer
            Case PollFileType.COGS
                fileMask = _fileMaskCOGS
                headerParser = AddressOf ParseHeaderCOGS
        End Select
        ' Any type other than Transfers or COGS leaves the mask empty, so there is nothing to do
        ' and the call reports success.
        If String.IsNullOrEmpty(fileMask) Then
            Return True
        End If

        ' search for all files based on the fileMask
        Dim files() As String = System.IO.Directory.GetFiles(LiveLinkConfiguration.ComprisPollFilePath, fileMask)
        If files Is Nothing OrElse files.Length <= 0 Then
            Return True
        End If

        ' process all poll files found
        If headerParser Is Nothing Then
            Return False
        End If

        Dim allSuccessful As Boolean = True
        For Each file As String In files
            Dim storeNumber As String = String.Empty
            ' Nothing for a Date is Date.MinValue, which AddDetailsToPollFile treats as "date not
            ' found".
            Dim businessDate As Date = Nothing
            Dim temporaryFileName As String = String.Empty
            Dim fileStatus As ArchiveStatus = ArchiveStatus.Archive
            Try
                ' get header information for the poll file
                headerParser(file, storeNumber, businessDate)

                ' add headers and update file
                If Not AddDetailsToPollFile(file, entityId, storeNumber, businessDate, temporaryFileName) Then
                    fileStatus = ArchiveStatus.Errors
                    allSuccessful = False
                    ' Continue For still runs the Finally block, so the status set just above
                    ' decides the archive step.
                    Continue For
                End If

                ' attempt to transfer the poll file to the web service. 
                If Not SendUpdate(uniqueId, sessionKey, entityId, type, temporaryFileName) Then
                    ' An upload failure leaves the poll file and its temporary copy in place, so
                    ' the next run finds the file again and rebuilds the copy, since
                    ' FileMode.Create overwrites it.
                    fileStatus = ArchiveStatus.NoAction
                    allSuccessful = False
                    Continue For
                End If
            Catch ex As Exception
                modLiveLink.LogEvent(EventLogEntryType.Error, "(Compris Poll Files) Exception occurred processing poll file ({0}). Exception: {1}", file, ex.ToString())
                fileStatus = ArchiveStatus.Errors
                allSuccessful = False
            Finally
                ' perform file management processes
                If fileStatus <> ArchiveStatus.NoAction Then
                    RENVATECUtils.ManageFiles.ArchiveFile(file, RENVATECUtils.ManageFiles.ArchiveFolderStyle.DateTimePath, RENVATECUtils.ManageFiles.ArchiveFileNameStyle.DateStamped, fileStatus.ToString())
                    ' delete the temporary files created within Process
                    If Not String.IsNullOrEmpty(temporaryFileName) AndAlso IO.File.Exists(temporaryFileName) Then
                        IO.File.Delete(temporaryFileName)
                    End If
                End If
            End Try
        Next

        Return allSuccessful
    End Function

#Region "Private Business Methods"
    ''' <summary>
    ''' Rejects the file when the header gave no store number or left the date at its default, then
    ''' copies it to &lt;name&gt;.tmp in the same folder. Header lines are dropped; from the first
    ''' line with three or more comma fields on, each line gets the prefix
    ''' "entityId,storeNumber,date," with the date as yyyy/MM/dd. For example, entity 7 and store
    ''' "15" turn a detail line "A,B,C" into "7,15," followed by the date, a comma and "A,B,C".
    ''' </summary>
    Private Shared Function AddDetailsToPollFile(ByVal fileName As String, ByVal entityId As Long, ByVal storeNumber As String, ByVal businessDate As Date, ByRef temporaryFileName As String) As Boolean
        If String.IsNullOrEmpty(storeNumber) Then
            LogEvent(EventLogEntryType.Error, "(Compris Poll Files) failed to parse Store Number from poll file: ({0})", fileName)
            Return False
        ElseIf businessDate = Nothing Then
            LogEvent(EventLogEntryType.Error, "(Compris Poll Files) failed to parse Business Day from poll file: ({0})", fileName)
            Return False
        End If

        Dim linePrefix As String = String.Format("{0},{1},{2:yyyy/MM/dd},", entityId, storeNumber, businessDate)
        Dim success As Boolean = True
        temporaryFileName = IO.Path.Combine(IO.Path.GetDirectoryName(fileName), String.Format("{0}{1}", IO.Path.GetFileNameWithoutExtension(fileName), _temporaryFileExtension))

        Using reader As New System.IO.StreamReader(fileName, System.Text.Encoding.Default)
            Dim outputStream As New System.IO.FileStream(temporaryFileName, System.IO.FileMode.Create, System.IO.FileAccess.Write)
            ' The writer takes the reader's encoding before anything is read, which is the Default
            ' encoding given above; SendUpdate reports that same code page to the server.
            Dim writer As New System.IO.StreamWriter(outputStream, reader.CurrentEncoding)
            Try
                Dim entriesStarted As Boolean = False
                Dim currentLine As String
                Do While Not reader.EndOfStream
                    currentLine = reader.ReadLine()

                    ' header lines are skipped over
                    If entriesStarted Then
                        writer.WriteLine(linePrefix & currentLine)
                    Else
                        Dim strings() As String = currentLine.Split(","c)
                        ' Split always returns at least one element, so this test separates header
                        ' lines with at most one comma from detail lines; once detail has started,
                        ' later lines are copied even if they have fewer fields.
                        If Not (strings Is Nothing) AndAlso (strings.Length > 2) Then
                            entriesStarted = True
                            writer.WriteLine(linePrefix & currentLine)
                        End If
                    End If
                Loop
            Catch ex As Exception
                LogEvent(EventLogEntryType.Error, "(Compris Poll Files) Exception occurred adding details to poll file ({0}). Exception: {1}", fileName, ex.ToString())
                success = False
            Finally
                ' Closing the writer flushes it and closes the file stream, so the copy is
                ' complete before SendUpdate reads it.
                writer.Close()
            End Try
        End Using

        Return success
    End Function

    ''' <summary>
    ''' Reads the whole copy, compresses it with Xceed deflate and uploads it as a text import
    ''' tagged with the Default code page; a missing response or any non-Success response code is
    ''' logged and returns False.
    ''' </summary>
    Private Shared Function SendUpdate(ByVal uniqueId As String, ByVal sessionKey As String, ByVal entityId As Integer, ByVal type As PollFileType, ByVal pollFile As String) As Boolean
        Dim retailer As New LiveLinkWebService
        Dim result As eRetailer.LiveLinkResponse = Nothing
        retailer.Url = LiveLinkConfiguration.WebService_URL
        retailer.Proxy = modLiveLink.ConfigProxy()
        result = retailer.ImportDataFile(uniqueId, sessionKey, entityId, LiveLinkConfiguration.POSType, MapUpdateType(type), eRetailer.DataImportFileType.Text, System.Text.Encoding.Default.CodePage, mod_RENVATEC_Compression.CompressByteArray(System.IO.File.ReadAllBytes(pollFile), CompressionFormat.Xceed, Xceed.Compression.CompressionMethod.Deflated))
        If (result Is Nothing) Then
            LogEvent(EventLogEntryType.Error, "(Compris Poll Files) Failed to send '{0}' update data to server", type)
            Return False
        End If

        If result.ResponseCode <> eRetailer.LiveLinkResponseCode.Success Then
            LogEvent(EventLogEntryType.Error, "(Compris Poll Files) Received failure response from server for '{0}' update. Response Code: {1}", type, result.ResponseCode)
            Return False
        End If

        Return True
    End Function

#End Region
#Region "Private Helper Methods"

    ''' <summary>
    ''' Any other type maps to Nothing, the enum's zero value.
    ''' </summary>
    Private Shared Function MapUpdateType(ByVal type As PollFileType) As eRetailer.DataImportType
        Select Case type
            Case PollFileType.Transfers
                Return eRetailer.DataImportType.CommsyPOLTransfers
            Case PollFileType.COGS
                Return eRetailer.DataImportType.CommsyPOLCOGS
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Reads lines until the first one with more than two comma fields. Two-field lines labelled
    ''' STORE or TIENDA set the store number, and lines labelled DATE or FECHA set the date, parsed
    ''' as yyyyMMdd, so the value must be exactly eight digits or ParseExact throws. One-field lines
    ''' and unknown labels are ignored, and a repeated label overwrites the earlier value.
    ''' </summary>
    Private Shared Function ParseHeaderCOGS(ByVal fileName As String, ByRef storeNumber As String, ByRef businessDate As Date) As Boolean
        Using reader As New System.IO.StreamReader(fileName)
            Dim currentLine As String
            Dim entriesStarted As Boolean = False
            Do While Not reader.EndOfStream AndAlso Not entriesStarted
                currentLine = reader.ReadLine()
                Dim strings() As String = currentLine.Split(","c)

                Select Case strings.Length
                    Case 2 ' store and business date lines
                        If Array.IndexOf(_cogsHeaderStoreNumber, strings(0)) >= 0 Then
                            storeNumber = strings(1).Trim
                        ElseIf Array.IndexOf(_cogsHeaderBusinessDate, strings(0)) >= 0 Then
                            businessDate = Date.ParseExact(strings(1).Trim, _cogsHeaderDateFormat, Nothing)
                        End If
                    Case Is > 2 ' detail lines - end of the header
                        entriesStarted = True
                End Select
            Loop
        End Using

    End Function

    ''' <summary>
    ''' Reads lines until the first one with more than two comma fields. A line containing STORE#
    ''' gives the store number as the rest of the line, trimmed, so "STORE# 0015" yields "0015". A
    ''' line containing "Business Date:" must hold three slash-separated parts in month/day/year
    ''' order; any other count throws, and a non-numeric part makes CInt throw.
    ''' </summary>
    Private Shared Function ParseHeaderTransfer(ByVal fileName As String, ByRef storeNumber As String, ByRef businessDate As Date) As Boolean
        Using reader As New System.IO.StreamReader(fileName)
            Dim currentLine As String
            Dim entriesStarted As Boolean = False
            Do While Not reader.EndOfStream AndAlso Not entriesStarted
                currentLine = reader.ReadLine()
                Dim strings() As String = currentLine.Split(","c)
                ' The detail check runs first, so a line with three or more fields ends the header
                ' even if it contains a label.
                If strings.Length > 2 Then
                    entriesStarted = True
                ElseIf currentLine.Contains(_transferHeaderStoreNumber) Then
                    storeNumber = currentLine.Replace(_transferHeaderStoreNumber, "").Trim
                ElseIf currentLine.Contains(_transferHeaderBusinessDate) Then
                    strings = currentLine.Replace(_transferHeaderBusinessDate, "").Trim.Split("/"c)
                    If strings Is Nothing OrElse strings.Length <> 3 Then
                        Throw New Exception(String.Format("Unhandled DateTime format:[{0}]. Expecting:[{1}]", currentLine.Trim, _transferHeaderDateFormat))
                    End If
                    businessDate = New Date(CInt(strings(2)), CInt(strings(0)), CInt(strings(1)))
                End If
            Loop
        End Using

    End Function

#End Region

End Class
End Namespace
