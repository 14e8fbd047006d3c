Imports Brinofen.LiveLink.Interface
Imports Brinofen.POS.Common


Public Class IntouchMenuPackageConfiguration
    Inherits ImportConfigurationBase


#Region "Local Variables"
    Private _import As IntouchMenuPackage

#End Region

    Property Import() As IntouchMenuPackage
        Get
            Return Me._import
        End Get
        Set(ByVal value As IntouchMenuPackage)
            Me._import = value
        End Set
    End Property

    ''' <summary>
    ''' The enabled flag (which also switches the poll loop's gateway on) and poll interval are copied from
    ''' LiveLinkConfiguration once, at construction.
    ''' </summary>
    Public Sub New()
        _importType = LiveLinkImportType.IntouchMenuPackage
        _enabled = LiveLinkConfiguration.IntouchMenuPackageEnabled
        _gatewayEnabled = LiveLinkConfiguration.IntouchMenuPackageEnabled
        _pollInterval = LiveLinkConfiguration.IntouchMenuPackagePollInterval

    End Sub

End Class
