' Compresses and decompresses data in memory and on disk. DataSets (as XML with schema) and
' arbitrary objects (through XmlSerializer) are turned into bytes and passed to CompressByteArray,
' which writes them through an Xceed stream in the chosen format. The Decompress functions run
' DecompressByteArray with the same format and rebuild the value from the resulting memory stream.
' Strings can also go through the framework's GZipStream to Base64 text and back. The file
' functions build zip archives from a folder or a file list, extract an archive, or gzip files,
' and they signal failure with a False result, logging or returning the error instead of throwing.
Imports System.IO
Imports System.IO.Compression
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml.Serialization
Imports Xceed.Compression
Imports Xceed.Compression.Formats
Imports Xceed.FileSystem
Imports Xceed.Zip

Public Module mod_RENVATEC_Compression


    ''' <summary>
    ''' Reads the whole decompressed XML as text and strips the zone offset from every date-time
    ''' value, so the DataSet loads the values without an offset. A match is a date, a 'T', a time
    ''' with up to seven fraction digits, then a sign and an hh:mm offset.
    ''' </summary>
    Private Function DisableDataSetTimeZones(ByVal xmlStream As IO.MemoryStream) As IO.StringReader
        Dim rdr As New IO.StreamReader(xmlStream)
        Dim txt As String = rdr.ReadToEnd()
        Dim newXML As String = Regex.Replace(txt, "(?<DATE>\d{4}-\d{2}-\d{2})(?<TIME>T\d{2}:\d{2}:\d{2}(?:\.\d{0,7})?)(?<SIGN>[-+])(?<HOUR>\d{2}):(?<LAST>\d{2})", AddressOf GetHourOffset)
        Return New IO.StringReader(newXML)
    End Function

    ''' <summary>
    ''' Returns just the DATE and TIME groups of the match, dropping the sign and offset whatever
    ''' the local offset is.
    ''' </summary>
    Private Function GetHourOffset(m As Match) As String
        Dim tnow As DateTime = DateTime.Now
        Dim dt As DateTime = tnow.ToUniversalTime()
        Dim offst As TimeSpan = tnow - dt
        Dim sign As String = "+"
        If offst.Hours < 0 OrElse (offst.Hours = 0 AndAlso offst.Minutes < 0) Then
            sign = "-"
            offst = offst.Negate()
        End If
        Return m.Result("${DATE}${TIME}")
    End Function

    Public Function CompressDataSet(ByVal ds As DataSet, Optional ByVal Format As CompressionFormat = CompressionFormat.Standard, Optional ByVal Method As CompressionMethod = CompressionMethod.Deflated) As Byte()
        Dim str As New IO.MemoryStream
        ' The schema is written with the data so that DecompressDataSet can rebuild the tables and
        ' column types with ReadSchema.
        ds.WriteXml(str, XmlWriteMode.WriteSchema)
        Return CompressMemoryStream(str, Format, Method)
    End Function

    Public Function DecompressDataSet(ByVal CompressedData() As Byte, Optional ByVal Format As CompressionFormat = CompressionFormat.Standard, Optional ByVal disableTimeZones As Boolean = False) As DataSet
        Dim NewDS As New DataSet
        Dim TempStream As System.IO.MemoryStream = DecompressByteArray(CompressedData, Format)
        ' DecompressByteArray leaves the stream at its end, so it is rewound before reading.
        TempStream.Position = 0
        If disableTimeZones Then
            ' With disableTimeZones set, the XML is routed through DisableDataSetTimeZones first.
            NewDS.ReadXml(DisableDataSetTimeZones(TempStream), XmlReadMode.ReadSchema)
        Else
            NewDS.ReadXml(TempStream, XmlReadMode.ReadSchema)
        End If
        Return NewDS
    End Function

    ''' <summary>
    ''' Uses the framework's GZipStream, not the Xceed formats, so the output is read back with
    ''' DecompressBase64String or another GZip reader.
    ''' </summary>
    Public Function CompressStringToBase64(ByVal text As String) As String
        Dim buffer() As Byte = Encoding.UTF8.GetBytes(text)

        Using memory As New IO.MemoryStream()
            ' leaveOpen is True so the memory stream stays usable after the gzip stream is
            ' disposed; that disposal writes the last compressed block, so the bytes are taken
            ' only after End Using.
            Using gzip As New IO.Compression.GZipStream(memory, CompressionMode.Compress, True)
                gzip.Write(buffer, 0, buffer.Length)
            End Using

            memory.Position = 0
            Return Convert.ToBase64String(memory.ToArray())
        End Using
    End Function

    Public Function DecompressBase64String(ByVal compressedText As String) As String
        ' Invalid Base64 throws FormatException here; it is not caught.
        Using memory As New IO.MemoryStream(Convert.FromBase64String(compressedText))
            Dim buffer(32767) As Byte

            Using decompressedMemory As New IO.MemoryStream()
                Dim reader As IO.StreamReader
                Using gzip As New IO.Compression.GZipStream(memory, CompressionMode.Decompress)
                    ' Reads in 32 KB chunks until Read returns 0 at the end of the gzip data.
                    Dim size As Integer = gzip.Read(buffer, 0, buffer.Length)
                    Do While size > 0
                        decompressedMemory.Write(buffer, 0, size)
                        size = gzip.Read(buffer, 0, buffer.Length)
                    Loop
                End Using

                decompressedMemory.Position = 0
                ' Decodes as UTF-8, matching the encoding used by CompressStringToBase64.
                reader = New IO.StreamReader(decompressedMemory, New UTF8Encoding())
                Return reader.ReadToEnd()
            End Using
        End Using
    End Function

    Public Function DecompressString(ByVal CompressedData() As Byte, ByVal encoding As Encoding, Optional ByVal format As CompressionFormat = CompressionFormat.Standard) As String

        Dim myString As String = Nothing
        Dim tmpReader As New System.IO.BinaryReader(DecompressByteArray(CompressedData, format))
        ' Rewinds because the decompressed stream comes back positioned at its end.
        tmpReader.BaseStream.Seek(0, IO.SeekOrigin.Begin)
        ' Reads the whole stream and decodes it with the caller's encoding, which must match the
        ' one used to produce the original bytes.
        myString = encoding.GetString(tmpReader.ReadBytes(CInt(tmpReader.BaseStream.Length)))
        Return myString
    End Function

    Public Function DecompressObject(Of T As New)(ByVal CompressedData() As Byte, Optional ByVal Format As CompressionFormat = CompressionFormat.Standard) As T
        ' An instance is created only so that XmlSerializer can be built for T's runtime type; it
        ' is then replaced by the deserialized value.
        Dim NewValue As New T
        Dim Serializer As New XmlSerializer(NewValue.GetType)
        Dim TempStream As System.IO.MemoryStream = DecompressByteArray(CompressedData, Format)
        TempStream.Position = 0
        NewValue = CType(Serializer.Deserialize(TempStream), T)
        TempStream.Dispose()
        Return NewValue
    End Function

    Public Function CompressObject(Of T)(ByVal obj As T, Optional ByVal Format As CompressionFormat = CompressionFormat.Standard, Optional ByVal Method As CompressionMethod = CompressionMethod.Deflated) As Byte()
        Dim str As New IO.MemoryStream
        ' Serializes by runtime type, so a derived object is written with its own members; obj
        ' must not be Nothing, because GetType is called on it.
        Dim serializer As New XmlSerializer(obj.GetType)
        serializer.Serialize(str, obj)
        Return CompressMemoryStream(str, Format, Method)
    End Function

    Public Function CompressMemoryStream(ByVal SourceStream As IO.MemoryStream, Optional ByVal Format As CompressionFormat = CompressionFormat.Standard, Optional ByVal Method As CompressionMethod = CompressionMethod.Deflated) As Byte()
        ' ToArray copies the whole buffer regardless of Position, so callers needn't rewind after
        ' writing.
        Return CompressByteArray(SourceStream.ToArray(), Format, Method)
    End Function

    Public Function CompressByteArray(ByVal BytesToCompress() As Byte, Optional ByVal Format As CompressionFormat = CompressionFormat.Standard, Optional ByVal Method As CompressionMethod = CompressionMethod.Deflated) As Byte()
        Dim TempStream As New System.IO.MemoryStream
        Dim NewZipStream As Formats.FormattedCompressedStream

        Xceed.Compression.Formats.Licenser.LicenseKey = "YOUR-XCEED-LICENSE-KEY"
        ' Picks the container. GZip is created without Method or a level; ZLib uses Method at best
        ' compression; every other value, Standard included, uses Xceed's own format at best
        ' compression. The same Format must later be passed to DecompressByteArray.
        Select Case Format
            Case CompressionFormat.GZip
                NewZipStream = New GZipCompressedStream(TempStream)
            Case CompressionFormat.ZLib
                NewZipStream = New ZLibCompressedStream(TempStream, Method, Xceed.Compression.CompressionLevel.BestCompression)
            Case Else
                NewZipStream = New XceedCompressedStream(TempStream, Method, Xceed.Compression.CompressionLevel.BestCompression)
        End Select
        NewZipStream.Write(BytesToCompress, 0, BytesToCompress.Length)
        ' Close finishes the compressed data; ToArray is read afterwards, which a MemoryStream
        ' allows even once closed.
        NewZipStream.Close()
        Return TempStream.ToArray

    End Function 'CompressByteArray

    Public Function CompressByteArrayStandard(ByVal BytesToCompress() As Byte) As Byte()
        Return CompressByteArray(BytesToCompress, CompressionFormat.Standard, CompressionMethod.Deflated)
    End Function 'CompressByteArrayStandard

    ''' <summary>
    ''' Returns a new memory stream that the caller owns, positioned at the end of the decompressed
    ''' data.
    ''' </summary>
    Public Function DecompressByteArray(ByVal CompressedData() As Byte, Optional ByVal Format As CompressionFormat = CompressionFormat.Standard) As IO.MemoryStream
        Dim TempStream As New IO.MemoryStream
        Dim CompressedStream As New IO.MemoryStream(CompressedData)
        Dim DecompressBuffer(32768) As Byte
        Dim BytesRead As Integer = 0

        Xceed.Compression.Formats.Licenser.LicenseKey = "YOUR-XCEED-LICENSE-KEY"
        ' An empty input skips decompression and yields an empty stream.
        If CompressedData.Length > 0 Then
            Select Case Format
                Case CompressionFormat.GZip
                    Dim NewZipStream As New GZipCompressedStream(CompressedStream)
                    ' Each branch drains its stream in buffer-sized chunks until Read returns 0.
                    BytesRead = NewZipStream.Read(DecompressBuffer, 0, DecompressBuffer.Length)
                    Do While BytesRead > 0
                        TempStream.Write(DecompressBuffer, 0, BytesRead)
                        BytesRead = NewZipStream.Read(DecompressBuffer, 0, DecompressBuffer.Length)
                    Loop
                    NewZipStream.Close()
                Case CompressionFormat.ZLib
                    Dim NewZipStream As New ZLibCompressedStream(CompressedStream)
                    BytesRead = NewZipStream.Read(DecompressBuffer, 0, DecompressBuffer.Length)
                    Do While BytesRead > 0
                        TempStream.Write(DecompressBuffer, 0, BytesRead)
                        BytesRead = NewZipStream.Read(DecompressBuffer, 0, DecompressBuffer.Length)
                    Loop
                    NewZipStream.Close()
                Case Else
                    Dim NewZipStream As New XceedCompressedStream(CompressedStream)
                    BytesRead = NewZipStream.Read(DecompressBuffer, 0, DecompressBuffer.Length)
                    Do While BytesRead > 0
                        TempStream.Write(DecompressBuffer, 0, BytesRead)
                        BytesRead = NewZipStream.Read(DecompressBuffer, 0, DecompressBuffer.Length)
                    Loop
                    NewZipStream.Close()
            End Select
        End If
        Return TempStream
    End Function

    Public Function DecompressByteArrayStandard(ByVal CompressedData() As Byte) As Byte()
        ' Read the stream into the OleObject
        Using memoryData As IO.MemoryStream = DecompressByteArray(CompressedData, CompressionFormat.Standard)
            ' ToArray runs before the Using block disposes the stream.
            Return memoryData.ToArray()
        End Using
    End Function 'DecompressByteArrayStandard

    ''' <summary>
    ''' Returns True on success. On a missing archive or any exception, it returns False with the
    ''' reason in ErrorMessage, so nothing is thrown to the caller.
    ''' </summary>
    Public Function ExtractZip(ByVal zipFilename As String, ByVal destFolder As String, ByRef ErrorMessage As String, Optional ByVal fileMask As String = "*.*", Optional ByVal password As String = "") As Boolean
        Dim Result As Boolean = False
        ErrorMessage = String.Empty
        Try
            Xceed.Zip.Licenser.LicenseKey = "YOUR-XCEED-LICENSE-KEY"
            Dim flZip As New DiskFile(zipFilename)
            If flZip.Exists Then
                Dim archive As New ZipArchive(flZip)
                ' Applied to entries that need decrypting; the default is empty.
                archive.DefaultDecryptionPassword = password
                ' Copy all the files from the archive (including subdirectories) to the current
                ' working directory, overwriting any existing files.
                Dim folderDest As New DiskFolder(destFolder)
                ' fileMask limits which entries are copied, and the default of *.* takes every
                ' name.
                archive.CopyFilesTo(folderDest, True, True, fileMask)
                Result = True
            Else
                Result = False
                ErrorMessage = "The specified zip file does not exist."
            End If
        Catch ex As Exception
            Result = False
            ErrorMessage = ex.Message
        End Try
        Return Result
    End Function

    Public Function CompressFilesInDirectory(ByVal sourceDirectory As String, ByVal destinationDirectory As String,
                                             ByVal destinationFileName As String, ByVal recursive As Boolean,
                                             ByVal replace As Boolean) As Boolean

        Try
            Xceed.Zip.Licenser.LicenseKey = "YOUR-XCEED-LICENSE-KEY"
            ' CreateDirectory does nothing when the folder already exists.
            Directory.CreateDirectory(destinationDirectory)
            Dim sourceFolder As New Xceed.FileSystem.DiskFolder(sourceDirectory)
            Dim zipFile As New Xceed.FileSystem.DiskFile(Path.Combine(destinationDirectory, destinationFileName))
            Dim archive As New Xceed.Zip.ZipArchive(zipFile)

            ' recursive controls whether subfolders are included, and replace whether existing
            ' entries in the archive are overwritten.
            sourceFolder.CopyFilesTo(archive, recursive, replace)

            Return True

        Catch ex As Exception
            ' Failures are written to the Windows event log and reported as False, not rethrown.
            EventLog.WriteEntry("MxGeneric", String.Format("File Compression Failed. Exception thrown was: '{0}'", ex.Message), EventLogEntryType.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Keys of fileNames are source paths and values are the names wanted inside the archive. The
    ''' function works in two passes: first each accepted file is added under its own file name,
    ''' then each entry with a non-empty target name is renamed. An empty or Nothing target name
    ''' keeps the source file name.
    ''' </summary>
    Public Function CompressFiles(ByVal fileNames As Dictionary(Of String, String),
                                  ByVal destinationDirectory As String,
                                  ByVal destinationFileName As String,
                                  ByVal replace As Boolean,
                                  Optional ByVal includeEmptyFiles As Boolean = True,
                                  Optional ByVal renameUnique As Boolean = True,
                                  Optional ByVal addZipFilelist As Boolean = True
                                  ) As Boolean

        Try
            Xceed.Zip.Licenser.LicenseKey = "YOUR-XCEED-LICENSE-KEY"
            Directory.CreateDirectory(destinationDirectory)
            Dim fullZipFilename As String = Path.Combine(destinationDirectory, destinationFileName)
            Dim zipFile As ZipArchive = New ZipArchive(New DiskFile(fullZipFilename))
            Dim zipEmpty As Boolean = True
            For Each myKey As String In fileNames.Keys
                Dim sourceFile As New DiskFile(myKey)
                ' With includeEmptyFiles False, zero-byte files are left out; the second pass
                ' repeats this test so that it renames only what was added.
                If includeEmptyFiles OrElse sourceFile.Size > 0 Then
                    sourceFile.CopyTo(zipFile, replace)
                    zipEmpty = False
                End If
            Next

            ' If no file was added, including when fileNames is empty, the archive path gets an
            ' empty text file instead.
            If Not zipEmpty Then
                For Each myKey As String In fileNames.Keys
                    Dim relFilename As String = fileNames(myKey)
                    ' Only files copied into the archive above are renamed.
                    If Not String.IsNullOrEmpty(relFilename) AndAlso (includeEmptyFiles OrElse New DiskFile(myKey).Size > 0) Then
                        ' The target name goes through General.EliminateInvalidCharForFileName
                        ' with "_", and its extension is then replaced by the source file's:
                        ' source 'a.csv' with target 'Report.txt' becomes 'Report.csv'.
                        Dim baseFilename As String = Path.GetFileNameWithoutExtension(General.EliminateInvalidCharForFileName(relFilename, "_"))
                        relFilename = baseFilename & Path.GetExtension(myKey)
                        ' Only top-level entries are listed, and names are collected only when
                        ' addZipFilelist is True. When it is False, the list stays empty and no
                        ' name clash is detected.
                        Dim zipItems() As FileSystemItem = zipFile.GetItems(False)
                        Dim uniqueFilelist As New List(Of String)
                        If addZipFilelist Then
                            ' adding filelist as part of zip file to allow easier analysis of zip contents
                            For Each zipItem As FileSystemItem In zipItems
                                uniqueFilelist.Add(zipItem.Name)
                            Next
                        End If
                        If renameUnique Then
                            Dim i As Integer = 1
                            ' Appends _1, _2 and so on until the name is free. The list still
                            ' holds the file's own entry, so a target equal to the source name,
                            ' such as 'x.csv' for source 'x.csv', becomes 'x_1.csv'.
                            Do While uniqueFilelist.Contains(relFilename)
                                relFilename = String.Format("{0}_{1}{2}", baseFilename, i, Path.GetExtension(myKey))
                                i += 1
                            Loop
                        Else
                            ' Without unique renaming, a clashing entry is deleted and the source
                            ' file is copied in again; the archive object is then recreated from
                            ' the file on disk before the rename lookup.
                            If uniqueFilelist.Contains(relFilename) Then
                                ' will overwrite existing files if used by more than one file type
                                Dim existingFile As AbstractFile = zipFile.GetFile(relFilename)
                                existingFile.Delete()
                                Dim newFile As New DiskFile(myKey)
                                If includeEmptyFiles OrElse newFile.Size > 0 Then
                                    newFile.CopyTo(zipFile, replace)
                                End If
                                zipFile = New ZipArchive(New DiskFile(fullZipFilename))
                            End If
                        End If
                        ' rename the file in the compressed archive to the new name
                        Dim fileToRename As AbstractFile = zipFile.GetFile(Path.GetFileName(myKey))
                        fileToRename.Name = relFilename
                    End If
                Next

            Else
                File.WriteAllText(fullZipFilename, "") ' use empty txt file if all files are empty
            End If

            Return True

        Catch ex As Exception
            ' Errors are logged through MxLogger, with the exception as the format argument, and
            ' reported as False.
            MxLogger.LogError(MxLogger.LogCategory.General, MxLogger.EventId.Service, 0, "File compression failed", Nothing, "File Compression Failed. Exception thrown was: '{0}'", ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Every input is written to the same output path. With replace False, only the first file is
    ''' written if the output did not exist. With replace True, each file replaces the same output,
    ''' so only the last one is kept.
    ''' </summary>
    Public Function GZipCompressFiles(ByVal fileNames As Dictionary(Of String, String),
                                  ByVal destinationDirectory As String,
                                  ByVal destinationFileName As String,
                                  ByVal replace As Boolean,
                                  Optional ByVal includeEmptyFiles As Boolean = True
                                  ) As Boolean
        Try
            Xceed.Zip.Licenser.LicenseKey = "YOUR-XCEED-LICENSE-KEY"
            Directory.CreateDirectory(destinationDirectory)
            Dim fullZipFilename As String = Path.Combine(destinationDirectory, destinationFileName)

            For Each myKey As String In fileNames.Keys

                Dim sourceFile As New DiskFile(myKey)
                ' Zero-byte files are skipped first when includeEmptyFiles is False, so with
                ' replace False the first non-empty file is the one written.
                If Not includeEmptyFiles AndAlso sourceFile.Size = 0 Then
                    Continue For
                ElseIf Not replace AndAlso File.Exists(fullZipFilename) Then
                    Continue For
                End If
                Using compressFileStream As Stream = File.OpenRead(myKey)
                    Using outFileStream As Stream = File.Create(fullZipFilename)
                        Using zipFileStream As GZipCompressedStream = New GZipCompressedStream(outFileStream)
                            ' The Using blocks dispose innermost first, so the gzip stream is
                            ' finished before the output file is closed.
                            compressFileStream.CopyTo(zipFileStream)
                            zipFileStream.Flush()
                        End Using
                    End Using
                End Using
            Next

            Return True

        Catch ex As Exception
            MxLogger.LogError(MxLogger.LogCategory.General, MxLogger.EventId.Service, 0, "GZip File compression failed", Nothing, "GZip File Compression Failed. Exception thrown was: '{0}'", ex)
            Return False
        End Try
    End Function

End Module
