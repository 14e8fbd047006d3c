' Builds the iPOS import settings: the constructor tags the import type and copies the enabled,
' gateway and poll-interval values from LiveLinkConfiguration into the base-class fields. It also
' carries the iPOS instance and an UpdatingDatabase flag.
Imports Brinofen.POS.Common

Public Class iPOSConfiguration
    Inherits Brinofen.LiveLink.Interface.ImportConfigurationBase

    Private _import As iPOS

    Property Import() As iPOS
        Get
            Return _import
        End Get
        Set(ByVal value As iPOS)
            _import = value
        End Set
    End Property


    Private _updatingDatabase As Boolean
    Public Property UpdatingDatabase() As Boolean
        Get
            Return _updatingDatabase
        End Get
        Set(ByVal value As Boolean)
            _updatingDatabase = value
        End Set
    End Property


    Public Sub New()
        _importType = Brinofen.LiveLink.Interface.LiveLinkImportType.iPOS
        _enabled = LiveLinkConfiguration.iPOSEnabled
        _gatewayEnabled = LiveLinkConfiguration.iPOSGatewayEnabled
        _pollInterval = LiveLinkConfiguration.iPOSPollInterval
        ' The flag always starts False. Only external code that assigns the property changes it.
        _updatingDatabase = False
    End Sub

End Class
