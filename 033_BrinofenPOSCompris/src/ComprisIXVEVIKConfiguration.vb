Imports Brinofen.LiveLink.Interface
Imports Brinofen.POS.Common

''' <summary>
''' Defines the settings our import service needs to start the Compris IXVEVIK import.
''' </summary>
''' <remarks></remarks>
Public Class ComprisIXVEVIKConfiguration
    Inherits ImportConfigurationBase

    ''' <summary>
    ''' Settings are read once, at construction.
    ''' </summary>
    Public Sub New()
        _importType = LiveLinkImportType.ComprisIXVEVIK
        _enabled = LiveLinkConfiguration.ComprisIXVEVIKEnabled
        ' ComprisGatewayEnabled is shared by the IXVEVIK, IXVEVIK updates and poll files imports, so
        ' changing it affects all three.
        _gatewayEnabled = LiveLinkConfiguration.ComprisGatewayEnabled
        _pollInterval = LiveLinkConfiguration.ComprisIXVEVIKPollInterval
    End Sub

    Public Property Import As MxCompris.Reports.DCR

End Class
