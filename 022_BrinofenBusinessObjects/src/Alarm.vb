' Drives one alarm output: starting it turns its address on through a switching device and, for a
' positive duration, arms a one-shot timer whose expiry switches the address off again. Settings
' come either from a semicolon-separated initialiser string or from explicit values. The switching
' device is supplied by the caller and may be shared with other alarms, as AlarmManager passes the
' same device to each alarm it builds. WasRaised records that Start ran at least once, and nothing
' in this class clears it.
Imports System.Timers
Imports System.Threading
Imports RENVATEC.Utilities

''' <summary>
'''  Represents a sounding Brinofen channel alarm
''' </summary>
Public Class Alarm

    Private _address As Integer
    Private _name As String
    Private _defaultDuration As Integer
    Private _isOn As Boolean
    Private _wasRaised As Boolean
    Private _alarmTimer As Timers.Timer
    Private _switch As ISwitchingDevice

    Public Sub New(ByVal keyValueInitialiser As String, ByVal [switch] As ISwitchingDevice)

        Dim keys As String() = New String() {"Address", "Name", "DefaultDuration"}
        ' Only the three listed keys are requested; the loop below rejects the configuration if
        ' any returned entry has an empty value.
        Dim namevalues As Hashtable = TestUtils.Strings.ParseNameValueString(";"c, keyValueInitialiser, keys)
        Dim e As IDictionaryEnumerator = namevalues.GetEnumerator

        While e.MoveNext
            If String.IsNullOrEmpty(e.Entry.Value.ToString()) Then
                Throw New System.Configuration.ConfigurationErrorsException("Invalid alarm configuration. Required keys are ""Address, Name and DefaultDuration""")
            End If
        End While
        ' CInt throws if Address or DefaultDuration is not numeric, so a malformed initialiser
        ' fails here after the emptiness check.
        Me.Address = CInt(namevalues("Address"))
        Me.Name = namevalues("Name").ToString
        Me.DefaultDuration = CInt(namevalues("DefaultDuration"))
        _switch = [switch]
    End Sub

    Public Sub New(ByVal name As String, ByVal address As Integer, ByVal defaultDuration As Integer, ByVal [switch] As ISwitchingDevice)
        _address = address
        _name = name
        _defaultDuration = defaultDuration
        _switch = [switch]
    End Sub

    Public ReadOnly Property WasRaised() As Boolean
        Get
            Return Me._wasRaised
        End Get
    End Property

    Public Property IsOn() As Boolean
        Get
            Return Me._isOn
        End Get
        Set(ByVal value As Boolean)
            Me._isOn = value
        End Set
    End Property

    Public Property Address() As Integer
        Get
            Return Me._address
        End Get
        Set(ByVal value As Integer)
            Me._address = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return Me._name
        End Get
        Set(ByVal value As String)
            Me._name = value
        End Set
    End Property

    Public Property DefaultDuration() As Integer
        Get
            Return _defaultDuration
        End Get
        Set(ByVal value As Integer)
            _defaultDuration = value
        End Set
    End Property

    Private ReadOnly Property SwitchingDevice() As ISwitchingDevice
        Get
            Return Me._switch
        End Get
    End Property

    ''' <summary>
    ''' Created on first use with AutoReset off, so each Start arms it for a single Elapsed event.
    ''' </summary>
    Private ReadOnly Property AlarmTimer() As Timers.Timer
        Get
            If Me._alarmTimer Is Nothing Then
                Me._alarmTimer = New Timers.Timer
                Me._alarmTimer.AutoReset = False
                AddHandler Me._alarmTimer.Elapsed, AddressOf AlarmTimerElapsed
            End If
            Return _alarmTimer
        End Get
    End Property

    ''' <summary>
    ''' Runs on a thread-pool thread when the interval lapses, then switches the alarm off and logs
    ''' as a normal Stop would.
    ''' </summary>
    Private Sub AlarmTimerElapsed(ByVal sender As Object, ByVal e As ElapsedEventArgs)
        AlarmTimer.Stop()
        Me.Stop()
    End Sub

    ''' <summary>
    ''' Duration is in milliseconds; zero or a negative value leaves the alarm on until Stop is
    ''' called. For example, a duration of 5000 switches the address off about five seconds later.
    ''' The device is enabled if it is not, before the address is switched on.
    ''' </summary>
    Public Sub Start(ByVal duration As Integer)
        Me.IsOn = True
        If duration > 0 Then
            AlarmTimer.Interval = duration
            AlarmTimer.Start()
        End If
        If Not Me.SwitchingDevice.Enabled Then
            Me.SwitchingDevice.Enabled = True
        End If
        Me.SwitchingDevice.Switch(Me.Address, True)
        Me._wasRaised = True
    End Sub

    Public Sub Start()
        Start(DefaultDuration)
        MxClientLogger.LogInfo("(AlarmManager) " + ToString() + " - STARTED")
    End Sub

    Public Sub [Stop]()
        ' Checks the field rather than AlarmTimer, so stopping an alarm that never ran does not
        ' create a timer.
        If Me._alarmTimer IsNot Nothing Then Me._alarmTimer.Stop()
        Me.SwitchingDevice.Switch(Me.Address, False)
        Me.IsOn = False
        MxClientLogger.LogInfo("(AlarmManager) " + ToString() + " - STOPPED")
    End Sub

    Public Overrides Function ToString() As String
        Return String.Format("Brinofen.BusinessObjects.Alarm [Name={0}]", Name)
    End Function

End Class
