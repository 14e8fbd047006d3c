''' <summary>
''' Event handler signatures pairing a sender with action or alarm-settings arguments.
''' </summary>
Public Delegate Sub ActionEventHandler(sender As Object, e As ActionEventArgs)
Public Delegate Sub AlarmSettingsEventHandler(ByVal sender As Object, ByVal e As AlarmSettingsEventArgs)
