' Builds a dictionary of enabled import configurations keyed by import type and defines several of
' those configuration classes. CreateConfiguration creates one object per import type, and
' AddConfiguration admits it only when it is non-null and Enabled. Each configuration class fills
' protected base fields (import type, enabled, gateway enabled, poll interval) from
' LiveLinkConfiguration in its constructor, so the dictionary reflects the configuration at the
' moment it is built. The NewPOS and Radiant configurations also carry properties that hold
' importer objects, which stay Nothing until someone assigns them.
Imports Brinofen.LiveLink.Interface
Imports Brinofen.POS.Aloha
Imports Brinofen.POS.Compris
Imports Brinofen.POS.Common
Imports Brinofen.POS.ICG
Imports Brinofen.POS.InTouch
Imports Brinofen.POS.iPOS
Imports Brinofen.POS.Micros
Imports Brinofen.POS.MicrosoftRMS
Imports Brinofen.POS.Octane
Imports Brinofen.POS.Panasonic
Imports Brinofen.POS.PAR
Imports Brinofen.POS.POSI
Imports Brinofen.POS.Radiant
Imports Brinofen.POS.SpeedOfService
Imports Brinofen.POS.Uniwell
Imports Brinofen.POS.ZKSoftware
Imports Brinofen.POS.TimePunchImport
Imports Brinofen.POS.Obrerix
Imports Brinofen.POS.NewPOSTLD
Imports Brinofen.POS.NewPOSSummary
Imports Brinofen.POS.SUS
Imports Brinofen.POS.HomeService
Imports Brinofen.POS.IXVIRO
Imports Brinofen.POS.NewPOSSOS
Imports Brinofen.POS.POSixml
Imports Brinofen.POS.ARTS
Imports Brinofen.POS.Gaap

Public Class ImportConfigurationFactory

  ''' <summary>
  ''' Every constructor runs whether or not its import is enabled, because the Enabled check happens
  ''' only after construction. The call order here decides nothing except the order of insertion.
  ''' </summary>
  Public Shared Function CreateConfiguration() As Dictionary(Of LiveLinkImportType, ILiveLinkImportConfiguration)
    Dim importConfigurationList As New Dictionary(Of LiveLinkImportType, ILiveLinkImportConfiguration)

    AddConfiguration(LiveLinkImportType.Aloha, New AlohaConfiguration, importConfigurationList)
    AddConfiguration(LiveLinkImportType.Compris, New ComprisConfiguration, importConfigurationList)
    ' IXVEVIK, IXVEVIKUpdates and PollFiles are separate keys. Each has its own configuration class and
    ' its own Enabled flag.
    AddConfiguration(LiveLinkImportType.ComprisIXVEVIK, New ComprisIXVEVIKConfiguration, importConfigurationList)
    AddConfiguration(LiveLinkImportType.ComprisIXVEVIKUpdates, New ComprisIXVEVIKUpdatesConfiguration, importConfigurationList)
    AddConfiguration(LiveLinkImportType.ComprisPollFiles, New ComprisPollFilesConfiguration, importConfigurationList)
    AddConfiguration(LiveLinkImportType.ICG, New ICGConfiguration, importConfigurationList)
    AddConfiguration(LiveLinkImportType.InTouch, New IntouchConfiguration, importConfigurationList)
    AddConfiguration(LiveLinkImportType.iPOS, New iPOSConfiguration, importConfigurationList)
    AddConfiguration(LiveLinkImportType.Micros, New MicrosConfiguration, importConfigurationList)
    AddConfiguration(LiveLinkImportType.MicrosoftRMS, New RMSConfiguration, importConfigurationList)
    AddConfiguration(LiveLinkImportType.NewPOS, New NewPOSConfiguration, importConfigurationList)
    AddConfiguration(LiveLinkImportType.Octane, New OctaneConfiguration, importConfigurationList)
    AddConfiguration(LiveLinkImportType.Panasonic, New PanasonicConfiguration, importConfigurationList)
    AddConfiguration(LiveLinkImportType.PARExalt4, New PARExaltConfiguration, importConfigurationList)
    AddConfiguration(LiveLinkImportType.POSI, New POSIConfiguration, importConfigurationList)
    AddConfiguration(LiveLinkImportType.Radiant, New RadiantConfiguration, importConfigurationList)
    AddConfiguration(LiveLinkImportType.ServiceReport, New ServiceReportConfiguration, importConfigurationList)
    AddConfiguration(LiveLinkImportType.Uniwell, New UniwellConfiguration, importConfigurationList)
    AddConfiguration(LiveLinkImportType.OfflineCashupInfo, New OfflineCashupInfoConfiguration, importConfigurationList)
    AddConfiguration(LiveLinkImportType.OfflineCashupSend, New OfflineCashupSendConfiguration, importConfigurationList)
    AddConfiguration(LiveLinkImportType.OfflineCashupSettings, New OfflineCashupSettingsConfiguration, importConfigurationList)
    ' This is the Dorleza import. The DORLEZA window is registered separately in FormConfigurationFactory.
    AddConfiguration(LiveLinkImportType.Dorleza, New DorlezaConfiguration, importConfigurationList)
    AddConfiguration(LiveLinkImportType.ZKFingerprint, New ZKFingerprintConfiguration, importConfigurationList)
    AddConfiguration(LiveLinkImportType.POSixml, New POSixmlImportConfiguration, importConfigurationList)
    ' These types are written with their full names because their namespaces are not in the
    ' Imports list above.
    AddConfiguration(LiveLinkImportType.Evralin, New Brinofen.POS.Evralin.EvralinImportConfiguration, importConfigurationList)
    AddConfiguration(LiveLinkImportType.RPOS, New Brinofen.POS.RPOS.RPOSImportConfiguration, importConfigurationList)
    AddConfiguration(LiveLinkImportType.InTouchMenuPackage, New IntouchMenuPackageConfiguration, importConfigurationList)
    AddConfiguration(LiveLinkImportType.Obrerix, New ObrerixImportConfiguration, importConfigurationList)
    AddConfiguration(LiveLinkImportType.NewPOSTLD, New NewPOSTLDImportConfiguration, importConfigurationList)
    AddConfiguration(LiveLinkImportType.TimePunchImport, New TimePunchImportConfiguration, importConfigurationList)
    AddConfiguration(LiveLinkImportType.NewPOSSummary, New NewPOSSummaryImportConfiguration, importConfigurationList)
    AddConfiguration(LiveLinkImportType.SUS, New SUSImportConfiguration, importConfigurationList)
    AddConfiguration(LiveLinkImportType.HomeService, New HomeServiceImportConfiguration, importConfigurationList)
    AddConfiguration(LiveLinkImportType.IXVIRO, New IXVIROImportConfiguration, importConfigurationList)
    AddConfiguration(LiveLinkImportType.AlertSystemsTrafficData, New Brinofen.TrafficData.AlertSystems.AlertSystemsTrafficDataConfiguration, importConfigurationList)
    AddConfiguration(LiveLinkImportType.ARTS, New ArtsImportConfiguration, importConfigurationList)
    AddConfiguration(LiveLinkImportType.Gaap, New GaapConfiguration, importConfigurationList)
    AddConfiguration(LiveLinkImportType.NewPOSSOS, New NewPOSSOSImportConfiguration, importConfigurationList)
    AddConfiguration(LiveLinkImportType.ACTAtek, New Brinofen.POS.ACTAtek.FingerScannerImportConfiguration, importConfigurationList)
    AddConfiguration(LiveLinkImportType.Breeze, New Brinofen.POS.Breeze.BreezeImportConfiguration, importConfigurationList)
    AddConfiguration(LiveLinkImportType.NAXML, New Brinofen.POS.NAXML.NAXMLImportConfiguration, importConfigurationList)
    AddConfiguration(LiveLinkImportType.Retalix, New Brinofen.POS.Retalix.RetalixImportConfiguration, importConfigurationList)

    Return importConfigurationList
  End Function

  ''' <summary>
  ''' Dictionary.Add throws on a duplicate key, so each import type must appear only once in
  ''' CreateConfiguration.
  ''' </summary>
  Private Shared Sub AddConfiguration(importType As LiveLinkImportType, importConfiguration As ILiveLinkImportConfiguration, _
                                      importConfigurationList As Dictionary(Of LiveLinkImportType, ILiveLinkImportConfiguration))
    If (importConfiguration IsNot Nothing) Then
      If (importConfiguration.Enabled) Then
        importConfigurationList.Add(importType, importConfiguration)
      End If
    End If
  End Sub

End Class

Public Class NewPOSConfiguration
  Inherits ImportConfigurationBase

  Private _import As Brinofen.NewPOS.NewPOS
  ''' <summary>
  ''' The constructor never sets this property, so it holds Nothing until an importer instance is
  ''' assigned from outside.
  ''' </summary>
  Public Property [Import] As Brinofen.NewPOS.NewPOS
    Get
      Return _import
    End Get
    Set(ByVal value As Brinofen.NewPOS.NewPOS)
      _import = value
    End Set
  End Property

  Public Sub New()
    _importType = LiveLinkImportType.NewPOS
    ' Enabled and gateway enabled come from separate settings, so NewPOS can be enabled while its
    ' gateway stays off.
    _enabled = LiveLinkConfiguration.NewPOSEnabled
    _gatewayEnabled = LiveLinkConfiguration.NewPOSGatewayEnabled
    _pollInterval = LiveLinkConfiguration.NewPOSPollInterval
  End Sub

End Class

''' <summary>
''' All three offline cashup configurations take both Enabled and gateway enabled from the single
''' UseOfflineCashup flag, so all three are registered together or none is.
''' </summary>
Public Class OfflineCashupInfoConfiguration
  Inherits ImportConfigurationBase

  Public Sub New()
    _importType = LiveLinkImportType.OfflineCashupInfo
    _enabled = LiveLinkConfiguration.UseOfflineCashup
    _gatewayEnabled = LiveLinkConfiguration.UseOfflineCashup
    ' The poll interval is fixed at 0 instead of being read from configuration.
    _pollInterval = 0
  End Sub

End Class

Public Class OfflineCashupSendConfiguration
  Inherits ImportConfigurationBase

  Public Sub New()
    _importType = LiveLinkImportType.OfflineCashupSend
    _enabled = LiveLinkConfiguration.UseOfflineCashup
    _gatewayEnabled = LiveLinkConfiguration.UseOfflineCashup
    _pollInterval = 0
  End Sub

End Class

Public Class OfflineCashupSettingsConfiguration
  Inherits ImportConfigurationBase

  Public Sub New()
    _importType = LiveLinkImportType.OfflineCashupSettings
    _enabled = LiveLinkConfiguration.UseOfflineCashup
    _gatewayEnabled = LiveLinkConfiguration.UseOfflineCashup
    _pollInterval = 0
  End Sub

End Class

Public Class RadiantConfiguration
  Inherits ImportConfigurationBase

  Private _import As RadiantPOS
  ''' <summary>
  ''' Import and PunchImport are independent references, and either may be Nothing while the other
  ''' is set.
  ''' </summary>
  Public Property [Import] As RadiantPOS
    Get
      Return _import
    End Get
    Set(ByVal value As RadiantPOS)
      _import = value
    End Set
  End Property

  Private _punchImport As RadiantPunch
  Public Property PunchImport As RadiantPunch
    Get
      Return _punchImport
    End Get
    Set(ByVal value As RadiantPunch)
      _punchImport = value
    End Set
  End Property

  Public Sub New()
    _importType = LiveLinkImportType.Radiant
    _enabled = LiveLinkConfiguration.RadiantEnabled
    _gatewayEnabled = LiveLinkConfiguration.RadiantGatewayEnabled
    _pollInterval = LiveLinkConfiguration.RadiantPollInterval
  End Sub

End Class
