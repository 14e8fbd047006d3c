' Reads menu package result files (*.OUT) from the configured output folder and records each one
' as a session command response. ProcessOutputFile calls SetMenuPackageResponse, which hands each
' file to UpdateSessionCommandResponse. That method parses key=value lines into an
' IntouchMenuPackageResponse, finds the POS command for the package, inserts the XML response and
' calls ArchiveFile to move the file to Archive or Errors. A file with no package ID, or whose
' package matches no POS command, is not moved, so it stays in the folder and is read again on the
' next call.
Imports System.IO
Imports RENVATEC.Utilities.RENVATECUtils
Imports Brinofen.BusinessObjects.LiveLink
Imports Brinofen.POS.Common
Imports Brinofen.Services.LiveLink

Public Class IntouchMenuPackage

#Region "Constant Variables"
    Private Const outFileType As String = ".OUT"
#End Region
#Region "Local Variables"
    ''' <summary>
    ''' Read from LiveLinkConfiguration once, when the object is created.
    ''' </summary>
    Private targetPath As String = LiveLinkConfiguration.IntouchMenuPackageOutputFilePath

    ''' <summary>
    ''' Key names are upper case because each key read from a file is upper-cased before it is
    ''' compared with them.
    ''' </summary>
    Private PackageId As String = "PACKAGE ID"
    Private Response As String = "RESPONSE"
    Private ResponseDate As String = "RESPONSE DATETIME"
    Private StoreNumber As String = "RESPONSE STORE NUMBER"

#End Region

    Public Function ProcessOutputFile() As Boolean
        Dim success As Boolean = True
        Try
            success = SetMenuPackageResponse(outFileType)
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception: [ProcessOutputFile] - (Intouch) - {0}", ex.ToString())
            success = False
        End Try
        Return success
    End Function

    ''' <summary>
    ''' Parse Out file to set response in Database and archive file.
    ''' </summary>
    Private Function SetMenuPackageResponse(Optional ByVal fileExtension As String = Nothing) As Boolean
        Dim success As Boolean = True

        Dim strOutputDirectory As New DirectoryInfo(targetPath)
        ' A missing folder is not an error: nothing is read and True is returned.
        If strOutputDirectory.Exists Then
            Dim fileInfo() As FileInfo = strOutputDirectory.GetFiles(String.Format("*{0}", fileExtension))

            If fileInfo.Length > 0 Then

                ' An exception on one file is logged and sends that file to Errors; the rest of
                ' the batch goes on, and ProcessOutputFile returns False.
                For Each fi In fileInfo
                    Try
                        UpdateSessionCommandResponse(fi.FullName)
                    Catch ex As Exception
                        LogEvent(EventLogEntryType.Error, "Exception: [SetMenuPackageResponse] - (Intouch) - {0}", ex.ToString())
                        ArchiveFile(fi.FullName, False)
                        success = False
                    End Try
                Next
            End If
        End If

        Return success
    End Function
    Private Sub UpdateSessionCommandResponse(ByVal fileName As String)


        Dim InTouchResponse As New IntouchMenuPackageResponse
        Dim status As Boolean = False
        Dim OptionValue As Integer
        Using reader As StreamReader = New StreamReader(fileName)
            Do While Not reader.EndOfStream
                Dim Temp As String()
                ' Keys are upper-cased but not trimmed, so apart from case they must match the
                ' constants exactly. A key line without "=" throws on Temp(1), which sends the
                ' file to Errors, and any text after a second "=" is dropped.
                Temp = reader.ReadLine.Split("="c)
                ' A key seen twice keeps its last value, and unknown keys are ignored.
                Select Case Temp(0).ToUpper
                    Case PackageId
                        InTouchResponse.PackageID = Temp(1)
                    Case Response
                        InTouchResponse.Response = Temp(1)
                    Case ResponseDate
                        ' A date that does not parse leaves ResponseDateTime at Date.MinValue
                        ' rather than failing the file.
                        DateTime.TryParse(Temp(1), InTouchResponse.ResponseDateTime)
                    Case StoreNumber
                        InTouchResponse.ResponseStoreNumber = Temp(1)
                    Case Else
                End Select
            Loop
        End Using
        If Not String.IsNullOrEmpty(InTouchResponse.PackageID) Then
            ' Matches a command that begins with the package ID and a semicolon, so ID 42 gives
            ' the pattern "42;%".
            Dim POSData As POSCommandData = POSCommandService.GetDataByLikeCommand(String.Format("{0};%", InTouchResponse.PackageID))
            If POSData IsNot Nothing Then
                ' Options must parse as an integer, which the response is built with. Otherwise
                ' nothing is inserted and status stays False, so the file goes to Errors.
                If Integer.TryParse(POSData.Options, OptionValue) Then

                    SessionCommandService.InsertResponse(New SessionCommandResponse(Nothing,
                                                                             OptionValue,
                                                                             SessionCommandType.MenuPackage,
                                                                             InTouchResponse.CreateXMLResponse(),
                                                                             SessionProcessStatus.Success,
                                                                             Date.Now))

                    status = True
                End If
                ' If the insert throws, the caller sends the file to Errors.
                ArchiveFile(fileName, status)
            End If

        End If

     End Sub
    ''' <summary>
    ''' A status of True sends the file to Archive and False sends it to Errors, while an empty name
    ''' does nothing.
    ''' </summary>
    Private Sub ArchiveFile(ByVal fileName As String, ByVal status As Boolean)
        If Not String.IsNullOrEmpty(fileName) Then
            Dim ArchiveFolder As String
            If status Then
                ArchiveFolder = "Archive"
            Else
                ArchiveFolder = "Errors"
            End If
            ' fileName is already a full path here, so Path.Combine returns it unchanged. The file
            ' is archived with the Timestamp name style into a folder named Archive or Errors.
            RENVATEC.Utilities.RENVATECUtils.ManageFiles.ArchiveFile(Path.Combine(targetPath, fileName), ManageFiles.ArchiveFolderStyle.Custom, ManageFiles.ArchiveFileNameStyle.Timestamp, ArchiveFolder)
        End If
    End Sub

End Class
