' Imports POS export XML files from one input folder and hands their sale, event and
' sales-statistics data to database routines, one file per database transaction. ImportXmlData
' drives each run: it lists and sorts the files, checks that the dated Archive and Errors folders
' can be created and written, and stops if GetEntityId leaves EntityId at zero or below. Each file
' is then opened with DBOpen, parsed by ProcessXmlFile into the shared SaleEvent or SaleStats
' fields, moved to the archive or error tree and closed with DBClose. Last,
' MarkSOSTimedSuccessReadyToSend runs and dated archive folders past the retention period are
' pruned.
Imports System.Array
Imports System.ComponentModel
Imports System.IO
Imports System.Threading.Thread
Imports System.Windows.Forms.Application
Imports System.Xml
Imports Brinofen.BusinessObjects.LiveLink
Imports Brinofen.Common.Data
Imports Brinofen.LiveLink.Interface
Imports Brinofen.POS.Common
Imports Brinofen.Services.LiveLink
Imports RENVATEC.Utilities.RENVATECUtils

Namespace MxCompris

    Partial Public Class Compris

#Region "Constants"
        ' Synchronization flag definitions.
        Private Const Synced_Temporary As Integer = 100
        Private Const Synced_Temporary_Success As Integer = 99
        Private Const Synced_Error As Integer = 10
        Private Const Synced_ReadyToSend As Integer = 0
        Private Const Synced_LiveLink_Sent As Integer = 1

        Private Const BusinessDateLength As Int16 = 8
#End Region

        ' Sales data.
        Protected Sale As SaleDetail
        ''' <summary>
        ''' Each of these is replaced with a new object for every matching element, so nothing
        ''' carries over from the previous event or statistics block.
        ''' </summary>
        Private SaleEvent As SaleEventDetail
        Private SaleStats As SaleStatsDetail

        ''' <summary>
        ''' Reset to zero at the start of each ImportXmlData run and incremented for every file
        ''' attempted, so files sent to the error folder are counted too.
        ''' </summary>
        Private _processedFileCount As Integer

        Public ReadOnly Property ProcessedFileCount As Integer
            Get
                Return _processedFileCount
            End Get
        End Property

        ''' <summary>
        ''' Derived classes can override this to pick a different configured field; the base class
        ''' returns the configured PLU code id field.
        ''' </summary>
        Protected Overridable ReadOnly Property NounFieldToMapToId As String
            Get
                Return LiveLinkConfiguration.ComprisSalesItemPLUCodeIdField
            End Get
        End Property

        ' Current XML data being processed.
        Private XmlDoc As XmlDocument
        ''' <summary>
        ''' Filled by GetXmlFileList in XmlFileComparer order; XmlFileIndex walks it from zero
        ''' during ImportXmlData.
        ''' </summary>
        Private XmlFileList() As FileInfo
        Private XmlFileIndex As Integer = 0

        ' File and directory details.
        Public XmlFilePath As String
        ''' <summary>
        ''' The constructor sets both to fixed subfolders of the input path, so a caller that
        ''' changes XmlFilePath afterwards must also reset these.
        ''' </summary>
        Public XmlFileErrorPath As String
        Public XmlFileArchivePath As String

        Public XmlFileName As String

        ''' <summary>
        ''' Passed through Path.GetFileName before use, so only the file-name pattern counts and any
        ''' folder part is dropped.
        ''' </summary>
        Public XmlFileMask As String = "*.xml"
        ''' <summary>
        ''' With Archive False, ArchiveXmlFile moves nothing and reports success, so processed files
        ''' stay in the input folder; Delete is read only by DeleteXmlFile.
        ''' </summary>
        Public Archive As Boolean = True
        Public Delete As Boolean = False

        ' Days before archived files are deleted.
        Private DaysBeforeObsolete As Integer

        ' Entity status variables.
        Private Shared EntityId As Long
        ''' <summary>
        ''' ProcessXmlFile resets these three to zero for each file, while the shared EntityId above
        ''' is set by GetEntityId and must be above zero before any file is processed.
        ''' </summary>
        Private TransactionId As Long
        Private TransactionVersion As Integer
        Private SequenceNo As Integer = 0
        Private StoreId As Integer
        Private CheckId As Integer

        ' Database connection and transaction details.
        Private DBConnectionString As String
        ''' <summary>
        ''' The connection object is created once by the constructor; a transaction is opened and
        ''' closed around each file by DBOpen and DBClose, and Dispose releases both.
        ''' </summary>
        Private DBFactory As IDbFactory
        Private DBConnection As IDbConnection
        Private DBTransaction As IDbTransaction

        ''' <summary>
        ''' Read from configuration only once, in the constructor, so a changed setting takes effect
        ''' only for a new instance.
        ''' </summary>
        Private ApplyMealDealCombo As Boolean
        Private UseMealDealPrice As Boolean
        Private ProcessMealDealAsSalesItem As Boolean
        Private ApplyMealDealDiscountAsComboItem As Boolean


        ''' <summary>
        ''' Derives the working folders from FilePath, reads the meal-deal and service-type
        ''' settings, and creates the connection object that every later database step uses.
        ''' </summary>
        Public Sub New(ByVal ConnectionString As String, ByVal FilePath As String,
            ByVal DbFactory As Brinofen.Common.Data.IDbFactory, Optional ByVal DaysBeforeArchivesObsolete As Integer = 30)

            ' Setup XML data paths.
            XmlFilePath = FilePath
            ' For an input path of C:\Pos this gives C:\Pos\Archive and C:\Pos\Errors.
            XmlFileArchivePath = Path.Combine(FilePath, "Archive")
            XmlFileErrorPath = Path.Combine(FilePath, "Errors")

            DaysBeforeObsolete = DaysBeforeArchivesObsolete

            ApplyMealDealCombo = LiveLinkConfiguration.ComprisApplyMealDealCombo()
            UseMealDealPrice = LiveLinkConfiguration.ComprisUseMealDealPrice()
            ProcessMealDealAsSalesItem = LiveLinkConfiguration.ComprisProcessMealDealAsSalesItem()
            ApplyMealDealDiscountAsComboItem = LiveLinkConfiguration.ComprisApplyMealDealDiscountAsComboItem()

            PrepareServiceTypeMappings(LiveLinkConfiguration.ComprisServiceTypeMappings)

            ' Open a database connection.
            DBConnectionString = ConnectionString
            Me.DBFactory = DbFactory
            DBConnection = DbFactory.CreateConnection(DBConnectionString)

        End Sub

        ''' <summary>
        ''' Releases the transaction before the connection it belongs to; any exception is logged
        ''' and not rethrown, so calling this never throws.
        ''' </summary>
        Public Sub Dispose()

            ' Try and dispose of the database connection
            Try
                If Not DBTransaction Is Nothing Then
                    DBTransaction.Dispose()
                End If

                If Not DBConnection Is Nothing Then
                    DBConnection.Dispose()
                End If

            Catch ex As Exception

                AlertAndLogEvent(EventLogEntryType.Error, "Exception: [Dispose] - Exception while disposing of Compris class :- " & ex.Message)

            End Try

        End Sub

        ''' <summary>
        ''' Returns False only if the file list cannot be read, the output folders cannot be
        ''' prepared or there is no entity id; a single file that fails goes to the error folder and
        ''' is reported through POSHelper.OnError, and the run still returns True.
        ''' </summary>
        Public Function ImportXmlData() As Boolean
            Dim retVal As Boolean

            ' Retrieve a list of XML files to process.
            If GetXmlFileList() Then

                ' Check if can create directory and access it
                If CheckDirectoryPermission() = False Then
                    ' This check runs before any file is opened, so on failure every file stays in
                    ' the input folder for the next run.
                    Return False
                End If

                ' Get the EntityID
                GetEntityId()

                ' Check the connectivity, if disconnected don't process any file
                If EntityId <= 0 Then
                    ' No files have been touched yet, so they are all picked up again on a later
                    ' run.
                    Return False
                End If

                ' Start the processing.
                _processedFileCount = 0
                XmlFileIndex = 0
                While XmlFileIndex < XmlFileList.Length

                    ' Open a DB connection and transaction.
                    DBOpen()

                    ' Read the current file.
                    Dim fileProcessed As Boolean = False

                    ' A False result, including one caused by malformed XML, moves the file under
                    ' the Errors folder instead of the Archive folder.
                    If Not ProcessXmlFile(XmlFileList(XmlFileIndex)) Then

                        ' Error processing the file.
                        ArchiveXmlFile(XmlFileList(XmlFileIndex), XmlFileErrorPath)

                        POSHelper.OnError(EntityId, "Compris POS Data Process Error",
                            String.Format("Failed to Process file {0}. The file was moved to the error folder.", XmlFileList(XmlFileIndex).FullName), String.Empty)

                        fileProcessed = False

                    Else

                        ' Successful process, archive the file.
                        ArchiveXmlFile(XmlFileList(XmlFileIndex), XmlFileArchivePath)
                        fileProcessed = True

                    End If

                    ' Lets the Windows Forms message loop run between files so the host stays
                    ' responsive during long imports.
                    DoEvents()

                    ' Process the next file.
                    XmlFileIndex += 1

                    ' The file has already been moved by this point; the success flag tells
                    ' DBClose how this file's processing ended.
                    DBClose(fileProcessed)
                    Sleep(5)
                    DoEvents()

                    _processedFileCount += 1

                End While

                ' Mark timed SOSs as ready to send.
                MarkSOSTimedSuccessReadyToSend()

                ' Delete any archived XML files that are older than the retention period
                DeleteArchivedXmlFiles(XmlFileArchivePath)
                ' Both trees use the same retention period.
                DeleteArchivedXmlFiles(XmlFileErrorPath)

                retVal = True

            Else

                ' Failed to retrieve the list of files.
                retVal = False

            End If

            Return retVal

        End Function

        ''' <summary>
        ''' Builds XmlFileList from XmlFilePath and XmlFileMask; returns False and logs an error if
        ''' the path is empty or the folder is missing.
        ''' </summary>
        Private Function GetXmlFileList() As Boolean

            ' In Visual Basic an unset string also equals String.Empty, so this catches Nothing as
            ' well.
            If XmlFilePath = String.Empty Then

                ' Path not setup.
                AlertAndLogEvent(EventLogEntryType.Error, "Error: Directory for XML data not set.")
                Return False
            End If

            ' Verify the data path ends on the directory separator.
            If Not XmlFilePath.EndsWith(Path.DirectorySeparatorChar) Then
                ' The trailing separator matters for Path.GetDirectoryName below: C:\Pos\ yields
                ' C:\Pos, whereas C:\Pos without it would yield C:\. The public field keeps the
                ' changed value.
                XmlFilePath += Path.DirectorySeparatorChar
            End If

            ' Verify the path exists.
            If Not Directory.Exists(XmlFilePath) Then

                ' Invalid directory.
                AlertAndLogEvent(EventLogEntryType.Error, "Error: Directory containing XML data doesn't exist [{0}].", XmlFilePath)
                Return False

            End If

            ' Get the list of XML files to process.
            XmlFileList = (New DirectoryInfo(Path.GetDirectoryName(XmlFilePath))).GetFiles(Path.GetFileName(XmlFileMask))

            Dim fileComparer As New XmlFileComparer()
            ' XmlFileComparer sets the order in which files are processed.
            Sort(XmlFileList, fileComparer)

            Return True

        End Function

        ''' <summary>
        ''' Removes dated subfolders named yyyyMMdd directly under archivePath once they are older
        ''' than the retention period; each folder is deleted together with its hour subfolders.
        ''' </summary>
        Private Function DeleteArchivedXmlFiles(ByVal archivePath As String) As Boolean

            If (String.IsNullOrEmpty(archivePath)) OrElse (Not Directory.Exists(archivePath)) Then
                Return False
            End If

            ' Check if we have to delete the XML files on the Archive folder
            If DaysBeforeObsolete <= 0 Then
                Return False
            End If

            ' Round-tripping through a short date string drops the time of day, so the cutoff is
            ' midnight. With 30 days, a folder dated exactly 30 days back equals the cutoff and is
            ' kept by the strict comparison below, while one 31 days back is deleted.
            Dim checkFromDate As Date = CDate(DateTime.Now.AddDays(-DaysBeforeObsolete).ToShortDateString())

            ' Adding a separator and then taking the directory name gives archivePath itself, with
            ' or without a trailing separator on the input.
            For Each DirInfo As DirectoryInfo In (New DirectoryInfo(Path.GetDirectoryName(archivePath & Path.DirectorySeparatorChar))).GetDirectories()

                Try
                    ' Try and convert the string directory name into a date.
                    If Not IsNumeric(DirInfo.Name) Then
                        Continue For
                    End If

                    Dim archivedDate As DateTime = DateTime.ParseExact(DirInfo.Name, "yyyyMMdd", Nothing)

                    ' Delete if this is older than the current date - the date obsolete.
                    If DateTime.Compare(archivedDate, checkFromDate) < 0 Then

                        ' Delete the directory and it's contents.
                        DirInfo.Delete(True)

                    End If

                    DoEvents()

                Catch ex As Exception

                    ' An error on one folder, such as a locked file, is logged and the remaining
                    ' folders are still checked.
                    AlertAndLogEvent(EventLogEntryType.Error, "Exception: Deleting old archive directory:[{0}]{1}{1}Exception: {2}", DirInfo.FullName, vbCrLf, ex.ToString)

                End Try

            Next

            Return True

        End Function

        ''' <summary>
        ''' Moves the file into ArchivePath\yyyyMMdd\HH\ under a new name built by
        ''' CreateArchiveFileName. Returns False when the path is empty, the folder could not be
        ''' made or the move throws, for example when the target name already exists.
        ''' </summary>
        Private Function ArchiveXmlFile(ByVal XmlFile As FileInfo, ByVal ArchivePath As String) As Boolean
            Dim retVal As Boolean

            If ArchivePath = String.Empty Then

                ' No archive path - don't do anything.
                Return False

            End If

            ' Assume success.
            retVal = True

            If Archive Then

                Try

                    ' Make an archive directory.
                    Dim createdArchivePath As String = CreateDateTimeDirStructure(ArchivePath)

                    ' Create the new archive file name.
                    Dim archiveFile As String = RENVATEC.Utilities.RENVATECUtils.ManageFiles.CreateArchiveFileName(XmlFile.Name, ManageFiles.ArchiveFileNameStyle.DateTimeWithMilliseconds)

                    ' Move the file.
                    If createdArchivePath <> String.Empty Then
                        File.Move(XmlFile.FullName, Path.Combine(createdArchivePath, archiveFile))
                    Else

                        ' An empty path here means CreateDateTimeDirStructure failed and has
                        ' already logged why.
                        AlertAndLogEvent(EventLogEntryType.Warning, "Error: [ArchiveXmlFile] - Failed to archive file:[" & XmlFile.FullName & "]")
                        retVal = False

                    End If

                Catch ex As Exception

                    ' Log any exception.
                    retVal = False
                    AlertAndLogEvent(EventLogEntryType.Error, "Exception: [ArchiveXmlFile] - " & ex.Message)

                End Try

            End If

            Return retVal

        End Function

        ''' <summary>
        ''' Returns FilePath plus the current date and hour folders, ending in a separator, creating
        ''' them if needed; returns an empty string on any error.
        ''' </summary>
        Private Function CreateDateTimeDirStructure(ByVal FilePath As String) As String
            Try
                ' Make a dated subdirectory.
                FilePath = System.IO.Path.Combine(FilePath, DateTime.Now.ToString("yyyyMMdd\\HH\\").Replace("\"c, Path.DirectorySeparatorChar))
                If Not Directory.Exists(FilePath) Then
                    ' CreateDirectory also creates any missing parent folders, such as the date
                    ' folder.
                    Directory.CreateDirectory(FilePath)
                End If

            Catch ex As Exception

                FilePath = String.Empty
                AlertAndLogEvent(EventLogEntryType.Error, "Exception: [CreateDateTimeDirStructure] - " & ex.Message)

            End Try

            Return FilePath

        End Function

        ''' <summary>
        ''' Returns False only when the delete throws; with Delete off it does nothing and returns
        ''' True.
        ''' </summary>
        Private Function DeleteXmlFile(ByVal XmlFile As FileInfo) As Boolean
            Dim retVal As Boolean = True

            Try
                ' Only delete if the flag is set.
                If Delete Then
                    XmlFile.Delete()
                End If

            Catch ex As Exception

                retVal = False
                AlertAndLogEvent(EventLogEntryType.Error, "Exception: [DeleteXmlFile] - " & ex.Message)
            End Try

            Return retVal
        End Function

        ''' <summary>
        ''' Loads the whole file and sends each top-level node to its handler by name, stopping at
        ''' the first handler that fails; any exception, including a load failure, makes the result
        ''' False.
        ''' </summary>
        Private Function ProcessXmlFile(ByVal XmlFile As FileInfo) As Boolean
            Dim retVal As Boolean = True

            Try
                ' Open the XML data.
                XmlDoc = New XmlDocument()
                XmlDoc.Load(XmlFile.FullName)

                ' Initialize some details.
                TransactionId = 0
                TransactionVersion = 0
                SequenceNo = 0

                ' Loop through all root elements.
                For Each XmlElem As XmlNode In XmlDoc.ChildNodes
                    ' Other node names, such as the XML declaration, comments or unknown roots,
                    ' fall through, so a file with none of these three elements still counts as
                    ' processed.
                    Select Case XmlElem.Name

                        ' SALES
                        Case "sale"
                            ' Process a sale element.
                            If Not ProcessSale(XmlElem) Then
                                retVal = False
                                Exit For
                            End If

                        ' EVENTS
                        Case "event"
                            ' Process a event element.
                            If Not ProcessEvent(XmlElem) Then
                                retVal = False
                                Exit For
                            End If

                        ' STATS
                        Case "sales-statistics"
                            If Not ProcessSalesStatistics(XmlElem) Then
                                retVal = False
                                Exit For
                            End If

                    End Select
                Next

            Catch ex As Exception

                retVal = False
                AlertAndLogEvent(EventLogEntryType.Error, "Exception: [ProcessXmlFile] - " & ex.Message)

            End Try

            Return retVal

        End Function

        ''' <summary>
        ''' Creates the current hour folders in both the archive and error trees and then tests
        ''' write access on each; returns False if either step fails.
        ''' </summary>
        Private Function CheckDirectoryPermission() As Boolean
            Dim retVal As Boolean = True
            ' Both folders are created, or attempted, before either result is checked.
            Dim dirPaths() As String = {CreateDateTimeDirStructure(XmlFileArchivePath),
                                        CreateDateTimeDirStructure(XmlFileErrorPath)}

            If dirPaths(0) = String.Empty Or dirPaths(1) = String.Empty Then
                ' No archive path - don't do anything.
                AlertAndLogEvent(EventLogEntryType.Error, "Error: Unable to process XML files - directory could not be created")
                Return False
            End If

            For Each _path As String In dirPaths
                Dim di As New DirectoryInfo(_path)
                If Directory.Exists(_path) Then

                    Try
                        ' Update the folder modified date
                        Directory.SetLastWriteTime(di.FullName, di.LastWriteTime)
                    Catch ex As UnauthorizedAccessException
                        retVal = False
                        AlertAndLogEvent(EventLogEntryType.Error, "Error: Unable to process XML files - no write access on directory " & _path)
                    Catch ex As Exception
                        retVal = False
                        AlertAndLogEvent(EventLogEntryType.Error, "Error: Unable to process XML files - error creating directory " & _path)
                        AlertAndLogEvent(EventLogEntryType.Error, "Exception: " + ex.Message)
                    End Try

                End If
            Next

            Return retVal
        End Function

        ''' <summary>
        ''' Fills a new SaleStats from the child elements in whatever order they appear;
        ''' unrecognised children are ignored, and the first child that cannot be read stops the
        ''' loop.
        ''' </summary>
        Private Function ProcessSalesStatistics(ByVal XmlElem As XmlNode) As Boolean
            Dim retVal As Boolean = True

            Try

                ' Make new sale statistics
                SaleStats = New SaleStatsDetail

                For Each SubElem As XmlNode In XmlElem.ChildNodes
                    Select Case SubElem.Name
                        Case "store-id"
                            If Not GetXmlChildValue(SubElem, SaleStats.StoreId, "") Then
                                retVal = False
                                Exit For
                            End If

                        Case "terminal-id"
                            If Not GetXmlChildValue(SubElem, SaleStats.TerminalId, 0) Then
                                retVal = False
                                Exit For
                            End If

                        Case "terminal-name"
                            If Not GetXmlChildValue(SubElem, SaleStats.TerminalName, "") Then
                                retVal = False
                                Exit For
                            End If

                        Case "time"
                            ' No default is passed for time, so a different GetXmlChildValue
                            ' overload handles it than for the other fields.
                            If Not GetXmlChildValue(SubElem, SaleStats.Time) Then
                                retVal = False
                                Exit For
                            End If

                        Case "date"
                            If Not GetXmlChildValue(SubElem, SaleStats.SaleDate, "") Then
                                retVal = False
                                Exit For
                            End If

                        Case "business-date"
                            If Not GetXmlChildValue(SubElem, SaleStats.BusinessDate, "") Then
                                retVal = False
                                Exit For
                            End If

                        Case "transaction-id"
                            If Not GetXmlChildValue(SubElem, SaleStats.TransactionId, 0) Then
                                retVal = False
                                Exit For
                            End If

                        Case "operator"
                            If Not ProcessSaleOperator(SubElem, SaleStats.Operator) Then
                                retVal = False
                                Exit For
                            End If

                        Case "security-operator"
                            If Not ProcessSaleOperator(SubElem, SaleStats.SecurityOperator) Then
                                retVal = False
                                Exit For
                            End If

                        Case "statistic"
                            ' Each statistic child is parsed separately and appended to
                            ' SaleStats.Statistics, so a block can hold any number of them.
                            If Not ProcessStatistic(SubElem, SaleStats) Then
                                retVal = False
                                Exit For
                            End If
                    End Select
                Next

                ' Add to the DB.
                If Not AddStatistics() Then
                    retVal = False
                End If

            Catch ex As Exception

                retVal = False
                AlertAndLogEvent(EventLogEntryType.Error, "Exception: [ProcessSalesStatistics] - " & ex.Message)

            End Try

            Return retVal
        End Function

        ''' <summary>
        ''' Builds one SaleStatistic from the element's attributes and children and appends it to
        ''' the SaleStats passed in, which is the shared field when called from
        ''' ProcessSalesStatistics.
        ''' </summary>
        Private Function ProcessStatistic(ByVal XmlElem As XmlNode, ByVal SaleStats As SaleStatsDetail) As Boolean
            Dim retVal As Boolean = True

            Try

                Dim statistic As New SaleStatistic

                ' Check for the Statistic type
                GetXmlAttribute(XmlElem, "type", statistic.Type, "")
                GetXmlAttribute(XmlElem, "cashier", statistic.Cashier, False)
                GetXmlAttribute(XmlElem, "till", statistic.Till, False)
                GetXmlAttribute(XmlElem, "day", statistic.Day, False)
                GetXmlAttribute(XmlElem, "week", statistic.Week, False)
                GetXmlAttribute(XmlElem, "period", statistic.Period, False)

                For Each SubElem As XmlNode In XmlElem.ChildNodes
                    Select Case SubElem.Name
                        Case "category"
                            If Not GetXmlChildValue(SubElem, statistic.Category, "") Then
                                retVal = False
                                Exit For
                            End If

                        Case "name"
                            If Not GetXmlChildValue(SubElem, statistic.Name, "") Then
                                retVal = False
                                Exit For
                            End If

                        Case "quantity"
                            If Not GetXmlChildValue(SubElem, statistic.Quantity, 0) Then
                                retVal = False
                                Exit For
                            End If

                        Case "amount"
                            If Not GetXmlChildValue(SubElem, statistic.Amount, 0.0) Then
                                retVal = False
                                Exit For
                            End If

                        Case "stat-id"
                            If Not GetXmlChildValue(SubElem, statistic.StatId, 0) Then
                                retVal = False
                                Exit For
                            End If

                    End Select

                Next

                ' An exact name match marks the whole statistics block as an opening statistic.
                If statistic.Name = "forever-opening" Then
                    SaleStats.OpeningStatistic = True
                End If

                ' Add the Statistic to the SaleStats
                SaleStats.Statistics.Add(statistic)

            Catch ex As Exception

                retVal = False
                AlertAndLogEvent(EventLogEntryType.Error, "Exception: [ProcessStatistic] - " & ex.Message)

            End Try

            Return retVal
        End Function


        ''' <summary>
        ''' Fills a new SaleEvent from the element's source attribute and its children, then saves
        ''' it with AddEvent; returns False if a child cannot be read, the save fails or an
        ''' exception occurs.
        ''' </summary>
        Private Function ProcessEvent(ByVal XmlElem As XmlNode) As Boolean
            Dim retVal As Boolean = True

            Try

                ' Made a new event
                SaleEvent = New SaleEventDetail

                ' Get the Event source
                GetXmlAttribute(XmlElem, "source", SaleEvent.Source, "")

                ' Loop through the child event elements
                For Each SubElem As XmlNode In XmlElem.ChildNodes
                    Select Case SubElem.Name
                        Case "store-id"
                            If Not GetXmlChildValue(SubElem, SaleEvent.StoreId, "") Then
                                retVal = False
                                Exit For
                            End If

                        Case "terminal-id"
                            If Not GetXmlChildValue(SubElem, SaleEvent.TerminalId, 0) Then
                                retVal = False
                                Exit For
                            End If

                        Case "terminal-name"
                            If Not GetXmlChildValue(SubElem, SaleEvent.TerminalName, "") Then
                                retVal = False
                                Exit For
                            End If

                        Case "time"
                            If Not GetXmlChildValue(SubElem, SaleEvent.Time) Then
                                retVal = False
                                Exit For
                            End If

                        Case "date"
                            If Not GetXmlChildValue(SubElem, SaleEvent.SaleDate, "") Then
                                retVal = False
                                Exit For
                            End If

                        Case "business-date"
                            If Not GetXmlChildValue(SubElem, SaleEvent.BusinessDate, "") Then
                                retVal = False
                                Exit For
                            End If

                        Case "category"
                            If Not GetXmlChildValue(SubElem, SaleEvent.Category, "") Then
                                retVal = False
                                Exit For
                            End If

                        Case "type-code"
                            If Not GetXmlChildValue(SubElem, SaleEvent.TypeCode, "") Then
                                retVal = False
                                Exit For
                            End If

                        Case "parameter"
                            ' Parameters can repeat, and each one is handed to
                            ' ProcessEventParameter together with the event it belongs to.
                            If Not ProcessEventParameter(SubElem, SaleEvent) Then
                                retVal = False
                                Exit For
                            End If

                        Case "operator"
                            If Not ProcessSaleOperator(SubElem, SaleEvent.Operator) Then
                                retVal = False
                                Exit For
                            End If

                        Case "security-operator"
                            If Not ProcessSaleOperator(SubElem, SaleEvent.SecurityOperator) Then
                                retVal = False
                                Exit For
                            End If

                    End Select
                Next

                ' Add to the DB.
                If Not AddEvent() Then
                    retVal = False
                End If

            Catch ex As Exception

                retVal = False
                AlertAndLogEvent(EventLogEntryType.Error, "Exception: [ProcessEvent] - " & ex.Message)

            End Try

            Return retVal

        End Function

    End Class

End Namespace
