' Holds one clock form host at a time and exposes it through IEasyClock. GetInstance creates the
' instance only when none exists and returns Nothing while one is active. Show builds the
' UserClock form and runs its message loop on the calling thread, blocking until the form closes,
' then releases the instance so GetInstance can create a new one. ReloadUserList marshals
' SetUserList onto the form's thread, and the form's user-sync event is passed on to IEasyClock
' listeners.
#Region " Imports "

Imports Brinofen.POS.Common
Imports Brinofen.BusinessObjects.LiveLink
Imports Brinofen.LiveLink.Interface
Imports Brinofen.Services

#End Region

Namespace EasyClock
    Public Class UserClockView
        Implements IEasyClock

        Private WithEvents _userClock As EasyClock.UserClock
        Private Shared _userClockInstance As UserClockView
        Private ReadOnly _entityID As Long
        Private ReadOnly _posType As String
        Private ReadOnly _useODBC As Boolean
        Private ReadOnly _uniqueID As String
        Private ReadOnly _sessionKey As String

        ''' <summary>
        ''' Always reports False; assigned values are discarded.
        ''' </summary>
        Public Property AllowClose As Boolean Implements IEasyClock.AllowClose
            Get
                Return False
            End Get
            Set(value As Boolean)

            End Set
        End Property
        Public Event TimeClockSyncLocalUsers() Implements IEasyClock.TimeClockSyncLocalUsers

        Private Sub RaiseTimeClockSyncLocalUsers() Handles _userClock.TimeClockSyncLocalUsers
            RaiseEvent TimeClockSyncLocalUsers()
        End Sub

        Private Sub New(ByVal entityID As Long, ByVal posType As String, ByVal useODBC As Boolean, ByVal uniqueID As String, ByVal sessionKey As String)
            _entityID = entityID
            _posType = posType
            _useODBC = useODBC
            _uniqueID = uniqueID
            _sessionKey = sessionKey
        End Sub

        ''' <summary>
        ''' A second call while an instance is active returns Nothing, not the existing instance.
        ''' </summary>
        Public Shared Function GetInstance(ByVal entityID As Long, ByVal posType As String, ByVal useODBC As Boolean, ByVal uniqueID As String, ByVal sessionKey As String) As UserClockView
            If _userClockInstance Is Nothing Then
                _userClockInstance = New UserClockView(entityID, posType, useODBC, uniqueID, sessionKey)
                Return _userClockInstance
            End If
            Return Nothing
        End Function

        Public Shared Sub ReleaseInstance()
            _userClockInstance = Nothing
        End Sub

        Public Sub Show() Implements IEasyClock.Show
            Try
                _userClock = New UserClock(_entityID, _posType, _useODBC, _uniqueID, _sessionKey)
                ' Blocks until the form closes; the Finally then clears the singleton.
                System.Windows.Forms.Application.Run(_userClock)
            Catch ex As Exception
                modLiveLink.LogEvent(EventLogEntryType.Error, "Exception occurred in the User Clock application. Exception: {0}", ex.ToString())
            Finally
                ReleaseInstance()
            End Try
        End Sub

        Public Function ReloadUserList() As Boolean Implements IEasyClock.ReloadUserList
            Dim success As Boolean = True

            Try
                If _userClock IsNot Nothing Then
                    ' Invoke waits for SetUserList to finish on the form's thread; exceptions are
                    ' logged and reported as False.
                    _userClock.Invoke(New TimeClock.ReloadFormUserList(AddressOf _userClock.SetUserList))
                Else
                    success = False
                End If
            Catch ex As Exception
                modLiveLink.LogEvent(EventLogEntryType.Error, "Exception occurred invoking SetUserList() in UserClock. Exception: {0}", ex.Message)
                success = False
            End Try

            Return success
        End Function

    End Class
End Namespace
