' Display, reset and lookup helpers for the time-clock form. The reset and display routines that
' check InvokeRequired re-post themselves through Invoke, so worker threads can call them; the
' others write to controls directly and must run on the UI thread. Shift types map to and from
' single-letter record sub-types, and GetLastShiftType relies on that mapping when it reads the
' newest time record. SetUserList fills _userList, the user combo, the user list view and
' _identification, and then loads jobs and roles. SetJobList and SetRoleList read the currently
' selected user, and SetRoleList also reads the selected job, so jobs must be loaded before roles.
Imports System.Text
Imports Brinofen.POS.Common
Imports Brinofen.BusinessObjects
Imports RENVATEC.Utilities
Imports System.Threading

Namespace EasyClock
Partial Public Class UserClock
    Inherits Form
    Implements DPFP.Capture.EventHandler

    Private Sub SetDateTime()
        ' The pattern mixes 24-hour HH with the tt designator, so a time of 14:05 renders as
        ' "14:05 PM" next to a day-month-year date.
        Me.TextBoxTime.Text = String.Format("{0:dd-MMM-yyyy HH:mm tt}", DateTime.Now)
    End Sub
    ''' <summary>
    ''' Clears only the password box and leaves the user name, employee number and combo selections
    ''' as they are; ResetFormValues clears everything.
    ''' </summary>
    Private Sub MinimalResetValues()

        'InvokeRequired required compares the thread ID of the calling thread to the thread ID of the creating thread.  
        'if these threads are different it returns true
        If Me.TextBoxUserName.InvokeRequired Then
            ' Re-enters this same method on the form's UI thread; Invoke blocks the caller until
            ' the clearing is done.
            Dim d As New MinimalResetValuesCallback(AddressOf MinimalResetValues)
            Me.Invoke(d)
        Else
            TextBoxPassword.Text = String.Empty
        End If
    End Sub
    ''' <summary>
    ''' Returns the login area to a blank state: the three text boxes and the job code, user, job
    ''' and role selections.
    ''' </summary>
    Private Sub ResetFormValues()

        'InvokeRequired required compares the thread ID of the calling thread to the thread ID of the creating thread.  
        'if these threads are different it returns true
        If Me.TextBoxUserName.InvokeRequired OrElse Me.TextBoxPassword.InvokeRequired OrElse TextBoxEmployeeNumber.InvokeRequired Then
            Dim d As New ResetFormsValuesCallback(AddressOf ResetFormValues)
            Me.Invoke(d)
        Else
            TextBoxUserName.Text = String.Empty
            TextBoxPassword.Text = String.Empty
            TextBoxEmployeeNumber.Text = String.Empty
            ' Setting SelectedItem to Nothing clears the selection, and ResetText also clears any
            ' text typed into the combo's edit area.
            ComboBoxJobCode.SelectedItem = Nothing
            ComboBoxJobCode.ResetText()
            ComboBoxUserList.SelectedItem = Nothing
            ComboBoxJob.SelectedItem = Nothing
            ComboBoxJob.ResetText()
            ComboBoxRole.SelectedItem = Nothing
            ComboBoxRole.ResetText()
        End If
    End Sub
    Private Sub ResetDetails()

        'InvokeRequired required compares the thread ID of the calling thread to the thread ID of the creating thread.  
        'if these threads are different it returns true
        If Me.LabelDisplayDetails.InvokeRequired Then
            Dim d As New ResetDetailsCallback(AddressOf ResetDetails)
            Me.Invoke(d)
        Else
            LabelDisplayDetails.Text = String.Empty
        End If
    End Sub
    ''' <summary>
    ''' Toggles rather than sets: each call flips the clock in/out group between enabled and
    ''' disabled, so calls must come in pairs to restore the original state.
    ''' </summary>
    Private Sub EnableDisableGroupClockButtons()
        If Me.InvokeRequired Then
            Dim d As New EnableDisableGroupBoxClockButtons(AddressOf EnableDisableGroupClockButtons)
            Me.Invoke(d)
        Else
            If Me.GroupBoxClockInOut.Enabled = False Then
                Me.GroupBoxClockInOut.Enabled = True
            Else
                Me.GroupBoxClockInOut.Enabled = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Converts a one-letter record sub-type to a ShiftType, for example "B" gives StartBreak. Any
    ''' unrecognised letter, an empty string and Nothing all fall through to NotSet.
    ''' </summary>
    Private Shared Function MapShiftType(ByVal type As String) As ShiftType
        Dim shiftType As ShiftType = ShiftType.NotSet

        Select Case type
            Case "S"
                shiftType = ShiftType.StartShift
            Case "E"
                shiftType = ShiftType.EndShift
            Case "B"
                shiftType = ShiftType.StartBreak
            Case "K"
                shiftType = ShiftType.EndBreak
            Case "R"
                shiftType = ShiftType.RestPauseStart
            Case "T"
                shiftType = ShiftType.RestPauseEnd
            Case Else
        End Select

        Return shiftType
    End Function
    ''' <summary>
    ''' Inverse of MapShiftType, for example EndBreak gives "K". NotSet or any other value returns
    ''' an empty string.
    ''' </summary>
    Private Function ShiftTypeToRecordType(ByVal shiftType As ShiftType) As String
        Dim recordType As String = String.Empty

        Select Case shiftType
            Case ShiftType.StartShift
                recordType = "S"
            Case ShiftType.EndShift
                recordType = "E"
            Case ShiftType.StartBreak
                recordType = "B"
            Case ShiftType.EndBreak
                recordType = "K"
            Case ShiftType.RestPauseStart
                recordType = "R"
            Case ShiftType.RestPauseEnd
                recordType = "T"
        End Select

        Return recordType
    End Function
    ''' <summary>
    ''' Users picked from the list or entered by employee number only supply a secret, so the
    ''' message blames the ID code or password alone. Name-based logins cannot tell which field was
    ''' wrong, so both are named.
    ''' </summary>
    Private Sub RaiseLoginError()
        If _loginMethod = LoginMethod.UserList OrElse _loginMethod = LoginMethod.EmployeeNumber Then
            MessageBox.Show(String.Format("{0} is incorrect. Try again", If(_authenticationMethod = AuthenticationMethod.PosID, "ID code", "Password")), "Login", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Else
            MessageBox.Show(String.Format("User name and/or {0} incorrect", If(_authenticationMethod = AuthenticationMethod.PosID, "ID code", "Password")), "Login", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End If

    End Sub

    ''' <summary>
    ''' Returns the Code of the selected CodeDetail only when job codes are enabled in configuration
    ''' and an item is selected. In every other case it returns an empty string.
    ''' </summary>
    Private Function CreateJobCode() As String
        Dim jobCode As String = String.Empty
        If LiveLinkConfiguration.TimeClockJobCodeEnabled Then
            'Adding the Job Code
            If ComboBoxItemSelected(ComboBoxJobCode) Then
                jobCode &= CType(ComboBoxJobCode.SelectedItem, CodeDetail).Code
            End If
            Return jobCode
        End If

        Return String.Empty
    End Function

    ''' <summary>
    ''' Reads column 0 of the selected DataRowView. For ComboBoxJob that column is JobId and for
    ''' ComboBoxRole it is RoleId, because of the column order in the SELECTs of SetJobList and
    ''' SetRoleList. It returns empty when neither job feature is enabled, when the combo has no
    ''' items or when nothing is selected.
    ''' </summary>
    Private Function GetSelectedValue(comboBox As ComboBox) As String
        Dim selectedValue As String = String.Empty
        If LiveLinkConfiguration.TimeClockJobRoleEnabled Or LiveLinkConfiguration.TimeClockJobsOnlyEnabled Then
            If comboBox.Items.Count > 0 AndAlso ComboBoxJobRoleItemSelected(comboBox) Then
                ' Item(0) is an Object and is narrowed implicitly to String here, so a numeric id
                ' such as 12 comes back as "12".
                selectedValue = CType(comboBox.SelectedItem, DataRowView).Item(0)
            End If
            Return selectedValue
        End If

        Return String.Empty
    End Function

    ''' <summary>
    ''' Shows a red notice naming the employee whose clock action needs a manager override. It is
    ''' marshalled to the UI thread when called from another thread.
    ''' </summary>
    Private Sub DisplayManagerOverride(ByVal user As BusinessUser)

        'InvokeRequired required compares the thread ID of the calling thread to the thread ID of the creating thread.  
        'if these threads are different it returns true
        If Me.LabelDisplayDetails.InvokeRequired Then
            Dim d As New DisplayManagerOverrideCallback(AddressOf DisplayManagerOverride)
            ' The user is passed in an object array so the re-entered call on the UI thread
            ' receives the same argument.
            Me.Invoke(d, New Object() {user})
        Else

            'Setting the count to zero (0) so the details display stays on for a while.
            Me._displayResetCounter = 0
            Dim sb As New StringBuilder(256)

            sb.AppendFormat("Manager Override required.{0}{0}", vbNewLine)
            sb.AppendFormat("Employee: {0}{1}{1}", user.DisplayName, vbNewLine)

            LabelDisplayDetails.ForeColor = Color.Red
            LabelDisplayDetails.Text = sb.ToString

        End If
    End Sub
    ''' <summary>
    ''' Writes to the label without checking InvokeRequired, so it must be called on the UI thread.
    ''' Any shift type other than StartShift is worded as "ending", including break and rest pause
    ''' types.
    ''' </summary>
    Private Sub DisplayError(ByVal user As BusinessUser, ByVal shiftType As ShiftType)
        Dim sb As New StringBuilder(256)

        'Setting the count to zero (0) so the details display stays on for a while.
        Me._displayResetCounter = 0

        sb.AppendFormat("Error {1} shift{0}{0}", vbNewLine, If(shiftType = ShiftType.StartShift, "starting", "ending"))
        sb.AppendFormat("Employee: {0}{1}{1}", user.DisplayName, vbNewLine)

        LabelDisplayDetails.ForeColor = Color.Red
        LabelDisplayDetails.Text = sb.ToString

    End Sub
    ''' <summary>
    ''' Shows a blue confirmation with the employee name and a label such as "Break Started",
    ''' stamped with the current local time. Unmapped shift types show "Unknown".
    ''' </summary>
    Private Sub DisplaySuccess(ByVal user As BusinessUser, ByVal shiftType As ShiftType)
        'InvokeRequired required compares the thread ID of the calling thread to the thread ID of the creating thread.  
        'if these threads are different it returns true
        If Me.LabelDisplayDetails.InvokeRequired Then
            Dim d As New DisplaySuccessCallback(AddressOf DisplaySuccess)
            Me.Invoke(d, New Object() {user, shiftType})
            ' Returns right after the marshalled call, because the UI-thread invocation has
            ' already updated the label.
            Return
        End If

        Dim sb As New StringBuilder(256)

        'Setting the count to zero (0) so the details display stays on for a while.
        _displayResetCounter = 0

        Dim shiftTypeString As String = String.Empty

        Select Case shiftType
            Case ShiftType.StartShift
                shiftTypeString = "Shift Started"
            Case ShiftType.EndShift
                shiftTypeString = "Shift Ended"
            Case ShiftType.StartBreak
                shiftTypeString = "Break Started"
            Case ShiftType.EndBreak
                shiftTypeString = "Break Ended"
            Case ShiftType.RestPauseStart
                shiftTypeString = "Paid Rest Pause Taken"
            Case ShiftType.RestPauseEnd
                shiftTypeString = "Paid Rest Pause Ended"
            Case Else
                shiftTypeString = "Unknown"
        End Select

        sb.AppendFormat("Employee: {0}{1}{1}", user.DisplayName, vbNewLine)
        ' Only arguments 0 and 1 appear in the format string, so the time line ends without a
        ' trailing newline; for example the output reads "Shift Started: 05-Mar-24 14:05:09".
        sb.AppendFormat("{0}: {1:dd-MMM-yy HH:mm:ss}", shiftTypeString, DateTime.Now, vbNewLine)

        Me.LabelDisplayDetails.ForeColor = Color.Blue
        Me.LabelDisplayDetails.Text = sb.ToString

    End Sub
    ''' <summary>
    ''' Shows a green "validating" message before the shift check completes. Like DisplayError, it
    ''' touches the label directly and needs the UI thread.
    ''' </summary>
    Private Sub DisplayTimeBanditValidation(ByVal user As BusinessUser)
        Dim sb As New StringBuilder(256)

        'Setting the count to zero (0) so the details display stays on for a while.
        _displayResetCounter = 0
        sb.AppendFormat("Validating shift for employee: {0}{1}", user.DisplayName, vbNewLine)

        LabelDisplayDetails.ForeColor = Color.Green
        LabelDisplayDetails.Text = sb.ToString

    End Sub
    ''' <summary>
    ''' Finds the description by scanning the job code combo's current items, so it only knows the
    ''' codes loaded there. A code with no match returns "Undefined", while a null or empty code
    ''' returns an empty string.
    ''' </summary>
    Private Function GetJobCodeDescription(ByVal jobCode As String) As String
        If String.IsNullOrEmpty(jobCode) Then Return String.Empty

        ' Each item is cast to CodeDetail, so the combo must hold only CodeDetail objects.
        For Each x As CodeDetail In ComboBoxJobCode.Items
            If x.Code = jobCode Then
                Return x.Description
            End If
        Next

        Return "Undefined"
    End Function
    ''' <summary>
    ''' Looks up a job's name by id. It returns an empty string when the id is empty, not a whole
    ''' number, the query fails or an exception is thrown. It returns "Undefined" when the query
    ''' succeeds but no row matches.
    ''' </summary>
    Public Function GetJobName(ByVal jobId As String) As String
        If String.IsNullOrEmpty(jobId) Then Return String.Empty

        Try
            Dim sqlErrorMessage As String = String.Empty
            Dim dataSet As DataSet = Nothing
            Dim jobIdValue As Long
            ' Parsing to Long first means only a plain number is formatted into the WHERE clause;
            ' for example "abc" returns empty before any query is built.
            If Not Long.TryParse(jobId, jobIdValue) Then Return String.Empty

            Dim sql As New Text.StringBuilder(256)

            sql.AppendLine("SELECT Name ")
            sql.AppendLine("FROM tbLabourJob ")
            sql.AppendFormat("WHERE JobId  = {0}", jobIdValue)

            If Not RENVATECGeneric_ListAll(_useODBC, sql.ToString, "tbLabourJob", dataSet, sqlErrorMessage, True) Then
                LogEvent(EventLogEntryType.Error, "UserClock: Error occurred trying to get Job name. Sql Error: {0}", sqlErrorMessage)
            Else
                If (dataSet IsNot Nothing) AndAlso (dataSet.Tables.Count > 0) AndAlso (dataSet.Tables(0).Rows.Count > 0) Then
                    Return dataSet.Tables(0).Rows(0)("Name").ToString
                End If
                Return "Undefined"
            End If


        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "UserClock: Exception occurred trying to get job name for history tab. Exception: {0}", ex.ToString)
        Finally
            ' Runs on every exit path, including the early returns inside the Try, so the refresh
            ' button is enabled again after each call.
            ButtonRefreshUsers.Enabled = True
        End Try

        Return String.Empty
    End Function

    ''' <summary>
    ''' Same contract as GetJobName, applied to tbLabourRole: empty for bad input or failure, and
    ''' "Undefined" when no row matches.
    ''' </summary>
    Public Function GetRoleName(ByVal roleId As String) As String
        If String.IsNullOrEmpty(roleId) Then Return String.Empty

        Try
            Dim sqlErrorMessage As String = String.Empty
            Dim dataSet As DataSet = Nothing
            Dim roleIdValue As Long
            If Not Long.TryParse(roleId, roleIdValue) Then Return String.Empty

            Dim sql As New Text.StringBuilder(256)

            sql.AppendLine("SELECT Name ")
            sql.AppendLine("FROM tbLabourRole ")
            sql.AppendFormat("WHERE RoleId  = {0}", roleIdValue)

            If Not RENVATECGeneric_ListAll(_useODBC, sql.ToString, "tbLabourRole", dataSet, sqlErrorMessage, True) Then
                LogEvent(EventLogEntryType.Error, "UserClock: Error occurred trying to get Role name. Sql Error: {0}", sqlErrorMessage)
            Else
                If (dataSet IsNot Nothing) AndAlso (dataSet.Tables.Count > 0) AndAlso (dataSet.Tables(0).Rows.Count > 0) Then
                    Return dataSet.Tables(0).Rows(0)("Name").ToString
                End If
                Return "Undefined"
            End If


        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "UserClock: Exception occurred trying to get role name for history tab. Exception: {0}", ex.ToString)
        Finally
            ButtonRefreshUsers.Enabled = True
        End Try

        Return String.Empty
    End Function


    ''' <summary>
    ''' Loads every local user ordered by first and last name into _userList. It binds the user
    ''' combo for list and employee-number logins, rebuilds the user list view, builds
    ''' _identification and then loads jobs and roles.
    ''' </summary>
    Public Sub SetUserList()

        Try
            Dim sqlErrorMessage As String = String.Empty
            Dim dataSet As DataSet = Nothing

            Dim sql As New StringBuilder(256)

            sql.AppendLine("SELECT UserID, UserName, FirstName, LastName, EmployeeID, Fingerprint, IsManager ")
            sql.AppendLine("FROM tbLocalUsers")
            sql.AppendLine("ORDER BY FirstName, LastName")

            ' When the query fails or returns no rows, _userList, the combo and the list view keep
            ' whatever they held before.
            If Not RENVATECGeneric_ListAll(_useODBC, sql.ToString, "tbSalesMain", dataSet, sqlErrorMessage, True) Then
                LogEvent(EventLogEntryType.Error, "UserClock: Error occurred trying to get user list. Sql Error: {0}", sqlErrorMessage)
            Else
                If (dataSet IsNot Nothing) AndAlso (dataSet.Tables.Count > 0) AndAlso (dataSet.Tables(0).Rows.Count > 0) Then
                    _userList = New BusinessUserList(dataSet.Tables(0))

                    If _userList.Count > 0 Then
                        If (_loginMethod = LoginMethod.UserList) OrElse (_loginMethod = LoginMethod.EmployeeNumber) Then
                            Try
                                Me.ComboBoxUserList.DataSource = _userList
                                Me.ComboBoxUserList.DisplayMember = "DisplayName"
                                Me.ComboBoxUserList.Refresh()
                            Catch ex As Exception
                                LogEvent(EventLogEntryType.Error, "UserClock: Exception occurred setting user list for login. Exception: {0}", ex.ToString)
                            End Try
                        End If

                        Me.ListViewUsers.Items.Clear()
                        ' The fingerprint column is added only once, because ContainsKey guards
                        ' against repeat calls on refresh.
                        If EnableFingerprintReader AndAlso Not Me.ListViewUsers.Columns.ContainsKey("FingerprintEnrolled") Then
                            Me.ListViewUsers.Columns.Add("FingerprintEnrolled", "Fingerprint Enrolled", 104, HorizontalAlignment.Center, "")
                        End If

                        For Each user As BusinessUser In _userList
                            'load the current user's fingerprint template into fingerprint identification (only used in easy clock)
                            If Not String.IsNullOrEmpty(user.Fingerprint) Then
                                Try
                                    user.Fingerprint = RENVATECSecurity.DecryptStringV2(user.Fingerprint, LiveLinkConfiguration.ClientCode, LiveLinkConfiguration.SecurityCode)
                                    ' A decrypted value starting with an XML declaration (compared
                                    ' case-insensitively) is cleared and saved back, which removes
                                    ' that enrolment from the stored user.
                                    If user.Fingerprint.ToLower().StartsWith("<?xml") Then
                                        user.Fingerprint = Nothing
                                        UserService.SaveUserDetails(_entityID, user, Nothing, Nothing)
                                    End If
                                Catch ex As Exception
                                    LogEvent(EventLogEntryType.Error, String.Format("Unable to decrypt biometric data for User ID: {0} - {1}", user.UserID, ex.ToString))
                                End Try
                            End If

                            ' Only users with a positive employee id get a row in the list view,
                            ' but every user stays in _userList and in the identification wrapper.
                            If user.EmployeeID > 0 AndAlso Not user.EmployeeID = Long.MinValue Then
                                Dim item As New ListViewItem
                                ' A new ListViewItem already holds one sub-item, so adding one per
                                ' column leaves spare slots; index 0 gets the name and index 1 the
                                ' enrolment flag.
                                For index As Integer = 1 To Me.ListViewUsers.Columns.Count
                                    item.SubItems.Add("")
                                Next
                                item.SubItems(0).Text = user.DisplayName.ToString
                                If EnableFingerprintReader Then
                                    Dim fingerprintEnrolledText As String = CType(IIf(Not String.IsNullOrEmpty(user.Fingerprint), "Yes", ""), String)
                                    item.SubItems(1).Text = fingerprintEnrolledText
                                End If
                                ' The row's Tag keeps the BusinessUser, so handlers on the list
                                ' view can get the user back from the clicked row.
                                item.Tag = user
                                Me.ListViewUsers.Items.Add(item)
                            End If

                        Next

                        _identification = New IdentificationWrapper(_userList)

                        ' Job and role lists depend on ComboBoxUserList.SelectedItem, which the
                        ' data binding above normally sets to the first user. Jobs load before
                        ' roles because SetRoleList filters by the selected job.
                        If LiveLinkConfiguration.TimeClockJobRoleEnabled Then
                            SetJobList()
                            SetRoleList()
                        ElseIf LiveLinkConfiguration.TimeClockJobsOnlyEnabled Then
                            SetJobList()
                        End If

                        If _loginMethod = LoginMethod.EmployeeNumber Then
                            'The selected index cannot be used since the items were verified sorted.
                            Me.ComboBoxUserList.SelectedItem = Nothing
                            Me.ComboBoxUserList.Enabled = False
                        End If

                    End If

                End If
            End If

        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "UserClock: Exception occurred trying to get user list. Exception: {0}", ex.ToString)
        Finally
            ButtonRefreshUsers.Enabled = True
        End Try
    End Sub
    ''' <summary>
    ''' Loads the jobs of the selected user into ComboBoxJob, with primary jobs first and then by
    ''' JobId. It does nothing when no user is selected or the employee id is not positive.
    ''' </summary>
    Public Sub SetJobList()
        If ComboBoxUserList.SelectedItem IsNot Nothing Then
            Try
                Dim sqlErrorMessage As String = String.Empty
                Dim dataSet As DataSet = Nothing
                Dim sql As New StringBuilder(256)

                Dim empId As Long = CType(ComboBoxUserList.SelectedItem, BusinessUser).EmployeeID

                If (empId > 0) Then

                    sql.AppendLine("SELECT tbLabourJob.JobId, Name, IsPrimary")
                    sql.AppendLine("FROM tbLabourJob")
                    sql.AppendLine("INNER JOIN tbLabourEmployeeJob ON (tbLabourJob.JobId = tbLabourEmployeeJob.JobId)")
                    sql.AppendFormat("WHERE EmployeeId = {0} {1}", empId, vbNewLine)
                    ' The descending IsPrimary sort puts the primary job at the top, so a freshly
                    ' bound combo preselects it.
                    sql.AppendLine("ORDER BY IsPrimary DESC, tbLabourJob.JobId")

                    If Not RENVATECGeneric_ListAll(sql.ToString, "tbLabourJob", dataSet, sqlErrorMessage) Then
                        LogEvent(EventLogEntryType.Error, "UserClock: Error occurred trying to get job list. Sql Error: {0}", sqlErrorMessage)
                    Else
                        If (dataSet IsNot Nothing) AndAlso (dataSet.Tables.Count > 0) AndAlso (dataSet.Tables(0).Rows.Count > 0) Then
                            ComboBoxJob.DataSource = dataSet.Tables(0)
                            ComboBoxJob.DisplayMember = "Name"
                            ComboBoxJob.ValueMember = "JobId"
                            ComboBoxJob.Refresh()
                        Else
                            ' The DataSource is cleared before the Items, because Items cannot be
                            ' cleared while the combo is data-bound.
                            ComboBoxJob.DataSource = Nothing
                            ComboBoxJob.Items.Clear()
                        End If

                    End If
                End If


            Catch ex As Exception
                LogEvent(EventLogEntryType.Error, "UserClock: Exception occurred trying to get job list. Exception: {0}", ex.ToString)
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Loads roles that are assigned both to the selected employee and to the selected job. The
    ''' result always starts with a synthetic row with RoleId 0 and an empty name, so the user can
    ''' choose no role.
    ''' </summary>
    Public Sub SetRoleList()
        If ComboBoxUserList.SelectedItem IsNot Nothing Then
            Try
                Dim sqlErrorMessage As String = String.Empty
                Dim dataSet As DataSet = Nothing
                Dim sql As New StringBuilder(256)

                Dim empId As Long = CType(ComboBoxUserList.SelectedItem, BusinessUser).EmployeeID
                Dim jobId As Integer = 0

                ' The job id string is converted implicitly to Integer. With no job selected,
                ' jobId stays 0 and the query filters on JobId = 0.
                If GetSelectedValue(ComboBoxJob) <> "" Then jobId = GetSelectedValue(ComboBoxJob)

                If (empId > 0) Then

                    ' The UNION adds the blank row to the query result. Ordering by RoleId places
                    ' it ahead of any positive role id.
                    sql.AppendLine("SELECT 0 RoleId, '' Name ")
                    sql.AppendLine("Union ")
                    sql.AppendLine("SELECT RoleId, Name ")
                    sql.AppendLine("FROM tbLabourRole WITH (NOLOCK)")
                    sql.AppendFormat("WHERE RoleId in (SELECT RoleId FROM tbLabourEmployeeRole WITH (NOLOCK) WHERE EmployeeId = {0}) {1}", empId, vbNewLine)
                    sql.AppendFormat(" AND RoleId in (SELECT RoleId FROM tbLabourJobTypeRole WITH (NOLOCK) WHERE JobId = {0}) {1}", jobId, vbNewLine)
                    sql.AppendLine("ORDER BY RoleId")

                    If Not RENVATECGeneric_ListAll(sql.ToString, "tbLabourRole", dataSet, sqlErrorMessage) Then
                        LogEvent(EventLogEntryType.Error, "UserClock: Error occurred trying to get role list. Sql Error: {0}", sqlErrorMessage)
                    Else
                        If (dataSet IsNot Nothing) AndAlso (dataSet.Tables.Count > 0) AndAlso (dataSet.Tables(0).Rows.Count > 0) Then
                            ComboBoxRole.DataSource = dataSet.Tables(0)
                            ComboBoxRole.DisplayMember = "Name"
                            ComboBoxRole.ValueMember = "RoleId"
                            ComboBoxRole.Refresh()
                        Else
                            ' Unlike SetJobList, the Items are not cleared here; the UNION row
                            ' means a successful query always returns at least one row.
                            ComboBoxRole.DataSource = Nothing
                        End If

                    End If
                End If


            Catch ex As Exception
                LogEvent(EventLogEntryType.Error, "UserClock: Exception occurred trying to get role list. Exception: {0}", ex.ToString)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Returns the kind of the employee's most recent time record that is not in the future, or
    ''' NotSet when the query fails, no record exists or the record is outside the login window.
    ''' </summary>
    Private Function GetLastShiftType(employeeId As Long) As ShiftType
        Dim sqlErrorMessage As String = String.Empty
        Dim dataSet As DataSet = Nothing

        Dim sql As New StringBuilder(256)

        sql.AppendLine("SELECT TOP 1 RecordSubType, CONVERT(DATETIME, PollDate) AS PollDate ")
        ' RecordType 'T' selects time clock records; RecordSubType carries the one-letter code
        ' decoded by MapShiftType.
        sql.AppendLine("FROM tbSalesMain WHERE RecordType='T' ")
        sql.AppendFormat("AND ClerkID={0} {1}", employeeId, vbNewLine)

        'RemoteValidation requires more complex evaluation to find last shift.
        'The data from earlyLogin; in tbSalesMain.DateAdded and tbSalesMain.PollDate could be faulty.
        If LiveLinkConfiguration.TimeClockEmployeeCanClockInEarly AndAlso LiveLinkConfiguration.TimeClockRemoteValidation Then
            sql.AppendLine("AND CONVERT(DATETIME, ISNULL(DateAdded, PollDate))<=GetDate() ") 'For Remote Validation, PollDate cannot be used
        Else
            sql.AppendLine("AND CONVERT(DATETIME, PollDate)<=GetDate() ")
        End If

        sql.AppendLine("ORDER BY CONVERT(DATETIME, PollDate) DESC ")

        If Not RENVATECGeneric_ListAll(_useODBC, sql.ToString, "tbSalesMain", dataSet, sqlErrorMessage, True) Then
            LogEvent(EventLogEntryType.Error, "UserClock: Error occurred trying to check last clock in for EmployeeID:{0}. Sql Error: {1}", employeeId, sqlErrorMessage)
            Return ShiftType.NotSet
        End If

        If dataSet Is Nothing OrElse dataSet.Tables.Count <= 0 OrElse dataSet.Tables(0).Rows.Count <= 0 Then Return ShiftType.NotSet

        Dim row As DataRow = dataSet.Tables(0).Rows(0)
        ' A missing PollDate becomes DateTime.MinValue, which puts the record far outside any
        ' login window, so the result is NotSet.
        Dim lastPollDate As DateTime = MxDataUtility.TryGetValueFromRow(row, "PollDate", DateTime.MinValue)
        Dim lastRecordSubType As String = MxDataUtility.TryGetValueFromRow(row, "RecordSubType", String.Empty)

        'If the date does not exist, then the employee NEVER signed in, OR the last valid signin has expired.
        'The parameter LoginWindow in the Library File (.ini) is used to determine:
        '  . If the employee did not sign more that T hours/days ago (in the future, once IDSE is implemented)
        '  . Meaning that an employee cannot start his shift from yesterday. 
        '  . An employee must sign IN to start and OUT to end his shift. He cannot sign out for an employee that has been OUT for more that T hours/days.
        If LiveLinkConfiguration.TimeClockLoginWindow <= DateDiff(DateInterval.Hour, lastPollDate, DateTime.Now) Then Return ShiftType.NotSet


        Return MapShiftType(lastRecordSubType)

    End Function

    ''' <summary>
    ''' Returns the PollDate of the employee's latest time record that is not in the future,
    ''' optionally only records of one sub-type. Every failure, missing row or expired record yields
    ''' DateTime.MinValue.
    ''' </summary>
    Public Function GetLastShiftTime(ByVal employeeId As Long, Optional ByVal recordSubType As String = Nothing) As DateTime
        Dim sqlErrorMessage As String = String.Empty
        Dim dataSet As DataSet = Nothing
        Dim sql As New StringBuilder(256)
        Dim lastPollDate As DateTime = DateTime.MinValue

        sql.AppendLine("SELECT TOP 1 CONVERT(DATETIME, PollDate) AS PollDate ")
        sql.AppendLine("FROM tbSalesMain WHERE RecordType='T' ")
        sql.AppendFormat("AND ClerkID= {0} {1}", employeeId, vbNewLine)

        ' In Visual Basic, comparing a string with Nothing using = is also true for an empty
        ' string, so both Nothing and "" skip the sub-type filter.
        If Not recordSubType = Nothing Then
            ' Single quotes are doubled so a sub-type such as "O'X" stays inside the SQL string
            ' literal.
            sql.AppendFormat("AND RecordSubType= '{0}' {1}", recordSubType.Replace("'", "''"), vbNewLine)
        End If

        'RemoteValidation requires more complex evaluation to find last shift.
        'The data from earlyLogin; in tbSalesMain.DateAdded and tbSalesMain.PollDate could be faulty.
        If LiveLinkConfiguration.TimeClockEmployeeCanClockInEarly AndAlso LiveLinkConfiguration.TimeClockRemoteValidation Then
            sql.AppendLine("AND CONVERT(DATETIME, ISNULL(DateAdded, PollDate))<=GetDate() ") 'For Remote Validation, PollDate cannot be used
        Else
            sql.AppendLine("AND CONVERT(DATETIME, PollDate)<=GetDate() ")
        End If

        sql.AppendLine("ORDER BY CONVERT(DATETIME, PollDate) DESC ")

        If Not RENVATECGeneric_ListAll(_useODBC, sql.ToString, "tbSalesMain", dataSet, sqlErrorMessage, True) Then
            LogEvent(EventLogEntryType.Error, "UserClock: Error occurred trying to check last clock in for EmployeeID:{0}. Sql Error: {1}", employeeId, sqlErrorMessage)
            Return lastPollDate
        End If

        If dataSet Is Nothing OrElse dataSet.Tables.Count <= 0 OrElse dataSet.Tables(0).Rows.Count <= 0 Then Return lastPollDate

        lastPollDate = MxDataUtility.TryGetValueFromRow(dataSet.Tables(0).Rows(0), "PollDate", DateTime.MinValue)

        'If the date does not exist, then the employee DOES NOT have that record OR it has expired.
        'The parameter LoginWindow in the Library File (.ini) is used to determine:
        '  . If the employee did not take that record more that T hours/days ago
        '  . Meaning that an employee cannot start his shift from yesterday. 
        '  . An employee must sign IN to start and OUT to end his shift. He cannot sign out for an employee that has been OUT for more that T hours/days.
        If LiveLinkConfiguration.TimeClockLoginWindow <= DateDiff(DateInterval.Hour, lastPollDate, DateTime.Now) Then Return Nothing

        Return lastPollDate

    End Function
End Class
End Namespace
