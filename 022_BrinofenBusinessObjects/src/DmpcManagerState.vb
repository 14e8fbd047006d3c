''' <summary>
''' Represents the different values the Dmpc Manager state can be. Should be 
''' set by the user interface.
''' </summary>
Public Enum DmpcManagerState
    ''' <summary>
    ''' Values are implicit from 0, so Started is the default of an unassigned field. Adding a
    ''' member anywhere but the end renumbers those after it.
    ''' </summary>
    Started
    Stopped
    WaitingForResetLevels
    WaitingForProjection
    WaitingForConnection
End Enum

''' <summary>
''' Normal is 0 and is therefore the default value.
''' </summary>
Public Enum DmpcScreenState
    Normal
    WaitingForActions
    WaitingForCookers
End Enum
