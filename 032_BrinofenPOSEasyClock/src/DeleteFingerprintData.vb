' Confirmation dialog that clears one user's stored fingerprint after an access-code check. The
' access-code button reveals the confirm text and the OK and Cancel buttons only when the code
' matches. OK then clears the local fingerprint, records the removal as extended POS data, drops
' the user from the shared IdentificationWrapper, and closes with DialogResult.OK.
Imports Brinofen.Services.LiveLink
Imports Brinofen.BusinessObjects
Imports Brinofen.BusinessObjects.LiveLink
Imports Brinofen.BusinessObjects.LiveLink.Custom
Imports Newtonsoft.Json

Public Class DeleteFingerprintData
    Private _entityId As Long
    Private _user As BusinessUser
    Private _identification As IdentificationWrapper

    Public Sub New(entityId As Long, user As BusinessUser, _identificationWrapper As IdentificationWrapper)
        InitializeComponent()

        _entityId = entityId
        _user = user
        _identification = _identificationWrapper
    End Sub

    Private Sub btnAccessCode_Click(sender As Object, e As EventArgs) Handles btnAccessCode.Click
        'Verify the user is authorized
        Dim strAccessCode As String = Brinofen.POS.Common.LiveLinkConfiguration.AccessCode

        ' AccessCodeCaseSensitive picks the comparison: when false, both sides are upper-cased, so
        ' "abc" matches "ABC"; when true, only an exact match passes.
        If ((Brinofen.POS.Common.LiveLinkConfiguration.AccessCodeCaseSensitive = False AndAlso UCase(TextBoxAccessCode.Text) = UCase(strAccessCode)) OrElse (Brinofen.POS.Common.LiveLinkConfiguration.AccessCodeCaseSensitive AndAlso TextBoxAccessCode.Text = strAccessCode)) Then
            TextBoxAccessCode.Text = ""
            TextBoxAccessCode.Visible = False
            btnAccessCode.Visible = False
            lblConfirmText.Visible = True
            btnOK.Visible = True
            btnCancel.Visible = True
            ' Resizing happens before Center runs, so centering uses the confirmation layout's
            ' size.
            Me.Height = 175
            Me.Width = 443
        Else
            MessageBox.Show("Invalid Access Code")
            TextBoxAccessCode.Text = ""
        End If

        ' Center the form
        Center(Me)
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        LocalUserService.UpdateLocalUserFingerprint(_user.UserID, Nothing)
        Dim userFingerprint As New UserFingerprint With {
        .EntityId = _entityId,
        .UserId = _user.UserID,
        .Fingerprint = Nothing
    }
        ' POSData holds the JSON of a UserFingerprint whose Fingerprint is Nothing.
        ExtendedPOSDataService.InsertExtendedPOSData(New ExtendedPOSData With {
            .ActionTypeId = 2,
            .EntityId = _entityId,
            .POSTransactionId = 0,
            .BusinessDay = Date.Today,
            .TransactionDate = DateTime.Now,
            .DateAdded = DateTime.Now,
            .POSData = JsonConvert.SerializeObject(userFingerprint)
        }, Nothing)
        ' Removing the user from the in-memory list stops the wrapper's Identify from matching
        ' this user without a reload.
        _identification.RemoveUser(_user.UserID.ToString)

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub Center(form As Form)
        ' Centers on the primary screen and then shifts the form up 30 pixels. For example, a
        ' 1920x1080 screen and the 443x175 form give (738, 422), because CInt rounds 738.5 and
        ' 422.5 to the even value.
        form.Location = New System.Drawing.Point(CInt(Screen.PrimaryScreen.Bounds.Size.Width / 2 - form.Size.Width / 2), CInt(Screen.PrimaryScreen.Bounds.Size.Height / 2 - form.Size.Height / 2 - 30))
    End Sub

End Class
