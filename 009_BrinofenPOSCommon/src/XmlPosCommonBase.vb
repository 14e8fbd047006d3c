Imports System.IO
Imports Brinofen.Services.LiveLink
Imports RENVATEC.Utilities

''' <summary>
''' Base of the POS imports that read export files: each run takes up to XmlNoOfFilesPerProcess
''' files matching XmlFileMask from XmlFilePath (with UseDatedFolder, from its yyyyMMdd folders of
''' today and the PreviousDaysToIncludeInProcess days before), hands each to ProcessXmlSpecific and
''' moves it to Archive beside the files when it went through, or to Error when it threw.
''' </summary>
Public MustInherit Class XmlPosCommonBase
    Inherits PosCommonBase

    Public MustOverride ReadOnly Property CompressArchive As Boolean
    Public MustOverride ReadOnly Property MillisecondsDelayProcessBetweenFiles As Integer
    Public MustOverride ReadOnly Property XmlFileMask As String
    Public MustOverride ReadOnly Property XmlFilePath As String
    Public MustOverride ReadOnly Property XmlNoOfFilesPerProcess As Integer

    ''' <summary>
    ''' Processes one file and returns the number of transactions it held.
    ''' </summary>
    Public MustOverride Function ProcessXmlSpecific(ByVal entityId As Integer, ByVal fileName As String) As Integer

    ''' <summary>
    ''' Whether a file that fails is also sent as an alert (POSHelper.OnError) or only logged.
    ''' </summary>
    Protected Overridable ReadOnly Property EnableAlertMessage As Boolean
        Get
            Return True
        End Get
    End Property

    Protected Overridable ReadOnly Property UseDatedFolder As Boolean
        Get
            Return False
        End Get
    End Property

    Protected Overridable ReadOnly Property PreviousDaysToIncludeInProcess As Integer
        Get
            Return 0
        End Get
    End Property

    Public Overrides Sub SetupDatabase()
    End Sub

    Public Overrides Sub ProcessData(ByVal entityId As Integer)
        Dim filesLeft As Integer = XmlNoOfFilesPerProcess
        Dim transactions As Integer = 0
        RaiseStatusChanged("", String.Format("{0} Importing files", PosName))
        For Each folder As String In GetXmlFolders()
            Dim files As FileInfo() = XMLFilesService.GetXmlFileList(folder, XmlFileMask)
            If files Is Nothing Then Continue For
            For Each file As FileInfo In files
                If filesLeft <= 0 OrElse CancelFlag Then Exit For
                filesLeft -= 1
                Try
                    transactions += ProcessXmlSpecific(entityId, file.FullName)
                    XMLFilesService.ArchiveXmlFile(file, Path.Combine(XmlFilePath, "Archive"), CompressArchive)
                Catch ex As Exception
                    If EnableAlertMessage Then
                        POSHelper.OnError(entityId, PosName & " Process Error", String.Format("File: {0}. Exception: {1}", file.Name, ex), "Exception occurred processing file {0}. Exception: {1}", file.FullName, ex)
                    Else
                        MxLogger.LogError(MxLogger.LogCategory.Import, "Exception occurred processing file {0}. Exception: {1}", file.FullName, ex)
                    End If
                    XMLFilesService.ArchiveXmlFile(file, Path.Combine(XmlFilePath, "Error"))
                End Try
                Threading.Thread.Sleep(MillisecondsDelayProcessBetweenFiles)
            Next
        Next
        RaiseStatusChanged("", String.Format("{0} Importing files complete [{1} transaction(s)]", PosName, transactions))
    End Sub

    ''' <summary>
    ''' Deletes the dated Archive folders older than daysBeforeObsolete.
    ''' </summary>
    Public Overrides Sub PurgeOldData(ByVal daysBeforeObsolete As Integer)
        XMLFilesService.DeleteArchivedXmlFiles(Path.Combine(XmlFilePath, "Archive"), daysBeforeObsolete)
    End Sub

    Private Function GetXmlFolders() As List(Of String)
        Dim folders As New List(Of String)
        If UseDatedFolder Then
            For day As Integer = PreviousDaysToIncludeInProcess To 0 Step -1
                folders.Add(Path.Combine(XmlFilePath, Date.Today.AddDays(-day).ToString("yyyyMMdd")))
            Next
        Else
            folders.Add(XmlFilePath)
        End If
        Return folders
    End Function
End Class
