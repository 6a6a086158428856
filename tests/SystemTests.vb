' Exercises shortcuts, the manual, About, the tray and the single-instance handoff, partly inside
' Ui.Run and partly by launching a temporary copy of the program under Mono. CopyOfProgram builds
' the copy with its own settings.json. Start launches it with method tracing and gathers its
' output into a StringBuilder under a lock, which WaitFor polls for a trace marker. The process
' tests end their processes through Kill and delete the copied folder in a Finally, so a failing
' assertion leaves neither behind.
Imports System.Diagnostics
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' Shortcuts, manual and About, the tray icon, one instance; the command line and the
''' second start through real processes of a copy of the program.
''' </summary>
Public Class SystemTests
    ''' <summary>
    ''' Eight switches, every combination of action, place and scope; create, menu and current give
    ''' --shortcut-create-menu-current.
    ''' </summary>
    Private Shared ReadOnly Switches As String() = {"create", "delete"}.SelectMany(
        Function(a) {"menu", "startup"}.SelectMany(Function(w) {"current", "all"}.Select(Function(u) $"--shortcut-{a}-{w}-{u}"))).ToArray()

    ''' <summary>A copy of the program in a new temporary folder, its update check pointing at this machine.</summary>
    Private Shared Function CopyOfProgram() As String
        ' The N format gives 32 hex digits without dashes, so each copy gets a fresh folder.
        Dim dir = Path.Combine(Path.GetTempPath(), "fenriZa_test_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        ' Contains on the full path also copies any file whose name merely includes fenriZa.exe,
        ' such as one with a further extension.
        For Each f In Directory.GetFiles(AppContext.BaseDirectory).Where(Function(n) n.EndsWith(".dll") OrElse n.Contains("fenriZa.exe"))
            File.Copy(f, Path.Combine(dir, Path.GetFileName(f)))
        Next
        ' Manual update mode and the local address keep the copied program away from the built-in
        ' update address.
        File.WriteAllText(Path.Combine(dir, "settings.json"), "{""UpdateMode"":""Manual"",""UpdateUrl"":""" & Ui.LocalUpdateUrl & """}")
        Return dir
    End Function

    ''' <summary>Starts the copy under Mono; its output, with the traced calls to Shown and ShowWindow, goes to out.</summary>
    Private Shared Function Start(dir As String, args As String, out As StringBuilder) As Process
        ' Mono's --trace prints a line whenever either named method is entered; the tests search
        ' the output for MainForm_Shown and MainForm:ShowWindow.
        Dim psi As New ProcessStartInfo("mono", "--trace=M:fenriZa.MainForm:MainForm_Shown,M:fenriZa.MainForm:ShowWindow fenriZa.exe " & args) With {
            .WorkingDirectory = dir, .UseShellExecute = False, .RedirectStandardOutput = True, .StandardOutputEncoding = Encoding.UTF8}
        ' Gives the child a UTF-8 locale so that its output matches the UTF-8 decoding set just
        ' above.
        psi.EnvironmentVariables("LANG") = "C.UTF-8"
        Dim p = Process.Start(psi)
        ' Lines arrive on another thread while WaitFor reads the same buffer, hence the lock; the
        ' handler is attached before BeginOutputReadLine, so no line is raised before it exists.
        AddHandler p.OutputDataReceived, Sub(s, e)
                                             SyncLock out
                                                 out.AppendLine(e.Data)
                                             End SyncLock
                                         End Sub
        p.BeginOutputReadLine()
        Return p
    End Function

    ''' <summary>
    ''' Up to 300 polls 100 ms apart, about 30 seconds, before giving up with False.
    ''' </summary>
    Private Shared Function WaitFor(out As StringBuilder, text As String) As Boolean
        For i = 1 To 300
            SyncLock out
                If out.ToString().Contains(text) Then Return True
            End SyncLock
            Threading.Thread.Sleep(100)
        Next
        Return False
    End Function

    Private Shared Sub Kill(p As Process)
        Try
            ' Exceptions are swallowed because the process may exit between the HasExited check
            ' and Kill.
            If Not p.HasExited Then p.Kill()
        Catch
        End Try
    End Sub

    Private Shared Function Written() As String()
        ' Any .url or .ico file in the assembly folder or the current folder counts as written by
        ' the shortcut actions.
        Return {AppContext.BaseDirectory, Environment.CurrentDirectory}.SelectMany(
            Function(d) Directory.GetFiles(d, "*.url").Concat(Directory.GetFiles(d, "*.ico"))).ToArray()
    End Function

    <Fact>
    Public Sub EachShortcutButtonAndSwitchSaysThePlaceIsMissingAndWritesNothing()
        Ui.Run(Sub()
                   Using form As New MainForm()
                       ' The eight box answers are queued after this one and Tick only looks at
                       ' the head of the queue, so they wait until this dialog is answered; each
                       ' click then opens its box inside the dialog's modal loop, where the timer
                       ' answers it.
                       Ui.Answer(Of ShortcutsForm)(Sub(f)
                                                       For Each b In {"CreateMenuCurrent", "CreateMenuAll", "CreateStartupCurrent", "CreateStartupAll",
                                                                      "DeleteMenuCurrent", "DeleteMenuAll", "DeleteStartupCurrent", "DeleteStartupAll"}
                                                           Ui.Find(Of Button)(f, "btn" & b).PerformClick()
                                                       Next
                                                       Ui.Find(Of Button)(f, "btnClose").PerformClick()
                                                   End Sub)
                       For i = 1 To 8
                           Ui.AnswerBox(DialogResult.OK)
                       Next
                       Ui.Invoke(form, "MnuShortcuts_Click", Nothing, EventArgs.Empty)
                       ' Each of the eight buttons must report its missing place exactly once.
                       Assert.Equal(8, Ui.Seen.Where(Function(s) s.Contains("δεν είναι διαθέσιμη")).Count())
                   End Using
               End Sub)
        Assert.Empty(Written())

        ' The command line runs the same actions without a window and reports through the exit code.
        Dim dir = CopyOfProgram()
        ' Snapshot of the copy's files, compared after the run to show the switches wrote nothing
        ' there.
        Dim files = Directory.GetFiles(dir)
        Dim out As New StringBuilder()
        Dim p = Start(dir, String.Join(" ", Switches), out)
        Try
            Assert.True(p.WaitForExit(30000))
            ' The untimed wait returns only after the redirected output has reached its end, so
            ' every line is in out before it is searched.
            p.WaitForExit()
            ' All eight actions have reported, and the run must end with exit code 1.
            Assert.Equal(1, p.ExitCode)
            Assert.Equal(8, Regex.Matches(out.ToString(), "δεν είναι διαθέσιμη").Count)
            ' No Shown trace means the switches ran without ever showing MainForm.
            Assert.DoesNotContain("MainForm_Shown", out.ToString())
            Assert.Equal(files, Directory.GetFiles(dir))
        Finally
            Kill(p)
            Directory.Delete(dir, True)
        End Try
    End Sub

    <Fact>
    Public Sub ManualSaysWhenMissingAndAboutShowsTheVersion()
        Ui.Run(Sub()
                   Using form As New MainForm()
                       ' Queued before the click: the missing manual is reported in one box whose
                       ' text must name Manual.pdf.
                       Ui.AnswerBox(DialogResult.OK)
                       Ui.Invoke(form, "MnuManual_Click", Nothing, EventArgs.Empty)
                       Assert.Contains("Manual.pdf", Ui.Seen.Single())
                       ' Set from inside the About answer, which runs in the dialog's modal loop,
                       ' so it is filled before Invoke returns.
                       Dim title = ""
                       Ui.Answer(Of AboutForm)(Sub(f)
                                                   title = Ui.Find(Of Label)(f, "lblTitle").Text
                                                   Ui.Find(Of Button)(f, "btnOK").PerformClick()
                                               End Sub)
                       Ui.Invoke(form, "MnuAbout_Click", Nothing, EventArgs.Empty)
                       Assert.StartsWith("fenriZa, Έκδοση ", title)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub TrayShowsTheWindowMenuFollowsTheLockCloseHidesExitEnds()
        Ui.Run(Sub()
                   ' Built with True and shown, the form stays invisible; the tray offers Show and
                   ' Unlock, hides Lock and disables New.
                   Dim form As New MainForm(True)
                   form.Show()
                   Dim item = Function(name As String) DirectCast(Ui.GetField(form, name), ToolStripMenuItem)
                   Assert.False(form.Visible)
                   Assert.True(item("_trayMnuShow").Available AndAlso item("_mnuTrayUnlock").Available AndAlso
                               Not item("_mnuTrayLock").Available AndAlso Not item("_mnuTrayNew").Enabled)
                   ' Queued so the login opened by the tray double-click is answered; afterwards
                   ' the form is visible and the tray items swap over.
                   StartTests.Login("abcd", "abcd")
                   Ui.Invoke(form, "OnTrayDoubleClick", Nothing, EventArgs.Empty)
                   Assert.True(form.Visible)
                   Assert.True(item("_mnuTrayLock").Available AndAlso item("_mnuTrayNew").Enabled AndAlso
                               Not item("_mnuTrayUnlock").Available AndAlso Not item("_trayMnuShow").Available)
                   ' Closing only hides the form: it is neither visible nor disposed afterwards.
                   form.Close()
                   Assert.False(form.Visible Or form.IsDisposed)
                   ' Minimising needs a window manager to take effect (not under bare Xvfb), so only the tray's Show is taken here.
                   Ui.Invoke(form, "TrayShow_Click", Nothing, EventArgs.Empty)
                   Assert.True(form.Visible)
                   ' Unlocked from the tray's own item, a hidden start asks for the password once, not again at the next Show.
                   Dim hidden As New MainForm(True)
                   hidden.Show()
                   StartTests.Login("abcd")
                   Ui.Invoke(hidden, "TrayUnlock_Click", Nothing, EventArgs.Empty)
                   Dim asked = False
                   ' Fires only if a LoginForm appears at TrayShow; if none does it stays queued
                   ' until Run's Finally clears the queue.
                   Ui.Answer(Of LoginForm)(Sub(f)
                                               asked = True
                                               f.DialogResult = DialogResult.Cancel
                                           End Sub)
                   hidden.Close()
                   Ui.Invoke(hidden, "TrayShow_Click", Nothing, EventArgs.Empty)
                   Assert.True(hidden.Visible And Not asked)
                   ' Exit, unlike Close, disposes the form.
                   Ui.Invoke(form, "MnuExit_Click", Nothing, EventArgs.Empty)
                   Assert.True(form.IsDisposed)
               End Sub)
    End Sub

    <Fact>
    Public Sub ASecondStartWakesTheFirstWindowAndLeaves()
        Dim dir = CopyOfProgram()
        Dim first As New StringBuilder(), second As New StringBuilder()
        ' The first copy runs with --startup; the second copy is started in the same folder only
        ' once the first one's Shown trace appears.
        Dim p1 = Start(dir, "--startup", first)
        Try
            Assert.True(WaitFor(first, "MainForm_Shown"), If(p1.HasExited, "the first start left: ", "the first start hung: ") & first.ToString())
            Dim p2 = Start(dir, "", second)
            Try
                ' The second start must leave within 20 seconds, wake the first one (its
                ' ShowWindow trace appears) and never show a window of its own.
                Assert.True(p2.WaitForExit(20000), "the second start stayed open")
            Finally
                Kill(p2)
            End Try
            Assert.True(WaitFor(first, "MainForm:ShowWindow"))
            Assert.False(p1.HasExited)
            Assert.DoesNotContain("MainForm_Shown", second.ToString())
        Finally
            Kill(p1)
            ' Waits for the killed process to end before deleting the folder that holds its files.
            p1.WaitForExit(5000)
            Directory.Delete(dir, True)
        End Try
    End Sub
End Class
