' Configuration entry for this import; it takes its enabled, gateway and poll-interval settings
' from LiveLinkConfiguration and holds the ICGProcess instance.
Imports Brinofen.POS.ICG.ICG
Imports Brinofen.POS.Common


Public Class ICGConfiguration
    Inherits LiveLink.Interface.ImportConfigurationBase

    Private _import As ICGProcess
    Public Property Import() As ICGProcess
        Get
            Return _import
        End Get
        Set(ByVal value As ICGProcess)
            _import = value
        End Set
    End Property

    Public Sub New()
        MyBase.New()
        ' Identifies this configuration to the base class as the Icg import type.
        _importType = LiveLink.Interface.LiveLinkImportType.Icg
        _enabled = LiveLinkConfiguration.ICGEnabled
        _gatewayEnabled = LiveLinkConfiguration.ICGGatewayEnabled
        _pollInterval = LiveLinkConfiguration.ICGPollInterval
    End Sub
End Class
