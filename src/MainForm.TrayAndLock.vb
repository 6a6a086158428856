Imports System.Net.Http
Imports System.Text.Json
Imports Krypton.Ribbon
Imports Krypton.Toolkit
Imports Microsoft.Win32

Partial Public Class MainForm

    Inherits Form

    Private Sub SingleClickTimer_Tick(sender As Object, e As EventArgs)
        ' One-shot: the timer is stopped first so the action runs once per click burst. Locked
        ' means prompt for unlock; otherwise the tray click toggles between hiding and showing the
        ' window.
        _singleClickTimer.Stop()
        If _masterPassword = "" Then
            Unlock()
            Return
        End If
        If Me.Visible AndAlso Me.WindowState = System.Windows.Forms.FormWindowState.Normal Then
            Me.Hide()
            UpdateTrayShowItem()
        Else
            ShowWindow()
        End If
    End Sub

    Private Sub SetupTrayIcon()
        _notifyIcon = New System.Windows.Forms.NotifyIcon()
        ' The tray gets its own copy of the shared icon rather than the shared instance itself.
        _notifyIcon.Icon = CType(AppIcon.Clone(), System.Drawing.Icon)
        _notifyIcon.Text = "fenriZa"
        _notifyIcon.Visible = True

        Dim blue As System.Drawing.Color = System.Drawing.Color.FromArgb(&H0, &H78, &HD4)
        Dim darkGray As System.Drawing.Color = System.Drawing.Color.FromArgb(&H50, &H50, &H50)

        _trayMnuShow = New System.Windows.Forms.ToolStripMenuItem("Εμφάνιση")
        ' Each item gets a 16-pixel glyph image, and the same glyph character is kept in its Tag.
        _trayMnuShow.Image = IconHelper.Create(ChrW(&HE7B3), 16, blue, 0.7F)
        _trayMnuShow.Tag = ChrW(&HE7B3)
        _mnuTrayNew = New System.Windows.Forms.ToolStripMenuItem("Νέα εγγραφή")
        _mnuTrayNew.Image = IconHelper.Create(ChrW(&HE710), 16, blue, 0.7F)
        _mnuTrayNew.Tag = ChrW(&HE710)
        _mnuTrayLock = New System.Windows.Forms.ToolStripMenuItem("Κλείδωμα")
        _mnuTrayLock.Image = IconHelper.Create(ChrW(&HE72E), 16, darkGray, 0.7F)
        _mnuTrayLock.Tag = ChrW(&HE72E)
        _mnuTrayUnlock = New System.Windows.Forms.ToolStripMenuItem("Ξεκλείδωμα θόλου")
        _mnuTrayUnlock.Image = IconHelper.Create(ChrW(&HE72C), 16, blue, 0.7F)
        _mnuTrayUnlock.Tag = ChrW(&HE72C)
        _mnuTrayPasswords = New System.Windows.Forms.ToolStripMenuItem("Γρήγορη αναζήτηση")
        _mnuTrayPasswords.Image = IconHelper.Create(ChrW(&HE721), 16, blue, 0.7F)
        _mnuTrayPasswords.Tag = ChrW(&HE721)
        ' Exit is a local item because nothing toggles it later; only its Click handler refers to
        ' it.
        Dim mnuTrayExit = New System.Windows.Forms.ToolStripMenuItem("Έξοδος")
        mnuTrayExit.Image = IconHelper.Create(ChrW(&HE8BB), 16, darkGray, 0.7F)
        mnuTrayExit.Tag = ChrW(&HE8BB)
        _mnuTrayAbout = New System.Windows.Forms.ToolStripMenuItem("Σχετικά με το fenriZa")
        _mnuTrayAbout.Image = IconHelper.Create(ChrW(&HE946), 16, blue, 0.7F)
        _mnuTrayAbout.Tag = ChrW(&HE946)

        _trayCtx = New System.Windows.Forms.ContextMenuStrip()
        _trayCtx.Items.AddRange(New System.Windows.Forms.ToolStripItem() {
            _trayMnuShow,
            _mnuTrayNew,
            _mnuTrayLock,
            _mnuTrayUnlock,
            New System.Windows.Forms.ToolStripSeparator(),
            _mnuTrayPasswords,
            New System.Windows.Forms.ToolStripSeparator(),
            mnuTrayExit,
            New System.Windows.Forms.ToolStripSeparator(),
            _mnuTrayAbout
        })
        _notifyIcon.ContextMenuStrip = _trayCtx
        ' Runs after the items are added, so it sees the full menu.
        SetMenuImagesNative(_trayCtx)

        AddHandler _notifyIcon.MouseClick, AddressOf TrayIcon_MouseClick
        AddHandler _trayMnuShow.Click, AddressOf TrayShow_Click
        AddHandler _mnuTrayNew.Click, AddressOf TrayNew_Click
        AddHandler _mnuTrayLock.Click, AddressOf TrayLock_Click
        AddHandler _mnuTrayUnlock.Click, AddressOf TrayUnlock_Click
        AddHandler _mnuTrayPasswords.Click, AddressOf TrayPasswords_Click
        AddHandler mnuTrayExit.Click, AddressOf TrayExit_Click
        AddHandler _mnuTrayAbout.Click, AddressOf TrayAbout_Click
    End Sub

    Private Sub TrayIcon_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            ' Restarting instead of just starting pushes the tick back, so a quick series of left
            ' clicks produces a single action after the last one.
            _singleClickTimer.Stop()
            _singleClickTimer.Start()
        End If
    End Sub

    Private Sub OnTrayDoubleClick(sender As Object, e As EventArgs)
        ' The pending single-click action is dropped, so a double-click only shows the window.
        _singleClickTimer.Stop()
        ShowWindow()
    End Sub

    ''' <summary>
    ''' A click on the balloon copies the password left pending by the quick search; with nothing
    ''' pending, as on the lock warning, the click counts as activity.
    ''' </summary>
    Private Sub OnBalloonPasswordClick(sender As Object, e As EventArgs)
        If String.IsNullOrEmpty(_pendingPasswordForPaste) Then
            RegisterActivity()
            Return
        End If
        Dim pwd = _pendingPasswordForPaste
        _pendingPasswordForPaste = ""
        Try
            Clipboard.SetText(pwd)
        Catch
            Return
        End Try
        StartPasswordClearTimer(pwd)
        SetStatus("Ο κωδικός αντιγράφηκε στο πρόχειρο. Θα διαγραφεί μετά από 30 δευτερόλεπτα.")
    End Sub

    Private Sub TrayShow_Click(sender As Object, e As EventArgs)
        ShowWindow()
    End Sub

    Private Sub TrayNew_Click(sender As Object, e As EventArgs)
        ' When locked, ShowWindow runs the modal Unlock first; the add dialog opens only if that
        ' unlock succeeded and set the master password.
        ShowWindow()
        If _masterPassword <> "" Then BtnAdd_Click(sender, e)
    End Sub

    Private Sub TrayLock_Click(sender As Object, e As EventArgs)
        BtnLock_Click(sender, e)
    End Sub

    Private Sub TrayUnlock_Click(sender As Object, e As EventArgs)
        ' Shows the form after unlocking only if the window isn't minimized; passing False for
        ' startup means a cancelled login returns instead of exiting the application.
        Unlock(Me.WindowState <> System.Windows.Forms.FormWindowState.Minimized, False)
    End Sub

    Private Sub TrayPasswords_Click(sender As Object, e As EventArgs)
        If _masterPassword = "" Then Return
        ' The popup works on the live entry list and reports back through callbacks: paste
        ' monitoring, username clearing, opening websites and the password clear timer all stay in
        ' this form.
        Using popup As New PasswordPopupForm(
            _entries,
            _notifyIcon,
            Sub(pwd) StartPasteMonitor(pwd),
            Sub(username) StartUsernameClear(username),
            Sub(url, isPrivate) OpenWebsiteFromPopup(url, isPrivate),
            Sub(pwd) StartPasswordClearTimer(pwd))
            popup.ShowDialog(Me)
        End Using
    End Sub

    Private Sub TrayExit_Click(sender As Object, e As EventArgs)
        ' Without this flag FormClosing would treat the close as a user close and only hide the
        ' window.
        _isExiting = True
        Me.Close()
    End Sub

    Private Sub TrayAbout_Click(sender As Object, e As EventArgs)
        MnuAbout_Click(sender, e)
    End Sub

    Private Sub MnuExit_Click(sender As Object, e As EventArgs)
        TrayExit_Click(sender, e)
    End Sub

    Private Sub MnuAbout_Click(sender As Object, e As EventArgs)
        Using dlg As New AboutForm()
            dlg.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>Opens Manual.pdf, kept beside the program, with the system's viewer.</summary>
    Private Sub MnuManual_Click(sender As Object, e As EventArgs)
        Dim path = System.IO.Path.Combine(AppContext.BaseDirectory, "Manual.pdf")
        If Not System.IO.File.Exists(path) Then
            MessageBox.Show("Δεν βρέθηκε το εγχειρίδιο (Manual.pdf).", "Εγχειρίδιο", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        Try
            Process.Start(New ProcessStartInfo(path) With {.UseShellExecute = True})
        Catch ex As Exception
            MessageBox.Show($"Αδυναμία ανοίγματος του εγχειριδίου: {ex.Message}", "Σφάλμα", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Public Sub ShowWindow()
        ' if locked, unlock and then show
        If _masterPassword = "" Then
            ' Unlock shows the form itself, so any pending unlock request is dropped here rather
            ' than running a second login.
            _pendingUnlock = False
            Unlock()
            Return
        End If
        If Not Me.Visible Then Me.Show()
        If Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
            Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        End If
        Me.Activate()
        UpdateTrayShowItem()
        ' A pending unlock requested while the window was hidden is served after the window is up;
        ' the flag is cleared before the call so it cannot fire twice.
        If _pendingUnlock Then
            _pendingUnlock = False
            Unlock()
        End If
    End Sub

    Private Sub UpdateTrayShowItem()
        If _trayMnuShow IsNot Nothing Then
            ' The Show item appears only while the window is hidden.
            _trayMnuShow.Visible = Not Me.Visible
        End If
    End Sub

    Private Sub UpdateTrayMenuForLockState()
        ' Lock and Unlock are mutually exclusive in the menu; New entry and Quick search stay
        ' visible but are disabled while locked because they need decrypted entries.
        Dim isLocked As Boolean = (_masterPassword = "")
        If _mnuTrayLock IsNot Nothing Then
            _mnuTrayLock.Visible = Not isLocked
        End If
        If _mnuTrayUnlock IsNot Nothing Then
            _mnuTrayUnlock.Visible = isLocked
        End If
        If _mnuTrayNew IsNot Nothing Then
            _mnuTrayNew.Enabled = Not isLocked
        End If
        If _mnuTrayPasswords IsNot Nothing Then
            _mnuTrayPasswords.Enabled = Not isLocked
        End If
    End Sub

    ' —— Window state / visibility ——

    Private Sub MainForm_ResizeBegin(sender As Object, e As EventArgs)
        ' FirstDisplayedScrollingRowIndex is -1 when the grid has no displayed rows, so -1 also
        ' means there is nothing to restore.
        If _grid IsNot Nothing AndAlso _grid.FirstDisplayedScrollingRowIndex >= 0 Then
            _gridScrollTopBeforeResize = _grid.FirstDisplayedScrollingRowIndex
        Else
            _gridScrollTopBeforeResize = -1
        End If
    End Sub

    Private Sub MainForm_Resize(sender As Object, e As EventArgs)
        ' Minimizing sends the app to the tray; the window is hidden and _lastWindowState is left
        ' as it was.
        If Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
            Me.Hide()
            UpdateTrayShowItem()
            Return
        End If
        If _lastWindowState = System.Windows.Forms.FormWindowState.Maximized AndAlso Me.WindowState = System.Windows.Forms.FormWindowState.Normal Then
            ' Checked against the current row count because rows can change between capture and
            ' restore, and an out-of-range index would throw.
            If _gridScrollTopBeforeResize >= 0 AndAlso _grid IsNot Nothing AndAlso _gridScrollTopBeforeResize < _grid.Rows.Count Then
                Dim scrollTop = _gridScrollTopBeforeResize
                ' Queued with BeginInvoke so the row is set after the layout for the new size has
                ' finished; setting it right away would be undone by the relayout.
                BeginInvoke(New System.Action(Sub()
                                                  _grid.FirstDisplayedScrollingRowIndex = scrollTop
                                              End Sub))
            End If
        End If
        _lastWindowState = Me.WindowState
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs)
        ' Closing from the title bar only hides to the tray. Other reasons, such as a Windows
        ' shutdown or Application.Exit, fall through and really close.
        If e.CloseReason = CloseReason.UserClosing AndAlso Not _isExiting Then
            e.Cancel = True
            Me.Hide()
            UpdateTrayShowItem()
            Return
        End If
        If _pnlFolders IsNot Nothing Then _settings.FolderPanelWidth = _pnlFolders.Width
        ' Stores the FormWindowState numbers, Maximized = 2 and Normal = 0, so a window last seen
        ' minimized is saved as Normal.
        _settings.WindowState = If(_lastWindowState = System.Windows.Forms.FormWindowState.Maximized, 2, 0)
        SettingsService.Save(_settings)
        If _notifyIcon IsNot Nothing Then
            ' The icon is hidden before disposal so that it leaves the notification area at once.
            _notifyIcon.Visible = False
            _notifyIcon.Dispose()
            _notifyIcon = Nothing
        End If
        ' Apply a pending update if the user accepted it
        If _applyUpdateOnClose Then
            Dim stagingDir = UpdateService.ReadPendingMarker()
            If Not String.IsNullOrWhiteSpace(stagingDir) AndAlso System.IO.Directory.Exists(stagingDir) Then
                ' The pending marker, the staging folder and the new-version marker are only
                ' touched when ApplyUpdate reports success; on failure the pending marker is kept.
                If UpdateService.ApplyUpdate(stagingDir) Then
                    UpdateService.WriteUpdatedMarker(UpdateService.ReadPendingVersion())
                    UpdateService.ClearPendingMarker()
                    UpdateService.CleanStaging(stagingDir)
                End If
            End If
            _applyUpdateOnClose = False
        End If
    End Sub

    ' ── Auto-lock ────────────────────────────────────────────────────────────

    Private Sub SetupAutoLock()
        _lockTimer = New System.Windows.Forms.Timer()
        ' Ticks every second, which drives the lock check, the status-bar countdown and the tray
        ' tooltip.
        _lockTimer.Interval = 1000
        AddHandler _lockTimer.Tick, AddressOf LockTimer_Tick
        _lockTimer.Start()
    End Sub

    Friend Sub RegisterActivity()
        ' Called from other parts of the form; pushing this time forward is the only way to
        ' postpone auto-lock.
        _lastActivity = System.DateTime.Now
    End Sub

    Private Sub LockTimer_Tick(sender As Object, e As EventArgs)
        UpdateCountdown()   ' always, independent of AutoLockEnabled
        ' No lock check runs while a login dialog is open, while already locked, or when auto-lock
        ' is off.
        If _unlockInProgress OrElse _masterPassword = "" OrElse Not _settings.AutoLockEnabled Then Return
        Dim idleMinutes As Double = System.DateTime.Now.Subtract(_lastActivity).TotalMinutes
        ' Example: AutoLockMinutes = 5 and 4.7 idle minutes gives 0.3 remaining, which is inside
        ' the 0.5 warning window; at 5.0 or more idle minutes it reaches 0 or less and the vault
        ' locks.
        Dim remaining As Double = _settings.AutoLockMinutes - idleMinutes
        ' Warning when less than 30 seconds (0.5 min) remain
        If _settings.WarnBeforeLock AndAlso remaining > 0 AndAlso remaining <= 0.5 Then
            If Not _lockWarnShown Then
                _lockWarnShown = True
                ShowLockWarnBalloon()
            End If
        ElseIf remaining > 0.5 Then
            ' Once fresh activity lifts the remaining time above half a minute, the flag resets so
            ' the next approach warns again.
            _lockWarnShown = False
        End If
        If remaining <= 0 Then
            LockVault("Ο θόλος κλειδώθηκε λόγω αδράνειας.")
            ' Locking also hides the window and switches the tray menu to its locked layout.
            Me.Hide()
            UpdateTrayShowItem()
            UpdateTrayMenuForLockState()
        End If
    End Sub

    Private Sub ShowLockWarnBalloon()
        If _notifyIcon Is Nothing Then Return
        ' Any password waiting to be pasted is discarded before the warning appears.
        _pendingPasswordForPaste = ""
        Dim mins = _settings.AutoLockMinutes
        ' The 30 seconds in the text matches the 0.5-minute threshold in LockTimer_Tick; the
        ' minutes shown are the full auto-lock period that a click would grant.
        _notifyIcon.ShowBalloonTip(10000, "fenriZa",
            $"Ο θόλος θα κλειδωθεί σε 30"". Για να παραμείνει ξεκλείδωτος για ακόμη {mins} λεπτά, κάντε κλικ σε αυτή την ειδοποίηση.",
            ToolTipIcon.Warning)
    End Sub

    Private Sub UpdateCountdown()
        If _lblCountdown Is Nothing Then Return
        If _masterPassword = "" OrElse Not _settings.AutoLockEnabled Then
            ' The label is only rewritten when not already empty, which avoids a repaint every
            ' second while locked.
            If _lblCountdown.Text <> "" Then _lblCountdown.Text = ""
            UpdateTrayTooltip()
            Return
        End If
        Dim elapsed = System.DateTime.Now.Subtract(_lastActivity)
        Dim remaining = TimeSpan.FromMinutes(_settings.AutoLockMinutes).Subtract(elapsed)
        ' Clamped at zero because the tick can land after the deadline, before the lock has run.
        If remaining.TotalSeconds < 0 Then remaining = TimeSpan.Zero
        ' Prints the whole minutes and the seconds left; for example 4 minutes 5 seconds left shows
        ' as 04:05, and 1 hour 25 minutes as 85:00.
        _lblCountdown.Text = $"{Int(remaining.TotalMinutes):00}:{remaining.Seconds:00}"
        UpdateTrayTooltip()
    End Sub

    Private Sub UpdateTrayTooltip()
        If _notifyIcon Is Nothing Then Return
        If _masterPassword = "" Then
            _notifyIcon.Text = "fenriZa — Κλειδωμένος"
            Return
        End If
        If _settings.AutoLockEnabled Then
            Dim elapsed = System.DateTime.Now.Subtract(_lastActivity)
            Dim remaining = TimeSpan.FromMinutes(_settings.AutoLockMinutes).Subtract(elapsed)
            If remaining.TotalSeconds < 0 Then remaining = TimeSpan.Zero
            ' Same remaining time as the status label, so the tray hover text and the countdown
            ' agree.
            _notifyIcon.Text = $"fenriZa — {Int(remaining.TotalMinutes):00}:{remaining.Seconds:00}"
        Else
            _notifyIcon.Text = "fenriZa"
        End If
    End Sub


    ' ── Vault persistence ────────────────────────────────────────────────────

    Private Sub Unlock(Optional showForm As Boolean = True, Optional isStartupUnlock As Boolean = False)
        If _unlockInProgress Then Return
        _unlockInProgress = True
        ' This login serves any unlock left pending by a hidden start, so the next Show asks for none.
        _pendingUnlock = False
        Try
            ' Hide the form during the unlock to avoid the blank window
            ' left by Form.ShowDialog() at startup (the Form is shown before the LoginForm).
            Dim wasVisible = Me.Visible
            If wasVisible Then Me.Hide()

            ' First run — no vault file

            ' Offer a restore if vault.bin is missing
            If Not VaultService.VaultExists(Nothing) Then
                Dim backup = BackupService.LatestBackup()
                If backup IsNot Nothing AndAlso MessageBox.Show($"Δεν βρέθηκε το vault.bin. Να επαναφερθεί το πιο πρόσφατο αντίγραφο ασφαλείας ({BackupService.BackupDisplayName(backup)});", "Επαναφορά θόλου", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
                    If BackupService.RestoreBackup(backup) Then
                        SetStatus("Ο θόλος επαναφέρθηκε από αντίγραφο ασφαλείας.")
                    End If
                End If
            End If

            Dim loaded = False
            While Not loaded
                ' Worked out again on each pass, so a backup restored after a failed read changes
                ' the next prompt from creating a vault to unlocking one.
                Dim firstRun = Not VaultService.VaultExists(Nothing)
                Using loginForm As New LoginForm(firstRun)
                    ' When the form was visible it has just been hidden, so the dialog has no
                    ' owner; otherwise the hidden form is its owner.
                    If loginForm.ShowDialog(If(wasVisible, Nothing, Me)) <> DialogResult.OK Then
                        ' Startup uses ShowDialog() with no parent window - restore normally
                        If isStartupUnlock Then
                            Me.Show()
                            ' Cancelling the first login quits the application. A later cancel
                            ' just leaves the vault locked and shows the form again if it was
                            ' visible.
                            Application.Exit()
                            Return
                        End If
                        If wasVisible Then Me.Show()
                        Return
                    End If
                    Dim pwd = loginForm.Password
                    If firstRun Then
                        Try
                            _deleted = New List(Of VaultEntry)
                            _deletedFolders = New List(Of DeletedFolder)
                            ' A first run writes an empty vault right away, so the next start
                            ' finds the file and asks for the existing password.
                            VaultService.SaveVault(pwd, New List(Of VaultEntry), _deleted, New List(Of String), _deletedFolders, Nothing)
                            _masterPassword = pwd
                            _entries.Clear()
                            loaded = True
                        Catch ex As Exception
                            MessageBox.Show($"Σφάλμα δημιουργίας θόλου: {ex.Message}", "Σφάλμα", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End Try
                    Else
                        Try
                            Dim vd = VaultService.LoadVault(pwd, Nothing)
                            _entries = vd.Entries
                            _deleted = vd.Deleted
                            _vaultFolders = If(vd.Folders, New List(Of String)())
                            _deletedFolders = If(vd.DeletedFolders, New List(Of DeletedFolder)())
                            _masterPassword = pwd
                            loaded = True
                        Catch ex As System.Security.Cryptography.CryptographicException
                            MessageBox.Show("Λάθος κύριος κωδικός πρόσβασης. Δοκιμάστε ξανά.", "Σφάλμα", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Catch ex As Exception
                            MessageBox.Show($"Σφάλμα ξεκλειδώματος θόλου: {ex.Message}", "Σφάλμα", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            ' Offer a restore if vault.bin is corrupt
                            Dim backup = BackupService.LatestBackup()
                            If backup IsNot Nothing AndAlso MessageBox.Show("Ο θόλος δεν μπόρεσε να διαβαστεί. Να επαναφερθεί το πιο πρόσφατο αντίγραφο ασφαλείας;", "Επαναφορά θόλου", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
                                If BackupService.RestoreBackup(backup) Then
                                    SetStatus("Ο θόλος επαναφέρθηκε από αντίγραφο ασφαλείας.")
                                End If
                            End If
                        End Try
                    End If
                End Using
            End While

            ' The form is only shown again when the caller asked for it.
            If showForm Then
                If Not Me.Visible Then Me.Show()
                If Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
                    Me.WindowState = System.Windows.Forms.FormWindowState.Normal
                End If
                UpdateTrayShowItem()
                _txtSearch.Focus()
            End If
            UpdateTrayMenuForLockState()
            ' Unlocking counts as activity, so the countdown starts from a full period.
            _lastActivity = System.DateTime.Now
            RefreshGrid()
            SetStatus("Ο θόλος ξεκλειδώθηκε.")
        Finally
            _unlockInProgress = False
        End Try
    End Sub

    Private Sub SaveAndRefresh()
        ' A backup is taken before every save; if the save then fails, the grid and status stay as
        ' they were and the backup is kept. A lock that came while a dialog was open has emptied the
        ' vault in memory and its password, so nothing is written over the file then.
        If _masterPassword = "" Then Return
        BackupService.CreateBackup()
        Try
            VaultService.SaveVault(_masterPassword, _entries, _deleted, _vaultFolders, _deletedFolders, Nothing)
        Catch ex As Exception
            MessageBox.Show($"Σφάλμα αποθήκευσης: {ex.Message}", "Σφάλμα", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End Try
        RefreshGrid()
        SetStatus("Οι αλλαγές αποθηκεύτηκαν.")
    End Sub

    ' ── Grid ─────────────────────────────────────────────────────────────────

    Private Shared Function MaskPassword() As String
        ' Always eight bullets, whatever the password, so the grid gives no hint of its length.
        Return New System.String("•"c, 8)
    End Function

    Private Shared Function ShortNotes(notes As String) As String
        If String.IsNullOrEmpty(notes) Then Return ""
        ' Example: 60 characters of notes become the first 50 followed by an ellipsis; 50 or fewer
        ' are returned unchanged.
        Return If(notes.Length <= 50, notes, notes.Substring(0, 50) & "…")
    End Function


    ' ── Status bar ───────────────────────────────────────────────────────────

    Private Sub SetStatus(message As String)
        _lblStatus.Text = message
        _statusTimer.Stop()
        ' Stop then Start restarts the status timer, so every new message gets a full interval; an
        ' empty message clears the bar and leaves the timer stopped.
        If Not String.IsNullOrEmpty(message) Then _statusTimer.Start()
    End Sub

    ' ── Website / private mode ───────────────────────────────────────────────

    Private Sub OpenWebsite(entry As VaultEntry, privateMode As Boolean)
        If String.IsNullOrWhiteSpace(entry.Website) Then
            MessageBox.Show("Δεν υπάρχει ιστοσελίδα για αυτή την εγγραφή.", "Ειδοποίηση", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        Dim url = entry.Website.Trim()
        If Not url.StartsWith("http://", StringComparison.OrdinalIgnoreCase) AndAlso
           Not url.StartsWith("https://", StringComparison.OrdinalIgnoreCase) Then
            url = "https://" & url
        End If
        If privateMode Then
            ' In private mode nothing opens while the private browser is reported as still
            ' running.
            If Not IsPrivateBrowserRunning() Then
                OpenPrivate(url)
                _privateOpened = True
            End If
        Else
            Try
                ' UseShellExecute lets Windows open the URL with the default browser.
                Process.Start(New ProcessStartInfo(url) With {.UseShellExecute = True})
            Catch ex As Exception
                MessageBox.Show($"Αδυναμία ανοίγματος της ιστοσελίδας: {ex.Message}", "Σφάλμα", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

    ' Opens url in private mode of the system default browser
    Private Sub OpenPrivate(url As String)
        Dim exe = GetDefaultBrowserExe()
        If exe <> "" Then
            ' Build incognito/inprivate flag according to browser
            Dim baseName = System.IO.Path.GetFileNameWithoutExtension(exe).ToLowerInvariant()
            ' Double quotes are percent-encoded so the URL can't end the quoted argument early and
            ' add its own command-line switches.
            Dim safeUrl = url.Replace("""", "%22")
            Dim flag As String = Nothing
            ' Picks the private-window switch from the executable name, e.g. "...\msedge.exe"
            ' gives "msedge" and so --inprivate. An unknown browser leaves flag as Nothing and
            ' drops to the normal shell open below.
            Select Case baseName
                Case "chrome", "chromium", "brave", "vivaldi", "opera"
                    flag = $"--incognito ""{safeUrl}"""
                Case "msedge"
                    flag = $"--inprivate ""{safeUrl}"""
                Case "firefox"
                    flag = $"--private-window ""{safeUrl}"""
            End Select
            If flag IsNot Nothing Then
                Try
                    Process.Start(New ProcessStartInfo(exe, flag))
                    ' A failed launch with the flag is ignored and falls through to a normal,
                    ' non-private open.
                    Return
                Catch
                End Try
            End If
        End If
        ' Fallback
        Try
            Process.Start(New ProcessStartInfo(url) With {.UseShellExecute = True})
        Catch ex As Exception
            MessageBox.Show($"Αδυναμία ανοίγματος της ιστοσελίδας: {ex.Message}", "Σφάλμα", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub OpenWebsiteFromPopup(url As String, privateMode As Boolean)
        If String.IsNullOrWhiteSpace(url) Then Return
        url = url.Trim()
        If Not url.StartsWith("http://", StringComparison.OrdinalIgnoreCase) AndAlso
           Not url.StartsWith("https://", StringComparison.OrdinalIgnoreCase) Then
            url = "https://" & url
        End If
        If privateMode Then
            ' Unlike OpenWebsite, there is no running-browser check here.
            OpenPrivate(url)
            _privateOpened = True
        Else
            Try
                Process.Start(New ProcessStartInfo(url) With {.UseShellExecute = True})
            Catch ex As Exception
                MessageBox.Show($"Αδυναμία ανοίγματος της ιστοσελίδας: {ex.Message}", "Σφάλμα", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

    ''' <summary>Checks if the browser launched for private mode is still running.</summary>
    Private Function IsPrivateBrowserRunning() As Boolean
        ' Reports True only when a browser is running and a private window was opened earlier;
        ' once no browser is found the flag is cleared.
        If Not IsBrowserRunning() Then
            _privateOpened = False
            Return False
        End If
        Return _privateOpened
    End Function

    ''' <summary>Whether a process of the browser that OpenPrivate starts is running.</summary>
    Private Shared Function IsBrowserRunning() As Boolean
        Try
            Dim name = System.IO.Path.GetFileNameWithoutExtension(GetDefaultBrowserExe())
            Return name <> "" AndAlso Process.GetProcessesByName(name).Length > 0
        Catch
            Return False
        End Try
    End Function

    ''' <summary>Reads the default browser executable from the Windows registry.</summary>
    Private Shared Function GetDefaultBrowserExe() As String
        Try
            ' The user's chosen handler for http URLs is a ProgId; its shell\open\command under
            ' HKEY_CLASSES_ROOT holds the command line that contains the exe path.
            Using key = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\Shell\Associations\UrlAssociations\http\UserChoice")
                If key IsNot Nothing Then
                    Dim progId = TryCast(key.GetValue("ProgId"), String)
                    If Not String.IsNullOrEmpty(progId) Then
                        Using cmdKey = Registry.ClassesRoot.OpenSubKey(progId & "\shell\open\command")
                            If cmdKey IsNot Nothing Then
                                Dim exe = ExtractExePath(TryCast(cmdKey.GetValue(""), String))
                                ' Only a path that exists on disk is accepted; otherwise the
                                ' search moves on to the fixed locations.
                                If System.IO.File.Exists(exe) Then Return exe
                            End If
                        End Using
                    End If
                End If
            End Using
        Catch
        End Try
        ' Fallback: common absolute paths
        Dim pf = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ProgramFiles)
        Dim pf86 = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ProgramFilesX86)
        ' Checked in this order and the first file that exists wins; an empty string means no
        ' browser was found, and OpenPrivate then uses the normal shell open.
        For Each path In {
            pf & "\Google\Chrome\Application\chrome.exe",
            pf86 & "\Google\Chrome\Application\chrome.exe",
            pf86 & "\Microsoft\Edge\Application\msedge.exe",
            pf & "\Mozilla Firefox\firefox.exe",
            pf86 & "\Mozilla Firefox\firefox.exe"}
            If System.IO.File.Exists(path) Then Return path
        Next
        Return ""
    End Function

    ''' <summary>Extracts the exe path from a shell\open\command registry value.</summary>
    Private Shared Function ExtractExePath(command As String) As String
        If String.IsNullOrEmpty(command) Then Return ""
        command = command.Trim()
        ' Quoted form: "path...\browser.exe" "%1"
        If command.StartsWith(""""c) Then
            ' Example: a quoted command such as the exe path in double quotes followed by "%1"
            ' returns the text between the first two quotes.
            Dim closeQuote = command.IndexOf(""""c, 1)
            If closeQuote > 0 Then Return command.Substring(1, closeQuote - 1)
        End If
        ' Unquoted form: path...\browser.exe %1
        Dim sp = command.IndexOf(" "c)
        ' Without quotes the path ends at the first space; with no space the whole trimmed command
        ' is returned.
        Return If(sp > 0, command.Substring(0, sp), command)
    End Function

    ' ── Clipboard timer ──────────────────────────────────────────────────────

    Private Sub ClipboardTimer_Tick(sender As Object, e As EventArgs)
        ' One-shot timer: it is stopped first so each copy gets a single clearing attempt.
        _clipboardTimer.Stop()
        Try
            ' The clipboard is only cleared if it still holds the copied password, so anything the
            ' user copied afterwards is left alone.
            If Clipboard.ContainsText() AndAlso Clipboard.GetText() = _lastCopiedPassword Then
                Clipboard.Clear()
                SetStatus("Ο κωδικός διαγράφηκε από το πρόχειρο.")
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the password for a later click on the balloon (OnBalloonPasswordClick). When the quick
    ''' search has copied the password itself (an entry without a user name), its 30-second clear
    ''' starts here, as the popup's balloon promises.
    ''' </summary>
    Private Sub StartPasteMonitor(pwd As String)
        _pendingPasswordForPaste = pwd
        Try
            If Clipboard.GetText() = pwd Then StartPasswordClearTimer(pwd)
        Catch
        End Try
    End Sub

    Private Sub StartUsernameClear(username As String)
        _pendingUsernameForClear = username
        ' A new user name ends any earlier entry's password kept for the balloon; the popup hands
        ' over this entry's own password, if it has one, right after.
        _pendingPasswordForPaste = ""
        _usernameClearTimer.Stop()
        _usernameClearTimer.Start()
    End Sub

    ''' <summary>Starts the 30-second clear for a password copied outside this form.</summary>
    Private Sub StartPasswordClearTimer(pwd As String)
        _lastCopiedPassword = pwd
        _clipboardTimer.Stop()
        _clipboardTimer.Start()
    End Sub


End Class
