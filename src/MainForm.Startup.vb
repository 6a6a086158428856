Imports Krypton.Toolkit
Imports System.Windows.Forms
Imports System.Drawing
Imports Krypton.Ribbon
Imports System.Text.Json
Imports NPOI.SS.UserModel
Imports System.Runtime.InteropServices

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ' ═══════════════════════════════════════════════════════════════
    '  Menu Items
    ' ═══════════════════════════════════════════════════════════════

    ''' <summary>
    ''' Shared, so it can be called before any form instance exists; each call returns a new Icon.
    ''' </summary>
    Private Shared Function LoadMultiSizeIcon() As Icon
        Dim accentColor = System.Drawing.Color.FromArgb(0, 120, 212) ' #0078D4
        ' The size list {16, 32, 48} asks for one icon with three frames, so Windows can pick the
        ' nearest size for the title bar, taskbar or Alt+Tab without scaling a single image.
        Using ms = IconHelper.CreateMultiIcon(ChrW(&HE72E), {16, 32, 48}, accentColor, 0.6F)
            ' The Icon is built while the stream is still open, because the Using block disposes
            ' the stream as soon as Return leaves it.
            Return New Icon(ms)
        End Using
    End Function

    ''' <summary>
    ''' The order of the steps below matters: settings first, theme next, then the controls, then
    ''' the features that depend on those controls. When startMinimized is omitted it is False, so
    ''' the form opens visible.
    ''' </summary>
    Public Sub New(Optional startMinimized As Boolean = False)
        _startMinimized = startMinimized
        ' Starts with an empty list, so code that reads _entries before the vault is unlocked sees
        ' zero rows instead of Nothing.
        _entries = New List(Of VaultEntry)()
        _deleted = New List(Of VaultEntry)()
        _vaultFolders = New List(Of String)()
        _deletedFolders = New List(Of DeletedFolder)()
        ' Loaded first because SetTheme, LoadCustomFromSettings and RestoreWindowState all read
        ' _settings.
        _settings = SettingsService.Load()
        ' The theme is chosen before InitializeComponent and ThemeManager.Apply(Me), so the
        ' controls are styled with the saved theme and not a default one.
        ThemeManager.SetTheme(_settings.ThemeName)
        ThemeManager.LoadCustomFromSettings(_settings)
        InitializeComponent()
        Icon = AppIcon
        ' Runs after InitializeComponent so the WindowState it sets lands on the fully built form.
        RestoreWindowState()
        ' The grid columns must exist before anything fills rows into _grid.
        BuildGridColumns()
        SetupMenuEventsAndIcons()
        BuildRibbon()
        SetupBookmarkLayout()
        ThemeManager.Apply(Me)
        ControlHoverHelper.ApplyHover(Me, "_ribbon")
        SetupClipboardTimer()
        SetupHidePasswordsTimer()
        SetupStatusTimer()
        SetupUsernameClearTimer()
        SetupSingleClickTimer()
        SetupTrayIcon()
        ThemeManager.RefreshMenuIcons(_mainMenu)  ' menu icons σε δεύτερο theme-resolve pass
        ' If SetupTrayIcon left no tray context menu, the tray refresh is skipped, but the rest of
        ' the setup still runs.
        If _trayCtx IsNot Nothing Then
            ThemeManager.RefreshTrayIcons(_trayCtx)
        End If
        SetupBalloonClick()
        SetupAutoLock()
        SetupUpdateChecking()
        ' Επανασύνδεση εικονιδίων στις παλιές συντομεύσεις (αρχεία .url) — best-effort
        Try : RefreshExistingShortcuts() : Catch : End Try

        ' Activity filter (MessageFilter): πιάνει keyboard/mouse πριν φτάσουν στα controls.
        Application.AddMessageFilter(New ActivityFilter(Me))

        ' The form events are attached last, so Shown and Resize never fire against a half-built
        ' form.
        AddHandler Shown, AddressOf MainForm_Shown
        AddHandler ResizeBegin, AddressOf MainForm_ResizeBegin
        AddHandler Resize, AddressOf MainForm_Resize
        AddHandler FormClosing, AddressOf MainForm_FormClosing
    End Sub

    Private Sub RestoreWindowState()
        ' Only the value 2 restores a maximized window; 2 is also the numeric value of
        ' FormWindowState.Maximized. Any other saved value leaves the window state set by
        ' InitializeComponent.
        If _settings.WindowState = 2 Then
            WindowState = FormWindowState.Maximized
        End If
    End Sub

    Private Sub MainForm_Shown(sender As Object, e As EventArgs)
        ' Τίτλος παραθύρου: σκοτεινός στο dark theme.
        DwmHelper.ApplyTitleBarTheme(Me, DwmHelper.IsDarkTheme())
        ' Called before the minimized check, so the update notice appears on both start paths,
        ' because it goes through the tray icon and not the window.
        ShowUpdatedBalloon()

        ' Minimized start: κρύψε το παράθυρο στο tray — το Unlock καθυστερεί
        ' μέχρι το πρώτο Show (_pendingUnlock).
        If _startMinimized Then
            ' The window is hidden instead of minimized, so only the tray icon remains, and Return
            ' skips Unlock until the window is first shown.
            Hide()
            _pendingUnlock = True
            UpdateTrayShowItem()
            UpdateTrayMenuForLockState()
            Return
        End If

        ' The normal start path: the window stays visible and unlocking begins at once.
        Unlock(True, True)
        ' The tray items are refreshed after Unlock, so their text matches the lock state that
        ' Unlock leaves behind.
        UpdateTrayShowItem()
        UpdateTrayMenuForLockState()
    End Sub

    ''' <summary>
    ''' Αν η εφαρμογή μόλις επανεκκινήθηκε μετά από ένα auto-update, δείξε balloon
    ''' επιβεβαίωσης με τη νέα έκδοση και καθάρισε το marker ώστε να εμφανιστεί μία μόνο φορά.
    ''' </summary>
    Private Sub ShowUpdatedBalloon()
        Dim newVer = UpdateService.ReadUpdatedVersion()
        ' A Nothing, empty or whitespace version means there is no pending notice, so the marker
        ' is left alone and nothing is shown.
        If String.IsNullOrWhiteSpace(newVer) Then Return
        ' The marker is cleared before the balloon is attempted, so a missing tray icon or an
        ' exception still prevents the notice from repeating on the next start.
        UpdateService.ClearUpdatedMarker()
        Try
            If _notifyIcon IsNot Nothing Then
                ' The 5000 ms timeout asks for a five-second balloon; Windows may override how
                ' long it actually stays.
                _notifyIcon.ShowBalloonTip(5000, "fenriZa",
                    $"Η εφαρμογή ενημερώθηκε στην έκδοση {newVer}.", ToolTipIcon.Info)
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Recovers from an interrupted update, then starts the two update timers in automatic mode
    ''' (any mode but "Manual", as UpdateSettingsForm reads it) or stops them in manual mode. Called
    ''' again after the update settings change.
    ''' </summary>
    Private Sub SetupUpdateChecking()
        UpdateService.RecoverFromInterruptedUpdate()
        If _updateTimer Is Nothing Then
            ' Πρώτος έλεγχος 15 δευτερόλεπτα μετά την εκκίνηση, έπειτα κάθε 2 ώρες (όπως λέει το UpdateSettingsForm).
            _updateDelayTimer = New System.Windows.Forms.Timer With {.Interval = 15000}
            AddHandler _updateDelayTimer.Tick, Sub()
                                                   _updateDelayTimer.Stop()
                                                   CheckForUpdate(False)
                                               End Sub
            _updateTimer = New System.Windows.Forms.Timer With {.Interval = 2 * 60 * 60 * 1000}
            AddHandler _updateTimer.Tick, Sub() CheckForUpdate(False)
        End If
        _updateDelayTimer.Stop()
        _updateTimer.Stop()
        If Not String.Equals(_settings.UpdateMode, "Manual", StringComparison.OrdinalIgnoreCase) Then
            _updateDelayTimer.Start()
            _updateTimer.Start()
        End If
    End Sub

    ''' <summary>
    ''' Checks _settings.UpdateUrl (empty means the built-in address). A newer version is
    ''' downloaded into a staging folder, marked pending and applied when the program closes. With
    ''' interactive False (the timers) only a downloaded update is told, through the tray balloon;
    ''' with True every outcome is shown and the download waits for the user's yes.
    ''' </summary>
    Private Async Sub CheckForUpdate(interactive As Boolean)
        If _updateCheckInProgress OrElse (_applyUpdateOnClose AndAlso Not interactive) Then Return
        _updateCheckInProgress = True
        Try
            Dim info = Await UpdateService.CheckForUpdateAsync(_settings.UpdateUrl)
            If info Is Nothing Then
                If interactive Then MessageBox.Show("Έχετε την τελευταία έκδοση (" & UpdateService.CurrentVersion() & ").",
                                                    "Αναβάθμιση", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            If interactive AndAlso MessageBox.Show(
                    $"Υπάρχει νέα έκδοση {info.Version} ({info.Released})." & vbCrLf & info.Notes & vbCrLf & vbCrLf &
                    "Να γίνει λήψη; Η αναβάθμιση θα εφαρμοστεί με το κλείσιμο της εφαρμογής.",
                    "Αναβάθμιση", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return

            Dim stagingDir = IO.Path.Combine(IO.Path.GetTempPath(), "fenriZa_update_" & info.Version)
            If Not Await UpdateService.DownloadAsync(info, stagingDir) Then
                UpdateService.CleanStaging(stagingDir)
                If interactive Then MessageBox.Show("Η λήψη της αναβάθμισης απέτυχε ή τα αρχεία δεν πέρασαν τον έλεγχο.",
                                                    "Αναβάθμιση", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End If
            UpdateService.WritePendingMarker(stagingDir, info.Version)
            _applyUpdateOnClose = True
            Dim msg = $"Η έκδοση {info.Version} λήφθηκε και θα εγκατασταθεί με το κλείσιμο της εφαρμογής."
            If interactive Then
                MessageBox.Show(msg, "Αναβάθμιση", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ElseIf _notifyIcon IsNot Nothing Then
                _notifyIcon.ShowBalloonTip(5000, "fenriZa", msg, ToolTipIcon.Info)
            End If
        Catch ex As Exception
            ' Σε αυτόματο έλεγχο (π.χ. χωρίς δίκτυο) δεν ενοχλείται ο χρήστης.
            If interactive Then MessageBox.Show("Σφάλμα ελέγχου για αναβάθμιση: " & ex.Message,
                                                "Αναβάθμιση", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            _updateCheckInProgress = False
        End Try
    End Sub

    Private Sub MnuCheckUpdateNow_Click(sender As Object, e As EventArgs)
        CheckForUpdate(True)
    End Sub

    ''' <summary>
    ''' Only OK stores the mode; the timers then follow it at once.
    ''' </summary>
    Private Sub MnuUpdateSettings_Click(sender As Object, e As EventArgs)
        Using dlg As New UpdateSettingsForm(_settings)
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            _settings.UpdateMode = dlg.UpdateMode
            SettingsService.Save(_settings)
            SetupUpdateChecking()
            SetStatus("Οι ρυθμίσεις αναβάθμισης αποθηκεύτηκαν.")
        End Using
    End Sub


    ''' <summary>
    ''' In fill sizing, the visible FillWeights add up to 6+18+30+20+12+22+12 = 120, so each column
    ''' gets weight/120 of the width. For example, the website column gets 30/120, a quarter; on a
    ''' 1200-pixel grid that is about 300 px, and the number column gets about 60 px.
    ''' </summary>
    Private Sub BuildGridColumns()
        ' Α/Α (FillWeight = 6, το πιο στενό)
        Dim colNum As New DataGridViewTextBoxColumn()
        ' Each Name is the key used to reach this column's cells by name, so changing a Name
        ' string breaks every lookup that uses the old one.
        colNum.Name = "colNum" : colNum.HeaderText = "Α/Α" : colNum.FillWeight = 6 : colNum.ReadOnly = True

        ' Κρυφή στήλη ID
        Dim colHiddenId As New DataGridViewTextBoxColumn()
        ' Without a header or FillWeight, the hidden column takes no width and is left out of the
        ' 120-part split.
        colHiddenId.Name = "colId" : colHiddenId.Visible = False

        ' Όνομα (FillWeight = 18)
        Dim colName As New DataGridViewTextBoxColumn()
        colName.Name = "colName" : colName.HeaderText = "Όνομα" : colName.FillWeight = 18

        ' Ιστοσελίδα (FillWeight = 30, πολύ ευρύ)
        Dim colWebsite As New DataGridViewTextBoxColumn()
        colWebsite.Name = "colWebsite" : colWebsite.HeaderText = "Ιστοσελίδα" : colWebsite.FillWeight = 30

        ' Όνομα χρήστη (FillWeight = 20)
        Dim colUsername As New DataGridViewTextBoxColumn()
        colUsername.Name = "colUsername" : colUsername.HeaderText = "Όνομα χρήστη" : colUsername.FillWeight = 20

        ' Κωδικός (FillWeight = 12)
        Dim colPassword As New DataGridViewTextBoxColumn()
        colPassword.Name = "colPassword" : colPassword.HeaderText = "Κωδικός" : colPassword.FillWeight = 12

        ' Σημειώσεις (FillWeight = 22)
        Dim colNotes As New DataGridViewTextBoxColumn()
        colNotes.Name = "colNotes" : colNotes.HeaderText = "Σημειώσεις" : colNotes.FillWeight = 22

        ' Τελευταία Τροποπ. (FillWeight = 12)
        Dim colDate As New DataGridViewTextBoxColumn()
        ' Columns appear left to right in the order passed to AddRange, which is why the hidden
        ' column sits second, right after the number column.
        colDate.Name = "colDate" : colDate.HeaderText = "Τροποποιήθηκε" : colDate.FillWeight = 12

        ' Προσθήκη στο grid (Α/Α, ID, Title, Url, User, Pass, Notes, Date)
        _grid.Columns.AddRange(colNum, colHiddenId, colName, colWebsite, colUsername, colPassword, colNotes, colDate)
    End Sub


End Class
