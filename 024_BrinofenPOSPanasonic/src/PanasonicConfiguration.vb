' Sets up a Panasonic import configuration by copying its settings from the shared LiveLink
' configuration into inherited fields.
Imports Brinofen.LiveLink.Interface
Imports Brinofen.POS.Common
Public Class PanasonicConfiguration
    Inherits ImportConfigurationBase


    Sub New()
        MyBase.New()

        ' These assignments run after MyBase.New and read the configuration only once, at
        ' construction.
        _importType = LiveLinkImportType.Panasonic
        _enabled = LiveLinkConfiguration.PanasonicEnabled
        _gatewayEnabled = LiveLinkConfiguration.PanasonicGatewayEnabled
        _pollInterval = LiveLinkConfiguration.PanasonicPollInterval
    End Sub


End Class
