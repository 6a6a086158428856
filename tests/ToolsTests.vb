' Tests copying, showing, generating, visiting, quick search and printing by queuing dialog
' answers and then calling MainForm's handlers or ProcessCmdKey by reflection. Each test runs
' inside EntryTests.WithVault with entries made by U. Every answer is queued before the call that
' opens its dialog, because that call blocks in the dialog's modal loop until the timer answers
' it. Timers are never waited out: their Tick handlers are called directly, so a delay is checked
' through Interval and its effect through the tick.
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Reflection

''' <summary>Copying, showing, generating, visiting, quick search and printing through MainForm and its dialogs, then the clipboard and generator rules.</summary>
Public Class ToolsTests
    ''' <summary>
    ''' The website defaults to empty, which the visit test relies on to reach the missing-site
    ''' path.
    ''' </summary>
    Friend Shared Function U(name As String, user As String, pass As String, Optional site As String = "") As VaultEntry
        Return New VaultEntry With {.Name = name, .Username = user, .Password = pass, .Website = site}
    End Function

    Private Shared Function Timer(form As Form, name As String) As System.Windows.Forms.Timer
        Return DirectCast(Ui.GetField(form, name), System.Windows.Forms.Timer)
    End Function

    ''' <summary>
    ''' Read as a non-public instance property, which Ui.GetField would not find since it looks only
    ''' for fields.
    ''' </summary>
    Private Shared Function ShowItem(form As Form) As ToolStripMenuItem
        Return DirectCast(form.GetType().GetProperty("_mnuShowPasswords", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form), ToolStripMenuItem)
    End Function

    Private Shared Function PassCell(form As Form) As String
        ' Column 5 of the first row holds either the password or its mask.
        Return CStr(Ui.Find(Of DataGridView)(form, "_grid").Rows(0).Cells(5).Value)
    End Function

    ''' <summary>Prints the document page by page onto bitmaps, as a print controller does; Mono
    ''' refuses PrintDocument.Print without an installed printer. Returns the page count, or -1 for
    ''' a page without its title.</summary>
    Private Shared Function PrintPages(doc As PrintDocument) As Integer
        ' OnBeginPrint runs once before the first page, in the order a print controller uses.
        Ui.Invoke(doc, "OnBeginPrint", New PrintEventArgs())
        Dim pages = 0
        Do
            ' A fresh transparent bitmap per page; margins of 50 leave a 1000 by 750 area inside
            ' the 1100 by 850 page.
            Using bmp As New Bitmap(1100, 850), g = Graphics.FromImage(bmp)
                Dim e As New PrintPageEventArgs(g, New Rectangle(50, 50, 1000, 750), New Rectangle(0, 0, 1100, 850), Nothing)
                Ui.Invoke(doc, "OnPrintPage", e)
                pages += 1
                ' Pixels x = 50 to 79 on row 60 sit just inside the top-left margin; if all 30
                ' still have alpha 0 nothing was drawn there, and -1 is returned for that page.
                If Enumerable.Range(50, 30).All(Function(x) bmp.GetPixel(x, 60).A = 0) Then Return -1
                ' The page is counted before this check, so a one-page document returns 1.
                If Not e.HasMorePages Then Return pages
            End Using
        Loop
    End Function

    <Fact>
    Public Sub CopiesUserAndPasswordAndClearsThePasswordAfter30Seconds()
        EntryTests.WithVault({U("a", "ann", "s3cret")},
            Sub(form)
                EntryTests.Pick(form, "a")
                ' Key chords go through ProcessCmdKey with an empty Message, the way a key press
                ' reaches the form.
                Ui.Invoke(form, "ProcessCmdKey", New Message(), Keys.Control Or Keys.U)
                Assert.Equal("ann", Clipboard.GetText())
                Ui.Invoke(form, "ProcessCmdKey", New Message(), Keys.Control Or Keys.K)
                Assert.Equal("s3cret", Clipboard.GetText())
                ' Copying the password starts a 30000 ms clearing timer; its tick is called
                ' directly, and it must both clear the text and stop the timer.
                Dim t = Timer(form, "_clipboardTimer")
                Assert.True(t.Enabled)
                Assert.Equal(30000, t.Interval)
                Ui.Invoke(form, "ClipboardTimer_Tick", t, EventArgs.Empty)
                Assert.False(Clipboard.ContainsText())
                Assert.False(t.Enabled)
                ' Locking before the 30 seconds are up clears it at once.
                Ui.Invoke(form, "ProcessCmdKey", New Message(), Keys.Control Or Keys.K)
                ' The timer started by the second Ctrl+K is still running when the lock comes.
                Ui.Invoke(form, "ProcessCmdKey", New Message(), Keys.Control Or Keys.L)
                Assert.False(Clipboard.ContainsText())
            End Sub)
    End Sub

    <Fact>
    Public Sub ClipboardIsKeptOnceOverwrittenAndEmptyOrUnselectedCopiesAreRefused()
        EntryTests.WithVault({U("a", "ann", "s3cret"), U("b", "bob", "")},
            Sub(form)
                EntryTests.Pick(form, "a")
                Ui.Invoke(form, "BtnCopyPass_Click", Nothing, EventArgs.Empty)
                ' The clipboard is overwritten before the tick, so the tick must leave the new
                ' text alone.
                Clipboard.SetText("δικό μου")
                Ui.Invoke(form, "ClipboardTimer_Tick", Nothing, EventArgs.Empty)
                Assert.Equal("δικό μου", Clipboard.GetText())
                ' Entry b has an empty password, so a box is expected and the clipboard keeps the
                ' earlier text.
                EntryTests.Pick(form, "b")
                Ui.AnswerBox(DialogResult.OK)
                Ui.Invoke(form, "BtnCopyPass_Click", Nothing, EventArgs.Empty)
                Assert.Contains("δεν έχει κωδικό", Ui.Seen.Last())
                Assert.Equal("δικό μου", Clipboard.GetText())
                ' With no current cell nothing is selected, so copying the user name is refused
                ' with a box.
                Ui.Find(Of DataGridView)(form, "_grid").CurrentCell = Nothing
                Ui.AnswerBox(DialogResult.OK)
                Ui.Invoke(form, "BtnCopyUser_Click", Nothing, EventArgs.Empty)
                Assert.Contains("Επιλέξτε", Ui.Seen.Last())
            End Sub)
    End Sub

    <Fact>
    Public Sub ShowsPasswordsAndHidesThemAgainAfterTheSetMinutes()
        EntryTests.WithVault({U("a", "ann", "s3cret")},
            Sub(form)
                ' Ctrl+D asks for confirmation first, and Yes lets the grid show the real
                ' password.
                Ui.AnswerBox(DialogResult.Yes)
                Ui.Invoke(form, "ProcessCmdKey", New Message(), Keys.Control Or Keys.D)
                Assert.Equal("s3cret", PassCell(form))
                Dim t = Timer(form, "_hidePasswordsTimer")
                Assert.True(t.Enabled)
                ' 60000 ms, one minute, is the expected hide delay; the tick masks the cell with
                ' eight bullets and unchecks the menu item.
                Assert.Equal(60000, t.Interval)
                Ui.Invoke(form, "HidePasswordsTimer_Tick", t, EventArgs.Empty)
                Assert.Equal("••••••••", PassCell(form))
                Assert.False(ShowItem(form).Checked)
            End Sub)
    End Sub

    <Fact>
    Public Sub ShowingIsRefusedWithoutConfirmationAndNeverHiddenWhenAutoHideIsOff()
        EntryTests.WithVault({U("a", "ann", "s3cret")},
            Sub(form)
                ' No at the confirmation keeps the mask and leaves the item unchecked.
                Ui.AnswerBox(DialogResult.No)
                ShowItem(form).PerformClick()
                Assert.Equal("••••••••", PassCell(form))
                Assert.False(ShowItem(form).Checked)
                ' With auto-hide off in the form's own settings object, showing still works but no
                ' hide timer starts.
                DirectCast(Ui.GetField(form, "_settings"), AppSettings).HidePasswordsEnabled = False
                Ui.AnswerBox(DialogResult.Yes)
                ShowItem(form).PerformClick()
                Assert.Equal("s3cret", PassCell(form))
                Assert.False(Timer(form, "_hidePasswordsTimer").Enabled)
            End Sub)
    End Sub

    <Fact>
    Public Sub GeneratesAPasswordAloneToTheClipboardAndIntoTheEntryDialog()
        EntryTests.WithVault({},
            Sub(form)
                Ui.Answer(Of GeneratorForm)(Sub(g)
                                                Ui.Find(Of NumericUpDown)(g, "_numLength").Value = 20
                                                Ui.Find(Of CheckBox)(g, "_chkSymbols").Checked = False
                                                Ui.Find(Of Button)(g, "btnGenerate").PerformClick()
                                                Ui.Find(Of Button)(g, "btnOK").PerformClick()
                                            End Sub)
                Ui.Invoke(form, "ProcessCmdKey", New Message(), Keys.Control Or Keys.G)
                ' With length 20 and no symbols, the pattern requires at least one capital, one
                ' small letter and one digit among exactly 20 letters or digits.
                Assert.Matches("^(?=.*[A-Z])(?=.*[a-z])(?=.*[0-9])[A-Za-z0-9]{20}$", Clipboard.GetText())
                Dim made As String = Nothing
                Ui.Answer(Of EntryForm)(Sub(f)
                                            ' Queued inside the EntryForm answer, before the
                                            ' click, because PerformClick blocks in the
                                            ' generator's modal loop.
                                            Ui.Answer(Of GeneratorForm)(Sub(g)
                                                                            made = g.GeneratedPassword
                                                                            Ui.Find(Of Button)(g, "btnOK").PerformClick()
                                                                        End Sub)
                                            Ui.Find(Of Button)(f, "_btnGenerate").PerformClick()
                                            Ui.Find(Of TextBox)(f, "_txtWebsite").Text = "site.gr"
                                            Ui.Find(Of Button)(f, "_btnOk").PerformClick()
                                        End Sub)
                Ui.Invoke(form, "BtnAdd_Click", Nothing, EventArgs.Empty)
                ' Left at its defaults, the generator inside the entry dialog gives 16 characters,
                ' and that same password is what the saved vault holds.
                Assert.Matches("^.{16}$", made)
                Assert.Equal(made, EntryTests.Saved().Entries.Single().Password)
            End Sub)
    End Sub

    <Fact>
    Public Sub GeneratorWithoutAnyClassSaysSoAndCopiesNothing()
        EntryTests.WithVault({},
            Sub(form)
                Clipboard.SetText("πριν")
                Dim stayed = False
                Ui.Answer(Of GeneratorForm)(Sub(g)
                                                ' All four classes are unchecked; the box answer is
                                                ' queued before Generate so that the refusal is
                                                ' answered inside the generator's loop.
                                                For Each c In {"_chkUpper", "_chkLower", "_chkDigits", "_chkSymbols"}
                                                    Ui.Find(Of CheckBox)(g, c).Checked = False
                                                Next
                                                Ui.AnswerBox(DialogResult.OK)
                                                Ui.Find(Of Button)(g, "btnGenerate").PerformClick()
                                                ' OK with nothing generated must keep the dialog
                                                ' open, as recorded in stayed before Cancel closes
                                                ' it.
                                                Ui.Find(Of Button)(g, "btnOK").PerformClick()
                                                stayed = g.Visible
                                                Ui.Find(Of Button)(g, "btnCancel").PerformClick()
                                            End Sub)
                Ui.Invoke(form, "MnuGenerateStandalone_Click", Nothing, EventArgs.Empty)
                Assert.Contains("τουλάχιστον μία κατηγορία", Ui.Seen.Single())
                Assert.Equal("πριν", Clipboard.GetText())
                Assert.True(stayed)
            End Sub)
    End Sub

    ''' <summary>Opening a real site would start a browser (Process.Start, xdg-open under Mono), so
    ''' the test stops at the paths before it: no site, and the browser check with none found.</summary>
    <Fact>
    Public Sub VisitAndPrivateWithoutASiteSaySoAndFindNoBrowser()
        EntryTests.WithVault({U("a", "ann", "p")},
            Sub(form)
                EntryTests.Pick(form, "a")
                ' One box per handler: an entry without a website makes both the visit and the
                ' private visit say so.
                Ui.AnswerBox(DialogResult.OK)
                Ui.AnswerBox(DialogResult.OK)
                Ui.Invoke(form, "MnuCtxVisit_Click", Nothing, EventArgs.Empty)
                Ui.Invoke(form, "MnuCtxPrivate_Click", Nothing, EventArgs.Empty)
                Assert.All(Ui.Seen, Sub(s) Assert.Contains("Δεν υπάρχει ιστοσελίδα", s))
                Assert.Equal(2, Ui.Seen.Count)
                Assert.False(Ui.Invoke(form, "IsBrowserRunning"))
                ' With the flag set but no private browser found, the check returns False and also
                ' clears the flag.
                Ui.SetField(form, "_privateOpened", True)
                Assert.False(Ui.Invoke(form, "IsPrivateBrowserRunning"))
                Assert.False(Ui.GetField(form, "_privateOpened"))
            End Sub)
    End Sub

    ''' <summary>Finds text in the tray's quick search and acts on the first row, as a double-click
    ''' (act Nothing) or a menu item does.</summary>
    Private Shared Sub QuickSearch(form As Form, text As String, Optional act As String = Nothing)
        Ui.Answer(Of PasswordPopupForm)(Sub(p)
                                            Ui.Find(Of TextBox)(p, "_txtSearch").Text = text
                                            ' Index 0 is the first row the search leaves in the
                                            ' list.
                                            Ui.Find(Of ListBox)(p, "_lstResults").SelectedIndex = 0
                                            ' After a double-click the popup closes itself 800 ms later.
                                            If act Is Nothing Then Ui.Invoke(p, "CopySelectedPassword") Else Ui.Invoke(p, act, Nothing, EventArgs.Empty) : p.Close()
                                        End Sub)
        ' The tray handler opens the popup modally, and the answer above runs inside it.
        Ui.Invoke(form, "TrayPasswords_Click", Nothing, EventArgs.Empty)
    End Sub

    <Fact>
    Public Sub QuickSearchCopiesTheUserThenThePasswordOnTheBalloonAndClearsBoth()
        EntryTests.WithVault({U("a", "ann", "pa"), U("b", "bob", "pb"), U("c", "cid", "")},
            Sub(form)
                ' Search ignores case: BOB finds bob, and the double-click path copies the user
                ' name first.
                QuickSearch(form, "BOB")
                Assert.Equal("bob", Clipboard.GetText())
                ' The user name has its own clearing timer; the balloon click then copies the
                ' password and starts the 30-second one.
                Ui.Invoke(form, "UsernameClearTimer_Tick", Nothing, EventArgs.Empty)
                Assert.False(Clipboard.ContainsText())
                Ui.Invoke(form, "OnBalloonPasswordClick", Nothing, EventArgs.Empty)
                Assert.Equal("pb", Clipboard.GetText())
                Assert.True(Timer(form, "_clipboardTimer").Enabled)
                Ui.Invoke(form, "ClipboardTimer_Tick", Nothing, EventArgs.Empty)
                Assert.False(Clipboard.ContainsText())
                ' A later user name without a password leaves no earlier password for the balloon.
                QuickSearch(form, "BOB")
                QuickSearch(form, "cid")
                Ui.Invoke(form, "OnBalloonPasswordClick", Nothing, EventArgs.Empty)
                Assert.Equal("cid", Clipboard.GetText())
            End Sub)
    End Sub

    ''' <summary>A password copied straight from the quick search, by its menu or by a double-click
    ''' on an entry without a user name, is cleared after 30 s as its balloon says.</summary>
    <Fact>
    Public Sub QuickSearchClearsAPasswordItCopiedDirectly()
        EntryTests.WithVault({U("a", "ann", "pa"), U("b", "", "pb")},
            Sub(form)
                ' The menu action copies the password straight away, and the 30-second timer's
                ' tick must clear it.
                QuickSearch(form, "ann", "mnuCopyPass_Click")
                Assert.Equal("pa", Clipboard.GetText())
                Ui.Invoke(form, "ClipboardTimer_Tick", Nothing, EventArgs.Empty)
                Assert.False(Clipboard.ContainsText())
                ' Entry b has no user name, so the double-click path copies its password directly.
                QuickSearch(form, "b")
                Assert.Equal("pb", Clipboard.GetText())
                Ui.Invoke(form, "ClipboardTimer_Tick", Nothing, EventArgs.Empty)
                Assert.False(Clipboard.ContainsText())
            End Sub)
    End Sub

    <Fact>
    Public Sub PrintsPasswordsAndBookmarksOnTheirPages()
        ' Entries e1 to e80, each with a site, plus one without a password, so that each printout
        ' has more than one page.
        Dim many = Enumerable.Range(1, 80).Select(Function(i) U("e" & i, "u", "p", "e" & i & ".gr")).ToList()
        many.Add(U("χωρίς κωδικό", "u", "", "x.gr"))
        EntryTests.WithVault(many.ToArray(),
            Sub(form)
                Dim pages As New List(Of Integer)
                For Each handler In {"MnuPrintPasswords_Click", "MnuPrintBookmarks_Click"}
                    ' Only the password printout asks for confirmation; both then get the print
                    ' dialog and the preview, queued in the order they appear.
                    If handler = "MnuPrintPasswords_Click" Then Ui.AnswerBox(DialogResult.Yes)
                    Ui.AnswerPrint(DialogResult.OK)
                    Ui.Answer(Of PrintPreviewDialog)(Sub(p)
                                                         pages.Add(PrintPages(p.Document))
                                                         ' Mono's own preview says "No printers are installed" on a host without one.
                                                         For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                                                             box.Close()
                                                         Next
                                                         p.Close()
                                                     End Sub)
                    Ui.Invoke(form, handler, Nothing, EventArgs.Empty)
                Next
                ' There is a single confirmation, and it counts 80 entries, so the entry without a
                ' password is left out of that count.
                Assert.Contains("(80 εγγραφές)", Ui.Seen.Single())
                ' -1 from a page without its title fails this check as well as a one-page
                ' printout.
                Assert.All(pages, Sub(n) Assert.True(n >= 2))
                Assert.Equal(2, pages.Count)
            End Sub)
        ' A note of two lines wraps as words: a line break inside one printed line overprinted the next row.
        Using bmp As New Bitmap(10, 10), g = Graphics.FromImage(bmp), f As New Font("Segoe UI", 8)
            ' The CR LF between the words becomes a space, giving a single line within a width of
            ' 500.
            Assert.Equal({"α β"}, EntryPrintDocument.WrapLines(g, "α" & vbCrLf & "β", f, 500))
        End Using
    End Sub
End Class
