' Sets up the service report import from LiveLink settings, and one enabled flag controls both the
' import and its gateway.
Imports Brinofen.LiveLink.[Interface]
Imports Brinofen.POS.Common
Public Class ServiceReportConfiguration
    Inherits ImportConfigurationBase

    Public Sub New()
        _importType = LiveLinkImportType.ServiceReport
        _enabled = LiveLinkConfiguration.ServiceReportEnabled
        _gatewayEnabled = LiveLinkConfiguration.ServiceReportEnabled
        _pollInterval = LiveLinkConfiguration.ServiceReportInterval
    End Sub
End Class
