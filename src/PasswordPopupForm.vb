''' <summary>
''' Shows a borderless, always-on-top list of vault entries in the bottom-right corner of the
''' primary screen and narrows it on each keystroke in the search box. Double-click, Enter or the
''' context menu copy a username or password to the clipboard, and can open the entry's website
''' through callbacks supplied by the owner, which do the real work beyond the clipboard. The list
''' is owner-drawn from theme colours captured once at construction. Losing activation or pressing
''' Escape closes the popup, and actions that open a site or copy from the list close it 800 ms
''' after showing feedback.
''' </summary>
Public Class PasswordPopupForm

    ''' <summary>
    ''' The caller's list itself, not a copy; every search re-reads it, so it must not be changed
    ''' while the popup is open.
    ''' </summary>
    Private ReadOnly _entries As List(Of VaultEntry)
    ''' <summary>
    ''' The rows currently shown, in the same order as the list box items, rebuilt from scratch by
    ''' every filter pass.
    ''' </summary>
    Private ReadOnly _filtered As New List(Of VaultEntry)
    Private ReadOnly _notifyIcon As NotifyIcon
    Private ReadOnly _onPasswordCopied As Action(Of String)
    Private ReadOnly _onUsernameCopied As Action(Of String)
    Private ReadOnly _onWebsiteOpen As Action(Of String, Boolean)
    Private ReadOnly _onPasswordDirectCopied As Action(Of String)
    ''' <summary>
    ''' Set while the context menu is showing so that the Deactivate handler leaves the popup open
    ''' during that time.
    ''' </summary>
    Private _contextMenuOpen As Boolean = False

    ''' <summary>
    ''' Attaches no key, deactivate or list handlers, does not position the form and loads no rows,
    ''' and with all callbacks Nothing every ?.Invoke below is skipped.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        _entries = New List(Of VaultEntry)()
        _notifyIcon = Nothing
        _onPasswordCopied = Nothing
        _onUsernameCopied = Nothing
        _onWebsiteOpen = Nothing
        _onPasswordDirectCopied = Nothing
        ApplyThemeColours()
    End Sub

    Public Sub New(entries As List(Of VaultEntry),
                   notifyIcon As NotifyIcon,
                   onPasswordCopied As Action(Of String),
                   onUsernameCopied As Action(Of String),
                   onWebsiteOpen As Action(Of String, Boolean),
                   onPasswordDirectCopied As Action(Of String))
        InitializeComponent()

        _entries = entries
        _notifyIcon = notifyIcon
        _onPasswordCopied = onPasswordCopied
        _onUsernameCopied = onUsernameCopied
        _onWebsiteOpen = onWebsiteOpen
        _onPasswordDirectCopied = onPasswordDirectCopied

        ApplyThemeColours()

        ' Key handlers για search
        AddHandler Me.KeyDown, Sub(s, e)
                                   ' KeyPreview is on, so Escape reaches the form even while the
                                   ' search box has focus.
                                   If e.KeyCode = Keys.Escape Then Me.Close()
                               End Sub

        ' Any loss of activation closes the popup, except while the context menu is open.
        AddHandler Me.Deactivate, Sub(s, e)
                                      If Not _contextMenuOpen Then Me.Close()
                                  End Sub

        ' ListBox custom drawing
        AddHandler _lstResults.DrawItem, AddressOf LstResults_DrawItem
        AddHandler _lstResults.MeasureItem, AddressOf LstResults_MeasureItem
        AddHandler _lstResults.MouseDoubleClick, AddressOf LstResults_MouseDoubleClick

        AddHandler _lstResults.KeyDown, Sub(s, ke)
                                            ' Enter only acts when the list has focus; Enter in
                                            ' the search box does nothing here.
                                            If ke.KeyCode = Keys.Enter Then CopySelectedPassword()
                                        End Sub

        AddHandler _lstResults.MouseUp, Sub(s, mev)
                                            ' Right-click moves the selection to the row under the
                                            ' pointer, so the menu items act on that row rather
                                            ' than on a stale selection; IndexFromPoint gives -1
                                            ' over empty space, which leaves the selection as it
                                            ' was.
                                            If mev.Button = MouseButtons.Right Then
                                                Dim idx = _lstResults.IndexFromPoint(mev.Location)
                                                If idx >= 0 AndAlso idx < _lstResults.Items.Count Then
                                                    _lstResults.SelectedIndex = idx
                                                End If
                                            End If
                                        End Sub

        ' Uses the designer size (380×460) that InitializeComponent has already set.
        PositionNearTray()
        LoadAll()

        ' Focus search μετά το show
        AddHandler Me.Shown, Sub(s, ev) _txtSearch.Focus()
    End Sub

    ' ── Theme ──────────────────────────────────────────────────────────
    Private _popupAccent As Color
    Private _popupBgColor As Color
    Private _popupBorderColor As Color
    Private _popupTextPrimary As Color
    Private _popupTextSecondary As Color
    Private _popupSelected As Color

    Private Sub ApplyThemeColours()
        ' Colours are read once, so this instance keeps them even if the theme changes while it is
        ' open.
        Dim c As ThemeColors = ThemeManager.GetColors()
        _popupAccent = c.Accent
        _popupBgColor = c.PopupBack
        _popupBorderColor = c.PopupBorder
        _popupTextPrimary = c.ControlFore
        _popupTextSecondary = c.SecondaryFore
        _popupSelected = c.PopupSelected

        Me.BackColor = _popupBgColor
        searchPanel.BackColor = _popupBgColor
        ' The panel fills the form with padding 1 on the left, right and bottom, so its border
        ' colour shows as a one-pixel frame around the children.
        borderPanel.BackColor = _popupBorderColor
        _lstResults.BackColor = _popupBgColor
        _lstResults.ForeColor = _popupTextPrimary
        _lblFeedback.ForeColor = _popupAccent
    End Sub

    Private Sub PasswordPopupForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Opening and Closed bracket the menu's lifetime, and _contextMenuOpen follows it for the
        ' Deactivate check.
        AddHandler ctxMenu.Opening, Sub(s, ce) _contextMenuOpen = True
        AddHandler ctxMenu.Closed, Sub(s, ce) _contextMenuOpen = False
        ControlHoverHelper.ApplyHover(Me)

    End Sub

    Private Sub PositionNearTray()
        ' Τοποθέτηση κοντά στο tray icon (κάτω δεξιά)
        Dim wa = Screen.PrimaryScreen.WorkingArea
        ' Sits 12 px inside the working area, which leaves out the taskbar; for example, a
        ' 1920×1040 working area gives (1920-380-12, 1040-460-12) = (1528, 568).
        Me.Location = New Point(
            wa.Right - Me.Width - 12,
            wa.Bottom - Me.Height - 12)
    End Sub

    Private Sub LoadAll()
        _filtered.Clear()
        _filtered.AddRange(_entries)
        RefreshList()
    End Sub

    Private Sub _txtSearch_TextChanged(sender As Object, e As EventArgs) Handles _txtSearch.TextChanged
        ' A case-insensitive substring match on the trimmed text; for example "  GMail " becomes
        ' "gmail" and matches a website "mail.gmail.com".
        Dim q = _txtSearch.Text.Trim().ToLowerInvariant()
        _filtered.Clear()

        ' An empty or all-space query restores every entry in its original order.
        If q = "" Then
            _filtered.AddRange(_entries)
        Else
            For Each entry In _entries
                ' Name, Website, Username and Notes are searched, null fields are skipped, and
                ' Password is never matched.
                If (entry.Name IsNot Nothing AndAlso entry.Name.ToLowerInvariant().Contains(q)) OrElse
                   (entry.Website IsNot Nothing AndAlso entry.Website.ToLowerInvariant().Contains(q)) OrElse
                   (entry.Username IsNot Nothing AndAlso entry.Username.ToLowerInvariant().Contains(q)) OrElse
                   (entry.Notes IsNot Nothing AndAlso entry.Notes.ToLowerInvariant().Contains(q)) Then
                    _filtered.Add(entry)
                End If
            Next
        End If

        RefreshList()
    End Sub

    Private Sub RefreshList()
        ' Clearing the items also drops the selection, so every keystroke leaves nothing selected.
        _lstResults.Items.Clear()
        For Each entry In _filtered
            _lstResults.Items.Add(entry)
        Next
        ' An empty list disables the menu, and the handlers also check SelectedIndex in case the
        ' menu is reached with nothing selected.
        If _lstResults.ContextMenuStrip IsNot Nothing Then _lstResults.ContextMenuStrip.Enabled = _lstResults.Items.Count > 0
    End Sub

    ' Owner-draw για custom rendering
    Private Sub LstResults_MeasureItem(sender As Object, e As MeasureItemEventArgs)
        ' Every row gets a fixed 70 px so it can hold the four text lines DrawItem places at
        ' offsets 4, 21, 37 and 51.
        e.ItemHeight = 70  ' Taller για να χωράει website
    End Sub

    Private Sub LstResults_DrawItem(sender As Object, e As DrawItemEventArgs)
        ' DrawItem can fire with index -1, for example on an empty list, and Items must not be
        ' indexed then.
        If e.Index < 0 Then Return

        e.DrawBackground()

        Dim entry = DirectCast(_lstResults.Items(e.Index), VaultEntry)
        Dim isSelected = (e.State And DrawItemState.Selected) = DrawItemState.Selected

        ' Background
        Dim bgColor = If(isSelected, _popupSelected, _popupBgColor)
        ' Painting over the default background replaces the system highlight with the theme's
        ' selected colour.
        Using brush As New SolidBrush(bgColor)
            e.Graphics.FillRectangle(brush, e.Bounds)
        End Using

        ' Content
        Dim x = e.Bounds.X + 12
        Dim y = e.Bounds.Y + 4

        ' Truncate text safely
        Dim name = If(entry.Name, "")
        Dim username = If(entry.Username, "")
        Dim website = If(entry.Website, "")
        Dim notes = If(entry.Notes, "")

        ' Long notes become their first 57 characters plus an ellipsis; a 75-character note is
        ' drawn as 58 characters.
        If notes.Length > 60 Then notes = notes.Substring(0, 57) & "…"

        ' Fonts
        Using fontName As New Font("Segoe UI", 11, FontStyle.Bold),
            fontUser As New Font("Segoe UI", 10),
            fontSite As New Font("Segoe UI", 9, FontStyle.Bold),
            fontNotes As New Font("Segoe UI", 9)

            ' Brushes
            Using textBrush As New SolidBrush(_popupTextPrimary),
                accentBrush As New SolidBrush(_popupAccent),
                secondaryBrush As New SolidBrush(_popupTextSecondary)

                ' Draw name
                e.Graphics.DrawString(name, fontName, textBrush, x, y)

                ' Draw username
                e.Graphics.DrawString(username, fontUser, accentBrush, x, y + 17)

                ' Draw website
                e.Graphics.DrawString(website, fontSite, secondaryBrush, x, y + 33)

                ' Draw notes
                e.Graphics.DrawString(notes, fontNotes, secondaryBrush, x, y + 47)
            End Using
        End Using

        ' Focus rectangle
        If isSelected Then
            ' A 2 px pen on the bounds shrunk by 1 keeps the right and bottom edges inside the
            ' row.
            Using pen As New Pen(_popupAccent, 2)
                e.Graphics.DrawRectangle(pen, e.Bounds.X, e.Bounds.Y, e.Bounds.Width - 1, e.Bounds.Height - 1)
            End Using
        End If

        e.DrawFocusRectangle()
    End Sub

    Private Sub LstResults_MouseDoubleClick(sender As Object, e As MouseEventArgs)
        CopySelectedPassword()
    End Sub

    ''' <summary>
    ''' Copies the username when there is one, otherwise the password, yet hands any password to
    ''' _onPasswordCopied either way. It then opens the website if present and closes after 800 ms.
    ''' When both fields are empty it does nothing and the popup stays open. When the clipboard
    ''' cannot be written it says so and goes no further.
    ''' </summary>
    Private Sub CopySelectedPassword()
        If _lstResults.SelectedIndex < 0 Then Return

        Dim entry = TryCast(_lstResults.SelectedItem, VaultEntry)
        If entry Is Nothing Then Return

        Dim hasUser = Not String.IsNullOrEmpty(entry.Username)
        Dim hasPass = Not String.IsNullOrEmpty(entry.Password)

        If hasUser OrElse hasPass Then
            ' Αν υπάρχει username, αντίγραψε αυτό
            If hasUser Then
                Try
                    ' A clipboard failure is told, and the password callback, website and feedback
                    ' below do not run.
                    Clipboard.SetText(entry.Username)
                    _notifyIcon?.ShowBalloonTip(30000, "fenriZa", "Το όνομα χρήστη αντιγράφηκε. Κλικ στο μπαλόνι για κωδικό.", ToolTipIcon.Info)
                    _onUsernameCopied?.Invoke(entry.Username)
                Catch
                    MessageBox.Show("Αδυναμία αντιγραφής στο πρόχειρο.", "Σφάλμα", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return
                End Try
            Else
                ' Αν δεν υπάρχει username, αντίγραψε απευθείας κωδικό
                Try
                    Clipboard.SetText(entry.Password)
                    _notifyIcon?.ShowBalloonTip(5000, "fenriZa", "Ο κωδικός αντιγράφηκε. Θα διαγραφεί από το πρόχειρο σε 30 δευτερόλεπτα.", ToolTipIcon.Info)
                Catch
                    MessageBox.Show("Αδυναμία αντιγραφής στο πρόχειρο.", "Σφάλμα", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return
                End Try
            End If

            ' Καταχώρηση password
            If hasPass Then _onPasswordCopied?.Invoke(entry.Password)

            ' Άνοιγμα ιστοσελίδας αν υπάρχει
            If Not String.IsNullOrWhiteSpace(entry.Website) Then
                ' Shift is read at the moment of the double-click or Enter, and holding it selects
                ' private browsing.
                Dim isIncognito = Control.ModifierKeys.HasFlag(Keys.Shift)
                _onWebsiteOpen?.Invoke(entry.Website, isIncognito)
            End If

            ' Feedback
            _lblFeedback.Text = "Αντιγράφηκε!"
            _lblFeedback.Height = 28
            _lblFeedback.Visible = True
            _lblFeedback.BringToFront()

            ' A Forms timer ticks on the UI thread, so it can close the form directly; it stops
            ' and disposes itself first so it fires only once.
            Dim t = New Timer With {.Interval = 800}
            AddHandler t.Tick, Sub(s, ev)
                                   Dim tmr = DirectCast(s, Timer)
                                   tmr.Stop()
                                   tmr.Dispose()
                                   Me.Close()
                               End Sub
            t.Start()
        End If
    End Sub

    ' Context Menu Handlers
    Private Sub mnuCopyUser_Click(sender As Object, e As EventArgs) Handles mnuCopyUser.Click
        If _lstResults.SelectedIndex < 0 Then Return
        Dim entry = DirectCast(_lstResults.SelectedItem, VaultEntry)
        If entry IsNot Nothing Then CopyUsername(entry)
    End Sub

    ''' <summary>
    ''' Besides the username it also passes any password to _onPasswordCopied, like the double-click
    ''' path, but it does not close the popup.
    ''' </summary>
    Private Sub CopyUsername(entry As VaultEntry)
        If Not String.IsNullOrEmpty(entry.Username) Then
            Try
                Clipboard.SetText(entry.Username)
                _onUsernameCopied?.Invoke(entry.Username)
                If Not String.IsNullOrEmpty(entry.Password) Then
                    _onPasswordCopied?.Invoke(entry.Password)
                End If
                _notifyIcon?.ShowBalloonTip(30000, "fenriZa", "Το όνομα χρήστη αντιγράφηκε. Κλικ στο μπαλόνι για κωδικό.", ToolTipIcon.Info)
                _lblFeedback.Text = "Όνομα χρήστη αντιγράφηκε!"
                _lblFeedback.Height = 28
                _lblFeedback.Visible = True
                _lblFeedback.BringToFront()
            Catch : End Try
        End If
    End Sub

    ''' <summary>
    ''' Reports through _onPasswordDirectCopied rather than _onPasswordCopied, keeping a direct
    ''' password copy apart from one that follows a username, and leaves the popup open.
    ''' </summary>
    Private Sub mnuCopyPass_Click(sender As Object, e As EventArgs) Handles mnuCopyPass.Click
        If _lstResults.SelectedIndex < 0 Then Return
        Dim entry = TryCast(_lstResults.SelectedItem, VaultEntry)
        If entry IsNot Nothing AndAlso Not String.IsNullOrEmpty(entry.Password) Then
            Try
                Clipboard.SetText(entry.Password)
                _onPasswordDirectCopied?.Invoke(entry.Password)
                _notifyIcon?.ShowBalloonTip(5000, "fenriZa", "Ο κωδικός αντιγράφηκε. Θα διαγραφεί από το πρόχειρο σε 30 δευτερόλεπτα.", ToolTipIcon.Info)
                _lblFeedback.Text = "Κωδικός αντιγράφηκε!"
                _lblFeedback.Height = 28
                _lblFeedback.Visible = True
                _lblFeedback.BringToFront()
            Catch : End Try
        End If
    End Sub

    Private Sub mnuOpenNewTab_Click(sender As Object, e As EventArgs) Handles mnuOpenNewTab.Click
        If _lstResults.SelectedIndex < 0 Then Return
        Dim entry = DirectCast(_lstResults.SelectedItem, VaultEntry)
        If entry IsNot Nothing Then
            ' CopyUsername sets its own feedback text, which the lines below then overwrite.
            If Not String.IsNullOrEmpty(entry.Username) Then CopyUsername(entry)
            If Not String.IsNullOrWhiteSpace(entry.Website) Then
                ' False asks the owner for a normal window; the incognito handler passes True.
                _onWebsiteOpen?.Invoke(entry.Website, False)
            End If
            ' The popup closes 800 ms after this even when there is no website, so only the
            ' username copy may have happened.
            _lblFeedback.Text = "Ανοίχτηκε σε νέα καρτέλα!"
            _lblFeedback.Height = 28
            _lblFeedback.Visible = True
            _lblFeedback.BringToFront()
            Dim t = New Timer With {.Interval = 800}
            AddHandler t.Tick, Sub(s, ev)
                                   Dim tmr = DirectCast(s, Timer)
                                   tmr.Stop()
                                   tmr.Dispose()
                                   Me.Close()
                               End Sub
            t.Start()
        End If
    End Sub

    Private Sub mnuOpenIncognito_Click(sender As Object, e As EventArgs) Handles mnuOpenIncognito.Click
        If _lstResults.SelectedIndex < 0 Then Return
        Dim entry = DirectCast(_lstResults.SelectedItem, VaultEntry)
        If entry IsNot Nothing Then
            ' Same sequence as the new-tab handler, but it passes True for private browsing.
            If Not String.IsNullOrEmpty(entry.Username) Then CopyUsername(entry)
            If Not String.IsNullOrWhiteSpace(entry.Website) Then
                _onWebsiteOpen?.Invoke(entry.Website, True)
            End If
            _lblFeedback.Text = "Ανοίχτηκε σε ανώνυμη περιήγηση!"
            _lblFeedback.Height = 28
            _lblFeedback.Visible = True
            _lblFeedback.BringToFront()
            Dim t = New Timer With {.Interval = 800}
            AddHandler t.Tick, Sub(s, ev)
                                   Dim tmr = DirectCast(s, Timer)
                                   tmr.Stop()
                                   tmr.Dispose()
                                   Me.Close()
                               End Sub
            t.Start()
        End If
    End Sub

    ' Border painting
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        ' Draws a one-pixel frame along the form's own edges, inset by 1 so the right and bottom
        ' lines fall inside the client area.
        MyBase.OnPaint(e)
        Using pen As New Pen(_popupBorderColor, 1)
            e.Graphics.DrawRectangle(pen, 0, 0, Me.Width - 1, Me.Height - 1)
        End Using
    End Sub

End Class
