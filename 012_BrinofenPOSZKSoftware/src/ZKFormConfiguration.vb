' Describes the ZK fingerprint users form. It is enabled only when both the fingerprint and
' user-form settings are on, and it is never shown automatically. LoadForm shows the shared
' zkUsersView instance on a form thread and logs errors as warnings.
Imports System.Threading
Imports Brinofen.LiveLink.Interface
Imports Brinofen.POS.Common

Public Class ZKFormConfiguration
    Inherits FormConfigurationBase
    Private _formInstance As zkUsersView

    Public Sub New()
        _enabled = (LiveLinkConfiguration.ZKFingerprintEnabled And LiveLinkConfiguration.ZKFingerprintUserFormEnabled)
        _autoShow = False
        _formType = LiveLinkFormType.ZKFingerprintUsers
    End Sub

    Public Overrides Sub LoadForm(entityID As Long, entity As String, sessionKey As String, identity As String)
        Try
            Dim userForm = zkUsersView.GetInstance

            ' When GetInstance returns Nothing, no form is shown and no error is logged.
            If userForm IsNot Nothing Then
                _formInstance = userForm
                StartFormThread(AddressOf _formInstance.Show)
            End If

        Catch ex As Exception
            modLiveLink.LogEvent(EventLogEntryType.Warning, "Error creating new thread for ZK users form. Exception: {0}", ex.ToString)
        End Try
    End Sub
End Class
