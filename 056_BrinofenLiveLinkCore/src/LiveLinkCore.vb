' Holds the state of the LiveLinkCore partial class: configuration values, counters, flow
' settings, timers, POS listeners, interface events and a SignalR work queue. Most members here
' are plain fields. The logic shown is in the ping settings: the PingEnabled setter filters the
' requested value against configuration, then calls StartStopPingTimer, which starts the ping
' timer only if the instance is also running.
Imports System.ComponentModel
Imports System.Collections.Concurrent
Imports Brinofen.POS.Common
Imports Brinofen.POS.Common.Composite
Imports System.Threading
Imports Brinofen.LiveLink.Interface

Partial Public Class LiveLinkCore : Implements ILiveLinkCore
    ''' <summary>
    ''' Usage text for the command line; the store number switch is in brackets, so it is optional.
    ''' </summary>
    Private Const _commandLineUsage As String = _
    "LiveLink.exe [/s:StoreNumber]"

#Region "Core Variables"

    Private _argumentStoreNumber As String

    Private Const LogDataFormat As String = "Information"
    ''' <summary>
    ''' Each record type code is single-quoted and comma-separated, so the whole string can be
    ''' placed as-is inside a quoted value list.
    ''' </summary>
    Private Const salesRecordTypes As String = "'H', 'I', 'F', 'C', 'X', 'S', 'V', 'M', 'IM', 'SI', 'TLD', 'FUEL', 'VALIDATION', 'P', 'IV', 'STOREDVALUE', 'DELIVERYGRID'"
    Private LiveLinkShutDownFile As String 'For use when the Life Link should shutdown gracefully; checked each timer event.
#End Region

#Region "Core Proeprties"

    Private LiveLinkRestartFrequency As Integer

    Private LiveLinkStartTime As DateTime
    Private lastKeepAlive As DateTime

#Region "Counters"
    Public CurrentCount As Long
    Public AwakeCount As Long

    Public CommsBackoffMinutes As Integer
    Public CommsBackoffCount As Integer
#End Region

    Private _noMSA_Flag As Boolean
    Private _okToSend As Boolean
    Private _conditionalSessionKey As String

    Private _flowTxInBatch As Integer
    Private _flowIterations As Integer
    Private _flowMaxRecords As Integer
    Private _flowInterval As Integer
    Private _awakeInterval As Integer
    Private _awakeCounterVerbose As Integer
    Private _leaseExpired As Boolean
    Private _startupSent As Boolean
    Private _awakeCounter As Integer

    Private _messageWaiting As Boolean
    Private _processing As LiveLinkCoreSync

    Private _pingEnabled As Boolean
    Private _databaseSizeExceeded As Boolean
    Private _databaseSizeExceededTimeout As DateTime
    Private _databaseTotalRecords As Integer
    Private _databaseTotalUnsyncedRecords As Integer
    Private _preSendProcess As String   ' Pre-Send Process File

    Private Const _pluMapFile As String = "PLUMap.XML"

    Private _pluMapXmlDoc As Xml.XmlDocument

    Private _logoImage As String
    Private _logoColor As String

    Private _liveSyncLastPoll As DateTime
    Private _offlineCashupSetupSettingsRetrieved As Boolean

    Public Event RefreshLease As RefreshLeaseEventHandler

#End Region

#Region "Timers"
    ''' <summary>
    ''' WithEvents lets methods bind to each timer's Elapsed event with Handles clauses.
    ''' </summary>
    Private WithEvents _timerPoll As Timers.Timer
    Private WithEvents _timerCommsBackoff As Timers.Timer
    Private WithEvents _timerSessionLease As Timers.Timer
    Private WithEvents _timerPing As Timers.Timer

    ''' <summary>
    ''' Timers.Timer intervals are in milliseconds, so this is one minute.
    ''' </summary>
    Private Const _timerPollInterval As Integer = 60000

#End Region

#Region "Properties"
    Private _appConfigFile As String

    Private _sessionKey As String
    Private _liveLinkID As String
    Private _entityID As Long
    Private _entityName As String
    Private _importConfigurationList As Dictionary(Of LiveLinkImportType, ILiveLinkImportConfiguration)

    ''' <summary>
    ''' A plain wrapper over _okToSend with no checks or side effects.
    ''' </summary>
    Private Property OK_To_Send As Boolean
        Get
            Return _okToSend
        End Get
        Set(value As Boolean)
            _okToSend = value
        End Set
    End Property

    ''' <summary>
    ''' The setter keeps the requested value only when offline cashup is on and a ping interval key
    ''' exists. For example, setting True while UseOfflineCashup is False stores False and stops the
    ''' timer.
    ''' </summary>
    Private Property PingEnabled As Boolean Implements ILiveLinkCore.PingEnabled
        Get
            Return _pingEnabled
        End Get
        Set(value As Boolean)
            _pingEnabled = If(LiveLinkConfiguration.UseOfflineCashup AndAlso LiveLinkConfiguration.PingInterval_KeyExists, value, False)
            ' The timer starts only if the instance is also running, so enabling ping before
            ' startup leaves the timer off until this is called again.
            StartStopPingTimer(_pingEnabled AndAlso IsRunning)
        End Set
    End Property

    ''' <summary>
    ''' A start request does nothing if PingEnabled is False or the timer is already running, so
    ''' repeated starts never reset the interval. A stop request always disables the timer.
    ''' </summary>
    Private Sub StartStopPingTimer(ByVal start As Boolean)
        If start AndAlso PingEnabled AndAlso Not _timerPing.Enabled Then
            ' The configured value is in seconds and has a 15-second floor: 5 gives Max(15000,
            ' 5000) = 15000 ms, and 30 gives 30000 ms.
            _timerPing.Interval = Math.Max(15000, LiveLinkConfiguration.PingInterval * 1000)
            _timerPing.Enabled = True
        ElseIf Not start Then
            _timerPing.Enabled = False
        End If
    End Sub

#End Region

#Region "Shared Properties"
    Private SetStatus As StatusController
    Private LogStatus As LogController
#End Region

#Region "POS Controllers"
    Private _posCommon As ICompositePOS
    Private _myRadiantListener As POS.Radiant.RadiantListener
    ''' <summary>
    ''' Declared WithEvents so handlers can bind to the Aloha listener's events with Handles
    ''' clauses.
    ''' </summary>
    Private WithEvents _myAlohaListener As POS.Aloha.AlohaListener
    Private _myAlohaPauseProcessing As Boolean

#End Region

    Private _signalRCommandHandler As SignalRCommandHandler
    Private _signalR As IDisposable

#Region "Events"
    ''' <summary>
    ''' Each event implements its ILiveLinkCore counterpart, so callers that hold only the interface
    ''' can still subscribe.
    ''' </summary>
    Public Event ImportBeginEvent As ILiveLinkCore.ImportBeginEventEventHandler Implements ILiveLinkCore.ImportBeginEvent
    Public Event ImportMessageEvent As ILiveLinkCore.ImportMessageEventEventHandler Implements ILiveLinkCore.ImportMessageEvent
    Public Event ImportCompleteEvent As ILiveLinkCore.ImportCompleteEventEventHandler Implements ILiveLinkCore.ImportCompleteEvent
    Public Event SendBeginEvent As ILiveLinkCore.SendBeginEventEventHandler Implements ILiveLinkCore.SendBeginEvent
    Public Event SendCompleteEvent As ILiveLinkCore.SendCompleteEventEventHandler Implements ILiveLinkCore.SendCompleteEvent
    Public Event PingStatusEvent As ILiveLinkCore.PingStatusEventEventHandler Implements ILiveLinkCore.PingStatusEvent
    Public Event RestartEvent As ILiveLinkCore.RestartEventEventHandler Implements ILiveLinkCore.RestartEvent
    Public Event ShutdownEvent As ILiveLinkCore.ShutdownEventEventHandler Implements ILiveLinkCore.ShutdownEvent
    Public Event VersionUpdateEvent As ILiveLinkCore.VersionUpdateEventEventHandler Implements ILiveLinkCore.VersionUpdateEvent
#End Region

    Private _lastTimerPollRestart As Date
    Private _lastTimerPollElapsed As Date
    Private _syncLocalUserIntervalCount As Integer


#Region "SignalR"
    ''' <summary>
    ''' Both members are ReadOnly, so the worker and queue stay the same for the object's lifetime.
    ''' The BlockingCollection lets several threads queue Action delegates at the same time.
    ''' </summary>
    Private ReadOnly _signalRBackgroundWorker As New BackgroundWorker
    Private ReadOnly _signalRBackgroundWorkQueue As New BlockingCollection(Of Action)

#End Region

End Class
