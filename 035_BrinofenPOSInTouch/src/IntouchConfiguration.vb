' Holds the settings for the Intouch import: the Intouch instance it drives, plus the latest
' export date with a flag that records when that date moves. The constructor fixes the import type
' and copies the enabled, gateway and poll-interval settings from LiveLinkConfiguration.
Imports Brinofen.LiveLink.Interface
Imports Brinofen.POS.Common

Public Class IntouchConfiguration
    Inherits ImportConfigurationBase


    Private _import As Intouch
    Private _latestExport As Date
    Private _latestExportChanged As Boolean


    Property Import() As Intouch
        Get
            Return Me._import
        End Get
        Set(ByVal value As Intouch)
            Me._import = value
        End Set
    End Property

    Property LatestExport() As Date
        Get
            Return Me._latestExport
        End Get
        Set(ByVal value As Date)
            ' Assigning the same date leaves the flag alone, and only LatestExportChanged's setter
            ' ever clears it.
            If value <> Me._latestExport Then
                Me._latestExport = value
                Me._latestExportChanged = True
            End If
        End Set
    End Property

    Property LatestExportChanged() As Boolean
        Get
            Return Me._latestExportChanged
        End Get
        Set(ByVal value As Boolean)
            Me._latestExportChanged = value
        End Set
    End Property

    Public Sub New()
        _importType = LiveLinkImportType.Intouch
        _enabled = LiveLinkConfiguration.IntouchEnabled
        _gatewayEnabled = LiveLinkConfiguration.IntouchGatewayEnabled
        _pollInterval = LiveLinkConfiguration.IntouchPollInterval
    End Sub

End Class
