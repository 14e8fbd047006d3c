Imports Brinofen.LiveLink.Interface
Imports Brinofen.POS.Common

Namespace Global.Brinofen.POS.MicrosoftRMS

    ''' <summary>
    ''' Import configuration of the Microsoft RMS import. Import stays Nothing until the core sets it.
    ''' </summary>
    Public Class RMSConfiguration
        Inherits ImportConfigurationBase

        ''' <summary>
        ''' The RMS import object this configuration belongs to; nothing in this class reads it.
        ''' </summary>
        Private _import As MicrosoftRMS.RMS
        Public Property Import() As MicrosoftRMS.RMS
            Get
                Return _import
            End Get
            Set(ByVal value As MicrosoftRMS.RMS)
                _import = value
            End Set
        End Property

        Public Sub New()
            MyBase.New()
            ' The settings below are copied from LiveLinkConfiguration once, when the object is
            ' built, and nothing in this class reads them again.
            _importType = LiveLinkImportType.MicrosoftRMS
            _enabled = LiveLinkConfiguration.RMSEnabled
            _gatewayEnabled = LiveLinkConfiguration.RMSGatewayEnabled
            _pollInterval = LiveLinkConfiguration.RMSPollInterval
        End Sub

    End Class

End Namespace
