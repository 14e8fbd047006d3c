' Handles the clock form's timers, buttons, list and menu events, fingerprint reader callbacks and
' SignalR connection checks, plus shared helpers that read and mark pending commands in
' tbCommands. A pending command is returned by RetreiveCommands on every call until UpdateCommand
' marks its id as executed. Fingerprint samples enter through OnComplete and pass to
' ProcessFingerprintInput, which matches them against _identification. A match goes to
' BiometricAuthenticated, which fills the login field for the current login method and records
' _biometricAuthenticatedUserID; editing the user name or employee number clears that id again. A
' timer restarts a dropped SignalR connection and pushes its state to the status controls on the
' UI thread, and HandleSignalRConnectionBreak picks override, reject or allow from configuration.
#Region "Imports..."

Imports Brinofen.POS.Common
Imports System.Threading
Imports System.Text
Imports Brinofen.BusinessObjects
Imports Brinofen.BusinessObjects.LiveLink
Imports Brinofen.LiveLink.Interface
Imports Brinofen.Services
Imports Brinofen.Services.LiveLink
Imports Microsoft.AspNet.SignalR.Client
Imports RENVATEC.Utilities
Imports DPFP
Imports DPFP.Capture

#End Region

Namespace EasyClock
    Partial Public Class UserClock
        Inherits System.Windows.Forms.Form
        Implements EventHandler

#Region "Member Variables..."

#End Region

#Region "Enums..."

        ''' <summary>
        ''' The numeric values are written into the [Application] filter of tbCommands by
        ''' RetreiveCommands, so they have to match the codes stored there.
        ''' </summary>
        Public Enum Applications
            Livelink = 1
            EasyClock = 2
        End Enum

        Private Enum AuthenticationMethod
            Password
            PosID
        End Enum

        ''' <summary>
        ''' RetreiveCommands casts the stored Command column straight to this enum, so the stored
        ''' numbers must stay in step with these values; None (0) is what callers get when nothing
        ''' is pending.
        ''' </summary>
        Public Enum Commands
            None = 0
            UpdateUsers = 1
            RefreshComboBox = 2
        End Enum

        Private Enum LoginMethod
            UserName = 0
            UserList = 1
            EmployeeNumber = 2
            MagStripe = 3
            BarCodeReader = 4
            FingerprintReader = 5
        End Enum

        Public Enum ShiftType
            StartShift = 0
            EndShift = 1
            StartBreak = 2
            EndBreak = 3
            RestPauseStart = 4
            RestPauseEnd = 5
            NotSet = 6
        End Enum

        Private Enum TimePunchOrder
            NotSet
            OldestToNewest
            ReverseTimeOrder
            Employee
            ReverseEmployee
        End Enum

        ''' <summary>
        ''' ListViewHistory_ColumnClick compares the clicked column index against these values, so
        ''' their order has to follow the column order of ListViewHistory.
        ''' </summary>
        Private Enum HistoryColumns
            DisplayName
            StartTime
            EndTime
            Job
            Role
        End Enum

        Private Enum UserListColumns
            DisplayName
            FingerprintEnrolled
        End Enum

        Public Delegate Sub TimeClockSyncLocalUsersEventHandler()

#End Region

#Region "Sub-Routines..."

        ''' <summary>
        ''' Returns the first pending, unexecuted command for the given application and sets
        ''' commandId to that row's id. When the query fails or no row is pending, the result keeps
        ''' its default of 0, which is Commands.None, and commandId is left as the caller passed it.
        ''' </summary>
        Public Shared Function RetreiveCommands(ByVal application As Applications, ByRef commandId As Long) As Commands
            Dim sql As String = "SELECT CommandID, Command, CommandDate, Executed FROM tbCommands"
            sql += " WHERE [Application] = "
            ' The enum is written into the SQL as its number, so for Applications.EasyClock the
            ' filter reads "WHERE [Application] = 2 AND [Executed] = 0".
            sql += CType(application, Int32).ToString
            sql += " AND [Executed] = 0"

            Dim ds As DataSet
            Dim retVal As String = String.Empty
            Dim result As Commands
            If Not modLiveLink.RENVATECGeneric_ListAll(LiveLinkConfiguration.Use_ODBC_DB_Connect,
                                           sql, "tbCommands", ds, retVal, True) OrElse ds Is Nothing Then
                Return result
            End If

            Dim dt As DataTable = ds.Tables("tbCommands")

            ' Only the first row is used; there is no ORDER BY, so when several commands are
            ' pending, the database decides which one comes first.
            If dt.Rows.Count > 0 Then
                result = CType(CInt(dt.Rows(0)("Command")), Commands)
                commandId = CType(dt.Rows(0)("CommandID"), Int64)
            End If

            dt = Nothing
            ds = Nothing

            Return result
        End Function

        ''' <summary>
        ''' Sets Executed to 1 for the given command, which drops it from the Executed = 0 filter in
        ''' RetreiveCommands; until then the same command keeps coming back. Returns the result of
        ''' the execute call.
        ''' </summary>
        Public Shared Function UpdateCommand(ByVal commandId As Long) As Boolean
            Dim sql As String = "UPDATE  tbCommands SET Executed = 1"
            sql += " WHERE [CommandID] = "
            sql += commandId.ToString

            Dim retValue As String = String.Empty
            Return modLiveLink.RENVATECGeneric_Execute(LiveLinkConfiguration.Use_ODBC_DB_Connect,
                                               sql, retValue)


        End Function

        ''' <summary>
        ''' Polls the SyncUsersRequested flag once a second, up to 120 times (about two minutes). As
        ''' soon as the flag is clear, it reloads the user list and re-enables the refresh button.
        ''' The state parameter and the Invoke calls let it run off the UI thread while the form
        ''' stays responsive.
        ''' </summary>
        Private Sub RefreshUserListIfFlagReset(ByVal state As Object)

            Dim retryCounter As Integer = 120
            Dim attempts As Integer = 0
            Do Until attempts >= retryCounter
                If Not IsSyncUsersRequested() Then
                    ' Invoke runs the reload on the form's thread and waits for it to finish
                    ' before the method exits.
                    Me.Invoke(New MethodInvoker(Sub()
                                                    SetUserList()
                                                    Me.ButtonRefreshUsers.Enabled = True
                                                End Sub))
                    Exit Sub
                End If
                attempts += 1
                System.Threading.Thread.Sleep(1000)
            Loop

            ' When the flag never clears, the button is still re-enabled so the user can try
            ' again.
            Me.Invoke(New MethodInvoker(Sub() Me.ButtonRefreshUsers.Enabled = True))
            MessageBox.Show("User refresh timed out. Please try again.")
        End Sub

        ''' <summary>
        ''' Reads SyncUsersRequested from the tbStoreInfo row of the current store. A failed query
        ''' is logged, and a missing dataset, table or row is reported as False, so callers treat it
        ''' as not requested.
        ''' </summary>
        Private Function IsSyncUsersRequested() As Boolean
            Dim syncUsersRequested As Boolean
            Dim retVal As String = String.Empty
            Dim ds As DataSet = Nothing

            Dim sql As New StringBuilder(256)
            sql.AppendLine("SELECT * FROM tbStoreInfo ")
            sql.AppendFormat(" WHERE StoreID={0}", Brinofen.Services.LiveLink.StoreInfoService.GetEntityId())

            If (Not modLiveLink.RENVATECGeneric_ListAll(sql.ToString(), "tbStoreInfo", ds, retVal)) Then
                modLiveLink.LogEvent(EventLogEntryType.Error, "UserClock: Error occurred trying to set SyncUserRequested flag: Sql Error: {0}", retVal)
            End If

            If (ds IsNot Nothing AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0) Then
                syncUsersRequested = CBool(ds.Tables(0).Rows(0)("SyncUsersRequested"))
            Else
                syncUsersRequested = False
            End If

            Return syncUsersRequested
        End Function

#Region "Events..."

        ''' <summary>
        ''' Once _displayResetCounter reaches 3, the details label is cleared on that tick and on
        ''' every later tick while the counter stays at 3 or more.
        ''' </summary>
        Private Sub TimerDisplayReset_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerDisplayReset.Tick
            _displayResetCounter += 1
            If _displayResetCounter >= 3 Then
                Me.LabelDisplayDetails.Text = String.Empty
            End If
        End Sub

        Private Sub TimerSecond_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerSecond.Tick
            SetDateTime()
        End Sub

        ''' <summary>
        ''' Reloads users only while the combo box is empty, so a load that returned nothing is
        ''' retried on each tick, and a loaded list is not reloaded by this timer.
        ''' </summary>
        Private Sub TimerEmployeeRefresh_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerEmployeeRefresh.Tick
            If (Me.ComboBoxUserList.Items Is Nothing OrElse Me.ComboBoxUserList.Items.Count <= 0) Then
                SetUserList()
            End If
        End Sub

        Private Sub UserClock_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
            Try
                ' Closes started by Windows, Task Manager, Application.Exit or an owner form
                ' always go ahead and are only logged. Any other reason, such as the user closing
                ' the window, needs TimeClockAllowClose.
                Select Case e.CloseReason
                    Case CloseReason.WindowsShutDown, _
                        CloseReason.TaskManagerClosing, _
                        CloseReason.ApplicationExitCall, _
                        CloseReason.FormOwnerClosing

                        'valid triggers to shutdown
                        LogEvent(EventLogEntryType.Information, "User Clock shutting down - {0}", e.CloseReason.ToString)

                    Case Else

                        'Check if allowed to close
                        If Not LiveLinkConfiguration.TimeClockAllowClose Then

                            LogEvent(EventLogEntryType.Information, "Attempted to shut down User Clock - Not Authorised - {0}", e.CloseReason.ToString)

                            'Send to back and disallow close
                            Me.WindowState = FormWindowState.Minimized
                            ' Cancelling keeps the clock running; minimizing it gives the user the
                            ' effect of closing the window.
                            e.Cancel = True

                        Else

                            LogEvent(EventLogEntryType.Information, "User Clock shutting down - Authorised - {0}", e.CloseReason.ToString)

                        End If

                End Select

            Catch ex As Exception
                ' Exceptions are logged and not rethrown, so the close continues unless Cancel was
                ' already set.
                LogEvent(EventLogEntryType.Error, "User Clock exception while closing - {0}. Exception: {1}", e.CloseReason.ToString, ex.ToString)
            End Try
        End Sub

        Private Sub ButtonRefreshHistory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRefreshHistory.Click
            SetTimePunchHistory(TimePunchOrder.OldestToNewest)
        End Sub

        ''' <summary>
        ''' Clicking the name column toggles between Employee and ReverseEmployee using _lastOrder.
        ''' Either time column always gives ReverseTimeOrder, with no toggle. Job and Role clicks
        ''' are ignored.
        ''' </summary>
        Private Sub ListViewHistory_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListViewHistory.ColumnClick

            Dim sorting As TimePunchOrder = TimePunchOrder.NotSet

            'Determine sort order
            Select Case e.Column
                Case HistoryColumns.DisplayName
                    If _lastOrder = TimePunchOrder.Employee Then
                        sorting = TimePunchOrder.ReverseEmployee
                    Else
                        sorting = TimePunchOrder.Employee
                    End If

                Case HistoryColumns.StartTime, HistoryColumns.EndTime
                    sorting = TimePunchOrder.ReverseTimeOrder

                Case Else
                    'Dont allow sort on other columns
                    Exit Sub
            End Select

            'Sort
            SetTimePunchHistory(sorting)
        End Sub

        Private Sub ButtonSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSearch.Click
            PopulateUserNameFromEmployeeID()
        End Sub
        ''' <summary>
        ''' Looks up a local user by the typed employee number and selects the match in
        ''' ComboBoxUserList. An empty entry, a query error or exception, or no matching row each
        ''' ends the method without changing the selection.
        ''' </summary>
        Private Sub PopulateUserNameFromEmployeeID()
            Dim businessUser As BusinessUser = Nothing
            Dim errorMsg As String = String.Empty
            Dim retValue As String = String.Empty
            Dim ds As DataSet = Nothing
            Dim sqlString As New StringBuilder(256)
            Dim employeeNumber As String = Me.TextBoxEmployeeNumber.Text

            If (String.IsNullOrEmpty(employeeNumber)) Then
                MessageBox.Show("Please enter a value for Employee Id", "Login", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Return
            End If

            sqlString.AppendLine("SELECT UserID, UserName, FirstName, LastName, EmployeeID ")
            sqlString.AppendLine("FROM tbLocalUsers")
            ' Single quotes are doubled so the value stays inside the SQL literal, e.g. O'Neil
            ' becomes 'O''Neil'.
            sqlString.AppendFormat("WHERE EmployeeNumber='{0}' {1}", employeeNumber.Replace("'", "''"), vbNewLine)

            Try
                ' Only Tables(0) is read afterwards, so the table name passed here does not affect
                ' which table is used.
                If (Not modLiveLink.RENVATECGeneric_ListAll(_useODBC, sqlString.ToString(), "tbSalesMain", ds, retValue, True)) Then
                    modLiveLink.LogEvent(EventLogEntryType.Error, "UserClock: Error occurred trying to get get employee name from employee Id. Employee Id: {0} Sql Error: {1}", employeeNumber, retValue)
                    MessageBox.Show("Error occurred trying to get employee name", "Login", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    Return
                End If
            Catch ex As Exception
                modLiveLink.LogEvent(EventLogEntryType.Error, "UserClock: Exception occurred trying trying to get employee name from employee Id. Employee Id: {0}, Exception: {1}", employeeNumber, ex.ToString())
                Return
            End Try

            If (ds Is Nothing OrElse ds.Tables.Count <= 0 OrElse ds.Tables(0).Rows.Count <= 0) Then
                MessageBox.Show("Invalid employee number", "Login", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Return
            End If

            'get the user object from employee id
            businessUser = New BusinessUser(ds.Tables(0).Rows(0))
            ' The combo box selects an item only if one compares equal to this newly built object;
            ' otherwise the selection is cleared and nothing is selected.
            Me.ComboBoxUserList.SelectedItem = businessUser

        End Sub
        Private Sub ButtonSearch_MouseHover(sender As Object, e As EventArgs) Handles ButtonSearch.MouseHover
            ToolTip1.Show("Search by employee number", DirectCast(sender, Control))
        End Sub

#End Region

#End Region
        ''' <summary>
        ''' Opens the enrollment dialog for the user in the first selected row and reloads the list
        ''' on OK so the enrolled state shows. Capture is restarted on this form afterwards because
        ''' the dialog was given the same _reader.
        ''' </summary>
        Private Sub EnrollFingerprintToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EnrollFingerprintToolStripMenuItem.Click
            If ListViewUsers.SelectedItems.Count > 0 Then
                Dim businessUser = DirectCast(ListViewUsers.SelectedItems(0).Tag, BusinessUser)
                Dim enrollmentScreen = New Enrollment(_entityID, businessUser, _identification, _reader)

                If enrollmentScreen.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    MessageBox.Show(Me, "User fingerprint successfully captured", "Success")
                    SetUserList()
                End If

                ' The dialog is disposed whatever its result.
                enrollmentScreen.Dispose()

                If EnableFingerprintReader Then
                    FingerprintReaderHelper.StartCapture(_reader, Me)
                End If
            End If
        End Sub
        ''' <summary>
        ''' The user list is reloaded only when the delete dialog returns OK.
        ''' </summary>
        Private Sub DeleteFingerprintDataToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteFingerprintDataToolStripMenuItem.Click
            If ListViewUsers.SelectedItems.Count > 0 Then
                Dim businessUser = DirectCast(ListViewUsers.SelectedItems(0).Tag, BusinessUser)
                Dim deleteFingerprintScreen As New DeleteFingerprintData(_entityID, businessUser, _identification)

                If deleteFingerprintScreen.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Me.SetUserList()
                End If

                deleteFingerprintScreen.Dispose()
            End If
        End Sub

        ''' <summary>
        ''' If the connection exists and is Disconnected, it is restarted, and the status display is
        ''' refreshed each tick. Start in the SignalR client returns a task that is not awaited
        ''' here, so the state shown right after may still be Connecting.
        ''' </summary>
        Private Sub TimerCheckSignalRConnection_Tick(sender As Object, e As EventArgs) Handles TimerCheckSignalRConnection.Tick
            If _signalRConnection IsNot Nothing Then
                If _signalRConnection.State = ConnectionState.Disconnected Then
                    Try
                        _signalRConnection.Start()
                    Catch ex As Exception
                        MxLogger.LogInformation(MxLogger.LogCategory.LiveLink, "Error starting SignalR Connection: " + ex.Message)
                    End Try

                End If

                ' The "/signalr/" segment is removed from the URL only for display.
                UpdateSignalRStatus(_signalRConnection.State, _signalRConnection.Url.Replace("/signalr/", ""))
            End If
        End Sub

#Region "UI Status Updates"
        Private Delegate Sub SetConnectionStateCallback(connectionState As ConnectionState, connectionUrl As String)
        ''' <summary>
        ''' Can be called from any thread: if the picture box needs marshalling, the method
        ''' re-invokes itself on the UI thread with the same arguments. Only Connected shows the
        ''' connected icon; Connecting and Reconnecting show the disconnected one.
        ''' </summary>
        Private Sub UpdateSignalRStatus(connectionState As ConnectionState, connectionUrl As String)
            If pbSignalRState IsNot Nothing Then
                If pbSignalRState.InvokeRequired Then
                    Dim callBack As New SetConnectionStateCallback(AddressOf UpdateSignalRStatus)
                    Invoke(callBack, New Object() {connectionState, connectionUrl})
                Else
                    ToolTip1.SetToolTip(pbSignalRState, connectionState.ToString)
                    lblSignalRConnectionStatus.Text = connectionState.ToString()
                    lblSignalRUrl.Text = connectionUrl

                    If connectionState = ConnectionState.Connected Then
                        pbSignalRState.Image = My.Resources.Connected_16x16
                    Else
                        pbSignalRState.Image = My.Resources.Disconnected_16x16
                    End If
                End If
            End If
        End Sub
#End Region

#Region "SignalR Communications"
        ''' <summary>
        ''' Returns False when no connection object exists, so a setup without SignalR is never
        ''' reported as broken; any state other than Connected counts as broken.
        ''' </summary>
        Private Function IsSignalRConnectionBroken() As Boolean
            If _signalRConnection IsNot Nothing AndAlso _signalRConnection.State <> ConnectionState.Connected Then
                Return True
            End If

            Return False
        End Function

        ''' <summary>
        ''' Decides whether a punch may go ahead while SignalR is down, based on the lowercased
        ''' failure-action setting. "manageroverride" returns whether a manager approved in the
        ''' dialog, "reject" shows an error and returns False, and any other value, including empty,
        ''' returns True.
        ''' </summary>
        Private Function HandleSignalRConnectionBreak(ByVal user As BusinessUser) As Boolean
            Dim retValue As Boolean = True
            Dim failureAction As String = LiveLinkConfiguration.LiveLinkSignalRCommsFailureAction.ToLower()

            If failureAction = "manageroverride" Then
                _managerOverride = New ManagerOverride(_uniqueID,
                                                       _sessionKey,
                                                       _entityID,
                                                       user.FirstandLastName,
                                                       user.UserName,
                                                       user.UserID,
                                                       Nothing,
                                                       Date.Now,
                                                       Common.eRetailer.SimpleTimePunchType.NotSet,
                                                       "Connection between LiveLink interrupted.",
                                                       _identification,
                                                       _reader,
                                                       True)

                ' The override details are shown before the modal dialog opens.
                DisplayManagerOverride(user)
                _managerOverride.ShowDialog()

                ' Capture is restarted on this form after the dialog because the override screen
                ' was given the same reader.
                If EnableFingerprintReader Then
                    FingerprintReaderHelper.StartCapture(_reader, Me)
                End If

                retValue = _managerOverride.ValidOverride
            ElseIf failureAction = "reject" Then
                MessageBox.Show("Connection with LiveLink has been interrupted.", String.Format("Easy Clock - Disconnected"), MessageBoxButtons.OK, _
                   MessageBoxIcon.Error)
                retValue = False
            Else
                retValue = True
            End If

            Return retValue
        End Function
#End Region

#Region "Fingerprint Authentication"
        ''' <summary>
        ''' Samples are ignored when the reader is disabled or any tab other than the first is
        ''' selected. An id above 0 means a match. Exceptions, including those from
        ''' BiometricAuthenticated, are shown in a message box and not rethrown.
        ''' </summary>
        Protected Sub ProcessFingerprintInput(sample As Sample)
            Try
                If EnableFingerprintReader = False OrElse _selectedTabIndex > 0 Then
                    Return
                End If

                Dim userId = FingerprintAuthentication.Authenticate(_identification, sample)

                If userId > 0 Then
                    BiometricAuthenticated(userId)
                End If
            Catch de As System.Exception
                MessageBox.Show("Error:  " + de.Message)
            End Try
        End Sub

        Private Delegate Sub DisplaySuccessCallback(user As BusinessUser, shiftType As ShiftType)
        Private Delegate Sub ResetFormsValuesCallback()
        Private Delegate Sub MinimalResetValuesCallback()
        Private Delegate Sub EnableDisableGroupBoxClockButtons()
        Private Delegate Sub ResetDetailsCallback()
        Private Delegate Sub DisplayManagerOverrideCallback(user As BusinessUser)

        ''' <summary>
        ''' Single throws unless exactly one loaded user has the matched id; ProcessFingerprintInput
        ''' catches that.
        ''' </summary>
        Private Sub BiometricAuthenticated(userId As Long)
            ' Set user and set user display
            Dim user = (From u In _userList Where u.UserID = userId).Single()

            ' Only the UserList, UserName and EmployeeNumber login methods get a field filled; the
            ' other methods fill nothing but still hide the password.
            Invoke(New MethodInvoker(Sub()
                                         Select Case _loginMethod
                                             Case LoginMethod.UserList
                                                 Me.ComboBoxUserList.SelectedItem = user

                                             Case LoginMethod.UserName
                                                 Me.TextBoxUserName.Text = user.UserName

                                             Case LoginMethod.EmployeeNumber
                                                 Me.TextBoxEmployeeNumber.Text = user.EmployeeNumber
                                         End Select

                                         ' Hide paswword text and label
                                         Me.LabelPassword.Visible = False
                                         ' Setting the user name or employee number text fires
                                         ' TextChanged, which calls ResetBiometricAuthentication
                                         ' and shows the password again, so hiding it has to come
                                         ' after the text is set.
                                         Me.TextBoxPassword.Visible = False

                                         ' Reset error label
                                         Me.LabelDisplayDetails.Text = ""
                                     End Sub))

            ' This is set after Invoke returns for the same reason: the TextChanged reset inside
            ' the invoked code zeroes the id, and setting it earlier would be overwritten.
            _biometricAuthenticatedUserID = user.UserID
        End Sub

        ''' <summary>
        ''' Clears the fingerprint match and brings back password entry. It runs on every edit of
        ''' the user name or employee number, so a match lasts only until the field changes.
        ''' </summary>
        Private Sub ResetBiometricAuthentication()
            _biometricAuthenticatedUserID = 0

            LabelPassword.Visible = True
            TextBoxPassword.Visible = True
        End Sub
#End Region

#Region "Handlers"
        Private Sub Form_Closed(sender As Object, e As EventArgs) Handles MyBase.Closed
            FingerprintReaderHelper.StopCapture(_reader)
        End Sub

        Private Sub TextBoxEmployeeNumber_TextChanged(sender As Object, e As EventArgs) Handles TextBoxEmployeeNumber.TextChanged
            ResetBiometricAuthentication()
        End Sub

        Private Sub TextBoxUserName_TextChanged(sender As Object, e As EventArgs) Handles TextBoxUserName.TextChanged
            ResetBiometricAuthentication()
        End Sub

        Private Sub tabControlMain_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tabControlMain.SelectedIndexChanged
            ' The index is cached in a field so ProcessFingerprintInput can check it without
            ' reading the tab control.
            _selectedTabIndex = tabControlMain.SelectedIndex
        End Sub

        Private Sub ContextMenuStripUsers_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStripUsers.Opening
            ' Without a reader, or with fingerprint support disabled, the user menu does not open
            ' at all.
            If IsNothing(_reader) OrElse Not EnableFingerprintReader Then
                e.Cancel = True
            Else
                If ListViewUsers.SelectedItems.Count > 0 Then
                    Dim businessUser = DirectCast(ListViewUsers.SelectedItems(0).Tag, BusinessUser)

                    ' Delete is offered only when the selected user has stored fingerprint data.
                    DeleteFingerprintDataToolStripMenuItem.Enabled = Not String.IsNullOrEmpty(businessUser.Fingerprint)
                End If
            End If
        End Sub

#End Region

#Region "Fingerprint Sdk"
        ''' <summary>
        ''' The capture SDK calls this for each completed sample; the other callbacks in this region
        ''' are left empty.
        ''' </summary>
        Public Sub OnComplete(capture As Object, ReaderSerialNumber As String, sample As Sample) Implements EventHandler.OnComplete
            ProcessFingerprintInput(sample)
        End Sub

        Public Sub OnFingerGone(Capture As Object, ReaderSerialNumber As String) Implements EventHandler.OnFingerGone
        End Sub

        Public Sub OnFingerTouch(Capture As Object, ReaderSerialNumber As String) Implements EventHandler.OnFingerTouch
        End Sub

        Public Sub OnReaderConnect(Capture As Object, ReaderSerialNumber As String) Implements EventHandler.OnReaderConnect
        End Sub

        Public Sub OnReaderDisconnect(Capture As Object, ReaderSerialNumber As String) Implements EventHandler.OnReaderDisconnect
        End Sub

        Public Sub OnSampleQuality(Capture As Object, ReaderSerialNumber As String, CaptureFeedback As DPFP.Capture.CaptureFeedback) Implements EventHandler.OnSampleQuality
        End Sub
#End Region
    End Class
End Namespace
