''' <summary>
''' Controller interface for the IDmpc user control
''' </summary>
Public Interface IDmpcScreen
#Region " Properties "

    Property StartX() As Int32
    Property StartY() As Int32
    Property Key() As String
    ReadOnly Property Manager As IDmpcManager
    ''' <summary>
    ''' Write-only: the screen is handed these collections to show but offers no getter to read them
    ''' back.
    ''' </summary>
    WriteOnly Property Actions As DmpcActionCollection
    WriteOnly Property ItemLevels As DmpcItemStatusCollection
    WriteOnly Property AlarmSettings As AlarmActionSettingCollection
    Property CanResetLevels As Boolean
    Property CanChangeAlarmSettings As Boolean
    Property CanUpdateActions As Boolean
    Property CurrentTime As DateTime

#End Region

#Region " Methods "
    Sub SetCookers(cookers As DataSet)
    Sub SetStatusMessage(message As String)
    Sub ClearStatusMessage()
    Sub SetScreenState(state As DmpcScreenState)
    Sub UpdateDisplay()
    ''' <summary>
    ''' Message severity is expressed with the framework's SourceLevels values.
    ''' </summary>
    Sub DisplayMessageBox(type As System.Diagnostics.SourceLevels, message As String)
    Function PromptForUserConfirmation(promptMessage As String) As Boolean
    ''' <summary>
    ''' Receives the manager state so the screen knows which waiting state applies; ExitWaitMode
    ''' takes no state and ends the wait.
    ''' </summary>
    Sub EnterWaitMode(managerState As DmpcManagerState)
    Sub ExitWaitMode()

    Sub PromptToResetLevels(userInitiated As Boolean)
#End Region

#Region " Events "
    ''' <summary>
    ''' Raised by the screen implementation for listeners to handle; action events reuse
    ''' ActionEventHandler and alarm events AlarmSettingsEventHandler from Delegates.
    ''' </summary>
    Event PerformAction As ActionEventHandler
    Event DismissAction As ActionEventHandler
    Event AdjustAction As ActionEventHandler
    Event WasteInventoryItem As WasteEventHandler
    Event LevelsResetting As EventHandler
    Event LevelsReset As ResetLevelsEventHandler
    Event CookerAvailabilityChanged As EventHandler
    Event UpdateActions As EventHandler
    Event InsertAction As ActionEventHandler
    Event AlarmSettingsChanged As AlarmSettingsEventHandler
    Event TestAlarm As AlarmSettingsEventHandler
#End Region

End Interface
