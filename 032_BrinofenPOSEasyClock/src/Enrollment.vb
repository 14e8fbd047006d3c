' Runs fingerprint enrollment for one user behind an access-code prompt, then saves the resulting
' template with that user. A correct code in btnAccessCode_Click leads to GrantAccess, which
' enlarges the form and calls Init to create the enroller and start the reader. Each finished scan
' arrives through OnComplete in ProcessFingerprintInput, which draws it, feeds its features to the
' enroller and reacts to the enroller's Ready or Failed status. Ready stores the template and lets
' UpdateStatus reveal the Save button; SaveDetails then serializes, encodes and encrypts the
' template, stores it through UserService and closes the form with OK.
Imports System.Security.Cryptography
Imports System.Threading
Imports RENVATEC.Utilities
Imports Brinofen.BusinessObjects
Imports Brinofen.POS.Common


Public Class Enrollment
    Implements DPFP.Capture.EventHandler

    ''' <summary>
    ''' Passed unchanged to UserService.SaveUserDetails together with the user and identification
    ''' wrapper.
    ''' </summary>
    Private ReadOnly _entityId As Long
    Private ReadOnly _user As BusinessUser
    Private ReadOnly _identification As IdentificationWrapper
    ''' <summary>
    ''' Stays Nothing until Init runs, and ProcessFingerprintInput uses that to ignore scans taken
    ''' before access is granted.
    ''' </summary>
    Private _enroller As DPFP.Processing.Enrollment
    Private ReadOnly _reader As DPFP.Capture.Capture
    ''' <summary>
    ''' Filled only when the enroller reports Ready and cleared on Failed; SaveDetails serializes
    ''' whatever it holds.
    ''' </summary>
    Private _template As DPFP.Template
    ''' <summary>
    ''' Counts scans in the current attempt, choosing which of four picture boxes shows each one
    ''' and, at four or more, letting UpdateStatus report success.
    ''' </summary>
    Private count As Integer

#Region "Public Methods"

    Public Sub New(ByVal entityId As Long, ByVal user As BusinessUser, ByVal _identificationWrapper As IdentificationWrapper, ByVal reader As DPFP.Capture.Capture)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Me._entityId = entityId
        Me._user = user
        Me._identification = _identificationWrapper
        Me._reader = reader

        ' Initial picture box
        pbFingerPrint1.Image = Nothing

        If (Not Me._reader Is Nothing) Then
            ' Registering the form as the reader's handler routes finished scans through
            ' OnComplete into ProcessFingerprintInput.
            Me._reader.EventHandler = Me
        End If
    End Sub

#End Region

#Region "Public Methods - IEventHandler Members"

    ''' <summary>
    '''   Capture finger information
    ''' </summary>
    Protected Sub Init()
        Try
            ' A fresh enroller on each grant discards features collected in any earlier attempt.
            _enroller = New DPFP.Processing.Enrollment

            ' With the reader disabled in configuration the enroller exists but capture never
            ' starts, so no samples arrive.
            If LiveLinkConfiguration.EnableFingerprintReader Then
                FingerprintReaderHelper.StartCapture(_reader, Me)
            End If
        Catch ex As Exception
            MessageBox.Show("Can't initiate capture operation: " + ex.ToString(), _
                "Error", _
                MessageBoxButtons.OK, _
                MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

    Private Sub Enrollment_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Capture starts once the access code has been accepted.
    End Sub

#Region "Protected Methods"

    ''' <summary>
    '''   Process processing work
    ''' </summary>
    Protected Sub ProcessFingerprintInput(ByVal sample As DPFP.Sample)
        ' The reader is shared with the clock, so scans reach this form while the access code
        ' is still asked for. They are ignored until Init has created the enroller.
        If _enroller Is Nothing Then Return

        ' The count rises before feature extraction, so a scan whose features come back Nothing
        ' still uses up a picture slot.
        count += 1

        ' Scans after the fourth are counted but not drawn.
        If count = 1 Then
            DrawPicture(pbFingerPrint1, sample)
        ElseIf count = 2 Then
            DrawPicture(pbFingerPrint2, sample)
        ElseIf count = 3 Then
            DrawPicture(pbFingerPrint3, sample)
        ElseIf count = 4 Then
            DrawPicture(pbFingerPrint4, sample)
        End If

        ' Process the sample and create a feature set for the enrollment purpose.
        Dim feature As DPFP.FeatureSet = FingerprintReaderHelper.ExtractFeatures(sample, DPFP.Processing.DataPurpose.Enrollment)

        ' Check quality of the sample and add to the enroller if it's good
        If (Not feature Is Nothing) Then
            Try
                _enroller.AddFeatures(feature) ' Add the feature set to the enroller.
            Catch ex As Exception
                MxLogger.LogError(MxLogger.LogCategory.EasyClock, "ProcessFingerprintInput Failed: {0}", ex.ToString)
            Finally
                ' Check if template has been created.
                Select Case (_enroller.TemplateStatus)
                    ' Ready: the template is kept for SaveDetails and the reader is stopped before
                    ' the status update, so no further scans reach the enroller.
                    Case DPFP.Processing.Enrollment.Status.Ready ' Report success and stop capturing
                        _template = _enroller.Template

                        FingerprintReaderHelper.StopCapture(_reader)

                        UpdateStatus()
                    ' Failed: clearing the enroller and resetting the count to zero lets the user
                    ' retry from the first picture box, and restarting capture avoids reopening
                    ' the form.
                    Case DPFP.Processing.Enrollment.Status.Failed ' Report failure and restart capturing
                        _enroller.Clear()
                        count = 0
                        FingerprintReaderHelper.StopCapture(_reader)

                        _template = Nothing

                        FingerprintReaderHelper.StartCapture(_reader, Me)
                End Select
            End Try
        End If
    End Sub

    Protected Sub UpdateStatus()
        ' Reached only after Ready; at four scans the count resets and Save appears, while Ready
        ' at fewer scans shows the "same finger" prompt with capture already stopped.
        If count >= 4 Then
            count = 0
            ' Invoke marshals the changes onto the UI thread, since this runs from the reader
            ' callback.
            btnSave.Invoke(New MethodInvoker(Sub()
                                                 btnSave.Visible = True
                                                 lblPlaceFinger.Text = "Enrollment Successful - click OK button to save changes."
                                             End Sub))
        Else
            ' Show number of samples needed.
            If (lblPlaceFinger.InvokeRequired) Then
                lblPlaceFinger.Invoke(New MethodInvoker(Sub()
                                                            lblPlaceFinger.Text = "Now place the same finger on the reader."
                                                        End Sub))
            End If
        End If
    End Sub

    Protected Sub DrawPicture(ByVal pictureBox As PictureBox, ByVal sample As DPFP.Sample)
        ' The sample is rendered as a 244 by 273 bitmap, and assignment is marshaled to the UI
        ' thread when the callback runs elsewhere.
        Dim picture As Image = FingerprintReaderHelper.ConvertSampleToBitmap(sample, 244, 273)
        If pictureBox.InvokeRequired Then
            pictureBox.Invoke(New MethodInvoker(Sub()
                                                    pictureBox.Image = picture
                                                End Sub))
        Else
            pictureBox.Image = picture
        End If
    End Sub

#End Region

#Region "Private Methods"

    Private Sub SaveDetails()

        ' Save fingerprint template
        ' and the user 
        Dim bytesTemplate(_template.Size) As Byte
        ' Serialize writes the template's bytes into the buffer sized from _template.Size.
        _template.Serialize(bytesTemplate)

        Dim fingerprint As String = BiometricUser.EncodeFingerprint(bytesTemplate)
        ' The readable encoding goes on the user object, while the copy encrypted with the
        ' configured client and security codes is passed separately to SaveUserDetails.
        Dim encryptedFingerprint As String = RENVATECSecurity.EncryptStringV2(fingerprint, LiveLinkConfiguration.ClientCode, LiveLinkConfiguration.SecurityCode)

        _user.Fingerprint = fingerprint

        UserService.SaveUserDetails(_entityId, _user, encryptedFingerprint, _identification)

        CloseDialog()
    End Sub

    Private Sub CloseDialog()
        ' Capture is stopped before closing so the reader no longer reports scans to this form.
        FingerprintReaderHelper.StopCapture(_reader)
        Thread.Sleep(1000)
        DialogResult = System.Windows.Forms.DialogResult.OK
        Close()
    End Sub

#End Region

    Private Sub btnAccessCode_Click(sender As Object, e As EventArgs) Handles btnAccessCode.Click

        Dim accessCode As String = LiveLinkConfiguration.AccessCode

        ' When case does not matter both sides go through UCase, so "abc" matches "ABC"; otherwise
        ' the text must match exactly.
        If Not LiveLinkConfiguration.AccessCodeCaseSensitive Then
            If UCase(TextBoxAccessCode.Text) <> UCase(accessCode) Then
                GrantAccess(False)
            Else
                GrantAccess(True)
            End If
        Else
            If TextBoxAccessCode.Text <> accessCode Then
                GrantAccess(False)
            Else
                GrantAccess(True)
            End If
        End If


    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        SaveDetails()
    End Sub

    ''' <summary>
    ''' True swaps the code prompt for the enrollment view, starts capture and enlarges the form;
    ''' false clears the entry, shrinks the form back and warns, and both paths recenter.
    ''' </summary>
    Private Sub GrantAccess(ByVal access As Boolean)

        If access Then
            TextBoxAccessCode.Text = ""
            TextBoxAccessCode.Visible = False
            btnAccessCode.Visible = False
            pbFingerPrint1.Visible = True
            lblPlaceFinger.Visible = True
            Init()
            Me.Height = 433
            Me.Width = 1019
        Else
            TextBoxAccessCode.Text = ""
            TextBoxAccessCode.Visible = True
            btnAccessCode.Visible = True
            pbFingerPrint1.Visible = False
            lblPlaceFinger.Visible = False
            Me.Height = 101
            Me.Width = 396
            Center(Me)
            TextBoxAccessCode.Focus()
            MessageBox.Show("Invalid Access Code!")
        End If

        Center(Me)

    End Sub

    Private Sub Center(ByVal form As Form)
        ' Centres on the primary screen, whichever screen the form is on, and lifts it 30 pixels
        ' above true centre.
        form.Location = New Point((Screen.PrimaryScreen.Bounds.Size.Width / 2) - (form.Size.Width / 2), (Screen.PrimaryScreen.Bounds.Size.Height / 2) - (form.Size.Height / 2) - 30)

    End Sub

    ''' <summary>
    ''' The reader calls this once per finished scan; every other callback below is left empty.
    ''' </summary>
    Public Sub OnComplete(capture As Object, readerSerialNumber As String, sample As DPFP.Sample) Implements DPFP.Capture.EventHandler.OnComplete
        Me.ProcessFingerprintInput(sample)
    End Sub

    Public Sub OnFingerGone(Capture As Object, ReaderSerialNumber As String) Implements DPFP.Capture.EventHandler.OnFingerGone
        ' not needed for enrollment
    End Sub

    Public Sub OnFingerTouch(Capture As Object, ReaderSerialNumber As String) Implements DPFP.Capture.EventHandler.OnFingerTouch
        ' not needed for enrollment
    End Sub

    Public Sub OnReaderConnect(Capture As Object, ReaderSerialNumber As String) Implements DPFP.Capture.EventHandler.OnReaderConnect
        ' not needed for enrollment
    End Sub

    Public Sub OnReaderDisconnect(Capture As Object, ReaderSerialNumber As String) Implements DPFP.Capture.EventHandler.OnReaderDisconnect
        ' not needed for enrollment
    End Sub

    Public Sub OnSampleQuality(Capture As Object, ReaderSerialNumber As String, CaptureFeedback As DPFP.Capture.CaptureFeedback) Implements DPFP.Capture.EventHandler.OnSampleQuality
        ' not needed for enrollment
    End Sub

End Class
