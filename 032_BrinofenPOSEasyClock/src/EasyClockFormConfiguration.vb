' Configures and launches the EasyClock form for the POS host. The constructor reads enablement
' and auto-show from LiveLinkConfiguration. LoadForm builds either a user clock or a time clock
' according to configuration, stores it in the WithEvents field, raises SyncLocalUsers and shows
' the form on a separate form thread. The instance's own TimeClockSyncLocalUsers event is
' re-raised as SyncLocalUsers, and RefreshUserList reloads the instance's user list once LoadForm
' has stored one.
Imports System.Threading
Imports Brinofen.LiveLink.Interface
Imports Brinofen.LiveLink.Interface.Wrapper
Imports Brinofen.POS.Common

Public Class EasyClockFormConfiguration
    Inherits FormConfigurationBase

    Public Event SyncLocalUsers(sender As Object, args As EventArgs)

    Private Enum EasyClockType
        TimeClock
        UserClock
    End Enum

    Private WithEvents _easyClockInstance As IEasyClock
    ''' <summary>
    ''' This handler only fires while _easyClockInstance holds an instance, because WithEvents wires
    ''' it up on assignment.
    ''' </summary>
    Private Sub RaiseTimeClockSyncLocalUsers() Handles _easyClockInstance.TimeClockSyncLocalUsers
        RaiseEvent SyncLocalUsers(Me, New EventArgs())
    End Sub

    Public Sub New()
        _enabled = LiveLinkConfiguration.TimeClockAvailable
        _autoShow = LiveLinkConfiguration.TimeClockAutoShow
        _formType = LiveLinkFormType.EasyClock
    End Sub

    Public Sub RefreshUserList()
        If Not _easyClockInstance Is Nothing Then
            _easyClockInstance.ReloadUserList()
        End If
    End Sub

    Public Overrides Sub LoadForm(entityID As Long, entity As String, sessionKey As String, identity As String)

        Dim instance As IEasyClock = CreateEasyClock(entityID, entity, sessionKey, identity)

        If Not instance Is Nothing Then
            Try
                _easyClockInstance = instance
                _easyClockInstance.AllowClose = LiveLinkConfiguration.TimeClockAllowClose

                ' The event is raised synchronously before the form thread starts, so subscribers
                ' run before the clock is shown.
                RaiseEvent SyncLocalUsers(Me, EventArgs.Empty)

                StartFormThread(AddressOf _easyClockInstance.Show)

            Catch ex As Exception

                ' The failure is logged as a warning rather than thrown, and _easyClockInstance
                ' may already be assigned by this point.
                LogEvent("Error creating new thread for time clock." & vbCrLf & vbCrLf & "Error: " & ex.Message, EventLogEntryType.Warning, 0)
            End Try
        End If


    End Sub

    Private Function CreateEasyClock(entityID As Long, entity As String, sessionKey As String, identity As String) As IEasyClock
        Dim result As IEasyClock = Nothing
        Dim easyClockType As EasyClockType

        Try
            ' Any parse failure falls back to TimeClock, including an unknown name or Nothing.
            ' Enum.Parse is case-sensitive here, so "userclock" also becomes TimeClock.
            easyClockType = CType([Enum].Parse(GetType(EasyClockType), LiveLinkConfiguration.TimeClockType), EasyClockType)
        Catch ex As Exception
            easyClockType = EasyClockType.TimeClock
        End Try

        Select Case easyClockType
            Case EasyClockType.UserClock
                result = EasyClock.UserClockView.GetInstance(entityID, LiveLinkConfiguration.POSType, LiveLinkConfiguration.Use_ODBC_DB_Connect, identity, sessionKey)
            Case Else
                result = TimeClockSingleton.GetInstance(identity, sessionKey, entityID.ToString(),
                                                        entity, LiveLinkConfiguration.POSType.ToUpper(),
                                                        LiveLinkConfiguration.Use_ODBC_DB_Connect,
                                                        LiveLinkConfiguration.TimeClockLoginWindow,
                                                        LiveLinkConfiguration.TimeClockAllowBreaks,
                                                        LiveLinkConfiguration.TimeClockAllowNewEmployees,
                                                        LiveLinkConfiguration.LogoImage, LiveLinkConfiguration.LogoColor)
        End Select

        Return result
    End Function

End Class
