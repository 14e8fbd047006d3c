' Contract for hosting the clock window, reloading users, and sync notifications.
Imports Brinofen.LiveLink.Interface

Public Interface IEasyClock
    Property AllowClose As Boolean
    Event TimeClockSyncLocalUsers()
    Sub Show()
    Function ReloadUserList() As Boolean
End Interface
