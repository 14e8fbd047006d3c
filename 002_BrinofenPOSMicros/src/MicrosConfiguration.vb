' Builds the Micros import settings from the shared LiveLink configuration when constructed. It
' fixes the import type, copies the enabled flags, poll interval, a clamped look-back day count
' and a cut-off date, then routes Micros status logging to this object's status method.
Imports Brinofen.BusinessObjects.LiveLink
Imports Brinofen.LiveLink.Interface
Imports Brinofen.POS.Common
Imports RENVATEC.Utilities

Public Class MicrosConfiguration
    Inherits ImportConfigurationBase

    Public ReadOnly Property PreviousDaysToCheck As Integer
    Public ReadOnly Property DoNotProcessBefore As DateTime

    Public Sub New()
        _importType = LiveLinkImportType.Micros
        _enabled = LiveLinkConfiguration.MicrosEnabled
        _gatewayEnabled = LiveLinkConfiguration.MicrosGatewayEnabled
        _pollInterval = LiveLinkConfiguration.MicrosPollInterval
        ' Clamped to the range 1 to 14: a setting of 0 gives 1, and 30 gives 14.
        _PreviousDaysToCheck = Math.Max(Math.Min(LiveLinkConfiguration.MicrosPreviousDaysToCheck, 14), 1)
        ' If the setting does not parse, the date is left at DateTime.MinValue.
        DateTime.TryParse(LiveLinkConfiguration.MicrosDontProcessBefore, _DoNotProcessBefore)
        Micros3700.Micros.LogStatus = AddressOf SetStatusMessage
    End Sub

End Class
