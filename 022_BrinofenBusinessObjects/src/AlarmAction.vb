' Ties one scheduled action, by id, name and due time, to the alarms that sound for it.
' ShouldRaiseAlarm compares the due time with the clock, and AlarmsRaised reports whether every
' alarm in the group has been started at least once.
Imports RENVATEC.Utilities

'''  Models a wrapper for an Brinofen alarm group
Public Class AlarmAction

    Private _alarmTime As Date
    Private _actionId As Long
    Private _action As String
    Private _alarms As AlarmCollection

    Public Sub New(ByVal actionId As Long, ByVal alarmTime As Date, ByVal action As String, ByVal alarms As AlarmCollection)
        _action = action
        _actionId = actionId
        _alarms = alarms
        _alarmTime = alarmTime
    End Sub

    Public Property ActionId() As Long
        Get
            Return Me._actionId
        End Get
        Set(ByVal value As Long)
            Me._actionId = value
        End Set
    End Property

    Public Property Action() As String
        Get
            Return Me._action
        End Get
        Set(ByVal value As String)
            Me._action = value
        End Set
    End Property

    Public Property AlarmTime() As Date
        Get
            Return Me._alarmTime
        End Get
        Set(ByVal value As Date)
            Me._alarmTime = value
        End Set
    End Property

    ''' <summary>
    ''' Never returns Nothing: an empty collection is created if none was given.
    ''' </summary>
    Public ReadOnly Property Alarms() As AlarmCollection
        Get
            If Me._alarms Is Nothing Then
                Me._alarms = New AlarmCollection
            End If
            Return Me._alarms
        End Get
    End Property

    Public Function ShouldRaiseAlarm() As Boolean
        Dim result As Boolean
        ' Due when the time is now or past: an alarm time of 10:00 checked at 10:01 gives True.
        If (Me.AlarmTime.CompareTo(Date.Now) <= 0) Then
            result = True
        Else
            result = False
        End If
        Return result
    End Function

    Public ReadOnly Property AlarmsRaised() As Boolean
        Get
            ' An empty group yields True. Alarm objects can be shared between groups, so a start
            ' made for another action also counts here.
            For Each alarm As Alarm In Alarms
                If Not alarm.WasRaised Then Return False
            Next
            Return True
        End Get
    End Property

End Class
