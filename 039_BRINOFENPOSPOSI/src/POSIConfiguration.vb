Imports Brinofen.LiveLink.Interface
Imports Brinofen.POS.Common
Public Class POSIConfiguration : Inherits ImportConfigurationBase
    Public Sub New()
        _importType = LiveLinkImportType.POSI
        _enabled = LiveLinkConfiguration.POSIEnabled
        _gatewayEnabled = LiveLinkConfiguration.POSIGatewayEnabled
        _pollInterval = LiveLinkConfiguration.POSIPollInterval
    End Sub
    Private WithEvents _importDatabase As PosiDatabase
    Public Property ImportDatabase As PosiDatabase
        Get
            Return _importDatabase
        End Get
        Set(value As PosiDatabase)
            ' Assigning a database resets both counters, so the counts cover one import only.
            _importDatabase = value
            _importedCount = 0
            _skippedCount = 0
        End Set
    End Property
    Private _importedCount As Integer
    Public ReadOnly Property ImportedCount As Integer
        Get
            Return _importedCount
        End Get
    End Property
    Private _skippedCount As Integer
    Public ReadOnly Property SkippedCount As Integer
        Get
            Return _skippedCount
        End Get
    End Property
    ''' <summary>
    ''' Counts headers and items alike, since PosiDatabase raises RecordImported once per record of
    ''' either kind.
    ''' </summary>
    Private Sub _importDatabase_RecordImported() Handles _importDatabase.RecordImported
        _importedCount += 1
        SetStatusMessage($"Importing record {_importedCount}")
    End Sub
    Private Sub _importDatabase_RecordSkipped() Handles _importDatabase.RecordSkipped
        _skippedCount += 1
    End Sub
End Class
