' Builds the settings for the Octane import, copying its enabled flags and poll interval from
' LiveLinkConfiguration into the inherited fields, and holds the Octane instance the import uses.
Imports System.Data.SqlClient
Imports Brinofen.POS.Common
Imports Brinofen.LiveLink.Interface

#Disable Warning IDE1006 ' Naming Styles
Public Class OctaneConfiguration
#Enable Warning IDE1006 ' Naming Styles
    Inherits ImportConfigurationBase

    ''' <summary>
    ''' The shared settings are read here when the object is built.
    ''' </summary>
    Sub New()
        _importType = LiveLinkImportType.Octane
        _enabled = LiveLinkConfiguration.OctaneEnabled
        _gatewayEnabled = LiveLinkConfiguration.OctaneGatewayEnabled
        _pollInterval = LiveLinkConfiguration.OctanePollInterval
    End Sub

#Region " Public Members "

    Private _import As Octane
    Public Property Import() As Octane
        Get
            Return _import
        End Get
        Set(ByVal value As Octane)
            _import = value
        End Set
    End Property

#End Region

End Class
