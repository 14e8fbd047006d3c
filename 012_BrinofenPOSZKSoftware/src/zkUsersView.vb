Imports System.Windows.Forms
Imports Brinofen.POS.Common

''' <summary>
''' This class instantiates and initiates the zkUsersForm
''' </summary>
Public Class zkUsersView

    Private Shared _zkUsersFormInstance As zkUsersView = Nothing

    Private Sub New()

    End Sub

    ''' <summary>
    ''' GetInstance method to instantiate the zkUsersFormInstance
    ''' </summary>
    Public Shared Function GetInstance() As zkUsersView
        If IsNothing(_zkUsersFormInstance) Then
            _zkUsersFormInstance = New zkUsersView
            Return _zkUsersFormInstance
        Else
            ' Returns Nothing while a window is open, so callers must check for Nothing before
            ' calling Show.
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Releases the instance
    ''' </summary>
    Public Shared Sub ReleaseInstance()
        _zkUsersFormInstance = Nothing
    End Sub


    ''' <summary>
    ''' Shows the zkUsers form
    ''' </summary>
    Public Sub Show()
        Try
            ' Application.Run blocks until the form closes.
            Application.Run(New zkUsersForm())
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception occurred in the ZK users management application. Exception: {0}", ex.ToString)
        Finally
            ' Runs after a normal close or a failure, so GetInstance can open a new window.
            ReleaseInstance()
        End Try

    End Sub

End Class
