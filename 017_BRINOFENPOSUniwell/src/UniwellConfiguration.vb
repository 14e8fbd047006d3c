' Supplies the import base class with this importer's type and its enabled, gateway-enabled and
' poll-interval settings from LiveLinkConfiguration.
Imports Brinofen.LiveLink.Interface
Imports Brinofen.POS.Common

Public Class UniwellConfiguration
    Inherits ImportConfigurationBase

    Public Sub New()
        _importType = LiveLinkImportType.Uniwell
        _enabled = LiveLinkConfiguration.UniwellEnabled
        _gatewayEnabled = LiveLinkConfiguration.UniwellGatewayEnabled
        _pollInterval = LiveLinkConfiguration.UniwellPollInterval
    End Sub

End Class
