' Handles the time-clock buttons on the UserClock form. Each press becomes a time punch: start or
' end of shift, start or end of break, or a rest pause. The same code keeps the user, job and role
' pickers and the user list current. Every punch handler runs in the same order: CheckValidFields,
' ValidateUser, a check of the employee's last punch from GetLastShiftType, optional remote
' checking through ValidateUserClock, and finally InsertTimePunch with logging and DisplaySuccess
' or DisplayError. The LiveLinkConfiguration flags decide which pickers are required, and the
' form-level _currentShiftType field is set just before remote validation. Refreshing users posts
' a command row to the database and polls for the reply on a pool thread, marshalling back to the
' UI thread with Invoke.
Imports DPFP
Imports DPFP.Capture
Imports RENVATEC.Utilities.Database
Imports Brinofen.BusinessObjects
Imports Brinofen.POS.Common
Imports Brinofen.POS.Common.modLiveLink
Imports Brinofen.Services.LiveLink

Namespace EasyClock

    Partial Public Class UserClock
        Inherits System.Windows.Forms.Form
        Implements DPFP.Capture.EventHandler

#Region "Private Methods"
        ''' <summary>
        ''' Starts a shift. The job code, job and role pickers are checked before the last punch is
        ''' looked up, so a missing selection is reported even when a shift is already open.
        ''' </summary>
        Private Sub ButtonStartShift_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonStartShift.Click
            Try
                If Not CheckValidFields() Then
                    MinimalResetValues()
                    Return
                End If

                Dim user As BusinessUser = ValidateUser()

                ' A Nothing result from ValidateUser is treated as a failed login: RaiseLoginError
                ' reports it and only the entry fields are reset.
                If user Is Nothing Then
                    RaiseLoginError()
                    MinimalResetValues()
                    Return
                End If

                If LiveLinkConfiguration.TimeClockJobCodeEnabled Then
                    If Not ComboBoxItemSelected(Me.ComboBoxJobCode) Then
                        MessageBox.Show("You must select a job code before starting a shift", "Job Code", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                        MinimalResetValues()
                        Return
                    End If
                End If

                ' Either the job-role flag or the jobs-only flag makes the job picker mandatory;
                ' the role picker is checked separately below.
                If (LiveLinkConfiguration.TimeClockJobRoleEnabled AndAlso Not ComboBoxJobRoleItemSelected(Me.ComboBoxJob)) _
                    Or (LiveLinkConfiguration.TimeClockJobsOnlyEnabled AndAlso Not ComboBoxJobRoleItemSelected(Me.ComboBoxJob)) Then
                    MessageBox.Show("You must select a job before starting a shift", "Job", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    MinimalResetValues()
                    Return
                End If

                ' A role is demanded only in job-role mode; jobs-only mode never asks for one.
                If LiveLinkConfiguration.TimeClockJobRoleEnabled AndAlso Not ComboBoxJobRoleItemSelected(Me.ComboBoxRole) Then
                    MessageBox.Show("You must select a role before starting a shift", "Role", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    MinimalResetValues()
                    Return
                End If

                Dim lastShiftType = GetLastShiftType(user.EmployeeID)

                ' Only an employee whose last punch was EndShift, or who has none yet (NotSet),
                ' may start a shift; any other last punch type is refused.
                If Not (lastShiftType = ShiftType.EndShift Or lastShiftType = ShiftType.NotSet) Then
                    MessageBox.Show("You have already started a shift. End your shift first", "Start Shift", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    MinimalResetValues()
                    Return
                End If

                ' roleCode stays the text "null" unless job-role mode supplies a role, and a
                ' selected role value of "0" is turned back into "null", so InsertTimePunch
                ' receives a string on every path.
                Dim roleCode As String = "null"
                Dim jobCode As String

                If LiveLinkConfiguration.TimeClockJobRoleEnabled Then
                    jobCode = GetSelectedValue(ComboBoxJob)
                    roleCode = GetSelectedValue(ComboBoxRole)
                    If roleCode = "0" Then roleCode = "null"
                ElseIf LiveLinkConfiguration.TimeClockJobsOnlyEnabled Then
                    jobCode = GetSelectedValue(ComboBoxJob)
                Else
                    ' With neither job-role nor jobs-only mode on, the job code is built by
                    ' CreateJobCode instead of being read from ComboBoxJob.
                    jobCode = CreateJobCode()
                End If

                ' punchDateTime starts as Nothing; with remote validation off it reaches
                ' InsertTimePunch unchanged, and with it on it is first handed to
                ' ValidateUserClock.
                Dim punchDateTime As DateTime?
                If LiveLinkConfiguration.TimeClockRemoteValidation Then
                    Dim jobID = 0
                    ' An empty job code gives job ID 0; a non-numeric code makes CInt throw
                    ' InvalidCastException, which is caught and logged by the Catch block below.
                    If Not String.IsNullOrEmpty(jobCode) Then jobID = CInt(jobCode)

                    LogEvent(EventLogEntryType.Information, "UserClock - Remote Validation: Validating User: {0}", user.DisplayName)
                    ' The pending punch type is kept in the form-level field before validation.
                    ' When ValidateUserClock returns False the handler returns at once, with no
                    ' failure log or form reset here.
                    _currentShiftType = ShiftType.StartShift
                    If Not ValidateUserClock(user, DateTime.Now, ShiftType.StartShift, jobID, 0, punchDateTime) Then Return
                End If

                ' Once an insert has been attempted, success or failure, the form is reset with
                ' ResetFormValues rather than MinimalResetValues.
                If Not InsertTimePunch(user, ShiftType.StartShift, jobCode, roleCode, punchDateTime) Then
                    modLiveLink.LogEvent(EventLogEntryType.FailureAudit, "UserClock: Failed clocking in user ({0})", user.DisplayName)

                    DisplayError(user, ShiftType.StartShift)
                    ResetFormValues()
                    Return
                End If

                modLiveLink.LogEvent(EventLogEntryType.SuccessAudit, "UserClock: Succeeded clocking in user ({0})", user.DisplayName)
                DisplaySuccess(user, ShiftType.StartShift)

                ResetFormValues()
            Catch ex As Exception
                ' Any exception, including a failed CInt conversion of the job code, is logged as
                ' an error and the entry fields are cleared.
                modLiveLink.LogEvent(EventLogEntryType.Error, "UserClock: Exception occurred trying to start shift. Exception: {0}", ex.ToString())
                MinimalResetValues()
            End Try
        End Sub

        ''' <summary>
        ''' Ends a shift. Unlike starting, the job pickers are checked only when remote validation
        ''' is on, and the punch is written with role "null" and no explicit punch time.
        ''' </summary>
        Private Sub ButtonEndShift_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonEndShift.Click
            Try
                If Not CheckValidFields() Then
                    MinimalResetValues()
                    Return
                End If

                Dim user As BusinessUser = ValidateUser()

                If user Is Nothing Then
                    RaiseLoginError()
                    MinimalResetValues()
                    Return
                End If

                Dim lastShiftType = GetLastShiftType(user.EmployeeID)

                ' The chain refuses NotSet, EndShift, StartBreak and RestPauseStart outright.
                ' StartShift and RestPauseEnd pass only after a time check, and any other last
                ' punch type goes straight on.
                If lastShiftType = ShiftType.EndShift OrElse lastShiftType = ShiftType.NotSet Then
                    MessageBox.Show("You have no open shift to end", "End Shift", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    MinimalResetValues()
                    Return
                ElseIf lastShiftType = ShiftType.StartBreak Then
                    MessageBox.Show("You have an active break. You must end the break before ending the shift", "End Shift", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    MinimalResetValues()
                    Return
                ElseIf lastShiftType = ShiftType.RestPauseStart Then
                    MessageBox.Show("You are still on a rest pause. You can not end your shift", "End Shift", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    MinimalResetValues()
                    Return
                ElseIf lastShiftType = ShiftType.StartShift And LiveLinkConfiguration.TimeClockEmployeeCanClockInEarly Then
                    Dim lastShiftTime As DateTime = GetLastShiftTime(user.EmployeeID, Nothing)

                    If lastShiftTime >= DateTime.Now Then
                        MessageBox.Show("Your shift has not started yet. You can not end your shift", "End Shift", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                        MinimalResetValues()
                        Return
                    End If
                ElseIf lastShiftType = ShiftType.RestPauseEnd Then
                    Dim lastShiftTime As DateTime = GetLastShiftTime(user.EmployeeID, Nothing)

                    If lastShiftTime >= DateTime.Now Then
                        MessageBox.Show("You are still on a rest pause. You can not end your shift", "End Shift", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                        MinimalResetValues()
                        Return
                    End If
                End If

                ' jobCode stays empty when remote validation is off, so the end punch is then
                ' inserted with an empty job code.
                Dim jobCode As String = String.Empty

                If LiveLinkConfiguration.TimeClockRemoteValidation Then
                    ' Job-role and jobs-only modes read the job picker, and otherwise
                    ' CreateJobCode builds the value. This happens before the pickers are checked
                    ' just below.
                    If LiveLinkConfiguration.TimeClockJobRoleEnabled Or LiveLinkConfiguration.TimeClockJobsOnlyEnabled Then
                        jobCode = GetSelectedValue(ComboBoxJob)
                    Else
                        jobCode = CreateJobCode()
                    End If

                    If LiveLinkConfiguration.TimeClockJobCodeEnabled AndAlso Not ComboBoxItemSelected(Me.ComboBoxJobCode) Then
                        MessageBox.Show("You must select a job code before ending a shift", "Job Code", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                        MinimalResetValues()
                        Return
                    End If

                    If (LiveLinkConfiguration.TimeClockJobRoleEnabled AndAlso Not ComboBoxJobRoleItemSelected(Me.ComboBoxJob)) _
                    Or (LiveLinkConfiguration.TimeClockJobsOnlyEnabled AndAlso Not ComboBoxJobRoleItemSelected(Me.ComboBoxJob)) Then
                        MessageBox.Show("You must select a job before ending a shift", "Job", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                        MinimalResetValues()
                        Return
                    End If

                    Dim jobID = 0
                    If Not String.IsNullOrEmpty(jobCode) Then jobID = CInt(jobCode)

                    LogEvent(EventLogEntryType.Information, "UserClock - Remote Validation: Validating User: {0}", user.DisplayName)
                    _currentShiftType = ShiftType.EndShift
                    ' Validation is called with Nothing for the punch time, and the end punch is
                    ' likewise inserted with Nothing as its time.
                    If Not ValidateUserClock(user, DateTime.Now, ShiftType.EndShift, jobID, 0, Nothing) Then Return
                End If

                If Not InsertTimePunch(user, ShiftType.EndShift, jobCode, "null", Nothing) Then
                    modLiveLink.LogEvent(EventLogEntryType.FailureAudit, "UserClock: Failed clocking out user ({0})", user.DisplayName)

                    DisplayError(user, ShiftType.EndShift)
                    ResetFormValues()
                    Return
                End If

                modLiveLink.LogEvent(EventLogEntryType.SuccessAudit, "UserClock: Succeeded clocking out user ({0})", user.DisplayName)
                DisplaySuccess(user, ShiftType.EndShift)

                ResetFormValues()
            Catch ex As Exception
                ' Any exception is logged as an error and the handler ends.
                modLiveLink.LogEvent(EventLogEntryType.Error, "UserClock: Exception occurred trying to end shift. Exception: {0}", ex.ToString())
            End Try
        End Sub

        ''' <summary>
        ''' Starts a break. No job or role selection and no remote validation take part; the punch
        ''' is inserted with an empty job code and role "null".
        ''' </summary>
        Private Sub ButtonStartBreak_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonStartBreak.Click
            Try
                If Not CheckValidFields() Then
                    MinimalResetValues()
                    Return
                End If

                Dim user As BusinessUser = ValidateUser()

                If user Is Nothing Then
                    RaiseLoginError()
                    MinimalResetValues()
                    Return
                End If

                Dim lastShiftType = GetLastShiftType(user.EmployeeID)

                ' StartBreak, EndShift and RestPauseStart are refused outright. With early
                ' clock-in on, StartShift passes only once its stored time has passed;
                ' RestPauseEnd passes only once its end time has passed, as in ending a shift.
                If lastShiftType = ShiftType.StartBreak Then
                    MessageBox.Show("You already have an active break. You must end it before starting another break", "Start Break", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    MinimalResetValues()
                    Return
                ElseIf lastShiftType = ShiftType.EndShift Then
                    MessageBox.Show("You have no open shift. You can not start a break", "Start Break", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    MinimalResetValues()
                    Return
                ElseIf lastShiftType = ShiftType.RestPauseStart Then
                    MessageBox.Show("You are currently on a rest break. You can not start a break", "Start Break", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    MinimalResetValues()
                    Return
                ElseIf lastShiftType = ShiftType.StartShift And LiveLinkConfiguration.TimeClockEmployeeCanClockInEarly Then
                    Dim lastShiftTime As DateTime = GetLastShiftTime(user.EmployeeID, Nothing)

                    If lastShiftTime >= DateTime.Now Then
                        MessageBox.Show("Your shift has not started yet. You can not start a break", "Start Break", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                        MinimalResetValues()
                        Return
                    End If
                ElseIf lastShiftType = ShiftType.RestPauseEnd Then
                    Dim lastShiftTime As DateTime = GetLastShiftTime(user.EmployeeID, Nothing)

                    If lastShiftTime >= DateTime.Now Then
                        MessageBox.Show("You are still on a rest pause. You can not start a break", "Start Break", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                        MinimalResetValues()
                        Return
                    End If
                ElseIf lastShiftType <> Nothing And lastShiftType <> ShiftType.EndBreak And lastShiftType <> ShiftType.RestPauseEnd Then
                    MessageBox.Show("You have no open shift. You can not start a break", "Start Break", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    MinimalResetValues()
                    Return
                End If

                If Not InsertTimePunch(user, ShiftType.StartBreak, String.Empty, "null", Nothing) Then
                    modLiveLink.LogEvent(EventLogEntryType.FailureAudit, "UserClock: Failed starting break for user ({0})", user.DisplayName)

                    DisplayError(user, ShiftType.StartBreak)
                    ResetFormValues()
                    Return
                End If

                modLiveLink.LogEvent(EventLogEntryType.SuccessAudit, "UserClock: Succeeded starting break for user ({0})", user.DisplayName)

                DisplaySuccess(user, ShiftType.StartBreak)
                ResetFormValues()
            Catch ex As Exception
                modLiveLink.LogEvent(EventLogEntryType.Error, "UserClock: Exception occurred trying to start break. Exception: {0}", ex.ToString())
            End Try
        End Sub

        ''' <summary>
        ''' Ends a break. Only a last punch of StartBreak gets past this chain; every other type,
        ''' including the enum's default value, is refused with one of three messages.
        ''' </summary>
        Private Sub ButtonEndBreak_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonEndBreak.Click
            Try
                If Not CheckValidFields() Then
                    MinimalResetValues()
                    Return
                End If

                Dim user As BusinessUser = ValidateUser()

                If user Is Nothing Then
                    RaiseLoginError()
                    MinimalResetValues()
                    Return
                End If

                Dim lastShiftType = GetLastShiftType(user.EmployeeID)

                If lastShiftType = Nothing OrElse lastShiftType = ShiftType.EndBreak Then
                    MessageBox.Show("You have no open break. You can not end a break", "End Break", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    MinimalResetValues()
                    Return
                ElseIf lastShiftType = ShiftType.EndShift Then
                    MessageBox.Show("You have no open shift. You can not end a break", "End Break", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    MinimalResetValues()
                    Return
                ElseIf lastShiftType <> ShiftType.StartBreak Then
                    MessageBox.Show("You have no active break. You can not end a break", "End Break", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    MinimalResetValues()
                    Return
                End If

                Dim jobCode As String = String.Empty
                If LiveLinkConfiguration.TimeClockRemoteValidation Then
                    If LiveLinkConfiguration.TimeClockJobRoleEnabled Or LiveLinkConfiguration.TimeClockJobsOnlyEnabled Then
                        jobCode = GetSelectedValue(ComboBoxJob)
                    Else
                        jobCode = CreateJobCode()
                    End If

                    If LiveLinkConfiguration.TimeClockJobCodeEnabled AndAlso Not ComboBoxItemSelected(Me.ComboBoxJobCode) Then
                        MessageBox.Show("You must select a job code before ending a break", "Job Code", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                        MinimalResetValues()
                        Return
                    End If

                    If (LiveLinkConfiguration.TimeClockJobRoleEnabled AndAlso Not ComboBoxJobRoleItemSelected(Me.ComboBoxJob)) _
                    Or (LiveLinkConfiguration.TimeClockJobsOnlyEnabled AndAlso Not ComboBoxJobRoleItemSelected(Me.ComboBoxJob)) Then
                        MessageBox.Show("You must select a job before ending a break", "Job", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                        MinimalResetValues()
                        Return
                    End If


                    ' For remote validation, the minutes between now and the time from
                    ' GetLastShiftTime are sent along; DateTime.MinValue counts as no time found
                    ' and leaves the offset at 0. Example: 12:00 and now 12:47 give 47, and CInt
                    ' rounds fractional minutes to the nearest whole number, halves to the even
                    ' one.
                    Dim userTimeClockDateTime As DateTime = DateTime.Now
                    Dim userTimeClockVsShiftStartInMinutes As Integer = 0
                    Dim shiftTime As DateTime = GetLastShiftTime(user.EmployeeID, Nothing)

                    If shiftTime <> DateTime.MinValue Then
                        userTimeClockVsShiftStartInMinutes = CInt(userTimeClockDateTime.Subtract(shiftTime).TotalMinutes)
                    End If

                    Dim jobID = 0
                    If Not String.IsNullOrEmpty(jobCode) Then jobID = CInt(jobCode)

                    LogEvent(EventLogEntryType.Information, "UserClock - Remote Validation: Validating User: {0}", user.DisplayName)
                    _currentShiftType = ShiftType.EndBreak
                    If Not ValidateUserClock(user, userTimeClockDateTime, ShiftType.EndBreak, jobID, userTimeClockVsShiftStartInMinutes, Nothing) Then Return
                End If

                ' jobCode holds the picker or CreateJobCode value only when remote validation ran;
                ' otherwise the EndBreak punch is stored with an empty job code.
                If Not InsertTimePunch(user, ShiftType.EndBreak, jobCode, "null", Nothing) Then
                    modLiveLink.LogEvent(EventLogEntryType.FailureAudit, "UserClock: Failed ending break for user ({0})", user.DisplayName)

                    DisplayError(user, ShiftType.EndBreak)
                    ResetFormValues()
                    Return
                End If

                modLiveLink.LogEvent(EventLogEntryType.SuccessAudit, "UserClock: Succeeded ending break for user ({0})", user.DisplayName)
                DisplaySuccess(user, ShiftType.EndBreak)

                ResetFormValues()
            Catch ex As Exception
                modLiveLink.LogEvent(EventLogEntryType.Error, "UserClock: Exception occurred trying to end break. Exception: {0}", ex.ToString())
            End Try
        End Sub

        ''' <summary>
        ''' Takes a rest pause. No job, role or remote validation step is involved; both punches are
        ''' written with an empty job code and role "null".
        ''' </summary>
        Private Sub ButtonRestPause_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonRestPause.Click
            Try
                If Not CheckValidFields() Then
                    MinimalResetValues()
                    Return
                End If

                Dim user As BusinessUser = ValidateUser()

                If user Is Nothing Then
                    RaiseLoginError()
                    MinimalResetValues()
                    Return
                End If

                Dim lastShiftType = GetLastShiftType(user.EmployeeID)

                ' A rest pause is allowed after StartShift, EndBreak, or a RestPauseEnd, provided
                ' that the RestPauseEnd time has passed, and the StartShift time when early
                ' clock-in is on.
                If lastShiftType = ShiftType.NotSet Or lastShiftType = ShiftType.EndShift Then
                    MessageBox.Show("You have no open shift. You can not take a rest pause", "Rest Pause", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    MinimalResetValues()
                    Return
                ElseIf lastShiftType = ShiftType.StartBreak Then
                    MessageBox.Show("You have started a shift break. You can not take a rest pause", "Rest Pause", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    MinimalResetValues()
                    Return
                ElseIf lastShiftType = ShiftType.StartShift And LiveLinkConfiguration.TimeClockEmployeeCanClockInEarly Then
                    Dim lastShiftTime As DateTime = GetLastShiftTime(user.EmployeeID, Nothing)

                    If lastShiftTime >= DateTime.Now Then
                        MessageBox.Show("Your shift has not started yet. You can not take a rest break.", "Rest Pause", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                        MinimalResetValues()
                        Return
                    End If
                ElseIf lastShiftType = ShiftType.RestPauseStart Then
                    MessageBox.Show("You are still on a rest pause. You can not take another rest pause", "Rest Pause", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    MinimalResetValues()
                    Return
                ElseIf lastShiftType = ShiftType.RestPauseEnd Then
                    Dim lastShiftTime As DateTime = GetLastShiftTime(user.EmployeeID, Nothing)

                    If lastShiftTime >= DateTime.Now Then
                        MessageBox.Show("You are still on a rest pause. You can not take another rest pause", "Rest Pause", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                        MinimalResetValues()
                        Return
                    End If
                End If

                ' If the start punch fails, nothing more is written. If it succeeds but the end
                ' punch fails, the RestPauseStart row stays and the error is shown under
                ' RestPauseStart.
                If Not InsertTimePunch(user, ShiftType.RestPauseStart, String.Empty, "null", Nothing) Then
                    modLiveLink.LogEvent(EventLogEntryType.FailureAudit, "UserClock: Failed taking rest pause for user ({0})", user.DisplayName)

                    DisplayError(user, ShiftType.RestPauseStart)
                    ResetFormValues()
                    Return
                End If

                ' The end punch is dated in the future; for example, an interval of 10 at 14:00
                ' stores 14:10. The other handlers compare that stored time with DateTime.Now to
                ' decide whether the pause is still running.
                If Not InsertTimePunch(user, ShiftType.RestPauseEnd, String.Empty, "null", DateTime.Now.AddMinutes(LiveLinkConfiguration.TimeClockRestPauseInterval)) Then
                    modLiveLink.LogEvent(EventLogEntryType.FailureAudit, "UserClock: Failed taking rest pause for user ({0})", user.DisplayName)

                    DisplayError(user, ShiftType.RestPauseStart)
                    ResetFormValues()
                    Return
                End If

                modLiveLink.LogEvent(EventLogEntryType.SuccessAudit, "UserClock: Succeeded taking rest pause for user ({0})", user.DisplayName)

                DisplaySuccess(user, ShiftType.RestPauseStart)

                ResetFormValues()
            Catch ex As Exception
                modLiveLink.LogEvent(EventLogEntryType.Error, "UserClock: Exception occurred trying take a rest pause. Exception: {0}", ex.ToString())
            End Try
        End Sub

        ''' <summary>
        ''' Switching users clears any pending fingerprint match and the entry fields, then rebuilds
        ''' the job list, and the role list as well in job-role mode.
        ''' </summary>
        Private Sub ComboBoxUserList_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBoxUserList.SelectedIndexChanged
            ResetBiometricAuthentication()
            MinimalResetValues()
            If LiveLinkConfiguration.TimeClockJobRoleEnabled Then
                SetJobList()
                SetRoleList()
            ElseIf LiveLinkConfiguration.TimeClockJobsOnlyEnabled Then
                SetJobList()
            End If
        End Sub

        ''' <summary>
        ''' Every job change rebuilds the role list through SetRoleList, whatever the job-role
        ''' setting.
        ''' </summary>
        Private Sub ComboBoxJob_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBoxJob.SelectedIndexChanged
            SetRoleList()
        End Sub

        ''' <summary>
        ''' The button is disabled first so a refresh cannot be requested twice. In the stand-alone
        ''' product, CheckUsersUpdated enables it again; it runs on a thread-pool thread so the form
        ''' stays responsive while it polls.
        ''' </summary>
        Private Sub ButtonRefreshUsers_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonRefreshUsers.Click
            Me.ButtonRefreshUsers.Enabled = False

            If Application.ProductName.Equals("EasyClock Stand Alone") Then
                SendSyncUsersMessage()
                Threading.ThreadPool.QueueUserWorkItem(New Threading.WaitCallback(AddressOf CheckUsersUpdated))
            Else
                ' Outside the stand-alone product, syncing is left to whatever handles the
                ' TimeClockSyncLocalUsers event.
                RaiseEvent TimeClockSyncLocalUsers()
            End If
        End Sub

        ''' <summary>
        ''' Clears SyncUsersRequested in tbStoreInfo for this store's ID, except for the two POS
        ''' types whose empty Case branches do nothing. The type is compared upper-cased, so its
        ''' letter case in configuration does not matter, and errors are logged, not raised.
        ''' </summary>
        Private Sub SetSyncUsersRequestedFlag()
            Select Case LiveLinkConfiguration.POSType.ToUpper
                Case "MICROS"
                Case "PIXELPOINT"
                Case Else
                    Try
                        Dim Message = String.Empty
                        Dim SqlCommand As New Text.StringBuilder(256)

                        SqlCommand.AppendLine("UPDATE tbStoreInfo SET SyncUsersRequested = 0 ")
                        SqlCommand.AppendFormat(" WHERE StoreID={0}", StoreInfoService.GetEntityId())
                        If Not modLiveLink.RENVATECGeneric_Execute(_useODBC, SqlCommand.ToString(), Message) Then
                            modLiveLink.LogEvent(EventLogEntryType.Error,
                                        "UserClock: Error occurred trying to set SyncUserRequested flag: Sql Error: {0}", Message)
                        End If
                    Catch ex As Exception
                        modLiveLink.LogEvent(EventLogEntryType.Error,
                                               "UserClock: Error occurred trying to check SyncUserRequested flag: Error: {0}", ex)
                    End Try
            End Select
        End Sub

        ''' <summary>
        ''' Queues a refresh request as a tbCommands row with application 1, command 1, the server's
        ''' GETDATE() time and Executed 0. Errors are only logged, so the caller starts polling with
        ''' CheckUsersUpdated either way.
        ''' </summary>
        Private Sub SendSyncUsersMessage()
            Try
                Dim Message = String.Empty

                Dim cmdInsertTbCommands As String

                cmdInsertTbCommands = "INSERT INTO [Obletia].[dbo].[tbCommands] "
                cmdInsertTbCommands &= "([Application] ,[Command],[CommandDate],[Executed])"
                cmdInsertTbCommands &= "VALUES("

                ''[LLAPP_Obletia] - 1
                ''[LLCMD_RefreshComboBox] - 1
                cmdInsertTbCommands &= 1.ToString & " , "
                cmdInsertTbCommands &= 1.ToString & " , "
                cmdInsertTbCommands &= "GETDATE() , 0 )"

                If Not modLiveLink.RENVATECGeneric_Execute(_useODBC, cmdInsertTbCommands, Message) Then
                    modLiveLink.LogEvent(EventLogEntryType.Error,
                                         "UserClock: Error occurred trying to set SyncUserRequested flag: Sql Error: {0}", Message)
                End If
            Catch ex As Exception
                modLiveLink.LogEvent(EventLogEntryType.Error,
                                       "UserClock: Error occurred trying to check Insert to tbCommands: Error: {0}", ex)
            End Try
        End Sub


        ''' <summary>
        ''' Polls up to 60 times, 5 seconds apart, giving up after about 5 minutes. Once
        ''' RetreiveCommands for the EasyClock application returns RefreshComboBox, the user list is
        ''' reloaded, the button is re-enabled, and UpdateCommand receives CommandID as that call
        ''' left it.
        ''' </summary>
        Private Sub CheckUsersUpdated(ByVal state As Object)
            Dim MaxAttempts = 60
            Dim CheckCount = 0
            Dim CommandID As Long

            Do While CheckCount < MaxAttempts
                If RetreiveCommands(Applications.EasyClock, CommandID) = Commands.RefreshComboBox Then
                    ' Form controls must be touched on the thread that created them, so the update
                    ' is marshalled with Invoke. Invoke waits for the update to finish before
                    ' UpdateCommand runs.
                    Me.Invoke(New MethodInvoker(Sub()
                                                    SetUserList()
                                                    ButtonRefreshUsers.Enabled = True
                                                End Sub))
                    UpdateCommand(CommandID)
                    Return
                End If
                CheckCount += 1 'increment the count
                Threading.Thread.Sleep(5000) 'wait 5 seconds before checking again
            Loop
            ' On timeout the button is re-enabled on the UI thread, and the message box is then
            ' shown from the pool thread.
            Me.Invoke(New MethodInvoker(Sub() ButtonRefreshUsers.Enabled = True))
            MessageBox.Show("User refresh timed out. Please try again.")
        End Sub
#End Region

    End Class
End Namespace
