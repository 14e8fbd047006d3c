Imports System.IO
Imports Mx.Logging

Namespace RENVATECUtils
Public Class ManageFiles

#Region "General"

    ''' <summary>
    ''' Do not use this method. Replace with Native Directory.CreateDirectory. This does Auto CheckIfNotExists
    ''' </summary>
    ''' <param name="strFilePath"></param>
    ''' <param name="SubDirectoryName1"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Obsolete("Do not use this method. Replace with Native Directory.CreateDirectory. This does Auto CheckIfNotExists")>
    Public Shared Function CheckDirectoryExistsOrElseCreate(strFilePath As String, Optional SubDirectoryName1 As String = "") As Boolean
        ' Returns True whether the folders already existed or were just created. Returns False
        ' only when creation throws.
        Try
            If Directory.Exists(strFilePath) Then
                If SubDirectoryName1 <> "" Then
                    If Directory.Exists(System.IO.Path.Combine(strFilePath, SubDirectoryName1)) Then
                    Else
                        Directory.CreateDirectory(System.IO.Path.Combine(strFilePath, SubDirectoryName1))
                    End If
                Else
                    Return True
                End If
            Else
                Directory.CreateDirectory(strFilePath)
                If SubDirectoryName1 <> "" Then
                    Directory.CreateDirectory(System.IO.Path.Combine(strFilePath, SubDirectoryName1))
                End If
            End If

            Return True
        Catch
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Move all text files in directory to an Archive directory that is a child of that directory
    ''' </summary>
    ''' <param name="sStockTakeFileDir">
    ''' Parent directory
    ''' </param>
    ''' <param name="bWithTmeStamp">
    ''' To Append Timestamp to the filename in Archive
    ''' </param>
    ''' <returns>Boolean that indicates success or failure.</returns>
    ''' <remarks></remarks>
    Public Shared Function ArchiveExistingFiles(sStockTakeFileDir As String, bWithTmeStamp As Boolean) As Boolean
        ' Every file in the folder is moved, whatever its extension. Any exception ends the loop
        ' and is swallowed, so files moved before it stay in Archive.
        Try
            If ManageFiles.CheckDirectoryExistsOrElseCreate(sStockTakeFileDir, "Archive") Then
                If Directory.Exists(sStockTakeFileDir) Then
                    Dim sFilePath As String
                    Dim sFiles As String() = Directory.GetFiles(sStockTakeFileDir)
                    For Each sFilePath In sFiles
                        If bWithTmeStamp Then
                            ' The file name in the path is replaced with Archive\ plus the name.
                            ' For example, C:\in\a.txt becomes
                            ' C:\in\Archive\yyyyMMdd_HHmmss_a.txt, with the clock read separately
                            ' for each file.
                            File.Move(sFilePath, Path.Combine(Path.GetDirectoryName(sFilePath), "Archive\" & Format(Now(), "yyyyMMdd_HHmmss_") & Path.GetFileName(sFilePath)))
                        Else
                            File.Move(sFilePath, Path.Combine(Path.GetDirectoryName(sFilePath), "Archive\" & Path.GetFileName(sFilePath)))
                        End If
                    Next
                    Return True

                End If
            End If
        Catch
        End Try

    End Function

    ''' <summary>
    ''' Read all lines of a text file into an array
    ''' </summary>
    ''' <param name="sFileToReadWithPath">Full path and file name of the file to read</param>
    ''' <param name="TextLineReadArray">Receives the lines of the file</param>
    ''' <param name="sError">Receives the error description if reading fails</param>
    ''' <remarks></remarks>
    Public Shared Sub ReadTextFile(ByVal sFileToReadWithPath As String, ByRef TextLineReadArray() As String, ByRef sError As String)
        ' TextLineReadArray must already be an array, even an empty one, because its Length is
        ' read. Any failure is reported through sError rather than thrown.
        Try
            Dim lineIndex As Integer = 0
            Using sr As StreamReader = File.OpenText(sFileToReadWithPath)
            sr.BaseStream.Seek(0, SeekOrigin.Begin)
            Do Until sr.Peek() < 0
                If TextLineReadArray.Length <= lineIndex Then
                    ' Grows by 501 slots at a time, so the array is not copied for every line. For
                    ' example, an empty array becomes indices 0 to 500 on the first line.
                    ReDim Preserve TextLineReadArray(lineIndex + 500)
                End If
                TextLineReadArray(lineIndex) = sr.ReadLine()
                lineIndex += 1
            Loop
            sr.Close()
            End Using
            ' Trims the spare slots. An empty file leaves a zero-length array.
            ReDim Preserve TextLineReadArray(lineIndex - 1)
        Catch ex As Exception
            sError = Err.Description
        End Try
    End Sub

    Public Enum ArchiveFolderStyle
        Archive = 0
        Archive_yyyy = 1                    ' Archive\yyyy\
        Archive_yyyy_MM = 2                 ' Archive\yyyy\MM\
        Archive_yyyy_MM_dd = 3              ' Archive\yyyy\MM\dd\
        Archive_yyyyMM = 4                  ' Archive\yyyyMM\
        Archive_yyyyMMdd = 5                ' Archive\yyyyMMdd\
        Archive_yyyyMMdd_HH = 6             ' Archive\yyyyMMdd\HH\
        DateDDMMYYYY = 7                    ' Archive\ddMMyyyy\
        DateByDayOfWeek = 8                 ' Archive\Monday\
        FolderSampleName_bkp_YYMM = 9       ' Archive_bkp_yyMM\
        ' Other names callers use for the styles above.
        ArchiveFolderWithinFilePath = Archive
        InSubFolder = Archive
        Custom = Archive
        SingleRootFolderWithDate = Archive_yyyyMMdd
        DateTimePath = Archive_yyyyMMdd_HH
    End Enum

    Public Enum ArchiveFileNameStyle
        orig_A_yyyyMMdd = 0                          ' origname_A_yyyyMMdd.ext
        orig_A_yyyyMMdd_HHmmss = 1                   ' origname_A_yyyyMMdd_HHmmss.ext
        orig_A_yyyyMMdd_HHmmss_milliseconds = 2      ' origname_A_yyyyMMdd_HHmmss_milliseconds.ext
        Prefix = 3                                   ' yyyyMMdd_HHmmss_origname.ext
        ' Other names callers use for the styles above.
        DateStamped = orig_A_yyyyMMdd
        FileName_datestamp = orig_A_yyyyMMdd
        DateTimeStamped = orig_A_yyyyMMdd_HHmmss
        DateTimeStampFileName = orig_A_yyyyMMdd_HHmmss
        DateTimePostHourMinute = orig_A_yyyyMMdd_HHmmss
        Timestamp = orig_A_yyyyMMdd_HHmmss
        AppendDateOrNumber = orig_A_yyyyMMdd_HHmmss
        DateTimeWithMilliseconds = orig_A_yyyyMMdd_HHmmss_milliseconds
    End Enum

    ''' <summary>
    ''' Create the archive file name using a prescribed file-naming-style
    ''' </summary>
    ''' <param name="OriginalFileName">Original file name</param>
    ''' <param name="FileNameStyle">ArchiveFileNameStyle enumeration determines the date and time stamp appended to the name</param>
    ''' <returns>The new file name, or the original file name if it could not be created.</returns>
    ''' <remarks></remarks>
    Public Shared Function CreateArchiveFileName(ByVal OriginalFileName As String, Optional ByVal FileNameStyle As ArchiveFileNameStyle = ArchiveFileNameStyle.orig_A_yyyyMMdd_HHmmss) As String
        Try
            ' Now is read once so the date, time and millisecond parts all come from the same
            ' instant.
            Dim CurrentDateTime As Date = Now()
            Dim DateStamp As String = Format(CurrentDateTime, "yyyyMMdd")
            Dim TimeStamp As String = Format(CurrentDateTime, "HHmmss")
            ' Milliseconds are padded to four digits, so 7 ms gives 0007.
            Dim MilliSecondStamp As String = Format(CurrentDateTime.Millisecond, "0000")
            ' Only the bare name and extension are kept, so any folder in OriginalFileName is
            ' dropped. By default, C:\in\report.pdf gives report_A_yyyyMMdd_HHmmss.pdf.
            Dim FileNameOnly As String = Path.GetFileNameWithoutExtension(OriginalFileName)
            Dim Extension As String = Path.GetExtension(OriginalFileName)

            Select Case FileNameStyle
                Case ArchiveFileNameStyle.orig_A_yyyyMMdd                                       ' origname_A_yyyyMMdd.ext
                    Return FileNameOnly & "_A_" & DateStamp & Extension
                Case ArchiveFileNameStyle.orig_A_yyyyMMdd_HHmmss                                ' origname_A_yyyyMMdd_HHmmss.ext
                    Return FileNameOnly & "_A_" & DateStamp & "_" & TimeStamp & Extension
                Case ArchiveFileNameStyle.orig_A_yyyyMMdd_HHmmss_milliseconds                   ' origname_A_yyyyMMdd_HHmmss_milliseconds.ext
                    Return FileNameOnly & "_A_" & DateStamp & "_" & TimeStamp & "_" & MilliSecondStamp & Extension
                Case ArchiveFileNameStyle.Prefix                                                ' yyyyMMdd_HHmmss_origname.ext
                    Return DateStamp & "_" & TimeStamp & "_" & FileNameOnly & Extension
                ' An undefined style value, or any exception, returns the input unchanged,
                ' including its path.
                Case Else
                    Return OriginalFileName
            End Select
        Catch ex As Exception
            Return OriginalFileName
        End Try
    End Function

    ''' <summary>
    ''' Create the archive folder path using a prescribed folder-naming-style
    ''' </summary>
    ''' <param name="BaseDir">
    ''' Base folder to build the archive path from.
    ''' </param>
    ''' <param name="FolderStyle">
    ''' ArchiveFolderStyle enumeration determines the folder structure based on the current date, 
    ''' e.g.  ByDay = Archive\2010\0101
    ''' </param>
    ''' <param name="ArchiveDir">
    ''' Folder name for building the Archive path. Defaults to "Archive"
    ''' </param>
    ''' <returns></returns>
    ''' <remarks>
    ''' Uses DateTime.Now.  Should NEVER use DateTime.Today since it is invariant of the time of day, 
    ''' thus breaking the archival process.
    ''' </remarks>
    Public Shared Function GetArchiveFolderName(ByVal BaseDir As String, Optional ByVal FolderStyle As ArchiveFolderStyle = ArchiveFolderStyle.Archive, Optional ByVal ArchiveDir As String = "Archive") As String
        ' Read once so that all parts agree, even when the call straddles midnight or an hour
        ' change.
        Dim CurrentDateTime As Date = Now()         ' Variables for folder names based on current date & time
        Dim Year As String = Format(CurrentDateTime, "yyyy")
        Dim Month As String = Format(CurrentDateTime, "MM")
        Dim Day As String = Format(CurrentDateTime, "dd")
        Dim Hour As String = Format(CurrentDateTime, "HH")

        ' Archive, or any undefined style, leaves ArchiveDir as passed, with no date folders. For
        ' example, BaseDir C:\in with Archive_yyyyMMdd_HH at 14:05 gives
        ' C:\in\Archive\yyyyMMdd\14.
        Select Case FolderStyle
            Case ArchiveFolderStyle.Archive_yyyy                                                ' Archive\yyyy\
                ArchiveDir = Path.Combine(ArchiveDir, Year)
            Case ArchiveFolderStyle.Archive_yyyy_MM                                             ' Archive\yyyy\MM\
                ArchiveDir = Path.Combine(ArchiveDir, Path.Combine(Year, Month))
            Case ArchiveFolderStyle.Archive_yyyy_MM_dd                                          ' Archive\yyyy\MM\dd\
                ArchiveDir = Path.Combine(ArchiveDir, Path.Combine(Year, Path.Combine(Month, Day)))
            Case ArchiveFolderStyle.Archive_yyyyMM                                              ' Archive\yyyyMM\
                ArchiveDir = Path.Combine(ArchiveDir, Year & Month)
            Case ArchiveFolderStyle.Archive_yyyyMMdd                                            ' Archive\yyyyMMdd\
                ArchiveDir = Path.Combine(ArchiveDir, Year & Month & Day)
            Case ArchiveFolderStyle.Archive_yyyyMMdd_HH                                         ' Archive\yyyyMMdd\HH\
                ArchiveDir = Path.Combine(ArchiveDir, Path.Combine(Year & Month & Day, Hour))
            Case ArchiveFolderStyle.DateDDMMYYYY                                                ' Archive\ddMMyyyy\
                ArchiveDir = Path.Combine(ArchiveDir, Day & Month & Year)
            Case ArchiveFolderStyle.DateByDayOfWeek                                             ' Archive\Monday\
                ArchiveDir = Path.Combine(ArchiveDir, CurrentDateTime.DayOfWeek.ToString())
            Case ArchiveFolderStyle.FolderSampleName_bkp_YYMM                                   ' Archive_bkp_yyMM\
                ArchiveDir = ArchiveDir & "_bkp_" & Format(CurrentDateTime, "yyMM")
        End Select

        Return Path.Combine(BaseDir, ArchiveDir)
    End Function

    ''' <summary>
    ''' Move the specified file to the Archive directory that is down at Year, Month, Day, Hour level.
    ''' </summary>
    ''' <param name="OriginalFileWithPath">Full path and file name (Path+FileName+Extension)</param>
    ''' <param name="ArchiveDir">Base directory for storing files</param>
    ''' <returns>Full path and file name of file if successful, otherwise empty string.</returns>
    ''' <remarks>The archived file is given a new name with the datetime stamp for uniqueness</remarks>
    Public Shared Function ArchiveFile(ByVal OriginalFileWithPath As String, Optional ByVal FolderStyle As ArchiveFolderStyle = ArchiveFolderStyle.Archive, Optional ByVal FileNameStyle As ArchiveFileNameStyle = ArchiveFileNameStyle.orig_A_yyyyMMdd_HHmmss, Optional ByVal ArchiveDir As String = "Archive") As String
        ' The name is stamped before the folder path is built, and each reads the clock
        ' separately, so the two can differ across a date or hour boundary.
        Dim NewName As String = CreateArchiveFileName(OriginalFileWithPath, FileNameStyle)
        Return ArchiveFile(OriginalFileWithPath, NewName, FolderStyle, ArchiveDir)
    End Function


    ''' <summary>
    ''' Move the specified file to the Archive directory that is down at Year, Month, Day, Hour level.
    ''' </summary>
    ''' <param name="OriginalFileWithPath">Full path and file name (Path+FileName+Extension)</param>
    ''' <param name="NewNameWithoutPath">Name and extension only (no path).</param>
    ''' <param name="FolderStyle"></param>
    ''' <param name="ArchiveDir"></param>
    ''' <returns>Full path and file name of file if successful, otherwise empty string.</returns>
    ''' <remarks></remarks>
    Public Shared Function ArchiveFile(ByVal OriginalFileWithPath As String, ByVal NewNameWithoutPath As String, Optional ByVal FolderStyle As ArchiveFolderStyle = ArchiveFolderStyle.Archive, Optional ByVal ArchiveDir As String = "Archive") As String
        Dim NewFileWithPath As String = String.Empty
        Try
            Dim Dir As String = Path.GetDirectoryName(OriginalFileWithPath) ' Create the full archive path name
            ArchiveDir = GetArchiveFolderName(Dir, FolderStyle, ArchiveDir)

            ' Creates the whole dated path, including parents, and does nothing if it already
            ' exists.
            Directory.CreateDirectory(ArchiveDir)

            ' Check if base name is a sub-folder, and if TRUE the move that
            Dim OriginalSubFolder As String = Path.Combine(Dir, Path.GetFileNameWithoutExtension(OriginalFileWithPath))
            ' A folder named after the file's base name takes precedence. Its files are moved and
            ' the folder path, not a file path, is returned, while the file itself stays in place.
            If Directory.Exists(OriginalSubFolder) Then
                Return ArchiveFolder(OriginalFileWithPath, ArchiveDir, Dir, OriginalSubFolder)
            End If

            NewFileWithPath = Path.Combine(ArchiveDir, NewNameWithoutPath)
            ' File.Move throws if NewFileWithPath already exists, which sends control to the .er2
            ' fallback.
            File.Move(OriginalFileWithPath, NewFileWithPath)
        Catch ex As Exception
            ' Fallback: the file is moved under an .er2 extension. If that also fails, the result
            ' is an empty string.
            Try
                NewFileWithPath = Path.Combine(ArchiveDir, Path.ChangeExtension(Path.GetFileName(OriginalFileWithPath), ".er2"))
                File.Move(OriginalFileWithPath, NewFileWithPath)
            Catch exe As Exception
                NewFileWithPath = String.Empty
            End Try
        End Try
        Return NewFileWithPath

    End Function

    ''' <summary>
    ''' archiveDir is ByRef, so the caller's ArchiveDir also ends up pointing at the new sub-folder.
    ''' </summary>
    Private Shared Function ArchiveFolder(originalFileWithPath As String, ByRef archiveDir As String, fileDir As String, originalSubFolder As String) As String
        archiveDir = Path.Combine(archiveDir, Path.GetFileNameWithoutExtension(originalFileWithPath))

        Directory.CreateDirectory(archiveDir)

        Dim newFileWithPath As String

        ' Only files are moved. A nested folder stays behind and makes the non-recursive
        ' Directory.Delete throw, leaving the files already moved in the archive.
        For Each f In Directory.GetFiles(originalSubFolder)
            newFileWithPath = Path.Combine(archiveDir, Path.GetFileName(f))
            File.Move(f, newFileWithPath)
        Next

        Directory.Delete(originalSubFolder)

        Return archiveDir
    End Function

    ''' <summary>
    ''' Builds a name from newFileName's base name, the text after suffixIndicator in the old name,
    ''' and newFileName's extension. For example, old C:\q\inv_S01.pdf, new out.txt and indicator _S
    ''' give out01.txt.
    ''' </summary>
    Public Shared Function ConvertFileNameWithSuffix(oldFileNameWithFullPath As String, newFileName As String, suffixIndicator As String) As String
        Dim oldFileNameWithoutExt As String = IO.Path.GetFileNameWithoutExtension(oldFileNameWithFullPath)
        ' An empty suffixIndicator matches at index 0, so the whole old base name becomes the
        ' suffix.
        Dim newFileNameWithoutExt As String = IO.Path.GetFileNameWithoutExtension(newFileName)
        ' Replacing the listed characters with _ turns "<customfilename>" into "_customfilename_",
        ' which is the form searched for in the lower-cased new name.
        Dim customFileName As String = System.Text.RegularExpressions.Regex.Replace("<customfilename>", "[\/\:\*\?\""\<\>\|]", "_")
        ' declare the <suffixTobeAppend> variable.
        Dim suffixToBeAppend As String = ""
        ' check to see if the file name already contains the suffix indicator.
        If oldFileNameWithoutExt.IndexOf(suffixIndicator) >= 0 Then
            ' extract the file suffix that follows the suffix indicator
            suffixToBeAppend = oldFileNameWithoutExt.Substring(oldFileNameWithoutExt.IndexOf(suffixIndicator, 0) + suffixIndicator.Length)
        End If
        ' check whether user uses <customfilename> as a token
        If newFileName.ToLower.IndexOf(customFileName) >= 0 Then
            ' if yes then newFileName will be original overlay filename
            newFileNameWithoutExt = Path.GetFileNameWithoutExtension(oldFileNameWithFullPath)
            ' Clearing newFileName also leaves the result without an extension.
            newFileName = String.Empty
        End If
        ' Might happen if overlay is configured only with extension.  Then newFileNameWithoutExt = ".pdf"  Handle this situation here:
        ' The scenario is : <customfilename>.pdf
        If String.IsNullOrEmpty(newFileNameWithoutExt) Then
            newFileNameWithoutExt = oldFileNameWithoutExt
        End If
        ' after converting the filename with <suffixToBeAppend>, output back to delivery queue or file path.
        Return newFileNameWithoutExt & suffixToBeAppend & Path.GetExtension(newFileName)
    End Function

    ''' <summary>
    ''' File.GetAttributes throws when the path does not exist, so this only tells an existing file
    ''' from an existing folder.
    ''' </summary>
    Public Shared Function IsFolder(ByVal path As String) As Boolean
        Return (File.GetAttributes(path) And System.IO.FileAttributes.Directory) = System.IO.FileAttributes.Directory
    End Function

    Public Shared Sub WriteToFile(ByVal FileContent As String, ByVal FileName As String, Optional ByVal Append As Boolean = False)
        Try
            ' Overwrites the file unless Append is True. The writer is closed even when Write
            ' fails.
            Using sw As New StreamWriter(FileName, Append)
                sw.Write(FileContent)
            End Using
        Catch x As Exception
            MxLogger.LogError(MxLogger.LogCategory.General, MxLogger.EventId.DataError, 0, "Error writing file", Nothing, "Error writing file {0}. Exception thrown was: '{1}'", New Object() {FileName, x.Message})
            ' The failure is logged first, then rethrown with its original stack.
            Throw
        End Try
    End Sub

    Public Const ReprocessFolderName As String = "Processed"
    Public Shared Function MoveFileToProcessedDirectory(originalFilenameWithPath As String) As String
        ' The Processed folder sits beside the original file. The trailing separator does not
        ' change the combined paths.
        Dim processedDir As String = System.IO.Path.Combine(Path.GetDirectoryName(originalFilenameWithPath), ReprocessFolderName & Path.DirectorySeparatorChar)
        Directory.CreateDirectory(processedDir)
        Dim destFilePath As String = Path.Combine(processedDir, Path.GetFileName(originalFilenameWithPath))
        ' Only one uniqueness check is made. If the stamped name also exists, File.Move throws.
        CheckFileNameAndMakeUnique(destFilePath)
        File.Move(originalFilenameWithPath, destFilePath)
        Return destFilePath
    End Function

    Public Shared Sub CheckFileNameAndMakeUnique(ByRef fileNameWithPath As String)
        Dim directoryPath As String = Path.GetDirectoryName(fileNameWithPath)
        If IO.File.Exists(fileNameWithPath) Then
            ' Stamps to microseconds, so a.txt becomes a_yyyyMMdd_HHmmss_ffffff.txt. The new name
            ' is not checked again.
            Dim uniqueFilename As String = String.Format("{0}_{1}{2}", Path.GetFileNameWithoutExtension(fileNameWithPath), DateTime.Now.ToString("yyyyMMdd_HHmmss_ffffff"), Path.GetExtension(fileNameWithPath))
            fileNameWithPath = Path.Combine(directoryPath, uniqueFilename)
        End If
    End Sub
#End Region

End Class
End Namespace
