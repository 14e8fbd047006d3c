Imports System.Timers

' encapsulates the functionality to check the state of backorders in        
' the dmpc manager and initiate a reset, which should result in the        
' production list being recalculated. 

''' <summary>
''' Counts timer ticks in cycles of MaxBackorderAgeMinutes ticks. It raises ResetRequired when the
''' same oldest backorder was seen on every tick of a cycle. A cycle lasts that many minutes only
''' when ticks are a minute apart.
''' </summary>
Public Class DmpcResetChecker
    Private _maxBackorderAgeMinutes As Integer
    Private _manager As IDmpcManager
    Private _timer As Timers.Timer
    Private _tickCounter As Integer
    Private _cyclesCompleted As Integer
    Private _stopAfterCycles As Integer
    Private _backorderDateList As List(Of DateTime)
    Private _checkInterval As Long
    Private _isChecking As Boolean
    Private ReadOnly _tickLock As New Object

#Region " Ctors "

    ''' <summary>
    ''' StopAfterCycles stays 0 here. CyclesCompleted is at least 1 when it is compared, so checking
    ''' never stops by itself.
    ''' </summary>
    Public Sub New(ByVal checkInterval As Long, _
                   ByVal maxBackorderAgeMinutes As Integer, _
                   ByVal manager As IDmpcManager)
        CommonInit(checkInterval, maxBackorderAgeMinutes, manager)

    End Sub

    Public Sub New(ByVal checkInterval As Long, _
                   ByVal stopAfterCycles As Integer, _
                   ByVal maxBackorderAgeMinutes As Integer, _
                   ByVal manager As IDmpcManager)
        _stopAfterCycles = stopAfterCycles
        CommonInit(checkInterval, _
                       maxBackorderAgeMinutes, _
                       manager)
    End Sub

    Public Sub StopChecking()
        CheckTimer.Stop()
        Me.IsChecking = False
    End Sub
    Public Sub ResumeChecking()
        CheckTimer.Start()
        Me.IsChecking = True
    End Sub

    Public Property IsChecking() As Boolean
        Get
            Return _isChecking
        End Get
        Private Set(ByVal value As Boolean)
            _isChecking = value
        End Set
    End Property

    ''' <summary>
    ''' This starts the timer immediately and subscribes to ManagerStarted, so manager must not be
    ''' Nothing.
    ''' </summary>
    Private Sub CommonInit(ByVal checkInterval As Long, _
                           ByVal maxBackorderAgeMinutes As Integer, _
                           ByVal manager As IDmpcManager)

        ' This must be set before CheckTimer is first read, because the timer takes its interval
        ' once, when it is created.
        _checkInterval = checkInterval
        ' we will check every 'checkInterval' seconds.     
        _maxBackorderAgeMinutes = maxBackorderAgeMinutes
        ' backorders will not be allowed to be older than this number 
        ' of minutes.
        _manager = manager
        AddHandler CheckTimer.Elapsed, AddressOf CheckTimer_Tick
        AddHandler manager.ManagerStarted, AddressOf CheckOnStartup
        TickCounter = 0
        ResumeChecking()
    End Sub

    Public ReadOnly Property StopAfterCycles() As Integer
        Get
            Return _stopAfterCycles
        End Get
    End Property

    Private ReadOnly Property CheckInterval() As Long
        Get
            Return _checkInterval
        End Get
    End Property

#End Region

#Region " Methods "

    ''' <summary>
    ''' Runs once when the manager starts. It processes outstanding sales first, so that the
    ''' backorder total it then reads reflects them.
    ''' </summary>
    Private Sub CheckOnStartup(ByVal sender As Object, ByVal e As EventArgs)
        ' if on startup, we still haven't processed sales, do it now,
        ' and if we find backorders, then raise a reset event.
        If Not Me.Manager.SalesProcessed Then
            RENVATEC.Utilities.MxClientLogger.LogInfo("(ResetLevelsChecker) Initiating processing of sales on startup.")
            Me.Manager.ProcessSales(False, True)
        End If
        If Me.Manager.GetBackorderTotal > 0 Then
            RENVATEC.Utilities.MxClientLogger.LogInfo("(ResetLevelsChecker) Found backorders on startup.")
            RaiseResetRequiredEvent()
        End If
    End Sub

    ''' <summary>
    ''' System.Timers.Timer raises Elapsed on a thread-pool thread. The culture is therefore set on
    ''' every tick, so dates formatted or parsed here use en-AU.
    ''' </summary>
    Private Sub CheckTimer_Tick(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        System.Threading.Thread.CurrentThread.CurrentCulture = RENVATEC.Utilities.General.CreateCulture("en-AU")
        System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("en-AU", False)
        SyncLock _tickLock
        TickCounter += 1
        RENVATEC.Utilities.MxClientLogger.LogInfo("(ResetLevelsChecker) TickCounter={0}", TickCounter)
        ' Only the oldest backorder is recorded each tick. A tick with none adds nothing, so that
        ' cycle's list is shorter than MaxBackorderAgeMinutes and cannot trigger a reset.
        Dim oldestBO As DateTime? = Me.Manager.GetOldestBackorderTime

        If oldestBO.HasValue Then
            BackorderDateList.Add(oldestBO.Value)
            RENVATEC.Utilities.MxClientLogger.LogInfo("(ResetLevelsChecker) Added oldest backorder to list date={0}", oldestBO.Value.ToString("dd/MM/yyyy HH:mm:ss.fff"))
        Else
            RENVATEC.Utilities.MxClientLogger.LogInfo("(ResetLevelsChecker) No backorders found.")
        End If

        ' This is an exact equality test. If MaxBackorderAgeMinutes is 0 or less, or is lowered
        ' below the current count mid-cycle, no cycle ever completes.
        If TickCounter = MaxBackorderAgeMinutes Then
            CyclesCompleted += 1

            If AtLeastOneBackorderExceedsAgeLimit() Then
                RaiseResetRequiredEvent()
            End If
            TickCounter = 0
            BackorderDateList.Clear()
            RENVATEC.Utilities.MxClientLogger.LogInfo("(ResetLevelsChecker) counters reset.")
            If StopAfterCycles = CyclesCompleted Then
                ' terminate checking for backorders. (used for tests) 
                StopChecking()
            End If
        End If
        End SyncLock

    End Sub

    ''' <summary>
    ''' Returns True only when every tick in the cycle recorded an oldest backorder and all of them
    ''' carry the same time. With a limit of 5, five ticks all reporting time T give a count of 5
    ''' and first equal to last.
    ''' </summary>
    Private Function AtLeastOneBackorderExceedsAgeLimit() As Boolean
        ' After sorting, the minimum is first and the maximum last, so equal ends mean every entry
        ' is equal.
        BackorderDateList.Sort()
        ' if at least one backorder is on the list for every tick 
        ' of the clock, we should notice it as the earliest backorder 
        ' remains on the list the longest. If it is on the list as many
        ' times as ticks occur on the clock, then it is at least as old as
        ' the max allowed age and we should trigger a reset. If the 
        ' earliest backorder has been there as long as the latest, then we
        ' know that no backorder is older than another, so we should trigger
        ' a reset. 
        If BackorderDateList.Count > 0 AndAlso _
           BackorderDateList.Count = MaxBackorderAgeMinutes AndAlso _
           BackorderDateList(0) = BackorderDateList(BackorderDateList.Count - 1) Then
            Return True
        Else
            Return False
        End If

    End Function

    Private Sub RaiseResetRequiredEvent()
        RaiseEvent ResetRequired(Me, New EventArgs)
    End Sub

    ''' <summary>
    ''' Created on first use. Changing _checkInterval afterwards does not change the running timer.
    ''' </summary>
    Private ReadOnly Property CheckTimer() As System.Timers.Timer
        Get
            If _timer Is Nothing Then
                ' set interval to check length from param file.
                _timer = New System.Timers.Timer(CheckInterval)
            End If
            Return _timer
        End Get
    End Property

    Private ReadOnly Property BackorderDateList() As List(Of DateTime)
        Get
            If _backorderDateList Is Nothing Then
                _backorderDateList = New List(Of DateTime)
            End If
            Return _backorderDateList

        End Get
    End Property

#End Region

#Region " Properties "

    Public Property CyclesCompleted() As Integer
        Get
            Return _cyclesCompleted
        End Get
        Set(ByVal value As Integer)
            _cyclesCompleted = value
        End Set
    End Property

    Private Property TickCounter() As Integer
        Get
            Return _tickCounter
        End Get
        Set(ByVal value As Integer)
            _tickCounter = value
        End Set
    End Property

    Public Property Manager() As IDmpcManager
        Get
            Return _manager
        End Get
        Set(ByVal value As IDmpcManager)
            _manager = value
        End Set
    End Property

    Public Property MaxBackorderAgeMinutes() As Integer
        Get
            Return _maxBackorderAgeMinutes
        End Get
        Set(ByVal value As Integer)
            _maxBackorderAgeMinutes = value
        End Set
    End Property

#End Region

#Region " Events "

    Public Event ResetRequired As EventHandler

#End Region
End Class
