Imports Brinofen.LiveLink.Interface
Imports Brinofen.POS.Common

Public Class ComprisIXVEVIKUpdatesConfiguration
    Inherits ImportConfigurationBase

    ''' <summary>
    ''' Settings are read once, at construction. Only the enabled flag and poll interval differ from
    ''' the IXVEVIK import.
    ''' </summary>
    Public Sub New()
        _importType = LiveLinkImportType.ComprisIXVEVIKUpdates
        _enabled = LiveLinkConfiguration.ComprisIXVEVIKUpdatesEnabled
        _gatewayEnabled = LiveLinkConfiguration.ComprisGatewayEnabled
        _pollInterval = LiveLinkConfiguration.ComprisIXVEVIKUpdatesPollInterval
    End Sub

End Class
