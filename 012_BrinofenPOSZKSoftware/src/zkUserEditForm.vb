''' <summary>
''' Modal editor for the entry at _userList(_userIndex); the entry is changed in place. The caller
''' reads SavedResult after the form closes.
''' </summary>
Public Class zkUserEditForm
    Private _userList As List(Of zkUser)
    Private _userIndex As Integer
    Private _userAction As zkUser.UserStatus
    ''' <summary>
    ''' Starts False and is set True only by Save, so closing the window any other way reports
    ''' False.
    ''' </summary>
    Private _savedResult As Boolean = False

    Public ReadOnly Property SavedResult() As Boolean
        Get
            Return _savedResult
        End Get
    End Property

    ''' <summary>
    ''' For Add, the entry at userIndex is the new user; closing without Save removes it from the list.
    ''' </summary>
    Public Sub New(userList As List(Of zkUser), userIndex As Integer, action As zkUser.UserStatus)
        _userList = userList
        _userIndex = userIndex
        _userAction = action

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Private Sub LoadSecurityGroup()
        ComboBoxSecurity.Items.Add(zkUser.UserPrivilege.BasicUser)
        ComboBoxSecurity.Items.Add(zkUser.UserPrivilege.Enroller)
        ComboBoxSecurity.Items.Add(zkUser.UserPrivilege.Administrator)
        ComboBoxSecurity.Items.Add(zkUser.UserPrivilege.MasterAdministrator)
        ComboBoxSecurity.Items.Add(zkUser.UserPrivilege.Unknown)
    End Sub

    Private Sub zkUserEditForm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        LoadSecurityGroup()

        ' The employee number can be typed only when adding; an edit keeps the existing number.
        If _userAction = zkUser.UserStatus.Add Then
            textEmployeeNumber.ReadOnly = False
        Else
            textEmployeeNumber.ReadOnly = True
        End If

        textName.Text = _userList(_userIndex).Name
        ' A zero or negative enroll number shows as blank, so Save refuses until a number is
        ' entered.
        textEmployeeNumber.Text = If(_userList(_userIndex).EnrollNumber <= 0, String.Empty, _userList(_userIndex).EnrollNumber.ToString)
        textPassword.Text = _userList(_userIndex).Password
        checkEnabled.Checked = _userList(_userIndex).Enabled
        ComboBoxSecurity.SelectedItem = _userList(_userIndex).Privilege
    End Sub

    Private Sub ButtonSave_Click(sender As System.Object, e As System.EventArgs) Handles ButtonSave.Click
        ' The mask "999999" allows at most six digits, so CInt cannot overflow.
        If String.IsNullOrEmpty(textEmployeeNumber.Text) OrElse Not IsNumeric(textEmployeeNumber.Text) Then
            MessageBox.Show("The employee number must be set before saving", "User", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            Try
                Dim newEnroll As Integer = CInt(textEmployeeNumber.Text)

                ' Only need to check if the enroll number is unique if it has been changed.
                ' The check enroll won't work if it's equal to the original number since
                ' it will only find itself in the list.
                If newEnroll <> _userList(_userIndex).EnrollNumber Then
                    For i As Integer = 0 To _userList.Count - 1
                        If i <> _userIndex Then
                            ' The employee number chosen must not already exist
                            If newEnroll = _userList(i).EnrollNumber Then
                                MessageBox.Show("The employee number you have entered is not unique", "User", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Exit Sub
                            End If
                        End If
                    Next
                End If

                ' Unknown is listed but cannot be saved. With nothing selected, CType of Nothing
                ' gives BasicUser and the save goes ahead.
                If CType(ComboBoxSecurity.SelectedItem, zkUser.UserPrivilege) = zkUser.UserPrivilege.Unknown Then
                    MessageBox.Show(String.Format("Select the users security group (Choose {0} if you are unsure).", zkUser.UserPrivilege.BasicUser), "User", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    ' Fields are written only after every check passes, so a rejected save leaves
                    ' the entry unchanged.
                    _userList(_userIndex).Name = textName.Text
                    _userList(_userIndex).EnrollNumber = newEnroll
                    _userList(_userIndex).Password = textPassword.Text
                    _userList(_userIndex).Enabled = checkEnabled.Checked
                    _userList(_userIndex).Privilege = CType(ComboBoxSecurity.SelectedItem, zkUser.UserPrivilege)

                    _savedResult = True
                    Me.Close()
                End If
            Catch ex As Exception
                modLiveLink.LogEvent(EventLogEntryType.Error, "ZK Device (Edit user): Exception occurred trying to save user changes. Exception: {0}", ex.ToString)
            End Try
        End If
    End Sub

    Private Sub ButtonCancel_Click(sender As System.Object, e As System.EventArgs) Handles ButtonCancel.Click
        ' Nothing is written before Save, so an edited entry stays as it was; only an added entry
        ' has to be removed, which is done when the form closes.
        _savedResult = False
        Me.Close()
    End Sub

    Private Sub zkUserEditForm_FormClosed(sender As System.Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        If Not _savedResult AndAlso _userAction = zkUser.UserStatus.Add Then
            _userList.RemoveAt(_userIndex)
        End If
    End Sub
End Class
