''' <summary>
''' The time clock window TimeClockSingleton shows when TimeClockType is not UserClock: the
''' UserClock form, opened for the entity, POS type, database and lease that the singleton hands
''' on. The form reads its other settings (breaks, log-in, closing) from LiveLinkConfiguration.
''' </summary>
Public Class TimeClock
    Inherits EasyClock.UserClock

    Public Delegate Sub ReloadFormUserList()

    Public Property AllowClose As Boolean = True

    Public Sub New(ByVal uniqueID As String, ByVal sessionKey As String, ByVal entityID As String,
                   ByVal entityName As String, ByVal posType As String, ByVal useODBC As String,
                   ByVal loginTimeWindow As Integer, ByVal allowBreaks As Boolean,
                   ByVal allowNewEmployees As Boolean, ByVal logoImage As String, ByVal logoColor As String)
        MyBase.New(CLng(entityID), posType, CBool(useODBC), uniqueID, sessionKey)
    End Sub

    Public Sub ReloadUserList()
        SetUserList()
    End Sub

End Class
