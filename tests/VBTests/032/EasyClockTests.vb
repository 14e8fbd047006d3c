Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Brinofen.POS.Common
Imports Brinofen.POS.EasyClock
Imports LiveLink.VBTests.PosImports
Imports Xunit

Namespace EasyClockForms

    ''' <summary>
    ''' The time clock as TimeClockSingleton.Show opens it (New TimeClock), driven through its own
    ''' buttons on the tests' display; the message boxes it raises are read and closed by a timer.
    ''' </summary>
    Public Class EasyClockTests
        Implements IDisposable

        ''' <summary>
        ''' Each test instance gets its own database, which Dispose releases.
        ''' </summary>
        Private ReadOnly _database As New SalesDatabase()
        Private ReadOnly _messages As New List(Of String)
        ''' <summary>
        ''' WithEvents is what lets Handles attach CloseMessageBoxes. This Windows Forms Timer ticks
        ''' on the UI thread every 100 ms, but only while messages are pumped, for example by
        ''' DoEvents or by an open modal box's own loop.
        ''' </summary>
        Private WithEvents _closer As New Timer With {.Interval = 100}

        Public Sub New()
            ' These are shared settings. Dispose sets both back the other way.
            LiveLinkConfiguration.TimeClockJobCodeEnabled = False
            LiveLinkConfiguration.TimeClockBreaksEnabled = True
            ' Stores the password through the clock's own HashEncrypt, so logging in with "secret"
            ' matches. EmployeeId 11 is the ClerkID that Punches filters on.
            _database.Execute("INSERT INTO tbLocalUsers (UserId, UserName, UserPassword, EntityID, FirstName, LastName, POSIDName, EmployeeId) VALUES (501, 'ann', '" &
                              EasyClock.UserClock.HashEncrypt("secret") & "', 42, 'Ann', 'Lee', '11', 11)")
            ' The timer starts last and runs until Dispose, so any message box a test raises is
            ' read and closed.
            _closer.Start()
        End Sub

        ''' <summary>Reads the text of an open message box into _messages and closes it.</summary>
        Private Sub CloseMessageBoxes() Handles _closer.Tick
            ' ToList takes a copy first, because closing a form changes Application.OpenForms
            ' while the loop is going over it.
            For Each form As Form In Application.OpenForms.Cast(Of Form).ToList()
                If form.GetType().Name = "MessageBoxForm" Then
                    ' The box's text is in the private field msgbox_text, so reflection reads it
                    ' before the box is closed.
                    _messages.Add(CStr(form.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form)))
                    form.Close()
                End If
            Next
        End Sub

        ''' <summary>
        ''' Designer controls declared WithEvents become non-public properties in VB, so they are
        ''' read by name through reflection. A control the form never created reads as Nothing.
        ''' </summary>
        Private Shared Function Control(Of T)(form As Form, name As String) As T
            Return CType(form.GetType().GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form), T)
        End Function

        ''' <summary>
        ''' Fills the name and password, then clicks. DoEvents lets the queued work and timer ticks
        ''' run before the caller checks results.
        ''' </summary>
        Private Shared Sub Click(clock As Form, button As String, Optional userName As String = "ann")
            Control(Of TextBox)(clock, "TextBoxUserName").Text = userName
            Control(Of TextBox)(clock, "TextBoxPassword").Text = "secret"
            Control(Of Button)(clock, button).PerformClick()
            Application.DoEvents()
        End Sub

        ''' <summary>
        ''' Returns the punch subtypes of clerk 11 in insertion order.
        ''' </summary>
        Private Function Punches() As String()
            Return _database.Rows("SELECT RecordSubType FROM tbSalesMain WHERE RecordType='T' AND ClerkID=11 ORDER BY SalesMainID").Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString()).ToArray()
        End Function

        Private Function OpenClock(Optional allowNewEmployees As Boolean = False) As TimeClock
            ' The clock opens for entity "42" with the site name "Store 42". allowNewEmployees
            ' decides whether it offers new-employee entry.
            Dim clock As New TimeClock("machine-1", "session", "42", "Store 42", "EASYCLOCK", "False", 0, True, allowNewEmployees, "", "")
            clock.Show()
            Application.DoEvents()
            Return clock
        End Function

        <Fact>
        Public Sub UserClocksInTakesABreakAndClocksOutThroughTheButtonsWithEachPunchValidatedCentrally()
            ' Starts a local eRetailer service that logs each call it receives to eRetailer.log in
            ' the database folder. The log path is passed in quotes.
            Using central As New StandIn("eRetailer", """" & Path.Combine(_database.Folder, "eRetailer.log") & """")
                ' Points the clock's web service at the port that local service listens on.
                LiveLinkConfiguration.WebService_URL = String.Format("http://127.0.0.1:{0}/eRetailer.asmx", central.Port)
                LiveLinkConfiguration.TimeClockRemoteValidation = True
                Try
                    Using clock As TimeClock = OpenClock()
                        For Each button As String In {"ButtonStartShift", "ButtonStartBreak", "ButtonEndBreak", "ButtonEndShift"}
                            Click(clock, button)
                            ' Waiting just over a second keeps consecutive punches from sharing a
                            ' whole-second timestamp.
                            Threading.Thread.Sleep(1100)
                        Next
                    End Using
                Finally
                    ' Turned off in Finally, so a failing test does not leave remote validation on
                    ' for later tests.
                    LiveLinkConfiguration.TimeClockRemoteValidation = False
                End Try
                Assert.Empty(_messages)
                ' The four buttons give start shift, start break, end break and end shift, in
                ' click order.
                Assert.Equal({"S", "B", "K", "E"}, Punches())
                ' Each log line has the method name between tabs. Only three of the four punches
                ' produce a ValidateTimeBandit call.
                Assert.Equal(3, File.ReadAllLines(Path.Combine(_database.Folder, "eRetailer.log")).Count(Function(line) line.Contains(vbTab & "ValidateTimeBandit" & vbTab)))
            End Using
        End Sub

        <Fact>
        Public Sub UsersPickedFromTheListClockInAndOutAndAPressWithNoUserPickedIsRefused()
            _database.Execute("INSERT INTO tbLocalUsers (UserId, UserName, UserPassword, EntityID, FirstName, LastName, POSIDName, EmployeeId) VALUES (502, 'bob', '" &
                              EasyClock.UserClock.HashEncrypt("secret") & "', 42, 'Bob', 'Ray', '12', 12)")
            _database.Execute("ALTER TABLE tbLocalUsers ADD IsManager BIT DEFAULT 0") ' as LiveLink's setup adds it; the list reads it
            LiveLinkConfiguration.TimeClockLoginMethod = "UserList"
            Try
                Using clock As TimeClock = OpenClock()
                    Dim list As ComboBox = Control(Of ComboBox)(clock, "ComboBoxUserList")
                    Assert.True(list.Visible)
                    ' With nothing selected and an empty name, the press is refused with the
                    ' single expected message.
                    list.SelectedItem = Nothing
                    Click(clock, "ButtonStartShift", userName:="")
                    For Each button As String In {"ButtonStartShift", "ButtonEndShift"}
                        ' ToList copies the items before looping. Every user is picked in turn for
                        ' each button, so the ClerkIDs come out 11, 12, then 11, 12.
                        For Each user As Object In list.Items.Cast(Of Object).ToList()
                            list.SelectedItem = user
                            Click(clock, button, userName:="")
                        Next
                        Threading.Thread.Sleep(1100)
                    Next
                End Using
            Finally
                LiveLinkConfiguration.TimeClockLoginMethod = "UserName"
            End Try
            ' Only the press with no user selected raises a message. Every listed user's punch is
            ' accepted.
            Assert.Equal({"You must select a user from the list"}, _messages)
            Assert.Equal({"11|S", "12|S", "11|E", "12|E"}, _database.Rows("SELECT ClerkID, RecordSubType FROM tbSalesMain WHERE RecordType='T' ORDER BY SalesMainID").Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", SalesDatabase.Fields(r))).ToArray())
        End Sub

        <Fact>
        Public Sub EmptyUserNameIsRefused()
            Using clock As TimeClock = OpenClock()
                ' An empty name is refused before any punch is written.
                Click(clock, "ButtonStartShift", userName:="")
            End Using
            Assert.Equal({"You must enter a valid user name"}, _messages)
            Assert.Empty(Punches())
        End Sub

        <Fact>
        Public Sub ABreakNeedsAnOpenShiftAndAShiftCannotEndDuringABreak()
            Using clock As TimeClock = OpenClock()
                ' With no shift open, this break is refused. The two rows inserted next give clerk
                ' 11 a shift started two hours ago and a break started one hour ago.
                Click(clock, "ButtonStartBreak")
                _database.Execute("INSERT INTO tbSalesMain (RecordType, RecordSubType, TransactionID, EntityID, RegisterID, ClerkID, PollDate, Synced) VALUES ('T', 'S', 0, 42, 0, 11, '" & Date.Now.AddHours(-2).ToString("yyyy-MM-dd HH:mm:ss") & "', 0)")
                _database.Execute("INSERT INTO tbSalesMain (RecordType, RecordSubType, TransactionID, EntityID, RegisterID, ClerkID, PollDate, Synced) VALUES ('T', 'B', 0, 42, 0, 11, '" & Date.Now.AddHours(-1).ToString("yyyy-MM-dd HH:mm:ss") & "', 0)")
                ' Refused because the break inserted above is still open, so Punches shows only
                ' the two inserted rows.
                Click(clock, "ButtonEndShift")
            End Using
            Assert.Equal({"You have no open shift. You can not start a break", "You have an active break. You must end the break before ending the shift"}, _messages)
            Assert.Equal({"S", "B"}, Punches())
        End Sub

        <Fact>
        Public Sub ManagerOverrideWithoutAManagerIsRefused()
            ' Built with no manager chosen, so pressing Submit shows a refusal and leaves
            ' ValidOverride False.
            Using dialog As New ManagerOverride("machine-1", "session", 42, "Ann Lee", "ann", 501, "", Date.Now, eRetailer.SimpleTimePunchType.ClockIn, "Not rostered", Nothing, Nothing, False)
                dialog.Show()
                Application.DoEvents()
                Control(Of Button)(dialog, "ButtonSubmit").PerformClick()
                Application.DoEvents()
                Assert.False(dialog.ValidOverride)
            End Using
            Assert.Equal({"No manager selected"}, _messages)
        End Sub

        ''' <summary>
        ''' Each key is clicked on the form's button named "Button" plus the key.
        ''' </summary>
        Private Shared Sub Press(form As Form, ParamArray keys As String())
            For Each key As String In keys
                Control(Of Button)(form, "Button" & key).PerformClick()
            Next
        End Sub

        <Fact>
        Public Sub NewEmployeeTypedOnTheScreenKeysIsClockedInOnceTheIDCodeIsGiven()
            Using entry As New NewEntry("42", "Store 42", "EASYCLOCK", False, "", "")
                entry.Show()
                Application.DoEvents()
                ' KeyboardToggle switches the letter case, so the first name gets a capital and
                ' then lower-case letters. The surname's toggles do the same.
                Press(entry, "A", "KeyboardToggle", "N", "N")
                Control(Of TextBox)(entry, "TextBoxSurname").Focus()
                ' The first Add, with no ID code yet, raises the single expected message.
                Press(entry, "KeyboardToggle", "L", "KeyboardToggle", "E", "E", "Add")
                Control(Of TextBox)(entry, "TextBoxIDCode").Focus()
                ' Typing 7, 7, backspace, 8 leaves the ID code 78, which becomes the punch's
                ' ClerkID.
                Press(entry, "7", "7", "BackSpace", "8", "Add")
                Application.DoEvents()
            End Using
            Assert.Equal({"Enter the first name, surname and a numeric ID code"}, _messages)
            Assert.Equal({"78|S|Ann Lee"}, _database.Rows("SELECT ClerkID, RecordSubType, ClerkName FROM tbSalesMain WHERE RecordType='T'").Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", SalesDatabase.Fields(r))).ToArray())
        End Sub

        <Fact>
        Public Sub TheTimeClockOpensNewEmployeeOnlyWhereNewEmployeesAreAllowed()
            Using refused As TimeClock = OpenClock()
                ' Without permission, the clock never creates the New Employee button, so the
                ' property reads Nothing.
                Assert.Null(Control(Of Button)(refused, "ButtonNewEmployee"))
            End Using
            Dim site As String = Nothing
            ' An extra tick handler reads the site label of any NewEntry the click opens and then
            ' closes it. That lets the click return and the test check the label.
            AddHandler _closer.Tick, Sub()
                                         For Each entry As NewEntry In Application.OpenForms.OfType(Of NewEntry).ToList()
                                             site = Control(Of Label)(entry, "LabelSite").Text
                                             entry.Close()
                                         Next
                                     End Sub
            Using clock As TimeClock = OpenClock(allowNewEmployees:=True)
                Control(Of Button)(clock, "ButtonNewEmployee").PerformClick()
            End Using
            Assert.Equal("Store 42", site)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' The timer is disposed first, so no tick runs against closing forms. The shared flags
            ' are then put back before the database is released.
            _closer.Dispose()
            LiveLinkConfiguration.TimeClockJobCodeEnabled = True
            LiveLinkConfiguration.TimeClockBreaksEnabled = False
            _database.Dispose()
        End Sub

    End Class

End Namespace
