' Presents a manager-approval dialog for a time punch that needs an override, and reports whether
' a manager approved it. The constructor stores the punch details. On load the form fills the
' manager list from the entity's local users and shows the employee, a running clock and a summary
' of the request. On submit, the chosen manager's id and typed password are sent with the punch to
' a web service, and its GZip-compressed XML reply is turned into a result object. Only a result
' with no error type sets ValidOverride and ManagerOverrideDetail, which the caller reads after
' the form closes; every other path leaves ValidOverride False.
Imports Brinofen.POS.Common
Imports Brinofen.POS.Common.eRetailer

Public Class ManagerOverride
    ''' <summary>
    ''' Combo box item that pairs a user id with a display name; ToString returns the name, so the
    ''' list shows names while SelectedItem still yields the id.
    ''' </summary>
    Private Class UserDetail
        Public Sub New(userId As Long, firstName As String, lastName As String)
            _userId = userId
            ' Joining and then trimming drops the gap when a part is empty: a first name "Ann"
            ' with an empty last name gives "Ann", not "Ann ".
            _name = String.Format("{0} {1}", firstName, lastName).Trim()
        End Sub

        Private _name As String
        Public Property Name() As String
            Get
                Return _name
            End Get
            Set(ByVal value As String)
                _name = value
            End Set
        End Property


        Private _userId As Long
        Public Property UserId() As Long
            Get
                Return _userId
            End Get
            Set(ByVal value As Long)
                _userId = value
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    Private _uniqueId As String
    Public Property [UniqueID]() As String
        Get
            Return _uniqueId
        End Get
        Set(ByVal value As String)
            _uniqueId = value
        End Set
    End Property

    Private _sessionKey As String
    Public Property [SessionKey]() As String
        Get
            Return _sessionKey
        End Get
        Set(ByVal value As String)
            _sessionKey = value
        End Set
    End Property

    Private _entityId As Long
    Public Property [EntityID]() As Long
        Get
            Return _entityId
        End Get
        Set(ByVal value As Long)
            _entityId = value
        End Set
    End Property

    Private _userId As Long
    Public Property [UserId]() As Long
        Get
            Return _userId
        End Get
        Set(ByVal value As Long)
            _userId = value
        End Set
    End Property

    Private _userName As String
    Public Property [UserName]() As String
        Get
            Return _userName
        End Get
        Set(ByVal value As String)
            _userName = value
        End Set
    End Property

    Private _userPosId As String
    Public Property [UserPosId]() As String
        Get
            Return _userPosId
        End Get
        Set(ByVal value As String)
            _userPosId = value
        End Set
    End Property

    Private _managerId As Long
    Public Property [ManagerId]() As Long
        Get
            Return _managerId
        End Get
        Set(ByVal value As Long)
            _managerId = value
        End Set
    End Property

    ''' <summary>
    ''' Stays empty until submit, where it takes the password box text untrimmed and is sent to the
    ''' service.
    ''' </summary>
    Private _managerPassword As String
    Public Property [ManagerPassword]() As String
        Get
            Return _managerPassword
        End Get
        Set(ByVal value As String)
            _managerPassword = value
        End Set
    End Property

    Private _time As DateTime
    Public Property [Time]() As DateTime
        Get
            Return _time
        End Get
        Set(ByVal value As DateTime)
            _time = value
        End Set
    End Property

    Private _type As SimpleTimePunchType
    Public Property [Type]() As SimpleTimePunchType
        Get
            Return _type
        End Get
        Set(ByVal value As SimpleTimePunchType)
            _type = value
        End Set
    End Property

    Private _errorMessage As String
    Public Property [ErrorMessage]() As String
        Get
            Return _errorMessage
        End Get
        Set(ByVal value As String)
            _errorMessage = value
        End Set
    End Property

    Private _useODBC As Boolean
    Public Property [UseODBC]() As Boolean
        Get
            Return _useODBC
        End Get
        Set(ByVal value As Boolean)
            _useODBC = value
        End Set
    End Property

    ''' <summary>
    ''' Becomes True only in ButtonSubmit_Click when the service reports no error; Cancel, failed
    ''' calls and rejected passwords leave it False.
    ''' </summary>
    Private _validOverride As Boolean = False
    Public ReadOnly Property [ValidOverride]() As Boolean
        Get
            Return _validOverride
        End Get
    End Property

    ''' <summary>
    ''' Who approved the override, for the punch's description; set with ValidOverride.
    ''' </summary>
    Private _managerOverrideDetail As String = String.Empty
    Public ReadOnly Property ManagerOverrideDetail() As String
        Get
            Return _managerOverrideDetail
        End Get
    End Property

    ''' <summary>
    ''' Stores the punch being overridden; the controls exist only after InitializeComponent, and
    ''' the list and labels are filled later by the Load handler.
    ''' </summary>
    Public Sub New(uniqueId As String, ByVal sessionKey As String, entityId As Long, userName As String, userId As Long, userPosId As String, ByVal time As DateTime, ByVal type As SimpleTimePunchType, errorMessage As String)
        _uniqueId = uniqueId
        _sessionKey = sessionKey
        _entityId = entityId
        _userId = userId
        _userName = userName
        _userPosId = userPosId
        _time = time
        _type = type
        _errorMessage = errorMessage

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' The form the clock opens: the employee shown by full name. The manager picks a name and
    ''' types a password, so the fingerprint identification and reader are not used here.
    ''' </summary>
    Public Sub New(uniqueId As String, ByVal sessionKey As String, entityId As Long, firstAndLastName As String, userName As String, userId As Long, userPosId As String,
                   ByVal time As DateTime, ByVal type As SimpleTimePunchType, errorMessage As String, identification As IdentificationWrapper,
                   reader As DPFP.Capture.Capture, viaLiveLinkHub As Boolean)
        ' The full name goes into the user-name slot, so the user box and the request summary show
        ' the full name.
        Me.New(uniqueId, sessionKey, entityId, firstAndLastName, userId, userPosId, time, type, errorMessage)
    End Sub

    ''' <summary>
    ''' Lists every local user of the entity in first-name-then-last-name order; whether the chosen
    ''' person may approve is settled by the service on submit.
    ''' </summary>
    Private Sub LoadManagers()
        Dim sql As New Text.StringBuilder(1024)
        Dim ds As DataSet = Nothing
        Dim lastError As String = String.Empty

        sql.Append("SELECT UserId, FirstName, LastName FROM tbLocalUsers WHERE ")
        sql.AppendFormat("EntityID={0}", EntityID)
        sql.Append(" ORDER BY FirstName, LastName")

        If (Not modLiveLink.RENVATECGeneric_ListAll(UseODBC, sql.ToString(), "tbLocalUsers", ds, lastError, True)) Then
            modLiveLink.LogEvent(EventLogEntryType.Error, "Manager Override: Failed to retrieve user names from the database - SQL Error: [{0}] SQL: [{1}]", lastError, sql)
            Return
        End If

        ' The list is cleared only after a successful query, because the failure branch above
        ' returns first; a failed reload therefore keeps any earlier entries.
        If (ComboBoxManagerName.Items IsNot Nothing) Then ComboBoxManagerName.Items.Clear()
        If (ds IsNot Nothing AndAlso ds.Tables.Count > 0) Then
            Dim dr As DataRow
            ' The table is looked up by the same name that was passed to the listing call above.
            For Each dr In ds.Tables("tbLocalUsers").Rows
                ' Each row is guarded on its own, so a row whose UserId will not convert to Long
                ' is logged and skipped while the other rows still load.
                Try
                    ComboBoxManagerName.Items.Add(New UserDetail(CType(dr("UserId"), Long), dr("FirstName").ToString(), dr("LastName").ToString()))
                Catch ex As Exception
                    modLiveLink.LogEvent(EventLogEntryType.Error, "Manager Override: Exception occured creating manager user list. {0}", ex.ToString())
                End Try
            Next
        End If
    End Sub

    Private Sub SetDisplayTime()
        ' "hh" is the 12-hour hour, so at 2:30 in the afternoon this shows "02:30 PM".
        TextBoxCurrentTime.Text = Format(Now, "hh:mm tt")
        LabelDate.Text = Format(Now, "dddd, dd-MMM-yyyy")
    End Sub

    ''' <summary>
    ''' Refreshes the clock and date on every TimerMain tick, so the display keeps following the
    ''' current time while the form is open.
    ''' </summary>
    Private Sub TimerTime_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerMain.Tick
        SetDisplayTime()
    End Sub

    ''' <summary>
    ''' Runs once when the form is shown. The managers, user name and clock are set first, so a
    ''' failing logo or colour setting cannot leave them blank.
    ''' </summary>
    Private Sub ManagerOverride_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        LabelCopyright.Text = String.Format("{0} ObleTia Pty Ltd {1:yyyy}", Chr(169), DateTime.Now)

        LoadManagers()

        TextBoxUserName.Text = UserName

        SetDisplayTime()

        ' Logo and colour share one Try, so an unreadable logo file also skips the colour setting.
        Try
            Dim myLogo As String = LiveLinkConfiguration.LogoImage
            Dim bgColour As String = LiveLinkConfiguration.LogoColor
            If (Not myLogo = String.Empty) Then
                LabelObleTia.Image = System.Drawing.Bitmap.FromFile(myLogo)
            End If
            ' The colour is "R,G,B" text: "0,128,255" splits into three parts and gives
            ' Color.FromArgb(0, 128, 255). Any other part count is ignored, and a non-numeric part
            ' throws and is logged.
            If (Not bgColour = String.Empty) Then
                Dim temps = bgColour.Split(",")
                If (temps.Length = 3) Then
                    LabelObleTia.BackColor = Color.FromArgb(CType(temps(0), Integer), CType(temps(1), Integer), CType(temps(2), Integer))
                End If
            End If
        Catch ex As Exception
            modLiveLink.LogEvent("Exception: [ManagerOverride_Load] - " & ex.Message, EventLogEntryType.Error, 0)
        End Try

        ' {0} is the line break, giving User, Type and Time lines, a blank line, then the error
        ' message. The time here uses the 24-hour "HH", unlike the clock box.
        LabelUserRequest.Text = String.Format("User: {1}{0}Type: {2}{0}" & _
                                              "Time: {3:yyyy-MMM-dd HH:mm:ss}{0}{0}{4}", _
                                              vbNewLine, UserName, _type, Time, ErrorMessage)
    End Sub

    ''' <summary>
    ''' Closes without touching _validOverride, so the caller sees no override.
    ''' </summary>
    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Me.Close()
    End Sub

    Private Sub ButtonSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSubmit.Click
        ' Both guards return with the form still open, so the manager can correct the input and
        ' submit again.
        If (ComboBoxManagerName.SelectedItem Is Nothing) Then
            MessageBox.Show("No manager selected", "Easy Clock - ObleTia", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If

        ' The trim only tests for a blank entry; the stored password keeps any spaces that were
        ' typed.
        If (String.IsNullOrEmpty(TextBoxManagerPassword.Text.Trim())) Then
            MessageBox.Show("Manager must enter their password to override", "Easy Clock - ObleTia", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If

        _managerPassword = TextBoxManagerPassword.Text
        Dim selectedManager As UserDetail = CType(ComboBoxManagerName.SelectedItem, UserDetail)

        Dim retailerWS As New Brinofen.POS.Common.LiveLinkWebService
        Dim response As LiveLinkResponse = Nothing
        Dim timePunchResult As Brinofen.BusinessObjects.Labour.TimePunchOverrideResult = Nothing

        ' Endpoint and proxy are both taken from configuration before the call is made.
        retailerWS.Url = LiveLinkConfiguration.WebService_URL

        retailerWS.Proxy = modLiveLink.ConfigProxy()

        ' Sends the selected manager's id and password together with the employee's id, punch type
        ' and time. Only the response code is checked before the payload is read.
        response = retailerWS.AttemptTimePunchOverride(UniqueID, SessionKey, EntityID, LiveLinkConfiguration.POSType, selectedManager.UserId, ManagerPassword, UserId, Type, Time)
        If (response.ResponseCode = LiveLinkResponseCode.Success) Then
            ' ---------------------------------------------------------------------
            ' Recreate the object passed into the webservice call
            Using memstream = RENVATEC.Utilities.mod_RENVATEC_Compression.DecompressByteArray(response.ResponseCompressedData, RENVATEC.Utilities.CompressionFormat.GZip)
                Dim reader As New System.Xml.Serialization.XmlSerializer(GetType(Brinofen.BusinessObjects.Labour.TimePunchOverrideResult))
                ' Rewinds the decompressed stream so the serializer reads from its first byte.
                memstream.Position = 0
                timePunchResult = CType(reader.Deserialize(memstream), Brinofen.BusinessObjects.Labour.TimePunchOverrideResult)
            End Using
        Else
            ' A failed call ends the attempt: the password is cleared and the form closes with
            ' ValidOverride still False.
            MessageBox.Show("Error occurred attempting manager override", "Easy Clock - ObleTia", MessageBoxButtons.OK, MessageBoxIcon.Error)
            TextBoxManagerPassword.ResetText()
            Me.Close()
            Return
        End If

        ' A success code whose payload deserialises to Nothing is handled the same way as a failed
        ' call.
        If (timePunchResult Is Nothing) Then
            MessageBox.Show("Error occurred checking manager override", "Easy Clock - ObleTia", MessageBoxButtons.OK, MessageBoxIcon.Error)
            TextBoxManagerPassword.ResetText()
            Me.Close()
            Return
        End If

        ' Only ErrorType None counts as approval, and the detail text becomes "Manager override by
        ' " followed by the selected name. Any other type shows the service's message and clears
        ' the password, but keeps the form open for another try.
        If (timePunchResult.ErrorType = Brinofen.BusinessObjects.Labour.TimePunchOverrideErrorType.None) Then
            _validOverride = True
            _managerOverrideDetail = String.Format("Manager override by {0}", selectedManager.Name)
            Me.Close()
        Else
            MessageBox.Show(timePunchResult.ErrorMessage, "Easy Clock - ObleTia", MessageBoxButtons.OK)
            TextBoxManagerPassword.ResetText()
        End If
    End Sub
End Class
