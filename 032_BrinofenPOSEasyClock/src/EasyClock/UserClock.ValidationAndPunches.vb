Imports System.Globalization
Imports System.Text

Imports Microsoft.AspNet.SignalR.Client
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Serialization

Imports Brinofen.POS.Common
Imports Brinofen.BusinessObjects
Imports Brinofen.BusinessObjects.LiveLink.Custom
Imports Brinofen.LiveLink.Interface
Imports Brinofen.POS.Common.eRetailer
Imports Brinofen.Services.LiveLink
Imports Brinofen.BusinessObjects.Labour
Imports System.IO
Imports RENVATEC.Utilities

Namespace EasyClock
    Partial Public Class UserClock
        Inherits System.Windows.Forms.Form
        Implements DPFP.Capture.EventHandler

#Region "Member Variables"

#End Region

#Region "Functions"

#Region "Public"

        ''' <summary>
        ''' Encodes the text as ASCII, so any non-ASCII character becomes '?' before hashing, then
        ''' returns the MD5 digest as BitConverter text. The 16 hash bytes give upper-case hex pairs
        ''' joined by hyphens, for example "0A-1B-…", always 47 characters. ValidateUser compares
        ''' this string with the stored UserPassword when TimeClockEncryptPassword is set.
        ''' </summary>
        Public Shared Function HashEncrypt(ByVal stringToConvert As String) As String
            Dim asciiCoding As System.Text.ASCIIEncoding = New System.Text.ASCIIEncoding
            Dim byteSourceText() As Byte = asciiCoding.GetBytes(stringToConvert)
            Dim md5 As System.Security.Cryptography.HashAlgorithm = CType(System.Security.Cryptography.CryptoConfig.CreateFromName("MD5"), System.Security.Cryptography.HashAlgorithm)
            Dim byteHash() As Byte = md5.ComputeHash(byteSourceText)

            Return BitConverter.ToString(byteHash)
        End Function

#End Region

#Region "Private"

        ''' <summary>
        ''' Returns the BusinessUser whose name and password match a tbLocalUsers row. It returns
        ''' Nothing when the query fails, no row matches, or an exception is raised and logged. A
        ''' user already authenticated by fingerprint is returned from _userList without any query.
        ''' </summary>
        Private Function ValidateUser() As BusinessUser
            Dim returnValue As BusinessUser = Nothing

            Dim CodedPassword As String

            Dim userName As String = String.Empty

            ' This shortcut sits outside the Try, so if _userList holds zero or several entries
            ' with that UserID, the InvalidOperationException from Single reaches the caller
            ' instead of being logged.
            If _biometricAuthenticatedUserID > 0 Then
                Return _userList.Single(Function(x) x.UserID = _biometricAuthenticatedUserID)
            End If

            Try
                Dim errorText As String = String.Empty
                Dim userDataSet As DataSet = Nothing

                Dim sql2 As New StringBuilder(256)

                ' In the list and fingerprint modes the name comes from the selected BusinessUser.
                ' If nothing is selected, the cast yields Nothing and reading UserName throws,
                ' which the Catch below logs before returning Nothing. Any other login method
                ' takes the name from TextBoxUserName.
                Select Case _loginMethod
                    Case LoginMethod.UserList, LoginMethod.FingerprintReader
                        userName = CType(ComboBoxUserList.SelectedItem, BusinessUser).UserName
                    Case Else
                        userName = TextBoxUserName.Text
                End Select

                Select Case _authenticationMethod
                    Case AuthenticationMethod.PosID
                        sql2.AppendLine("SELECT UserID, UserName, FirstName, LastName, EmployeeID ")
                        sql2.AppendLine("FROM tbLocalUsers")
                        ' Doubling single quotes keeps the name inside the SQL literal, so O'Brien
                        ' becomes O''Brien.
                        sql2.AppendFormat(" WHERE UserName='{0}' {1}", Replace(userName, "'", "''"), vbNewLine)
                        ' In PosID mode the lower-cased password is matched against POSIDName and
                        ' is not trimmed, unlike the UserPassword branch.
                        sql2.AppendFormat(" AND POSIDName='{0}' {1}", TextBoxPassword.Text.ToLower().Replace("'", "''"), vbNewLine)

                    Case Else
                        ' The password is trimmed and lower-cased before any hashing, so "  Abc "
                        ' is compared as "abc" or as the hash of "abc".
                        If LiveLinkConfiguration.TimeClockEncryptPassword Then
                            CodedPassword = HashEncrypt(Trim(TextBoxPassword.Text.ToLower()))
                        Else
                            CodedPassword = Trim(TextBoxPassword.Text.ToLower())
                        End If

                        sql2.AppendLine("SELECT UserID, UserName, FirstName, LastName, EmployeeID ")
                        sql2.AppendLine("FROM tbLocalUsers")
                        sql2.AppendFormat(" WHERE UserName='{0}' {1}", Replace(userName, "'", "''"), vbNewLine)
                        sql2.AppendFormat(" AND UserPassword='{0}' {1}", CodedPassword.Replace("'", "''"), vbNewLine)

                End Select


                ' A False return means the query itself failed. That case is logged with the SQL
                ' error and treated the same as a failed login.
                If Not modLiveLink.RENVATECGeneric_ListAll(_useODBC, sql2.ToString(), "tbSalesMain", userDataSet, errorText, True) Then
                    modLiveLink.LogEvent(System.Diagnostics.EventLogEntryType.Error, "UserClock: Error occurred trying to get user from UserName:{0}. Sql Error: {1}", userName, errorText)
                    Return Nothing
                End If

                ' No returned row means the name and password did not match, so the caller gets
                ' Nothing.
                If userDataSet Is Nothing OrElse userDataSet.Tables.Count <= 0 OrElse userDataSet.Tables(0).Rows.Count <= 0 Then
                    Return Nothing
                End If

                ' Only the first matching row is used if several users share the name and
                ' password.
                returnValue = New BusinessUser(userDataSet.Tables(0).Rows(0))

            Catch ex As Exception
                ' returnValue is still Nothing here, so an exception also reads as a failed login.
                modLiveLink.LogEvent(EventLogEntryType.Error, "UserClock: Exception occurred trying to validate user (UserName:{0}). Exception: {1}", userName, ex.ToString())
            End Try

            Return returnValue
        End Function

        ''' <summary>
        ''' Rebuilds ListViewHistory from every 'T' record dated up to now. Start and end punches
        ''' are paired into one HistoricalTimePunch per shift, break or rest, then sorted by the
        ''' requested order. The refresh button is disabled for the whole run, and the Finally block
        ''' re-enables it and records the order used in _lastOrder.
        ''' </summary>
        Private Sub SetTimePunchHistory(Optional ByVal order As TimePunchOrder = TimePunchOrder.OldestToNewest)
            Try
                Me.ButtonRefreshHistory.Enabled = False

                Dim errorText As String = String.Empty
                Dim resultSet As DataSet = Nothing
                Dim sql As New StringBuilder(256)

                ' The LEFT JOIN on EmployeeID = ClerkID keeps punches whose clerk has no
                ' tbLocalUsers row. PollDate is converted in SQL so the future-date filter and the
                ' sort work on real dates.
                sql.AppendLine("SELECT u.UserName, u.FirstName, u.LastName, s.ClerkID, s.Synced, s.RecordSubType, s.PLUCode, s.PLUCodeID, CONVERT(DATETIME, PollDate) AS PollDate ")
                sql.AppendLine("FROM tbSalesMain s WITH (NOLOCK) ")
                sql.AppendLine("LEFT JOIN tbLocalUsers u WITH (NOLOCK) ")
                sql.AppendLine("ON u.EmployeeID=s.ClerkID ")
                sql.AppendLine("WHERE s.RecordType='T' ")
                sql.AppendLine("AND CONVERT(DATETIME, PollDate)<=GetDate() ")
                ' The linking loop below sees rows in this order: rows of one RecordSubType arrive
                ' together, oldest first, so earlier punches are placed before later ones of the
                ' same subtype.
                sql.AppendLine("ORDER BY RecordSubType DESC, CONVERT(DATETIME, PollDate) ASC ")

                If Not modLiveLink.RENVATECGeneric_ListAll(_useODBC, sql.ToString(), "tbSalesMain", resultSet, errorText, True) Then
                    modLiveLink.LogEvent(System.Diagnostics.EventLogEntryType.Error, "UserClock: Error occurred trying to get historical time punch data. Sql Error: {0}", errorText)
                    Return
                End If

                ' Returning here skips Items.Clear, so a failed or empty query leaves the
                ' previously shown rows in place.
                If resultSet Is Nothing OrElse resultSet.Tables.Count <= 0 OrElse resultSet.Tables(0).Rows.Count <= 0 Then
                    Return
                End If

                Dim punches As New List(Of HistoricalTimePunch)
                For Each row As DataRow In resultSet.Tables(0).Rows
                    Try
                        Dim type As ShiftType = MapShiftType(MxDataUtility.StringValue(row("RecordSubType")))

                        ' With break display off, break and rest-pause rows are dropped before
                        ' linking, so only shift punches are paired and listed.
                        If Not LiveLinkConfiguration.TimeClockShowBreaksInTimePunchHistory And (type = ShiftType.StartBreak OrElse type = ShiftType.EndBreak OrElse type = ShiftType.RestPauseStart OrElse type = ShiftType.RestPauseEnd) Then Continue For

                        Dim historicalTimePunch As New HistoricalTimePunch(row, type)

                        'Link Together into Shift...
                        Dim positionToLinkTo As Integer = -1
                        ' Long.MaxValue is the starting best gap, so any non-negative gap from
                        ' Match beats it. Match returns a negative value when the punch cannot
                        ' join that entry.
                        Dim gapToLinkTo As Long = Long.MaxValue
                        For i As Integer = 0 To punches.Count - 1
                            Dim gap As Long = punches(i).Match(historicalTimePunch)
                            ' The strict less-than keeps the earliest entry on a tie. For example,
                            ' gaps of -1, 30 and 10 link the punch to entry 2.
                            If gap >= 0 AndAlso gap < gapToLinkTo Then
                                positionToLinkTo = i
                                gapToLinkTo = gap
                            End If
                        Next

                        If positionToLinkTo >= 0 Then
                            ' A matched start-type punch fills the entry's start and an end-type
                            ' punch fills its end. A matched punch of any other type is dropped,
                            ' while an unmatched one becomes a new entry.
                            If type = ShiftType.StartShift Or type = ShiftType.StartBreak Or type = ShiftType.RestPauseStart Then
                                punches(positionToLinkTo).SetStart(historicalTimePunch)
                            ElseIf type = ShiftType.EndShift Or type = ShiftType.EndBreak Or type = ShiftType.RestPauseEnd Then
                                punches(positionToLinkTo).SetEnd(historicalTimePunch)
                            End If
                        Else
                            punches.Add(historicalTimePunch)
                        End If

                    Catch ex As Exception
                        ' A row that fails to map or link is logged and skipped, and the remaining
                        ' rows are still processed.
                        modLiveLink.LogEvent(EventLogEntryType.Error, "UserClock: Exception occurred linking time punch to employee shifts. Exception: {0}", ex.ToString())
                    End Try
                Next

                Me.ListViewHistory.Items.Clear()

                If punches Is Nothing Then
                    Return
                End If

                Dim comparer As IComparer(Of HistoricalTimePunch)
                ' Either time order sorts with TimeComparer, and the list is then reversed unless
                ' the previous call ended in ReverseTimeOrder. That previous case stores
                ' OldestToNewest instead. Repeated ReverseTimeOrder calls therefore alternate
                ' between reversed, sorted, reversed, and so on. Any order value not listed leaves
                ' the list in linking order.
                Select Case order
                    Case TimePunchOrder.OldestToNewest, TimePunchOrder.ReverseTimeOrder
                        comparer = New TimeComparer()
                        punches.Sort(comparer)

                        If _lastOrder <> TimePunchOrder.ReverseTimeOrder Then
                            punches.Reverse()
                        Else
                            order = TimePunchOrder.OldestToNewest
                        End If
                    ' The employee orders toggle the same way with EmployeeComparer, with
                    ' ReverseEmployee being the state that suppresses the next reversal.
                    Case TimePunchOrder.Employee, TimePunchOrder.ReverseEmployee
                        comparer = New EmployeeComparer()
                        punches.Sort(comparer)

                        If _lastOrder <> TimePunchOrder.ReverseEmployee Then
                            punches.Reverse()
                        Else
                            order = TimePunchOrder.Employee
                        End If
                End Select

                For Each thisTimePunch As HistoricalTimePunch In punches
                    Try
                        Dim item As New ListViewItem()
                        ' A new ListViewItem already owns subitem 0, so adding one per column
                        ' gives Columns.Count + 1 subitems. With five columns there are six, which
                        ' covers the fixed indexes 0 to 4 used below.
                        For i As Integer = 1 To Me.ListViewHistory.Columns.Count
                            item.SubItems.Add("")
                        Next
                        ' This must be False for the per-cell BackColor set below to show;
                        ' otherwise the item's own style paints every cell.
                        item.UseItemStyleForSubItems = False


                        item.SubItems(0).Text = thisTimePunch.Name
                        ' DateTime.MinValue marks a side that was never punched, and it is shown
                        ' as an empty cell rather than a date.
                        item.SubItems(1).Text = If(thisTimePunch.StartTime = DateTime.MinValue, "", thisTimePunch.StartTime.ToString("dd-MMM-yyyy HH:mm"))
                        item.SubItems(2).Text = If(thisTimePunch.EndTime = DateTime.MinValue, "", thisTimePunch.EndTime.ToString("dd-MMM-yyyy HH:mm"))
                        ' The kind suffix is only added when breaks are listed, because otherwise
                        ' every row is a shift.
                        If LiveLinkConfiguration.TimeClockShowBreaksInTimePunchHistory Then
                            If thisTimePunch.ShiftType = ShiftType.StartShift Or thisTimePunch.ShiftType = ShiftType.EndShift Then
                                item.SubItems(0).Text &= " (Shift)"
                            ElseIf thisTimePunch.ShiftType = ShiftType.StartBreak Or thisTimePunch.ShiftType = ShiftType.EndBreak Then
                                item.SubItems(0).Text &= " (Break)"
                            ElseIf thisTimePunch.ShiftType = ShiftType.RestPauseStart Or thisTimePunch.ShiftType = ShiftType.RestPauseEnd Then
                                item.SubItems(0).Text &= " (Rest)"
                            End If
                        End If
                        ' Column 3 shows the job name when job or job-role mode is on, and the job
                        ' code description otherwise. Column 4 gets the role name only in job-role
                        ' mode.
                        If LiveLinkConfiguration.TimeClockJobRoleEnabled Then
                            item.SubItems(3).Text = GetJobName(thisTimePunch.JobCode)
                            item.SubItems(4).Text = GetRoleName(thisTimePunch.RoleId)
                        ElseIf LiveLinkConfiguration.TimeClockJobsOnlyEnabled Then
                            item.SubItems(3).Text = GetJobName(thisTimePunch.JobCode)
                        Else
                            item.SubItems(3).Text = GetJobCodeDescription(thisTimePunch.JobCode)
                        End If

                        ' The start and end cells are coloured with the status each side of the
                        ' punch carries.
                        item.SubItems(1).BackColor = thisTimePunch.StartStatus
                        item.SubItems(2).BackColor = thisTimePunch.EndStatus

                        Me.ListViewHistory.Items.Add(item)
                    Catch ex As Exception
                        ' A punch that cannot be displayed is logged and left out; the other rows
                        ' are still added.
                        modLiveLink.LogEvent(EventLogEntryType.Error, "UserClock: Exception occurred adding time punch to view for Employee: {0}. Exception: {1}", thisTimePunch.Name, ex.ToString())
                    End Try
                Next
            Catch ex As Exception
                modLiveLink.LogEvent(EventLogEntryType.Error, "UserClock: Exception occurred refreshing historical time punch data. Exception: {0}", ex.ToString())
            Finally
                ' This runs on every exit, including the early returns, so _lastOrder holds the
                ' possibly rewritten order that the next call uses for toggling.
                _lastOrder = order
                Me.ButtonRefreshHistory.Enabled = True
            End Try
        End Sub

        ''' <summary>
        ''' Shows a message box and returns False for the first missing piece of setup or input. It
        ''' returns True when the store entity is known and either a fingerprint login exists or the
        ''' login method's field and the password are filled.
        ''' </summary>
        Private Function CheckValidFields() As Boolean

            If _entityID <= 0 Then
                ' The entity ID is fetched only while it is not positive. Once found it stays
                ' cached in _entityID for later punches and validation calls.
                _entityID = modLiveLink.GetEntityId()
                If _entityID <= 0 Then
                    MessageBox.Show("Store setup has not been completed or the setup is unavailable", "Login", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    Return False
                End If
            End If

            ' A fingerprint-authenticated user skips the name and password checks, matching the
            ' shortcut in ValidateUser.
            If _biometricAuthenticatedUserID > 0 Then
                Return True
            End If

            ' Only UserList, UserName and EmployeeNumber are checked here. In FingerprintReader
            ' mode the list selection is not checked before the password test.
            Select Case _loginMethod
                Case LoginMethod.UserList
                    If ComboBoxUserList.SelectedItem Is Nothing Then
                        MessageBox.Show("You must select a user from the list", "Login", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                        Return False
                    End If

                Case LoginMethod.UserName
                    If String.IsNullOrEmpty(Me.TextBoxUserName.Text) Then
                        MessageBox.Show("You must enter a valid user name", "Login", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                        Return False
                    End If

                Case LoginMethod.EmployeeNumber
                    If String.IsNullOrEmpty(Me.TextBoxEmployeeNumber.Text) Then
                        MessageBox.Show("You must enter a valid employee number", "Login", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                        Return False
                    End If
            End Select

            ' Every non-fingerprint login needs a password, including a user picked from the list.
            If String.IsNullOrEmpty(Me.TextBoxPassword.Text) Then
                MessageBox.Show("You must enter a valid password", "Login", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                Return False
            End If

            Return True
        End Function

#End Region

#End Region

#Region "Private Helper Methods"

        ''' <summary>
        ''' Writes one 'T' row for the punch to tbSalesMain and returns whether the SQL ran. roleId
        ''' is inserted without quotes, so its default "null" string stores SQL NULL and any other
        ''' value must be numeric text.
        ''' </summary>
        Private Function InsertTimePunch(ByVal user As BusinessUser, ByVal punchShiftType As ShiftType, ByVal jobCode As String, Optional ByVal roleId As String = "null", Optional ByVal punchTime As System.Nullable(Of DateTime) = Nothing) As Boolean
            Dim errorText As String = String.Empty
            Dim sql As New StringBuilder(256)

            Dim currentTime As DateTime = DateTime.Now
            If punchTime.HasValue Then currentTime = punchTime.Value
            ' Time precedence runs now, then punchTime, then _capturedTime from a manager
            ' override. With punchTime 09:00 and a captured 08:55, the row records 08:55.
            ' _capturedTime uses DateTime.MinValue to mean unset.
            If _capturedTime <> DateTime.MinValue Then currentTime = _capturedTime

            Dim formattedTime As String = Trim(currentTime.ToString(_dateFormat, _databaseCulture))

            sql.AppendLine("INSERT INTO tbSalesMain (")
            sql.AppendLine("    RecordType, RecordSubType, TransactionID, EntityID, RegisterID, ClerkID, ClerkName, ")
            sql.AppendLine("    PollDate, PLUCode, PLUCodeID, PollCount, PollAmount, Synced, ApplyTax")
            ' The optional column names and their values are appended under the same flags and in
            ' the same order, so the column and value counts stay equal.
            If LiveLinkConfiguration.TimeClockRemoteValidation Then
                sql.AppendLine(", SubTypeDescription")
            End If
            If LiveLinkConfiguration.TimeClockEmployeeCanClockInEarly Then
                sql.AppendLine(", DateAdded")
            End If
            sql.AppendLine(") VALUES (")
            ' TransactionID and RegisterID are written as 0, and EmployeeID goes unquoted as a
            ' number. The display name has its quotes doubled.
            sql.AppendFormat("  'T', '{0}', 0, '{1}', 0, {2}, '{3}', {4}", ShiftTypeToRecordType(punchShiftType), _entityID, user.EmployeeID, user.DisplayName.Replace("'", "''"), vbNewLine)
            ' PollCount, PollAmount, Synced and ApplyTax are all 0, so a new punch starts
            ' unsynced.
            sql.AppendFormat("  '{0}', '{1}', {2}, 0, 0, 0, 0", formattedTime, Replace(jobCode, "'", "''"), roleId)
            If LiveLinkConfiguration.TimeClockRemoteValidation Then
                sql.AppendFormat(", '{0}'", Replace(__managerOverrideDetail, "'", "''"))
            End If
            If LiveLinkConfiguration.TimeClockEmployeeCanClockInEarly Then
                ' DateAdded receives the same formatted punch time as PollDate, not the insert
                ' time.
                sql.AppendFormat(", '{0}'", formattedTime)
            End If
            ' _commitTran is appended after the closing parenthesis and runs in the same command.
            sql.AppendFormat("){0}", _commitTran)

            If Not modLiveLink.RENVATECGeneric_Execute(_useODBC, sql.ToString(), errorText) Then
                modLiveLink.LogEvent(EventLogEntryType.Error, "UserClock: Error occurred trying to add time punch ({0}) for user ({1}). Sql Error: {2}", punchShiftType.ToString(), user.DisplayName, errorText)
                ' On failure the override detail and captured time are kept, so a retry still
                ' carries them.
                Return False
            End If

            ' Both override values are cleared only after a successful insert. Assigning Nothing
            ' to the DateTime resets it to MinValue, which the check above treats as unset.
            __managerOverrideDetail = Nothing
            _capturedTime = Nothing
            Return True
        End Function

        ''' <summary>
        ''' Asks the labour service whether the punch is allowed and returns True to let it proceed.
        ''' Failure paths, including exceptions and service errors, also return True. With a SignalR
        ''' URL configured it only sends the request and returns False. Otherwise it walks through
        ''' rule failures, the early clock-in dialog and a manager override, with shiftTime returned
        ''' ByRef for an early clock-in.
        ''' </summary>
        Private Function ValidateUserClock(user As BusinessUser, clockTime As DateTime, type As ShiftType, jobId As Integer,
                                           Optional breakLength As Integer = 0, Optional ByRef shiftTime As System.Nullable(Of DateTime) = Nothing) As Boolean
            Try
                'call remote validation to retreive shift data
                Dim liveLinkWebService As New Brinofen.POS.Common.LiveLinkWebService
                ' labourDay defaults to the punch time and, for end punches, is replaced by the
                ' last shift start; only its date is sent.
                Dim labourDay As DateTime = clockTime

                liveLinkWebService.Url = LiveLinkConfiguration.WebService_URL
                liveLinkWebService.Proxy = modLiveLink.ConfigProxy()
                Dim punchType As Brinofen.BusinessObjects.Labour.SimpleTimePunchType
                Select Case type
                    Case ShiftType.StartShift
                        punchType = Brinofen.BusinessObjects.Labour.SimpleTimePunchType.StartShift
                    Case ShiftType.EndShift
                        punchType = Brinofen.BusinessObjects.Labour.SimpleTimePunchType.EndShift
                        labourDay = GetLastShiftTime(user.EmployeeID, "S")
                    ' Break starts are allowed without contacting the service.
                    Case ShiftType.StartBreak
                        ' no validation required for start of break
                        modLiveLink.LogEvent(EventLogEntryType.Information,
                                             "UserClock - Remote Validation: Start of break validation is not required for User: {0}", user.DisplayName)
                        Return True
                    Case ShiftType.EndBreak
                        punchType = Brinofen.BusinessObjects.Labour.SimpleTimePunchType.EndBreak
                        labourDay = GetLastShiftTime(user.EmployeeID, "S")
                    ' Rest pauses and any other type are refused here, before any remote call.
                    Case Else
                        modLiveLink.LogEvent(EventLogEntryType.Error,
                                             "UserClock - Remote Validation: Failed to valid user: {0}. No TimePunchType found", user.DisplayName)
                        Return False
                End Select


                ' For a DateTime, comparing with Nothing tests for MinValue. The punch time is
                ' used when GetLastShiftTime finds no earlier shift.
                If labourDay = Nothing Then
                    labourDay = clockTime
                End If ' added to check lab day is empty, before sending it in the parameters

                Dim result As LiveLinkResponse
                Dim results As TimePunchValidationResult()
                Dim validationResult As TimePunchValidationResult = Nothing
                Dim canManagerOverride As Boolean
                Dim errorMessage As StringBuilder

                ' A broken SignalR connection is handed off entirely, and its handler's result
                ' becomes this method's result.
                If IsSignalRConnectionBroken() Then
                    Return HandleSignalRConnectionBreak(user)
                End If

                If LiveLinkConfiguration.LiveLinkSignalRUrl_KeyExists Then
                    Dim timePunchValidationMessage As New TimeBanditShiftValidation() With {
                        .User = New Brinofen.BusinessObjects.LiveLink.Users With {
                            .UserId = user.UserID,
                            .FirstName = user.FirstName,
                            .LastName = user.LastName,
                            .EmployeeId = user.EmployeeID
                        },
                        .SessionKey = _sessionKey,
                        .UniqueId = _uniqueID,
                        .PunchType = punchType,
                        .ClockTime = clockTime,
                        .JobId = jobId,
                        .BreakLength = breakLength,
                        .LabourDay = labourDay.Date
                     }
                    EnableDisableGroupClockButtons()
                    ' Invoke is not awaited, so the request is sent and the method continues at
                    ' once. The False returned below means no validation result exists yet in this
                    ' call.
                    _hubProxy.Invoke("ValidateTimeBandit", timePunchValidationMessage)
                    DisplayTimeBanditValidation(user)
                    modLiveLink.LogEvent(System.Diagnostics.EventLogEntryType.Information, "Sending time punch to LiveLink for validation. UserId: {0}...", user.UserID)
                    Return False
                Else
                    ' This synchronous web-service path is used only when no SignalR URL key is
                    ' configured.
                    result = liveLinkWebService.ValidateTimeBandit(_uniqueID, _sessionKey, CInt(_entityID), LiveLinkConfiguration.POSType, user.UserID, punchType, clockTime, jobId,
                                                               breakLength, labourDay.Date)
                End If
                ' A non-OK code or empty payload is logged and the punch is allowed (True), so an
                ' unreachable service does not block clocking.
                If result.ResponseCode = LiveLinkResponseCode.Ok AndAlso result.ResponseCompressedData.Length > 0 Then
                    Using memoryStream As MemoryStream = mod_RENVATEC_Compression.DecompressByteArray(result.ResponseCompressedData, CompressionFormat.GZip)
                        Dim serializer As System.Xml.Serialization.XmlSerializer = New System.Xml.Serialization.XmlSerializer(GetType(TimePunchValidationResult()))
                        ' The decompressed stream is rewound so the XmlSerializer reads from its
                        ' first byte.
                        memoryStream.Position = 0
                        results = DirectCast(serializer.Deserialize(memoryStream), TimePunchValidationResult())
                    End Using
                Else
                    modLiveLink.LogEvent(System.Diagnostics.EventLogEntryType.Error, "UserClock - Remote Validation: Error occurred trying to access webservice:{0}. UserId: {1}", result.ResponseCode,
                                         user.UserID)
                    Return True
                End If

                ' An empty or missing result array means no rule failed.
                If results Is Nothing OrElse results.Length = 0 Then
                    'No errors... Allow Login...
                    Return True
                Else

                    canManagerOverride = True
                    errorMessage = New StringBuilder(1024)
                    Dim IsValidationTriggered As Boolean = False
                    Dim IsEmployeeTriedClockInEarly As Boolean = False
                    For Each validationResult In results
                        ' Override stays possible only if every failed rule allows it. For
                        ' example, results with ManagerCanOverride True and False give False.
                        canManagerOverride = canManagerOverride And validationResult.ManagerCanOverride
                        ' Each failure adds a "* message" line, so the prompt lists all failed
                        ' rules.
                        errorMessage.AppendFormat("* {0}{1}", validationResult.ErrorMessage, vbNewLine)
                        IsValidationTriggered = True


                        'Employee early clock-in feature

                        If LiveLinkConfiguration.TimeClockEmployeeCanClockInEarly Then

                            ' Only a TooEarly failure while starting a shift sets shiftTime and
                            ' the override detail. If several such results arrive, the last one
                            ' wins.
                            If (validationResult.ErrorType = TimePunchValidationErrorType.TooEarly) AndAlso (_currentShiftType = ShiftType.StartShift) Then
                                IsEmployeeTriedClockInEarly = True
                                shiftTime = validationResult.ShiftStartTime.ToLocalTime 'JSON.NET will convert the time package in UTC we need to turn it into local first.
                                __managerOverrideDetail = String.Format("{0} - {1}", validationResult.ErrorMessage, "Employee clock in early")
                            End If
                        End If


                    Next

                    If IsEmployeeTriedClockInEarly Then
                        Dim dlg As New CustomDialog(canManagerOverride)
                        dlg.ShowDialog()
                        ' Clocking in as scheduled returns True with shiftTime still holding the
                        ' scheduled start.
                        If dlg.IsClockInAsScheduled Then
                            Return True
                        ElseIf dlg.IsSeekingManagerApproval Then
                            ' Seeking approval skips the OK/Cancel question below and goes
                            ' straight to the override step, or to the reset if override is not
                            ' allowed.
                            IsValidationTriggered = False
                        End If
                    End If

                    If IsValidationTriggered Then
                        Select Case MessageBox.Show(String.Format("{0}{1}Do you want to request a Manager Override?", errorMessage, vbNewLine), "Validation",
                                                    MessageBoxButtons.OKCancel, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                            ' Cancel clears the pending state through MinimalResetValues and
                            ' refuses the punch, while OK continues to the override step.
                            Case DialogResult.Cancel
                                MinimalResetValues()
                                Return False
                        End Select
                    End If

                    ' When any failed rule forbids override, this block is skipped and execution
                    ' falls to the reset and False at the end.
                    If canManagerOverride Then
                        _managerOverride = New ManagerOverride(_uniqueID, _sessionKey, _entityID, user.FirstandLastName, user.UserName, user.UserID, "", clockTime, punchType, errorMessage.ToString(), _identification,
                                                           _reader, False)

                        modLiveLink.LogEvent(EventLogEntryType.Information, "UserClock - Remote Validation:- Manager override required for user ({0}).", user.DisplayName)
                        ' validationResult still holds the last array entry after the loop, so
                        ' only the last failure's message is logged here.
                        modLiveLink.LogEvent(EventLogEntryType.Information, "UserClock - Remote Validation:- Manager override details. DateTime.Now:- {0}. Time:- {1}. PunchType:- {2}. UserId:- {3}. Error Message:- {4}", DateTime.Now.ToString(), clockTime.ToString(), punchType.ToString(), user.UserID, validationResult.ErrorMessage)

                        modLiveLink.LogEvent(EventLogEntryType.Information, "UserClock - Remote Validation:- Current formatted time: {0}. Labourday: {1}", Trim(DateTime.Now.ToString(_dateFormat, _databaseCulture)), labourDay)
                        DisplayManagerOverride(user)
                        Call _managerOverride.ShowDialog()
                        If _managerOverride.ValidOverride Then
                            ' The time approved in the override dialog becomes _capturedTime,
                            ' which InsertTimePunch then uses ahead of the punch time.
                            _capturedTime = _managerOverride.Time
                            __managerOverrideDetail = String.Format("{0} - {1}", validationResult.ErrorMessage, _managerOverride.ManagerOverrideDetail)
                            modLiveLink.LogEvent(EventLogEntryType.SuccessAudit, "UserClock - Remote Validation: Succeeded with manager override for user ({0}-{1}) at {2}", user.DisplayName, user.UserID, _capturedTime)
                            _managerOverride = Nothing
                            ' shiftTime is cleared so the scheduled start from an early clock-in
                            ' does not reach the caller after an approved override.
                            shiftTime = Nothing
                            ' Fingerprint capture is restarted on both outcomes of the override
                            ' dialog.
                            If EnableFingerprintReader Then FingerprintReaderHelper.StartCapture(_reader, Me)
                            Return True
                        Else
                            If EnableFingerprintReader Then FingerprintReaderHelper.StartCapture(_reader, Me)
                        End If
                    End If
                End If

            Catch ex As Exception
                modLiveLink.LogEvent(EventLogEntryType.Error, "UserClock: Exception Occurred attempting labour V2 remote time punch validation. {0}", ex.ToString)
                ' An exception during validation is logged and the punch is allowed.
                Return True
            End Try

            ' Reached when the override is refused or not permitted; the pending state is cleared
            ' and the punch is blocked.
            MinimalResetValues()
            Return False
        End Function

#End Region

    End Class
End Namespace
