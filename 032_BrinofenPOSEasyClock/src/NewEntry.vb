' Lets a new employee type a first name, surname and numeric ID code on an on-screen keyboard,
' then records a time-punch row for them in tbSalesMain. The constructor stores the site and POS
' settings and picks the date format. Load fills in the site name and logo and aims typing at the
' first-name box. The Enter handlers track which box the keys edit, and the key, backspace and
' toggle buttons change that box's text. Add checks the three fields, builds the INSERT and runs
' it through modLiveLink, closing with OK only when the insert succeeds.
Imports MxClient.BusinessObjects
Imports MxClient

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class NewEntry
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The text box that on-screen keys edit. Load sets it to the first-name box, and entering any
    ''' of the three boxes replaces it; the key handlers cast it to TextBox.
    ''' </summary>
    Dim CurrentFocus As Object
    ''' <summary>
    ''' Starts False, so key captions go in as shown; each toggle click flips it.
    ''' </summary>
    Dim bKeyboardToggle As Boolean
    Private Const SybaseDateFormat As String = "yyyy/MMM/dd HH:mm:ss"
    ''' <summary>
    ''' Set only by the parameterised constructor; the parameterless one leaves this and every other
    ''' setting unset.
    ''' </summary>
    Private sDateFormat As String
    Private sEntityID As String
    Private sEntityName As String
    Private sPOSType As String
    Private bUseODBC As Boolean

    Private sLogoImage As String
    Private sLogoColor As String

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents LabelSite As System.Windows.Forms.Label
    Friend WithEvents ButtonQ As System.Windows.Forms.Button
    Friend WithEvents ButtonW As System.Windows.Forms.Button
    Friend WithEvents ButtonE As System.Windows.Forms.Button
    Friend WithEvents ButtonR As System.Windows.Forms.Button
    Friend WithEvents ButtonT As System.Windows.Forms.Button
    Friend WithEvents ButtonY As System.Windows.Forms.Button
    Friend WithEvents ButtonU As System.Windows.Forms.Button
    Friend WithEvents ButtonI As System.Windows.Forms.Button
    Friend WithEvents ButtonO As System.Windows.Forms.Button
    Friend WithEvents ButtonP As System.Windows.Forms.Button
    Friend WithEvents ButtonA As System.Windows.Forms.Button
    Friend WithEvents LabelLastName As System.Windows.Forms.Label
    Friend WithEvents ButtonS As System.Windows.Forms.Button
    Friend WithEvents ButtonD As System.Windows.Forms.Button
    Friend WithEvents ButtonF As System.Windows.Forms.Button
    Friend WithEvents ButtonG As System.Windows.Forms.Button
    Friend WithEvents ButtonH As System.Windows.Forms.Button
    Friend WithEvents ButtonJ As System.Windows.Forms.Button
    Friend WithEvents ButtonK As System.Windows.Forms.Button
    Friend WithEvents ButtonL As System.Windows.Forms.Button
    Friend WithEvents ButtonZ As System.Windows.Forms.Button
    Friend WithEvents ButtonX As System.Windows.Forms.Button
    Friend WithEvents ButtonC As System.Windows.Forms.Button
    Friend WithEvents ButtonV As System.Windows.Forms.Button
    Friend WithEvents ButtonB As System.Windows.Forms.Button
    Friend WithEvents ButtonN As System.Windows.Forms.Button
    Friend WithEvents ButtonM As System.Windows.Forms.Button
    Friend WithEvents ButtonAt As System.Windows.Forms.Button

    Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Settings are stored before InitializeComponent. The POS type match is exact and
    ''' case-sensitive, so only the two listed values get the year-first slash format; any other
    ''' value, "micros" included, gets the day-first hyphen format.
    ''' </summary>
    Public Sub New(EntityID As String, EntityName As String, POSType As String, UseODBC As Boolean, LogoImage As String, LogoColor As String)

        sEntityID = EntityID
        sEntityName = EntityName
        sPOSType = POSType
        sLogoImage = LogoImage
        sLogoColor = LogoColor
        bUseODBC = UseODBC

        Select Case sPOSType
            Case "MICROS", "PIXELPOINT"
                sDateFormat = SybaseDateFormat
            Case Else
                sDateFormat = "dd-MMM-yyyy HH:mm:ss"
        End Select

        InitializeComponent()

    End Sub

    Private Sub NewEntry_Load(sender As Object, e As EventArgs) Handles Me.Load
        LabelSite.Text = sEntityName
        LabelCopyright.Text = String.Format("{0} ObleTia Pty Ltd {1:yyyy}", Chr(169), DateTime.Now)
        ' A missing logo file or a bad colour string is logged, and the designer's look stays.
        Try
            If Not String.IsNullOrEmpty(sLogoImage) Then
                LabelObleTia.Image = System.Drawing.Bitmap.FromFile(sLogoImage)
            End If
            ' The colour must be exactly three comma-separated parts: "0,128,255" gives
            ' RGB(0,128,255), while two or four parts are ignored. A non-numeric part or one
            ' outside 0–255 throws and is caught below. A failed image load also skips this step,
            ' since both sit in one Try.
            If Not String.IsNullOrEmpty(sLogoColor) AndAlso sLogoColor.Split(","c).Length = 3 Then
                Dim rgb() As String = sLogoColor.Split(","c)
                LabelObleTia.BackColor = Color.FromArgb(CInt(rgb(0)), CInt(rgb(1)), CInt(rgb(2)))
            End If
        Catch ex As Exception
            Brinofen.POS.Common.modLiveLink.LogEvent("Exception: [NewEntry_Load] - " & ex.Message, EventLogEntryType.Error, 0)
        End Try
        ' Typing before any box is touched goes to the first name.
        CurrentFocus = TextBoxFirstName
    End Sub

    ''' <summary>
    ''' The on-screen keys type into the text box last entered.
    ''' </summary>
    Private Sub TextBox_Enter(sender As Object, e As EventArgs) Handles TextBoxFirstName.Enter, TextBoxSurname.Enter, TextBoxIDCode.Enter
        CurrentFocus = sender
    End Sub

    Private Sub Key_Click(sender As Object, e As EventArgs) Handles Button0.Click, Button1.Click, Button2.Click, Button3.Click, Button4.Click,
        Button5.Click, Button6.Click, Button7.Click, Button8.Click, Button9.Click, ButtonA.Click, ButtonB.Click, ButtonC.Click, ButtonD.Click,
        ButtonE.Click, ButtonF.Click, ButtonG.Click, ButtonH.Click, ButtonI.Click, ButtonJ.Click, ButtonK.Click, ButtonL.Click, ButtonM.Click,
        ButtonN.Click, ButtonO.Click, ButtonP.Click, ButtonQ.Click, ButtonR.Click, ButtonS.Click, ButtonT.Click, ButtonU.Click, ButtonV.Click,
        ButtonW.Click, ButtonX.Click, ButtonY.Click, ButtonZ.Click, ButtonAt.Click, ButtonFullStop.Click, ButtonHyphen.Click,
        ButtonUnderScore.Click, ButtonSpace.Click
        ' The space button's caption is not used; every other key passes its Text. ToLower leaves
        ' digits and symbols unchanged.
        Dim key As String = If(sender Is ButtonSpace, " ", CType(sender, Button).Text)
        ' The toggle switches the letters to lower case.
        If bKeyboardToggle Then key = key.ToLower()
        ' AppendText always adds at the end, whatever the caret position.
        CType(CurrentFocus, TextBox).AppendText(key)
    End Sub

    Private Sub ButtonBackSpace_Click(sender As Object, e As EventArgs) Handles ButtonBackSpace.Click
        Dim box As TextBox = CType(CurrentFocus, TextBox)
        ' Always trims the last character rather than the one at the caret; an empty box is left
        ' as is.
        If box.Text.Length > 0 Then box.Text = box.Text.Substring(0, box.Text.Length - 1)
    End Sub

    Private Sub ButtonKeyboardToggle_Click(sender As Object, e As EventArgs) Handles ButtonKeyboardToggle.Click
        bKeyboardToggle = Not bKeyboardToggle
    End Sub

    Private Sub ButtonExit_Click(sender As Object, e As EventArgs) Handles ButtonExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Clocks the new employee in: a start-of-shift punch under the ID code, stamped in the POS's
    ''' date format.
    ''' </summary>
    Private Sub ButtonAdd_Click(sender As Object, e As EventArgs) Handles ButtonAdd.Click
        ' Names only need to be non-empty, so whitespace passes. IsNumeric accepts decimals, which
        ' CLng below rounds to a whole ID, e.g. "2.5" becomes 2.
        If String.IsNullOrEmpty(TextBoxFirstName.Text) OrElse String.IsNullOrEmpty(TextBoxSurname.Text) OrElse Not IsNumeric(TextBoxIDCode.Text) Then
            MessageBox.Show("Enter the first name, surname and a numeric ID code", "New Employee", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If
        ' Writes a 'T'/'S' row with zero transaction, register, count, amount, synced and tax
        ' values. ClerkName joins first name and surname with a space and doubles single quotes,
        ' so O'Neil becomes O''Neil inside the literal. PollDate is the current time in the format
        ' chosen by the constructor.
        Dim sql As String = String.Format("INSERT INTO tbSalesMain (RecordType, RecordSubType, TransactionID, EntityID, RegisterID, ClerkID, ClerkName, PollDate, PollCount, PollAmount, Synced, ApplyTax) " &
                                          "VALUES ('T', 'S', 0, '{0}', 0, {1}, '{2}', '{3}', 0, 0, 0, 0)",
                                          sEntityID, CLng(TextBoxIDCode.Text), (TextBoxFirstName.Text & " " & TextBoxSurname.Text).Replace("'", "''"), DateTime.Now.ToString(sDateFormat))
        Dim errorText As String = String.Empty
        ' On failure, the SQL error text is logged and the user is told. The form stays open with
        ' the entries kept so Add can be retried.
        If Not Brinofen.POS.Common.modLiveLink.RENVATECGeneric_Execute(bUseODBC, sql, errorText) Then
            Brinofen.POS.Common.modLiveLink.LogEvent(EventLogEntryType.Error, "NewEntry: Error occurred adding the new employee's time punch. Sql Error: {0}", errorText)
            MessageBox.Show("The time punch could not be saved", "New Employee", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If
        ' OK tells a ShowDialog caller that the punch was saved; Exit closes without setting it.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
