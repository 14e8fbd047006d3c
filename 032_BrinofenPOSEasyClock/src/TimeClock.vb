''' <summary>
''' The time clock window TimeClockSingleton shows when TimeClockType is not UserClock: the
''' UserClock form, opened for the entity, POS type, database and lease that the singleton hands
''' on. The form reads its other settings (breaks, log-in, closing) from LiveLinkConfiguration.
''' Where new employees are allowed, its New Employee button opens NewEntry for the entity, POS and logo.
''' </summary>
Public Class TimeClock
    Inherits EasyClock.UserClock

    Public Delegate Sub ReloadFormUserList()

    Public Property AllowClose As Boolean = True

    ''' <summary>Below the messages, only where new employees are allowed.</summary>
    Friend WithEvents ButtonNewEmployee As Button

    Public Sub New(ByVal uniqueID As String, ByVal sessionKey As String, ByVal entityID As String,
                   ByVal entityName As String, ByVal posType As String, ByVal useODBC As String,
                   ByVal loginTimeWindow As Integer, ByVal allowBreaks As Boolean,
                   ByVal allowNewEmployees As Boolean, ByVal logoImage As String, ByVal logoColor As String)
        MyBase.New(CLng(entityID), posType, CBool(useODBC), uniqueID, sessionKey)
        If allowNewEmployees Then
            ButtonNewEmployee = New Button With {.Text = "New Employee", .Font = ButtonStartShift.Font, .Size = New Size(ButtonEndShift.Right - ButtonStartShift.Left, ButtonStartShift.Height),
                                                 .Location = New Point(PanelStartEndButtons.Left + ButtonStartShift.Left, PanelStartEndButtons.Top + PanelMessages.Bottom + 10)}
            GroupBoxClockInOut.Controls.Add(ButtonNewEmployee)
            ButtonNewEmployee.BringToFront()
            AddHandler ButtonNewEmployee.Click, Sub()
                                                    Using entry As New NewEntry(entityID, entityName, posType, CBool(useODBC), logoImage, logoColor)
                                                        entry.ShowDialog(Me)
                                                    End Using
                                                End Sub
        End If
    End Sub

    Public Sub ReloadUserList()
        SetUserList()
    End Sub

End Class
