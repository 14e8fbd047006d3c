' Holds the Aloha import settings, copying each one from LiveLinkConfiguration when the object is
' constructed, so later configuration changes are not seen by an existing instance. Most values
' are read-only afterwards. SkipGrind, SkipDataDirectory, ImportFilePath and Import can be
' reassigned by callers. ImportFilePathTemplate keeps the path as it was configured, even if
' ImportFilePath is rewritten. An AlohaV2 assigned through Import has its process-date
' notifications passed on to the base class through SetProcessDate.
Imports Brinofen.LiveLink.Interface
Imports Brinofen.POS.Common

Public Class AlohaConfiguration
    Inherits ImportConfigurationBase

    Private _skipGrind As Boolean
    Private _skipDataDirectory As Boolean
    ''' <summary>
    ''' Because this is WithEvents, assigning a new AlohaV2 moves the Handles subscription to that
    ''' instance and drops the old one; while it is Nothing, no process dates are forwarded.
    ''' </summary>
    Private WithEvents _importV2 As AlohaV2
    Private _grindExe As String
    ''' <summary>
    ''' Set only in the constructor, so it keeps the configured path after ImportFilePath is
    ''' changed.
    ''' </summary>
    Private _importFilePathTemplate As String
    Private _importFilePath As String
    Private _previousDaysToCheck As Integer
    ''' <summary>
    ''' The constructor never assigns this, and nothing else in the class does, so PerformFullImport
    ''' always returns True.
    ''' </summary>
    Private _performFullImport As Boolean = True
    Private _serviceType As String
    Private _useEmployeeThatClosedCheck As Boolean
    ''' <summary>
    ''' Field initializers run before the constructor body, so this default and the next are always
    ''' replaced by the configured values.
    ''' </summary>
    Private _quickServiceSOS As Boolean = False
    Private _timeAttendanceEnabled As Boolean = True
    Private _version As String = String.Empty
    Private _serviceTypeMapping As String
    Private _previousDaysToIncludeInProcess As Integer
    Private _grindProcessTimeout As Integer

    Public Property SkipGrind As Boolean
        Get
            Return _skipGrind
        End Get
        Set(value As Boolean)
            _skipGrind = value
        End Set
    End Property

    Public Property SkipDataDirectory As Boolean
        Get
            Return _skipDataDirectory
        End Get
        Set(value As Boolean)
            _skipDataDirectory = value
        End Set
    End Property

    Public Property ImportFilePath As String
        Get
            Return _importFilePath
        End Get
        Set(value As String)
            _importFilePath = value
        End Set
    End Property

    ''' <summary>
    ''' Setting this rewires the ProcessDateEventChanged handler to the new instance, because the
    ''' backing field is WithEvents.
    ''' </summary>
    Public Property Import As AlohaV2
        Get
            Return _importV2
        End Get
        Set(value As AlohaV2)
            _importV2 = value
        End Set
    End Property

    Public ReadOnly Property GrindExe As String
        Get
            Return _grindExe
        End Get
    End Property

    Public ReadOnly Property ImportFilePathTemplate As String
        Get
            Return _importFilePathTemplate
        End Get
    End Property

    Public ReadOnly Property PreviousDaysToCheck As Integer
        Get
            Return _previousDaysToCheck
        End Get
    End Property

    Public ReadOnly Property PerformFullImport As Boolean
        Get
            Return _performFullImport
        End Get
    End Property

    Public ReadOnly Property ServiceType As String
        Get
            Return _serviceType
        End Get
    End Property

    Public ReadOnly Property UseEmployeeThatClosedCheck As Boolean
        Get
            Return _useEmployeeThatClosedCheck
        End Get
    End Property

    Public ReadOnly Property QuickServiceSOS As Boolean
        Get
            Return _quickServiceSOS
        End Get
    End Property

    Public ReadOnly Property TimeAttendanceEnabled As Boolean
        Get
            Return _timeAttendanceEnabled
        End Get
    End Property

    Public ReadOnly Property Version As String
        Get
            Return _version
        End Get
    End Property

    Public ReadOnly Property ServiceTypeMapping As String
        Get
            Return _serviceTypeMapping
        End Get
    End Property

    Public ReadOnly Property PreviousDaysToIncludeInProcess As Integer
        Get
            Return _previousDaysToIncludeInProcess
        End Get
    End Property

    Public ReadOnly Property GrindProcessTimeout As Integer
        Get
            Return _grindProcessTimeout
        End Get
    End Property

    Public Sub New()
        ' These first four assignments fill protected fields inherited from
        ' ImportConfigurationBase.
        Me._importType = LiveLinkImportType.Aloha
        Me._enabled = LiveLinkConfiguration.AlohaEnabled
        Me._gatewayEnabled = LiveLinkConfiguration.AlohaGatewayEnabled
        Me._pollInterval = LiveLinkConfiguration.AlohaPollInterval
        Me._skipGrind = LiveLinkConfiguration.AlohaSkipDataDirectory
        Me._skipDataDirectory = LiveLinkConfiguration.AlohaSkipDataDirectory
        ' The object starts with no import, so no process-date updates reach SetProcessDate until
        ' Import is assigned.
        Me._importV2 = Nothing
        Me._previousDaysToCheck = LiveLinkConfiguration.AlohaPreviousDaysToCheck
        Me._importFilePath = LiveLinkConfiguration.AlohaImportFilePath
        ' Both fields start out equal; only ImportFilePath can change after construction.
        Me._importFilePathTemplate = Me._importFilePath
        Me._grindExe = LiveLinkConfiguration.AlohaGrindExe
        Me._serviceType = LiveLinkConfiguration.AlohaServiceType
        Me._useEmployeeThatClosedCheck = LiveLinkConfiguration.AlohaUseEmployeeThatClosedCheck
        Me._quickServiceSOS = LiveLinkConfiguration.AlohaQuickServiceSOS
        Me._timeAttendanceEnabled = LiveLinkConfiguration.AlohaTimeAttendanceEnabled
        Me._version = LiveLinkConfiguration.AlohaVersion
        Me._serviceTypeMapping = LiveLinkConfiguration.AlohaServiceTypeMapping
        Me._previousDaysToIncludeInProcess = LiveLinkConfiguration.AlohaPreviousDaysToIncludeInProcess
        Me._grindProcessTimeout = LiveLinkConfiguration.AlohaGrindProcessTimeout
    End Sub

    ''' <summary>
    ''' Relays each process date raised by the current AlohaV2 to the base class's SetProcessDate.
    ''' </summary>
    Private Sub Import_ProcessDateEventChanged(sender As Object, args As ProcessDateEventArgs) Handles _importV2.ProcessDateEventChanged
        SetProcessDate(args.ProcessDate)
    End Sub
End Class
