' Turns scheduled DMPC actions into sounding alarms. On construction it subscribes to the
' manager's action events and reads two configuration sections: one defines each alarm, and the
' other maps action names to semicolon-separated alarm names. An added action whose name has a
' mapping is tracked by id. When a tracked action falls due and no alarm action is current, it
' becomes current and its alarms start. Performing or dismissing an action stops the current
' alarms and forgets the action, and a refresh clears everything. At most one alarm action is
' current at a time, and every handler does nothing while Enabled is False.
Imports System.Collections.Specialized
Imports System.Configuration
Imports RENVATEC.Utilities

''' <summary>
'''  Manages the triggering and switching of all Brinofen alarms
''' </summary>
Public Class AlarmManager

    Private _currentAlarmAction As AlarmAction
    Private _alarmDefinitions As AlarmCollection
    Private _alarmActions As AlarmActionCollection
    Private _alarmsByAction As Dictionary(Of String, AlarmCollection)
    ''' <summary>
    ''' Checked by each event handler; while False, actions that are added, due or performed are
    ''' neither tracked nor acted on.
    ''' </summary>
    Private _enabled As Boolean = True
    Private _manager As IDmpcManager
    Private _switch As ISwitchingDevice

    Private Const ConfigSectionAlarm As String = "alarmConfig"
    Private Const ConfigSectionAlarmAction As String = "alarmActionConfig"

    ''' <summary>
    ''' Switch must be stored before InitialiseFromConfig, because each Alarm keeps the device it is
    ''' given; replacing Switch later does not reach alarms already built.
    ''' </summary>
    Public Sub New(ByVal manager As IDmpcManager, ByVal switch As ISwitchingDevice)
        Me._switch = switch
        Me._manager = manager
        AddHandler manager.ActionAdded, AddressOf ActionAdded
        AddHandler manager.ActionPerformed, AddressOf ActionPerformed
        ' Dismissal is handled exactly like completion.
        AddHandler manager.ActionDismissed, AddressOf ActionPerformed
        AddHandler manager.ActionDue, AddressOf ActionDue
        AddHandler manager.ActionsRefreshing, AddressOf ActionsRefreshing
        InitialiseFromConfig()
    End Sub

    Public Property [Switch]() As ISwitchingDevice
        Get
            Return _switch
        End Get
        Set(ByVal value As ISwitchingDevice)
            _switch = value
        End Set
    End Property

    Public ReadOnly Property Manager() As IDmpcManager
        Get
            Return Me._manager
        End Get
    End Property

    Public Property Enabled() As Boolean
        Get
            Return _enabled
        End Get
        Set(ByVal value As Boolean)
            _enabled = value
        End Set
    End Property

    ''' <summary>
    ''' Stops every defined alarm and forgets tracked actions, but keeps the action-to-alarm
    ''' mapping.
    ''' </summary>
    Public Sub Reset()
        For Each alarm In AlarmDefinitions
            alarm.Stop()
        Next
        AlarmActions.Clear()
        If Not CurrentAlarmAction Is Nothing Then
            CurrentAlarmAction.Alarms.StopAll()
            CurrentAlarmAction = Nothing
        End If
    End Sub

    Private ReadOnly Property AlarmsByAction() As Dictionary(Of String, AlarmCollection)
        Get
            If Me._alarmsByAction Is Nothing Then
                Me._alarmsByAction = New Dictionary(Of String, AlarmCollection)
            End If
            Return Me._alarmsByAction
        End Get
    End Property

    Public ReadOnly Property AlarmDefinitions() As AlarmCollection
        Get
            If Me._alarmDefinitions Is Nothing Then
                Me._alarmDefinitions = New AlarmCollection
            End If
            Return Me._alarmDefinitions
        End Get
    End Property

    Public ReadOnly Property AlarmActions() As AlarmActionCollection
        Get
            If Me._alarmActions Is Nothing Then
                Me._alarmActions = New AlarmActionCollection
            End If
            Return Me._alarmActions
        End Get
    End Property

    ''' <summary>
    ''' Returns the same dictionary as AlarmsByAction, so changes made through it alter the live
    ''' mapping.
    ''' </summary>
    Public ReadOnly Property AlarmConfig() As Dictionary(Of String, AlarmCollection)
        Get
            If Me._alarmsByAction Is Nothing Then
                Me._alarmsByAction = New Dictionary(Of String, AlarmCollection)
            End If
            Return Me._alarmsByAction
        End Get
    End Property

    Private Sub InitialiseFromConfig()
        ' An absent section yields Nothing, and the loops below then throw NullReferenceException.
        Dim nvAlarms As NameValueCollection = ConfigurationManager.GetSection(ConfigSectionAlarm)
        Dim nvAlarmActions As NameValueCollection = ConfigurationManager.GetSection(ConfigSectionAlarmAction)
        ' Each value is an alarm initialiser string parsed by the Alarm constructor. The keys
        ' serve only for iteration, so alarms are indexed by their configured Name.
        For Each name In nvAlarms.AllKeys
            Dim alarm As New Alarm(nvAlarms(name), Me.Switch)
            AlarmDefinitions.Add(alarm)
        Next
        InitialiseAlarmActionMapping(nvAlarmActions)
    End Sub

    Private Sub InitialiseAlarmActionMapping(ByVal nvAlarmActions As NameValueCollection)
        For Each action In nvAlarmActions.AllKeys
            Dim alarms As New AlarmCollection
            ' For example, a value of "Siren;Lamp" maps the action to the two alarms named Siren
            ' and Lamp; a name with no matching definition throws KeyNotFoundException.
            Dim valueNames() As String = nvAlarmActions(action).Split(New Char() {";"c})
            For Each alarmName In valueNames
                ' The same Alarm instances are reused, so one alarm may belong to several actions
                ' and its state is shared between them.
                alarms.Add(AlarmDefinitions(alarmName))
            Next
            AlarmsByAction.Add(action, alarms)
        Next
    End Sub

    ''' <summary>
    ''' Replaces the whole mapping from the settings' Alarms lists rather than AlarmsDelimited, so
    ''' ParseAlarms must have run first. Settings with no alarms get no entry, and ActionAdded then
    ''' ignores their actions. Already tracked actions keep the collections they were given.
    ''' </summary>
    Public Sub LoadAlarmActionMapping(ByVal settings As AlarmActionSettingCollection)
        AlarmsByAction.Clear()
        For Each setting In settings
            If setting.Alarms.Count > 0 Then
                Dim alarms As New AlarmCollection
                For Each alarmName In setting.Alarms
                    alarms.Add(AlarmDefinitions(alarmName))
                Next
                AlarmsByAction.Add(setting.Action, alarms)
            End If
        Next
    End Sub

    Public Property AlarmSettings() As AlarmActionSettingCollection
        Get
            ' Rebuilds settings from the live mapping on every read. Only each setting's Alarms
            ' list is filled, and AlarmsDelimited stays empty until UnParseAlarms is called.
            Dim settingsEnum As Dictionary(Of String, AlarmCollection).Enumerator = AlarmsByAction.GetEnumerator
            Dim results As New AlarmActionSettingCollection
            Dim setting As AlarmActionSetting
            While settingsEnum.MoveNext
                Dim current As KeyValuePair(Of String, AlarmCollection) = settingsEnum.Current
                setting = New AlarmActionSetting(current.Key, String.Empty)
                current = settingsEnum.Current
                For Each alarm As Alarm In current.Value
                    setting.Alarms.Add(alarm.Name)
                Next
                results.Add(setting)
            End While
            Return results
        End Get
        Set(ByVal value As AlarmActionSettingCollection)
            LoadAlarmActionMapping(value)
        End Set
    End Property

    Public Property CurrentAlarmAction() As AlarmAction
        Get
            Return _currentAlarmAction
        End Get
        Set(ByVal value As AlarmAction)
            Me._currentAlarmAction = value
        End Set
    End Property

    Private Sub ActionDue(ByVal sender As Object, ByVal e As ActionEventArgs)
        ' Starts alarms only for a tracked action while nothing is current; a due action arriving
        ' while another sounds is skipped and stays in AlarmActions.
        If (Me.Enabled AndAlso ((Me.CurrentAlarmAction Is Nothing) And Me.AlarmActions.Contains(e.Action.ActionID))) Then
            MxClientLogger.LogInfo("(AlarmManager) ActionDue - CurrentAlarmAction set, all alarms turned on: action id={0}, action={1}, time={2}", e.Action.ActionID, e.Action.Action, e.Action.ActionTime.ToLongTimeString)
            CurrentAlarmAction = Me.AlarmActions.Item(e.Action.ActionID)
            Me.CurrentAlarmAction.Alarms.StartAll()
        End If
    End Sub

    Private Sub ActionPerformed(ByVal sender As Object, ByVal e As ActionEventArgs)
        If Me.Enabled Then
            MxClientLogger.LogInfo("(AlarmManager) ActionPerformed - CurrentAlarmAction released, all alarms turned off: action id={0}, action={1}, time={2}", e.Action.ActionID, e.Action.Action, e.Action.ActionTime.ToLongTimeString)
            ' The current alarms are stopped whichever action id arrives, and that id is then
            ' removed from the tracked actions.
            If Not Me.CurrentAlarmAction Is Nothing Then
                Me.CurrentAlarmAction.Alarms.StopAll()
                Me.CurrentAlarmAction = Nothing
            End If
            Me.AlarmActions.Remove(e.Action.ActionID)
        End If
    End Sub

    Private Sub ActionAdded(ByVal sender As Object, ByVal e As ActionEventArgs)
        ' Tracks an action only if its id is new and its name has an alarm mapping, keeping the
        ' due time for ShouldRaiseAlarm.
        If (Me.Enabled AndAlso (Not Me.AlarmActions.Contains(e.Action.ActionID) And Me.AlarmsByAction.ContainsKey(e.Action.Action))) Then
            MxClientLogger.LogInfo("(AlarmManager) ActionAdded: action id={0}, action={1}, time={2}", e.Action.ActionID, e.Action.Action, e.Action.ActionTime.ToLongTimeString)
            Me.AlarmActions.Add(New AlarmAction(e.Action.ActionID, e.Action.ActionTime, e.Action.Action, Me.AlarmsByAction.Item(e.Action.Action)))
        End If
    End Sub

    Private Sub ActionsRefreshing(ByVal sender As Object, ByVal e As EventArgs)
        If Me.Enabled Then
            MxClientLogger.LogInfo("(AlarmManager) All AlarmActions cleared due to ActionsRefreshing event.")
            ' Tracked actions are cleared and any sounding alarms stopped, so actions must be
            ' added again after the refresh.
            AlarmActions.Clear()
            If CurrentAlarmAction IsNot Nothing Then
                CurrentAlarmAction.Alarms.StopAll()
                CurrentAlarmAction = Nothing
            End If
        End If
    End Sub

End Class  'AlarmManager
