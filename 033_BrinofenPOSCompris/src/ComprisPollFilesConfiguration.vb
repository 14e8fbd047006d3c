Imports Brinofen.LiveLink.Interface
Imports Brinofen.POS.Common
''' <summary>
''' Defines the settings our import service needs to start the Compris PollFiles import.
''' </summary>
''' <remarks></remarks>
Public Class ComprisPollFilesConfiguration
    Inherits ImportConfigurationBase

    ''' <summary>
    ''' Settings are read once, at construction, and share the gateway flag with both IXVEVIK imports.
    ''' </summary>
    Public Sub New()
        _importType = LiveLinkImportType.ComprisPollFiles
        _enabled = LiveLinkConfiguration.ComprisPollFilesEnabled
        _gatewayEnabled = LiveLinkConfiguration.ComprisGatewayEnabled
        _pollInterval = LiveLinkConfiguration.ComprisPollFilesPollInterval
    End Sub

End Class
