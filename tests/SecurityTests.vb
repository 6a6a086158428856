''' <summary>The master password change and the lock through MainForm and its dialogs, then the rules they rest on.</summary>
Public Class SecurityTests
    ''' <summary>
    ''' Queues an answer for the next ChangePasswordForm. It fills the three fields and presses OK.
    ''' </summary>
    Private Shared Sub ChangePassword(current As String, newPassword As String, confirm As String)
        Ui.Answer(Of ChangePasswordForm)(Sub(f)
                                             Ui.Find(Of TextBox)(f, "_txtCurrent").Text = current
                                             Ui.Find(Of TextBox)(f, "_txtNew").Text = newPassword
                                             Ui.Find(Of TextBox)(f, "_txtConfirm").Text = confirm
                                             Ui.Find(Of Button)(f, "btnOK").PerformClick()
                                         End Sub)
    End Sub

    Private Shared Sub Idle(form As Form, minutes As Double)
        ' Moves the last activity back by the given minutes, so one tick sees that much idle time
        ' without waiting.
        Ui.SetField(form, "_lastActivity", DateTime.Now.AddMinutes(-minutes))
        Ui.Invoke(form, "LockTimer_Tick", Nothing, EventArgs.Empty)
    End Sub

    Private Shared Function Countdown(form As Form) As String
        ' Reads the countdown label through a non-public instance property and returns its text.
        Return form.GetType().GetProperty("_lblCountdown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(form).Text
    End Function

    <Fact>
    Public Sub ChangesTheMasterPasswordAndReencryptsTheVault()
        EntryTests.WithVault({ToolsTests.U("a", "u", "p")},
            Sub(form)
                ' The test vault was opened with "abcd", which is why it is the current password
                ' here.
                ChangePassword("abcd", "wxyz", "wxyz")
                Ui.AnswerBox(DialogResult.OK)
                Ui.Invoke(form, "MnuChangePassword_Click", Nothing, EventArgs.Empty)
                Assert.Contains("άλλαξε επιτυχώς", Ui.Seen.Single())
                Assert.Equal("a", VaultService.LoadVault("wxyz", Nothing).Entries.Single().Name)
                ' The old password no longer opens the saved vault, so the vault was encrypted
                ' again with the new one.
                Assert.Throws(Of Security.Cryptography.CryptographicException)(Sub() VaultService.LoadVault("abcd", Nothing))
                Assert.Equal("wxyz", Ui.GetField(form, "_masterPassword"))
            End Sub)
    End Sub

    <Fact>
    Public Sub ChangePasswordChecksTheFieldsAndTheCurrentPassword()
        EntryTests.WithVault({},
            Sub(form)
                Ui.Answer(Of ChangePasswordForm)(Sub(f)
                                                     Dim ok = Ui.Find(Of Button)(f, "btnOK")
                                                     ' The three rejected inputs are an empty current
                                                     ' password, a new one of 3 characters, and a
                                                     ' confirmation that doesn't match. Each is answered
                                                     ' with an OK box.
                                                     For Each t In {"|wxyz|wxyz", "abcd|abc|abc", "abcd|wxyz|wxyw"}.Select(Function(x) x.Split("|"c))
                                                         Ui.Find(Of TextBox)(f, "_txtCurrent").Text = t(0)
                                                         Ui.Find(Of TextBox)(f, "_txtNew").Text = t(1)
                                                         Ui.Find(Of TextBox)(f, "_txtConfirm").Text = t(2)
                                                         Ui.AnswerBox(DialogResult.OK)
                                                         ok.PerformClick()
                                                     Next
                                                     ' Cancels the dialog if it is still open after the
                                                     ' three rejections, so the menu call can return.
                                                     If f.Visible Then Ui.Find(Of Button)(f, "btnCancel").PerformClick()
                                                 End Sub)
                Ui.Invoke(form, "MnuChangePassword_Click", Nothing, EventArgs.Empty)
                ChangePassword("λάθος", "wxyz", "wxyz")
                Ui.AnswerBox(DialogResult.OK)
                Ui.Invoke(form, "MnuChangePassword_Click", Nothing, EventArgs.Empty)
                Dim said = {"Εισάγετε τον τρέχοντα", "τουλάχιστον 4", "δεν ταιριάζει", "είναι λάθος"}
                ' Maps each message shown to the first key phrase it contains, which checks both
                ' the four messages and their order.
                Assert.Equal(said, Ui.Seen.Select(Function(s) said.FirstOrDefault(Function(k) s.Contains(k))).ToArray())
                Assert.Empty(EntryTests.Saved().Entries)
                Assert.Equal("abcd", Ui.GetField(form, "_masterPassword"))
            End Sub)
    End Sub

    <Fact>
    Public Sub LocksNowAutoLocksAfterAWarningAndSavesTheTimes()
        EntryTests.WithVault({ToolsTests.U("a", "u", "p", "a.gr")},
            Sub(form)
                Ui.Answer(Of TimeSettingsForm)(Sub(f)
                                                   Ui.Find(Of NumericUpDown)(f, "_numMinutes").Value = 3
                                                   Ui.Find(Of NumericUpDown)(f, "_numHidePasswords").Value = 7
                                                   Ui.Find(Of Button)(f, "btnOK").PerformClick()
                                               End Sub)
                Ui.Invoke(form, "MnuTimeSettings_Click", Nothing, EventArgs.Empty)
                Dim saved = SettingsService.Load()
                Assert.Equal({3, 7}, {saved.AutoLockMinutes, saved.HidePasswordsMinutes})

                ' 3 − 2.75 leaves 0.25 minutes, so the countdown reads 00:15, or 00:14 if a second
                ' passes.
                Idle(form, 2.75)
                Assert.True(Ui.GetField(form, "_lockWarnShown"))
                Assert.Matches("^00:1[45]$", Countdown(form))
                Dim filter As New ActivityFilter(DirectCast(form, MainForm))
                ' &H100 is the Win32 key-down message, which counts as activity and resets the
                ' idle time.
                filter.PreFilterMessage(Message.Create(IntPtr.Zero, &H100, IntPtr.Zero, IntPtr.Zero))
                Ui.Invoke(form, "LockTimer_Tick", Nothing, EventArgs.Empty)
                ' After the reset, close to the full 3 minutes remain, so the countdown reads 02
                ' or 03 minutes.
                Assert.Matches("^0[23]:\d\d$", Countdown(form))
                Assert.False(Ui.GetField(form, "_lockWarnShown"))
                ' 3.05 minutes passes the 3-minute limit, so the tick locks: the password is
                ' cleared, the entries are emptied and the form is hidden.
                Idle(form, 3.05)
                Assert.Equal("", Ui.GetField(form, "_masterPassword"))
                Assert.Empty(EntryTests.Live(form))
                Assert.False(form.Visible)

                Ui.SetField(form, "_masterPassword", "abcd")
                form.Show()
                ' Ctrl+L through ProcessCmdKey locks at once, without any idle time.
                Ui.Invoke(form, "ProcessCmdKey", New Message(), Keys.Control Or Keys.L)
                Assert.Equal("", Ui.GetField(form, "_masterPassword"))
                Assert.False(form.Visible)

                ' An auto-lock while a new entry's duplicate prompt is open saves nothing over the vault.
                StartTests.Login("abcd")
                Ui.Invoke(form, "ShowWindow")
                ' Website a.gr and username u match the existing entry a, which brings up the
                ' duplicate prompt.
                EntryTests.EntryDialog("_txtName", "b", "_txtWebsite", "a.gr", "_txtUsername", "u", "_txtPassword", "q")
                ' While the duplicate prompt is open, 4 idle minutes set off the lock.
                Ui.Answer(Of DuplicateResolveForm)(Sub(f) Idle(form, 4))
                EntryTests.Act(form, "BtnAdd_Click")
                Assert.Equal("", Ui.GetField(form, "_masterPassword"))
                ' The saved vault still holds only "a", so the locked add wrote nothing.
                Assert.Equal({"a"}, EntryTests.Names(EntryTests.Saved().Entries))
            End Sub)
    End Sub

    <Fact>
    Public Sub NoAutoLockWhenDisabledNorWarningWhenOffAndOtherMessagesAreNoActivity()
        EntryTests.WithVault({ToolsTests.U("a", "u", "p")},
            Sub(form)
                Dim settings = DirectCast(Ui.GetField(form, "_settings"), AppSettings)
                settings.WarnBeforeLock = False
                ' With the warning off, 4.8 idle minutes leave the warning flag unset.
                Idle(form, 4.8)
                Assert.False(Ui.GetField(form, "_lockWarnShown"))
                Dim filter As New ActivityFilter(DirectCast(form, MainForm))
                ' &HF is the Win32 paint message. It must not count as activity, so the last
                ' activity stays more than 4 minutes back.
                filter.PreFilterMessage(Message.Create(IntPtr.Zero, &HF, IntPtr.Zero, IntPtr.Zero))
                Assert.True(DirectCast(Ui.GetField(form, "_lastActivity"), DateTime) < DateTime.Now.AddMinutes(-4))
                ' A lock time of an hour or more counts down in whole minutes.
                settings.AutoLockMinutes = 90
                Idle(form, 4.8)
                ' 90 − 4.8 = 85.2 minutes, which is 85 minutes 12 seconds, shown as 85:12 or
                ' 85:11.
                Assert.Matches("^85:1[12]$", Countdown(form))
                settings.AutoLockEnabled = False
                ' With auto-lock off, even 60 idle minutes keep the password and leave the
                ' countdown empty.
                Idle(form, 60)
                Assert.Equal("abcd", Ui.GetField(form, "_masterPassword"))
                Assert.Equal("", Countdown(form))
            End Sub)
    End Sub
End Class
