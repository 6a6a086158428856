Imports System.IO

Partial Public Class MainForm
    Inherits Form

    ''' <summary>
    ''' Plain double-click opens the account's site. Ctrl+double-click edits the account instead.
    ''' Shift+double-click opens it with forceHttp set.
    ''' </summary>
    Private Sub Grid_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs)

        ' Διπλό κλικ σε οποιοδήποτε κελί ανοίγει την ιστοσελίδα.
        If e.RowIndex < 0 Then Exit Sub
        ' RowIndex is -1 for the header row, which the check above filters out, so indexing Rows
        ' here is always in range.
        Dim row = _grid.Rows(e.RowIndex)
        If row.Tag Is Nothing Then Exit Sub   ' επιλέχθηκε φάκελος — δεν ανοίγει κάτι

        ' ModifierKeys is read when the event fires, so the keys held at the second click decide
        ' the action. Ctrl takes priority over Shift.
        If Control.ModifierKeys.HasFlag(Keys.Control) Then
            ' Ctrl+διπλό κλικ: επεξεργασία αντί για άνοιγμα
            _grid.ClearSelection()
            ' The row is made the only selected row and its third cell becomes CurrentCell, which
            ' also makes it CurrentRow. BtnEdit_Click then acts on the double-clicked row and not
            ' on a previous selection. Index 2 requires the grid to have at least three columns.
            _grid.Rows(e.RowIndex).Selected = True
            _grid.CurrentCell = _grid.Rows(e.RowIndex).Cells(2)
            BtnEdit_Click(sender, e)
        Else
            ' Shift only matters on the open path. Here it becomes the forceHttp argument, the
            ' same flag Grid_KeyDown passes from e.Shift.
            Dim forceHttp = Control.ModifierKeys.HasFlag(Keys.Shift)
            OpenWebsite(DirectCast(row.Tag, VaultEntry), forceHttp)
        End If

    End Sub

    ''' <summary>
    ''' Only Enter is handled. Every other key falls through to the grid's default handling.
    ''' </summary>
    Private Sub Grid_KeyDown(sender As Object, e As KeyEventArgs)

        ' Enter: ανοίγει το site του επιλεγμένου λογαριασμού.
        ' Shift+Enter: το ανοίγει με http αντί για https.
        If e.KeyCode <> Keys.Enter Then Exit Sub
        ' Suppression happens before the row checks, so Enter never reaches the grid's own
        ' handling, even on a folder row or with no current row.
        e.SuppressKeyPress = True

        ' A folder row (Tag Nothing) or an empty grid ends here without opening anything.
        If _grid.CurrentRow Is Nothing OrElse _grid.CurrentRow.Tag Is Nothing Then Exit Sub
        OpenWebsite(DirectCast(_grid.CurrentRow.Tag, VaultEntry), e.Shift)

    End Sub

    ''' <summary>
    ''' Changes the master password in a fixed order. It first verifies the current password by
    ''' loading the vault, then backs up the vault, then saves with the new password. The in-memory
    ''' password changes only after the save succeeds.
    ''' </summary>
    Private Sub MnuChangePassword_Click(sender As Object, e As EventArgs)

        Using dlg As New ChangePasswordForm
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Exit Sub

            ' Επαλήθευση του τρέχοντος κύριου κωδικού.
            Try
                ' The loaded data is discarded. The call only proves that the typed current
                ' password decrypts the vault file.
                VaultService.LoadVault(dlg.CurrentPassword, Nothing)
            Catch ex As System.Security.Cryptography.CryptographicException
                MessageBox.Show(
                    "Ο τρέχων κύριος κωδικός είναι λάθος.",
                    "Αλλαγή κωδικού", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            Catch ex As Exception
                MessageBox.Show(
                    "Σφάλμα επαλήθευσης: " & ex.Message,
                    "Αλλαγή κωδικού", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try

            ' Στο σημείο αυτό είμαστε βέβαιοι ότι ο τρέχων κωδικός είναι σωστός.
            ' Αποθηκεύουμε τον θόλο με τον νέο κύριο κωδικό.
            Try
                ' The backup is taken before SaveVault rewrites the file under the new key, so the
                ' previous version is kept on disk.
                BackupService.CreateBackup()
                ' The in-memory lists are saved as they are, not the data just loaded for
                ' verification. Unsaved changes in memory therefore go into the re-keyed file.
                VaultService.SaveVault(dlg.NewPassword, _entries, _deleted, _vaultFolders, _deletedFolders, Nothing)
                ' Assigned only after SaveVault returns. If the save throws, _masterPassword keeps
                ' the old value.
                _masterPassword = dlg.NewPassword
                SetStatus("Ο κύριος κωδικός άλλαξε.")
                MessageBox.Show(
                    "Ο κύριος κωδικός άλλαξε επιτυχώς.",
                    "Αλλαγή κωδικού", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                MessageBox.Show(
                    "Σφάλμα αποθήκευσης: " & ex.Message,
                    "Αλλαγή κωδικού", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Opens the trash only while the vault is unlocked.
    ''' </summary>
    Private Sub MnuTrash_Click(sender As Object, e As EventArgs)

        If _masterPassword = "" Then
            MessageBox.Show(
                "Ο θόλος είναι κλειδωμένος.",
                "Κάδος ανακύκλωσης", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' Το TrashForm μπορεί να αλλάξει τόσο την _deleted όσο και
        ' την _entries (Επαναφορά). Περνάμε ένα callback αποθήκευσης
        ' που καλείται από τους handlers των κουμπιών του.
        Using dlg As New TrashForm(_entries, _deleted, _vaultFolders, _deletedFolders, AddressOf SaveAndRefresh)
            ' ShowDialog's result is ignored. Saving happens through the SaveAndRefresh callback
            ' while the dialog is open.
            dlg.ShowDialog(Me)
        End Using

        ' The grid is refreshed after the dialog closes in every case, because the shared lists
        ' may have changed even if no callback ran.
        RefreshGrid()

    End Sub

    ''' <summary>
    ''' Builds eight actions, create or delete, for the menu or startup location, for the current
    ''' user or all users. Each pairs a switch string with the matching Do* call and hands both to
    ''' ExecShortcut. ShortcutsForm receives only the lambdas.
    ''' </summary>
    Private Sub MnuShortcuts_Click(sender As Object, e As EventArgs)

        Using dlg As New ShortcutsForm(Sub() ExecShortcut("--shortcut-create-menu-current", Sub() DoCreateMenuShortcut(False)),
                                       Sub() ExecShortcut("--shortcut-create-menu-all", Sub() DoCreateMenuShortcut(True)),
                                       Sub() ExecShortcut("--shortcut-create-startup-current", Sub() DoCreateStartupShortcut(False)),
                                       Sub() ExecShortcut("--shortcut-create-startup-all", Sub() DoCreateStartupShortcut(True)),
                                       Sub() ExecShortcut("--shortcut-delete-menu-current", Sub() DoDeleteMenuShortcut(False)),
                                       Sub() ExecShortcut("--shortcut-delete-menu-all", Sub() DoDeleteMenuShortcut(True)),
                                       Sub() ExecShortcut("--shortcut-delete-startup-current", Sub() DoDeleteStartupShortcut(False)),
                                       Sub() ExecShortcut("--shortcut-delete-startup-all", Sub() DoDeleteStartupShortcut(True)))
            dlg.ShowDialog(Me)
        End Using
        ' Reached however the dialog was closed, so the activity timestamp always moves to the
        ' close time.
        _lastActivity = Date.Now

    End Sub

    ' ── Συντομεύσεις μενού Έναρξη / εκκίνησης (αρχεία .url, χωρίς COM) ─────

    Private Const ShortcutFileName As String = "fenriZa.url"

    ''' <summary>
    ''' Runs the action here, except an all-users action ("-all" switch) on Windows without
    ''' administrator rights: the program is then started again elevated with the switch, so the
    ''' elevated copy runs the same action through RunShortcutFromArgs, and its exit code is told.
    ''' </summary>
    Private Sub ExecShortcut(switchArg As String, action As Action)
        If switchArg.EndsWith("-all") AndAlso Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Not IsAdministrator() Then
            Try
                Using p = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo(Application.ExecutablePath, switchArg) With {
                        .Verb = "runas", .UseShellExecute = True})
                    p.WaitForExit()
                    ShortcutMessage(If(p.ExitCode = 0, "Η ενέργεια ολοκληρώθηκε με δικαιώματα διαχειριστή.",
                                                       "Η ενέργεια με δικαιώματα διαχειριστή απέτυχε."),
                                    If(p.ExitCode = 0, MessageBoxIcon.Information, MessageBoxIcon.Warning))
                End Using
            Catch ex As Exception
                ShortcutMessage("Δεν ήταν δυνατή η εκτέλεση με δικαιώματα διαχειριστή: " & ex.Message, MessageBoxIcon.Error)
            End Try
            Return
        End If
        action()
    End Sub

    Private Shared Function IsAdministrator() As Boolean
        Try
            Return New Security.Principal.WindowsPrincipal(Security.Principal.WindowsIdentity.GetCurrent()).IsInRole(
                Security.Principal.WindowsBuiltInRole.Administrator)
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Runs the Do* action of each --shortcut-* switch; the process exit code is 0 only when all
    ''' of them succeeded, which is what ExecShortcut reads after an elevated run.
    ''' </summary>
    Friend Shared Sub RunShortcutFromArgs(args As String())
        Dim ok = True
        For Each arg In args
            Select Case arg.ToLowerInvariant()
                Case "--shortcut-create-menu-current" : ok = DoCreateMenuShortcut(False) And ok
                Case "--shortcut-create-menu-all" : ok = DoCreateMenuShortcut(True) And ok
                Case "--shortcut-create-startup-current" : ok = DoCreateStartupShortcut(False) And ok
                Case "--shortcut-create-startup-all" : ok = DoCreateStartupShortcut(True) And ok
                Case "--shortcut-delete-menu-current" : ok = DoDeleteMenuShortcut(False) And ok
                Case "--shortcut-delete-menu-all" : ok = DoDeleteMenuShortcut(True) And ok
                Case "--shortcut-delete-startup-current" : ok = DoDeleteStartupShortcut(False) And ok
                Case "--shortcut-delete-startup-all" : ok = DoDeleteStartupShortcut(True) And ok
            End Select
        Next
        Environment.ExitCode = If(ok, 0, 1)
    End Sub

    Friend Shared Function DoCreateMenuShortcut(allUsers As Boolean) As Boolean
        Return CreateShortcut(If(allUsers, Environment.SpecialFolder.CommonPrograms, Environment.SpecialFolder.Programs))
    End Function

    Friend Shared Function DoCreateStartupShortcut(allUsers As Boolean) As Boolean
        Return CreateShortcut(If(allUsers, Environment.SpecialFolder.CommonStartup, Environment.SpecialFolder.Startup))
    End Function

    Friend Shared Function DoDeleteMenuShortcut(allUsers As Boolean) As Boolean
        Return DeleteShortcut(If(allUsers, Environment.SpecialFolder.CommonPrograms, Environment.SpecialFolder.Programs))
    End Function

    Friend Shared Function DoDeleteStartupShortcut(allUsers As Boolean) As Boolean
        Return DeleteShortcut(If(allUsers, Environment.SpecialFolder.CommonStartup, Environment.SpecialFolder.Startup))
    End Function

    ''' <summary>
    ''' fenriZa.url's path in the folder, or Nothing, after telling the user, when the folder has
    ''' no path (no such place, as on Mono/Linux), so no file lands in the working folder.
    ''' </summary>
    Private Shared Function ShortcutTarget(folder As Environment.SpecialFolder) As String
        Dim dir = Environment.GetFolderPath(folder)
        If dir = "" Then
            ShortcutMessage("Η θέση της συντόμευσης δεν είναι διαθέσιμη σε αυτό το σύστημα.", MessageBoxIcon.Warning)
            Return Nothing
        End If
        Return Path.Combine(dir, ShortcutFileName)
    End Function

    ''' <summary>Writes fenriZa.url into the folder.</summary>
    Private Shared Function CreateShortcut(folder As Environment.SpecialFolder) As Boolean
        Dim target = ShortcutTarget(folder)
        If target Is Nothing Then Return False
        Try
            File.WriteAllText(target, ShortcutText())
            ShortcutMessage("Η συντόμευση δημιουργήθηκε: " & target, MessageBoxIcon.Information)
            Return True
        Catch ex As Exception
            ShortcutMessage("Η συντόμευση δεν δημιουργήθηκε: " & ex.Message, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    Private Shared Function DeleteShortcut(folder As Environment.SpecialFolder) As Boolean
        Dim target = ShortcutTarget(folder)
        If target Is Nothing Then Return False
        Try
            If Not File.Exists(target) Then
                ShortcutMessage("Δεν υπάρχει συντόμευση: " & target, MessageBoxIcon.Information)
                Return True
            End If
            File.Delete(target)
            ShortcutMessage("Η συντόμευση διαγράφηκε: " & target, MessageBoxIcon.Information)
            Return True
        Catch ex As Exception
            ShortcutMessage("Η συντόμευση δεν διαγράφηκε: " & ex.Message, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The .url text: the exe as a file: URL and the versioned icon file beside it, written from
    ''' AppIcon when missing (best effort). A .url carries no arguments, so a start-up shortcut
    ''' starts the program like the menu one.
    ''' </summary>
    Private Shared Function ShortcutText() As String
        Dim exe = Application.ExecutablePath
        Dim ico = Path.Combine(Path.GetDirectoryName(exe), IconFileName)
        Try
            If Not File.Exists(ico) Then
                Using fs = File.Create(ico)
                    AppIcon.Save(fs)
                End Using
            End If
        Catch
        End Try
        Return "[InternetShortcut]" & vbCrLf & "URL=" & New Uri(exe).AbsoluteUri & vbCrLf &
               "IconFile=" & ico & vbCrLf & "IconIndex=0" & vbCrLf
    End Function

    ''' <summary>
    ''' Re-writes the shortcuts that already exist, so they point at the current versioned icon.
    ''' Folders that are unavailable or not writable are skipped.
    ''' </summary>
    Private Sub RefreshExistingShortcuts()
        For Each folder In {Environment.SpecialFolder.Programs, Environment.SpecialFolder.CommonPrograms,
                            Environment.SpecialFolder.Startup, Environment.SpecialFolder.CommonStartup}
            Try
                Dim dir = Environment.GetFolderPath(folder)
                If dir = "" Then Continue For
                Dim target = Path.Combine(dir, ShortcutFileName)
                If Not File.Exists(target) Then Continue For
                Dim text = ShortcutText()
                If File.ReadAllText(target) <> text Then File.WriteAllText(target, text)
            Catch
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Shows the message in a box while a window of the program is open; from the command line
    ''' (no window yet) it goes to the console, so a run there never waits on a modal box.
    ''' </summary>
    Private Shared Sub ShortcutMessage(text As String, icon As MessageBoxIcon)
        If Application.OpenForms.Count > 0 Then
            MessageBox.Show(text, "Συντομεύσεις", MessageBoxButtons.OK, icon)
        Else
            Console.WriteLine(text)
        End If
    End Sub

    ' ── Εμφάνιση / απόκρυψη κωδικών πρόσβασης στον πίνακα (Εμφάνισης) ─────

    Private Sub MnuShowPasswords_Click(sender As Object, e As EventArgs)

        ' Reads the item's check state as it is when the handler runs, so the new state decides
        ' whether passwords are being shown or hidden.
        Dim show = _mnuShowPasswords.Checked

        ' Η εμφάνιση όλων των κωδικών αποτελεί ρίσκο ασφαλείας — να επιβεβαιώνεται πρώτα.
        If show AndAlso MessageBox.Show(
                "Θα εμφανιστούν οι κωδικοί πρόσβασης στον πίνακα. Συνέχεια;",
                "Εμφάνιση κωδικών", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) <> DialogResult.Yes Then
            ' On refusal, the check mark is reverted. _showPasswords and the timer stay untouched,
            ' so the grid remains hidden.
            _mnuShowPasswords.Checked = False
            Exit Sub
        End If

        _showPasswords = show

        ' Ο timer απόκρυψης ενεργοποιείται μόνο όταν εμφανίζονται οι κωδικοί
        ' και μόνο αν η αυτόματη απόκρυψη είναι ενεργή στις Ρυθμίσεις χρόνου.
        ' Αλλιώς οι κωδικοί μένουν ορατοί μέχρι να κρυφτούν χειροκίνητα.
        If show AndAlso _settings.HidePasswordsEnabled Then
            ' Minutes are converted to milliseconds, e.g. 5 minutes gives 5 * 60000 = 300000.
            _hidePasswordsTimer.Interval = _settings.HidePasswordsMinutes * 60000
            ' Stop before Start restarts the countdown from zero when the timer was already
            ' running from an earlier show.
            _hidePasswordsTimer.Stop()
            _hidePasswordsTimer.Start()
        Else
            _hidePasswordsTimer.Stop()
        End If

        ' The grid is rebuilt after _showPasswords changes, so the rows reflect the new state.
        RefreshGrid()
        _lastActivity = Date.Now
        If show Then
            SetStatus(If(_settings.HidePasswordsEnabled,
                "Οι κωδικοί εμφανίζονται στον πίνακα.",
                "Οι κωδικοί εμφανίζονται στον πίνακα (χωρίς αυτόματη απόκρυψη)."))
        Else
            SetStatus("Οι κωδικοί είναι κρυφοί στον πίνακα.")
        End If
        ' Called last, after the state, timer and status are all final.
        UpdateShowPassButton()

    End Sub

    ''' <summary>
    ''' Only OK applies changes. Cancel leaves _settings and the saved file as they were.
    ''' </summary>
    Private Sub MnuTimeSettings_Click(sender As Object, e As EventArgs)

        Using dlg As New TimeSettingsForm(_settings)
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Exit Sub

            ' The five values are copied onto the same _settings object the dialog was built from.
            ' The object is then persisted in one SettingsService.Save call.
            _settings.AutoLockEnabled = dlg.AutoLockEnabled
            _settings.AutoLockMinutes = dlg.AutoLockMinutes
            _settings.WarnBeforeLock = dlg.WarnBeforeLock
            _settings.HidePasswordsEnabled = dlg.HidePasswordsEnabled
            _settings.HidePasswordsMinutes = dlg.HidePasswordsMinutes
            SettingsService.Save(_settings)

            ' Επαναφορά της δραστηριότητας ώστε οι ρυθμίσεις να ξεκινήσουν με καθαρή αρχή.
            _lastActivity = Date.Now
            ' Recomputed after _lastActivity is reset, so the displayed countdown starts from the
            ' new settings.
            UpdateCountdown()
            SetStatus("Οι ρυθμίσεις χρόνου αποθηκεύτηκαν.")
        End Using

    End Sub

    ' Εκτυπώνει τα στοιχεία πρόσβασης των καταχωρισμένων λογαριασμών. Τυπώνονται
    ' μόνο εγγραφές με κωδικό. Ανοίγει πρώτα η επιλογή εκτυπωτή και μετά
    ' προεπισκόπηση εκτύπωσης.
    Private Sub MnuPrintPasswords_Click(sender As Object, e As EventArgs)

        If _masterPassword = "" Then
            MessageBox.Show(
                "Ο θόλος είναι κλειδωμένος.",
                "Εκτύπωση", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' Entries with a null or empty password are left out. For example, an 8-entry vault with 3
        ' blank passwords prints 5 rows.
        Dim printable = (From en In _entries Where Not String.IsNullOrEmpty(en.Password)).ToList()
        If printable.Count = 0 Then
            MessageBox.Show(
                "Δεν υπάρχουν εγγραφές με κωδικό πρόσβασης για εκτύπωση.",
                "Εκτύπωση κωδικών", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' The count shown in the warning is the filtered count, not _entries.Count.
        If MessageBox.Show(
                "Θα εκτυπωθούν οι κωδικοί πρόσβασης (" & printable.Count & " εγγραφές) και θα φαίνονται στο χαρτί. Συνέχεια;",
                "Εκτύπωση κωδικών", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) <> DialogResult.Yes Then
            Exit Sub
        End If

        ' One document serves both dialogs. The printer chosen in PrintDialog is kept in the
        ' document's printer settings, which the preview then uses.
        Using doc As New EntryPrintDocument(printable)
            Using pdlg As New PrintDialog
                pdlg.Document = doc
                pdlg.UseEXDialog = True
                ' Exit Sub inside the nested Using blocks still disposes the dialog and the
                ' document. Cancelling the printer choice also skips the activity update at the
                ' end.
                If pdlg.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            End Using
            Using pvw As New PrintPreviewDialog
                pvw.Document = doc
                pvw.Text = "Προεπισκόπηση εκτύπωσης — fenriZa"
                pvw.ShowDialog(Me)
            End Using
        End Using

        _lastActivity = Date.Now

    End Sub

    ' Εκτυπώνει τους λογαριασμούς ως σελιδοδείκτες, χωρίς κωδικούς.
    ' Ανοίγει πρώτα η επιλογή εκτυπωτή και μετά προεπισκόπηση εκτύπωσης.
    Private Sub MnuPrintBookmarks_Click(sender As Object, e As EventArgs)

        If _masterPassword = "" Then
            MessageBox.Show(
                "Ο θόλος είναι κλειδωμένος.",
                "Εκτύπωση", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' Bookmarks need no password, so every entry counts. Only an empty vault stops here.
        If _entries.Count = 0 Then
            MessageBox.Show(
                "Δεν υπάρχουν εγγραφές για εκτύπωση.",
                "Εκτύπωση σελιδοδεικτών", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' The full _entries list is passed, not a filtered copy.
        Using doc As New BookmarkPrintDocument(_entries)
            Using pdlg As New PrintDialog
                pdlg.Document = doc
                pdlg.UseEXDialog = True
                If pdlg.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            End Using
            Using pvw As New PrintPreviewDialog
                pvw.Document = doc
                pvw.Text = "Προεπισκόπηση εκτύπωσης — fenriZa"
                pvw.ShowDialog(Me)
            End Using
        End Using

        _lastActivity = Date.Now

    End Sub

    ' ── Εισαγωγή από άλλον διαχειριστή κωδικών ──────────────────────────

    Private Sub MnuImport_Click(sender As Object, e As EventArgs)
        ' Each import menu item only picks a title, a file filter and a parser. ParseChromeCsv and
        ' ParseBitwardenJson have their own handlers. Several other managers' files share
        ' ParseGenericCsv.
        ImportFromFileWith("Εισαγωγή κωδικών από το Google Chrome",
                           "CSV από το Chrome|*.csv|Όλα τα αρχεία|*.*",
                           AddressOf ImportExport.ParseChromeCsv)
    End Sub

    Private Sub MnuImportFirefox_Click(sender As Object, e As EventArgs)
        ImportFromFileWith("Εισαγωγή κωδικών από το Firefox",
                           "CSV από το Firefox|*.csv|Όλα τα αρχεία|*.*",
                           AddressOf ImportExport.ParseGenericCsv)
    End Sub

    Private Sub MnuImportLastPass_Click(sender As Object, e As EventArgs)
        ImportFromFileWith("Εισαγωγή κωδικών από το LastPass",
                           "CSV από το LastPass|*.csv|Όλα τα αρχεία|*.*",
                           AddressOf ImportExport.ParseGenericCsv)
    End Sub

    Private Sub MnuImportKeePass_Click(sender As Object, e As EventArgs)
        ImportFromFileWith("Εισαγωγή κωδικών από το KeePass",
                           "CSV από το KeePass|*.csv|Όλα τα αρχεία|*.*",
                           AddressOf ImportExport.ParseGenericCsv)
    End Sub

    Private Sub MnuImportGeneric_Click(sender As Object, e As EventArgs)
        ImportFromFileWith("Εισαγωγή κωδικών από γενικό CSV",
                           "CSV|*.csv|Όλα τα αρχεία|*.*",
                           AddressOf ImportExport.ParseGenericCsv)
    End Sub

    Private Sub MnuImportBitwarden_Click(sender As Object, e As EventArgs)
        ImportFromFileWith("Εισαγωγή κωδικών από το Bitwarden (JSON)",
                           "JSON|*.json|Όλα τα αρχεία|*.*",
                           AddressOf ImportExport.ParseBitwardenJson)
    End Sub

    ' Κοινός κορμός εισαγωγής: ζητά αρχείο, το αναλύει, παραλείπει τα
    ' διπλότυπα (με βάση ιστοσελίδα+όνομα χρήστη), αποθηκεύει και εμφανίζει αποτέλεσμα.
    Private Sub ImportFromFileWith(title As String, filter As String,
                                   parser As Func(Of String, List(Of VaultEntry)))

        ' The dialog's Filter puts the format-specific extension first and offers all files as the
        ' second option.
        Dim dlg As New OpenFileDialog With {.Title = title, .Filter = filter}
        If dlg.ShowDialog(Me) <> DialogResult.OK Then Exit Sub

        Dim content As String
        Try
            ' The whole file is read into one string, and the parser receives that text rather
            ' than a path.
            content = File.ReadAllText(dlg.FileName)
        Catch ex As Exception
            MessageBox.Show(
                "Δεν ήταν δυνατό να διαβαστεί το αρχείο: " & ex.Message,
                "Σφάλμα", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        Dim incoming As List(Of VaultEntry)
        Try
            ' Parser exceptions are caught, so a malformed file shows an error and leaves _entries
            ' unchanged.
            incoming = parser(content)
        Catch ex As Exception
            MessageBox.Show(
                "Σφάλμα ανάλυσης του αρχείου: " & ex.Message,
                "Σφάλμα", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        ' A parser returning Nothing is handled the same as an empty result.
        If incoming Is Nothing OrElse incoming.Count = 0 Then
            MessageBox.Show(
                "Δεν βρέθηκαν εγγραφές στο αρχείο.",
                "Εισαγωγή", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' Προσθήκη μόνο εγγραφών που δεν βρίσκονται ήδη στον θόλο.
        Dim added = 0, skipped = 0
        ' The key is compared against _entries as it grows. Repeats inside the same file are
        ' therefore also skipped. Example: three rows where two share site and user and the third
        ' is already in the vault gives added = 1, skipped = 2.
        For Each en In incoming
            Dim key = DuplicateHelper.NormalizeKey(en.Website, en.Username)
            ' Each incoming row rebuilds the key of every existing entry, so the cost grows with
            ' incoming count times vault size.
            If _entries.Any(Function(x) DuplicateHelper.NormalizeKey(x.Website, x.Username) = key) Then
                skipped += 1
            Else
                _entries.Add(en)
                added += 1
            End If
        Next

        ' When nothing was added, the vault is not saved at all.
        If added = 0 Then
            MessageBox.Show(
                "Όλες οι εγγραφές υπάρχουν ήδη (παραλείφθηκαν " & skipped & " διπλότυπα).",
                "Εισαγωγή", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' Saved once after the whole loop, not per entry.
        SaveAndRefresh()
        MessageBox.Show(
            "Εισήχθησαν " & added & " εγγραφές. Παραλείφθηκαν " & skipped & " διπλότυπες.",
            "Εισαγωγή", MessageBoxButtons.OK, MessageBoxIcon.Information)

    End Sub

    ' ── Εξαγωγή στον επιλεγμένο μορφότυπο ───────────────────────────────

    Private Sub MnuExport_Click(sender As Object, e As EventArgs)

        ' SaveFileDialog.FilterIndex is 1-based. FilterIndex 1 preselects the first format in
        ' ExportFileFilter, and DefaultExt "csv" applies when the user types a name without an
        ' extension.
        If _entries.Count = 0 Then
            MessageBox.Show("Δεν υπάρχουν εγγραφές για εξαγωγή.",
                            "Εξαγωγή", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Dim dlg As New SaveFileDialog With {
            .Title = "Εξαγωγή κωδικών", .Filter = ImportExport.ExportFileFilter(),
            .FilterIndex = 1, .DefaultExt = "csv", .AddExtension = True}

        If dlg.ShowDialog(Me) <> DialogResult.OK Then Exit Sub

        ' The format comes from the filter the user left selected, not from the extension typed in
        ' the name.
        Dim selectedFormat As ExportFormat = ImportExport.FormatFromFilterIndex(dlg.FilterIndex)
        ' The confirmation comes after the path is chosen but before anything is written, so "No"
        ' leaves the disk untouched.
        Dim filePath = EnsureExtension(dlg.FileName, selectedFormat)

        If MessageBox.Show(
                "Το εξαγόμενο αρχείο θα περιέχει τους κωδικούς πρόσβασης σε απλό κείμενο. Συνέχεια;",
                "Εξαγωγή", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) <> DialogResult.Yes Then Exit Sub

        Try
            ImportExport.ExportToFile(_entries, filePath, selectedFormat)
            SetStatus("Η εξαγωγή ολοκληρώθηκε: " & filePath)
        Catch ex As Exception
            MessageBox.Show(
                "Σφάλμα εξαγωγής: " & ex.Message,
                "Σφάλμα", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ' Κοινό βοηθητικό εξαγωγής στον δοσμένο μορφότυπο (ανεξαρτήτως ενέργειας menu).
    Friend Sub ExportWithFormat(format As ExportFormat)

        ' Callable from elsewhere in the assembly. Unlike MnuExport_Click, the format is fixed by
        ' the caller, so the dialog offers only that one extension.
        If _entries.Count = 0 Then
            MessageBox.Show("Δεν υπάρχουν εγγραφές για εξαγωγή.",
                            "Εξαγωγή", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Dim ext As String
        ' This mapping must match EnsureExtension. Case Else sends every remaining format to .csv.
        Select Case format
            Case ExportFormat.Xlsx
                ext = ".xlsx"
            Case ExportFormat.Xls
                ext = ".xls"
            Case ExportFormat.Xml
                ext = ".xml"
            Case ExportFormat.Txt
                ext = ".txt"
            Case ExportFormat.Bitwarden
                ext = ".json"
            Case Else
                ext = ".csv"
        End Select

        ' The suggested name is "passwords" plus the extension, e.g. "passwords.xlsx" for
        ' ExportFormat.Xlsx.
        Dim dlg As New SaveFileDialog With {
            .Title = "Εξαγωγή κωδικών", .Filter = "Αρχείο *" & ext & "|*" & ext,
            .DefaultExt = ext, .AddExtension = True, .FileName = "passwords" & ext}

        If dlg.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
        Dim filePath = EnsureExtension(dlg.FileName, format)

        If MessageBox.Show(
                "Το εξαγόμενο αρχείο θα περιέχει τους κωδικούς πρόσβασης σε απλό κείμενο. Συνέχεια;",
                "Εξαγωγή", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) <> DialogResult.Yes Then Exit Sub

        Try
            ImportExport.ExportToFile(_entries, filePath, format)
            SetStatus("Η εξαγωγή ολοκληρώθηκε: " & filePath)
        Catch ex As Exception
            MessageBox.Show(
                "Σφάλμα εξαγωγής: " & ex.Message,
                "Σφάλμα", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ' Τα στοιχεία του drop-down «Εξαγωγή κωδικών»: το καθένα δίνει τον μορφότυπό του.
    Private Sub ExportPasswords()
        ExportWithFormat(ExportFormat.Csv)
    End Sub

    Private Sub ExportPasswordsFirefox()
        ExportWithFormat(ExportFormat.Firefox)
    End Sub

    Private Sub ExportPasswordsLastPass()
        ExportWithFormat(ExportFormat.LastPass)
    End Sub

    Private Sub ExportPasswordsBitwarden()
        ExportWithFormat(ExportFormat.Bitwarden)
    End Sub

    Private Sub ExportPasswordsKeePass()
        ExportWithFormat(ExportFormat.KeePass)
    End Sub

    Private Sub ExportPasswordsXlsx()
        ExportWithFormat(ExportFormat.Xlsx)
    End Sub

    Private Sub ExportPasswordsXls()
        ExportWithFormat(ExportFormat.Xls)
    End Sub

    Private Sub ExportPasswordsXml()
        ExportWithFormat(ExportFormat.Xml)
    End Sub

    Private Sub ExportPasswordsTxt()
        ExportWithFormat(ExportFormat.Txt)
    End Sub

    ''' <summary>
    ''' While the dialog is open it can copy entries into the live vault through callbacks. On OK
    ''' with a backup path, the vault is reloaded from disk and replaces all in-memory lists.
    ''' </summary>
    Private Sub MnuBackups_Click(sender As Object, e As EventArgs)

        If _masterPassword = "" Then
            MessageBox.Show(
                "Ο θόλος είναι κλειδωμένος.",
                "Αντίγραφα ασφαλείας", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Using dlg As New BackupManagerForm
            ' Ένα άμεσο callback, ώστε ο χρήστης να μπορεί να αντιγράψει εγγραφές
            ' από ένα αντίγραφο ασφαλείας ενώ το dialog παραμένει ανοιχτό.
            dlg.CopyToVault = AddressOf AddEntriesToVault
            ' Εκθέτει την τρέχουσα λίστα φακέλων, ώστε τα αντίγραφα να δείχνουν σε ποιους φακέλους υπάρχουν ήδη οι εγγραφές.
            dlg.CurrentFolders = AddressOf GetCurrentFolders
            ' A restore needs both an OK result and a selected path. Copying through CopyToVault
            ' alone doesn't reach the reload below.
            If dlg.ShowDialog(Me) <> DialogResult.OK OrElse dlg.SelectedBackupPath Is Nothing Then Exit Sub

            ' Επαναφορά από αντίγραφο: το BackupManagerForm έχει ήδη επαναφέρει
            ' το αρχείο του θόλου στο δίσκο. Φορτώνουμε τον θόλο με
            ' τον κωδικό επαναφοράς και τον αντικαθιστούμε στη μνήμη.
            _masterPassword = dlg.RestorePassword

            Try
                Dim data = VaultService.LoadVault(_masterPassword, Nothing)
                _entries = data.Entries
                _deleted = data.Deleted
                ' Null folder lists from older data become empty lists so later code can iterate
                ' them.
                _vaultFolders = If(data.Folders, New List(Of String))
                _deletedFolders = If(data.DeletedFolders, New List(Of DeletedFolder))
                RefreshGrid()
                SetStatus("Η επαναφορά ολοκληρώθηκε.")
                MessageBox.Show(
                    "Η επαναφορά ολοκληρώθηκε.",
                    "Επαναφορά", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                MessageBox.Show(
                    "Η επαναφορά έγινε αλλά ο θόλος δεν μπόρεσε να φορτωθεί: " & ex.Message,
                    "Επαναφορά", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Exposes GetFolderList as a function delegate for BackupManagerForm.CurrentFolders.
    ''' </summary>
    Private Function GetCurrentFolders() As List(Of String)
        Return GetFolderList()
    End Function

    ''' <summary>
    ''' Called by BackupManagerForm while it stays open. It merges the given entries into _entries,
    ''' saves at once with the current master password, and returns the merge result to the dialog.
    ''' </summary>
    Private Function AddEntriesToVault(entries As List(Of VaultEntry)) As MergeResult

        Dim result As New MergeResult
        ' A null or empty list returns an empty MergeResult without touching or saving the vault.
        If entries Is Nothing OrElse entries.Count = 0 Then Return result
        ' MergeEntries works on the live _entries list, so merged entries stay in memory even if
        ' the save below throws. The result is returned in both cases.
        result = DuplicateHelper.MergeEntries(entries, _entries, Me)
        ' A lock during the merge's prompts emptied the vault in memory: nothing is saved, and the
        ' viewer reports the restore as failed.
        If _masterPassword = "" Then Return Nothing

        Try
            VaultService.SaveVault(_masterPassword, _entries, _deleted, _vaultFolders, _deletedFolders, Nothing)
            RefreshGrid()
            SetStatus(DuplicateHelper.ReportText(result))
        Catch ex As Exception
            MessageBox.Show("Σφάλμα αντιγραφής εγγραφών: " & ex.Message,
                            "Σφάλμα", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return result

    End Function

    ' Εξασφαλίζει την επέκταση του αρχείου ανάλογα με τον επιλεγμένο μορφότυπο.
    Private Shared Function EnsureExtension(filePath As String, format As ExportFormat) As String
        Dim ext As String
        Select Case format
            Case ExportFormat.Xlsx
                ext = ".xlsx"
            Case ExportFormat.Xls
                ext = ".xls"
            Case ExportFormat.Xml
                ext = ".xml"
            Case ExportFormat.Txt
                ext = ".txt"
            Case ExportFormat.Bitwarden
                ext = ".json"
            Case Else
                ext = ".csv"
        End Select
        If String.IsNullOrEmpty(Path.GetExtension(filePath)) Then
            filePath &= ext
        End If
        Return filePath
    End Function

End Class
