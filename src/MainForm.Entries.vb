Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form


    ' ── Delete selected folders ────────────────────────────────────────
    Private Sub DeleteFolders(paths As List(Of String), Optional mode As Integer = 1)
        ' Mode 1 moves the folders' entries to the recycle bin. Any other mode keeps the entries
        ' in the vault and clears their Folder, and mode 2 words the prompt for that case.
        If paths Is Nothing OrElse paths.Count = 0 Then Return
        ' This first pass only counts, so the prompt can report what will be affected before
        ' anything changes. An entry matches when its folder equals the path or lies below it: for
        ' "Work", the folders "work" and "Work/Mail" match, but "Workshop" does not, because of
        ' the "/" suffix.
        Dim entryCount = 0
        Dim affectedSubFolders As New List(Of String)
        For Each p In paths
            For Each ent In _entries
                Dim fl = If(ent.Folder, "")
                If String.Equals(fl, p, StringComparison.OrdinalIgnoreCase) OrElse fl.StartsWith(p & "/", StringComparison.OrdinalIgnoreCase) Then
                    entryCount += 1
                End If
            Next
            ' Collects the descendant folders for the prompt's subfolder count. The folder itself
            ' is not included.
            For Each fd In _vaultFolders
                If fd.StartsWith(p & "/", StringComparison.OrdinalIgnoreCase) Then
                    affectedSubFolders.Add(fd)
                End If
            Next
        Next
        ' One path and several paths get different wording. The entry line and the subfolder line
        ' are added only when their counts are non-zero.
        Dim msg As String
        If paths.Count = 1 Then
            msg = $"Ο φάκελος «{paths(0)}» θα μεταφερθεί στον κάδο ανακύκλωσης."
            If mode = 1 AndAlso entryCount > 0 Then msg &= vbCrLf & $"Θα μεταφερθούν επίσης οι {entryCount} εγγραφές του."
            If mode = 2 AndAlso entryCount > 0 Then msg &= vbCrLf & $"Οι {entryCount} εγγραφές του θα παραμείνουν στο θόλο χωρίς φάκελο."
            If affectedSubFolders.Count > 0 Then msg &= vbCrLf & $"Θα μεταφερθούν επίσης {affectedSubFolders.Count} υποφάκελοι."
            msg &= vbCrLf & "Συνέχεια;"
        Else
            msg = $"Οι {paths.Count} φάκελοι θα μεταφερθούν στον κάδο ανακύκλωσης."
            If mode = 1 AndAlso entryCount > 0 Then msg &= vbCrLf & $"Θα μεταφερθούν επίσης οι {entryCount} εγγραφές."
            If mode = 2 AndAlso entryCount > 0 Then msg &= vbCrLf & $"Οι {entryCount} εγγραφές τους θα παραμείνουν στο θόλο χωρίς φάκελο."
            If affectedSubFolders.Count > 0 Then msg &= vbCrLf & $"Θα μεταφερθούν επίσης {affectedSubFolders.Count} υποφάκελοι."
            msg &= vbCrLf & "Συνέχεια;"
        End If
        ' Any answer but Yes, including closing the box, returns before anything is modified.
        If MessageBox.Show(msg, "Μεταφορά στον κάδο", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) <> DialogResult.Yes Then Return
        For Each p In paths
            Dim path As String = p
            ' Subfolders are gathered before the RemoveAll below, so the DeletedFolder keeps the
            ' list of paths that disappear with this folder.
            Dim subFolders = New List(Of String)
            For Each fd In _vaultFolders
                If fd.StartsWith(path & "/", StringComparison.OrdinalIgnoreCase) Then subFolders.Add(fd)
            Next
            Dim df As New DeletedFolder With {.Path = path, .ParentPath = GetParentFolder(path), .SubFolders = subFolders}
            If mode = 1 Then
                ' Walks backwards so that RemoveAt does not shift the indexes still to be visited.
                ' As a result, matching entries are added to _deleted in reverse list order.
                For i = _entries.Count - 1 To 0 Step -1
                    Dim fl = If(_entries(i).Folder, "")
                    If String.Equals(fl, path, StringComparison.OrdinalIgnoreCase) OrElse fl.StartsWith(path & "/", StringComparison.OrdinalIgnoreCase) Then
                        _deleted.Add(_entries(i))
                        _entries.RemoveAt(i)
                    End If
                Next
            Else
                ' The entries stay in the vault but lose their folder, so the uncategorized filter
                ' will show them.
                For Each ent In _entries
                    Dim fl = If(ent.Folder, "")
                    If String.Equals(fl, path, StringComparison.OrdinalIgnoreCase) OrElse fl.StartsWith(path & "/", StringComparison.OrdinalIgnoreCase) Then ent.Folder = ""
                Next
            End If
            ' Removes the folder and all its descendants in one pass, using the same
            ' equal-or-below rule that was applied to the entries.
            _vaultFolders.RemoveAll(Function(f) String.Equals(f, path, StringComparison.OrdinalIgnoreCase) OrElse f.StartsWith(path & "/", StringComparison.OrdinalIgnoreCase))
            _deletedFolders.Add(df)
        Next
        ' The selected folder may no longer exist, so the filter is cleared before SaveAndRefresh
        ' rebuilds the view.
        _folderFilter = ""
        SaveAndRefresh()
        _treeSelectedTags.Clear()
    End Sub

    ''' <summary>
    ''' The direction is sent as the WM_VSCROLL wParam, so the caller supplies a Win32 scroll code.
    ''' The result of SendMessage is ignored.
    ''' </summary>
    Private Sub ScrollTreeView(direction As Integer)
        SendMessage(_treeFolders.Handle, WM_VSCROLL, direction, 0)
    End Sub

    ''' <summary>
    ''' Owner-draw handler that fills the whole node bounds and draws the text itself. Colours are
    ''' chosen in priority order: drop target, then selected tag, then hover, then the node's own or
    ''' the tree's colours.
    ''' </summary>
    Private Sub TreeFolders_DrawNode(sender As Object, e As DrawTreeNodeEventArgs)
        If e.Node IsNot Nothing AndAlso e.Graphics IsNot Nothing Then
            ' An ExternalException from GDI+ while painting is caught here, so the handler never
            ' raises it.
            Try
                ' Nothing is drawn when the node bounds have no width or height.
                If e.Bounds.Width <= 0 OrElse e.Bounds.Height <= 0 Then
                    Return
                End If
                Dim isDropTarget As Boolean = _dragHighlightNode IsNot Nothing AndAlso e.Node Is _dragHighlightNode
                ' Selection comes from membership of the node's Tag string in _treeSelectedTags,
                ' not from the TreeView's SelectedNode, so several nodes can be painted as
                ' selected at once.
                Dim isSelected As Boolean = e.Node.Tag IsNot Nothing AndAlso _treeSelectedTags.Contains(CStr(e.Node.Tag))
                Dim isHovered As Boolean = e.Node Is TreeHoverHelper.GetHoveredNode(_treeFolders)
                Dim colors As ThemeColors = ThemeManager.GetColors()
                ' Color.Empty means the node has no colour of its own, so the tree's colour is
                ' used instead.
                Dim textColor As Color = If(e.Node.ForeColor <> Color.Empty, e.Node.ForeColor, _treeFolders.ForeColor)
                Dim fillColor As Color
                If isDropTarget Then
                    fillColor = SystemColors.Highlight
                    textColor = SystemColors.HighlightText
                ElseIf isSelected Then
                    fillColor = colors.Accent
                    textColor = colors.AccentFore
                ElseIf isHovered Then
                    fillColor = colors.MenuHighlight
                    textColor = colors.MenuFore
                Else
                    fillColor = If(e.Node.BackColor <> Color.Empty, e.Node.BackColor, _treeFolders.BackColor)
                End If
                ' A node without its own font draws with the tree's font.
                Dim nodeFont As Font = If(e.Node.NodeFont, _treeFolders.Font)
                Using brush As New SolidBrush(fillColor)
                    e.Graphics.FillRectangle(brush, e.Bounds)
                End Using
                ' NoPrefix keeps an "&" in a folder name literal, and EndEllipsis trims text that
                ' overflows the node bounds.
                TextRenderer.DrawText(e.Graphics, e.Node.Text, nodeFont, e.Bounds, textColor,
                                      TextFormatFlags.VerticalCenter Or TextFormatFlags.NoPrefix Or TextFormatFlags.EndEllipsis)
            Catch ex As ExternalException
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Imports a Netscape bookmarks HTML file. Bookmarks whose site (and empty user name) the vault
    ''' already holds are skipped, as in ImportFromFileWith; the others are added with their folders
    ''' while ProgressForm shows the count, and its Cancel stops the loop, keeping what was added.
    ''' </summary>
    Private Sub MnuImportBookmarks_Click(sender As Object, e As EventArgs)
        If _masterPassword = "" Then
            MessageBox.Show("Ο θόλος είναι κλειδωμένος.", "Εισαγωγή σελιδοδεικτών", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        Dim dlg As New OpenFileDialog With {
            .Title = "Εισαγωγή σελιδοδεικτών",
            .Filter = "Αρχείο σελιδοδεικτών HTML|*.html;*.htm|Όλα τα αρχεία|*.*"
        }
        If dlg.ShowDialog(Me) <> DialogResult.OK Then Return

        Dim incoming As List(Of VaultEntry)
        Try
            incoming = BookmarkImportExport.ParseNetscapeHtml(File.ReadAllText(dlg.FileName))
        Catch ex As Exception
            MessageBox.Show("Δεν ήταν δυνατό να διαβαστεί το αρχείο: " & ex.Message, "Σφάλμα", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End Try
        If incoming.Count = 0 Then
            MessageBox.Show("Δεν βρέθηκαν σελιδοδείκτες στο αρχείο.", "Εισαγωγή σελιδοδεικτών", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        Dim added = 0, skipped = 0, cancelled = False
        Dim keys As New HashSet(Of String)(_entries.Select(Function(x) DuplicateHelper.NormalizeKey(x.Website, x.Username)))
        Using prg As New ProgressForm("Εισαγωγή σελιδοδεικτών")
            prg.Show(Me)
            For i = 0 To incoming.Count - 1
                If prg.Cancelled Then cancelled = True : Exit For
                Dim en = incoming(i)
                prg.UpdateProgress((i + 1) * 100 \ incoming.Count, en.Name, i + 1, incoming.Count)
                If Not keys.Add(DuplicateHelper.NormalizeKey(en.Website, en.Username)) Then
                    skipped += 1
                    Continue For
                End If
                _entries.Add(en)
                added += 1
                ' Ο φάκελος κρατιέται και ως φάκελος του θόλου, όπως στη «Νέος φάκελος».
                If Not String.IsNullOrEmpty(en.Folder) AndAlso
                   Not _vaultFolders.Any(Function(f) f.Equals(en.Folder, StringComparison.OrdinalIgnoreCase)) Then
                    _vaultFolders.Add(en.Folder)
                End If
            Next
            prg.Close()
        End Using

        If added > 0 Then SaveAndRefresh()
        MessageBox.Show(If(cancelled, "Η εισαγωγή διακόπηκε. ", "") &
                        "Εισήχθησαν " & added & " σελιδοδείκτες. Παραλείφθηκαν " & skipped & " διπλότυποι.",
                        "Εισαγωγή σελιδοδεικτών", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub MnuExportBookmarks_Click(sender As Object, e As EventArgs)
        ' The check is against all entries, not the visible rows. The export likewise passes the
        ' whole _entries list, whatever filters are active.
        If _entries.Count = 0 Then
            MessageBox.Show("Δεν υπάρχουν σελιδοδείκτες για εξαγωγή.", "Εξαγωγή", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        Dim dlg As New SaveFileDialog With {
            .Title = "Εξαγωγή σελιδοδεικτών",
            .Filter = "Αρχείο σελιδοδεικτών HTML|*.html|Όλα τα αρχεία|*.*",
            .FileName = "bookmarks.html",
            .DefaultExt = "html",
            .AddExtension = True
        }
        ' A cancelled dialog writes nothing.
        If dlg.ShowDialog(Me) = DialogResult.OK Then
            Dim html As String = BookmarkImportExport.BuildNetscapeHtml(_entries)
            Try
                ' WriteAllText replaces an existing file of the same name.
                System.IO.File.WriteAllText(dlg.FileName, html)
                SetStatus("Η εξαγωγή σελιδοδεικτών ολοκληρώθηκε: " & dlg.FileName)
            Catch ex As Exception
                ' Any write error is shown to the user and does not propagate.
                MessageBox.Show("Σφάλμα εξαγωγής: " & ex.Message, "Σφάλμα", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

    ' ── CRUD Actions ─────────────────────────────────────────────────────────

    Private Sub RefreshGrid()
        ' The selection is remembered by entry Id, because every row is rebuilt from scratch.
        Dim selectedId As String = Nothing
        If _grid.SelectedRows.Count > 0 Then
            Dim selected = GetSelectedEntry()
            If selected IsNot Nothing Then selectedId = selected.Id
        End If
        ' Remember scroll position so it's preserved across rebuilds.
        Dim firstVisible As Integer = -1
        If _grid.FirstDisplayedScrollingRowIndex >= 0 Then
            firstVisible = _grid.FirstDisplayedScrollingRowIndex
        End If
        ' The sort runs before rows are added, so row numbers follow the CompareEntries order.
        _entries.Sort(AddressOf CompareEntries)
        _grid.SuspendLayout()
        _grid.Rows.Clear()
        ' The search is a case-insensitive substring match on name, website, username, notes and
        ' folder. Passwords are matched only while they are shown, so a masked password cannot be
        ' found by typing it.
        Dim filter As String = _txtSearch.Text.Trim().ToLowerInvariant()
        Dim rowNumber As Integer = 0
        For Each e In _entries
            If filter <> "" Then
                If Not ((e.Name IsNot Nothing AndAlso e.Name.ToLowerInvariant().Contains(filter)) OrElse
                        (e.Website IsNot Nothing AndAlso e.Website.ToLowerInvariant().Contains(filter)) OrElse
                        (e.Username IsNot Nothing AndAlso e.Username.ToLowerInvariant().Contains(filter)) OrElse
                        (e.Notes IsNot Nothing AndAlso e.Notes.ToLowerInvariant().Contains(filter)) OrElse
                        (e.Folder IsNot Nothing AndAlso e.Folder.ToLowerInvariant().Contains(filter)) OrElse
                        (_showPasswords AndAlso e.Password IsNot Nothing AndAlso e.Password.ToLowerInvariant().Contains(filter))) Then Continue For
            End If
            ' All filters combine: a row must pass the search, favorites, uncategorized and folder
            ' checks to appear.
            If _favoritesOnly AndAlso Not e.IsFavorite Then Continue For
            If _uncategorizedOnly AndAlso Not String.IsNullOrWhiteSpace(e.Folder) Then Continue For
            ' File explorer style: show ALL entries when nothing selected;
            ' when a tree item is selected, show entries only for that folder.
            If _folderFilter <> "" AndAlso Not String.Equals(If(e.Folder, ""), _folderFilter, StringComparison.OrdinalIgnoreCase) Then
                Continue For
            End If
            ' Only rows that pass every filter are counted, so the numbering has no gaps.
            rowNumber += 1
            Dim maskedPassword As String = If(_showPasswords, e.Password, MaskPassword())
            ' The values are positional, so their order must follow the grid's columns: row
            ' number, Id, name, website, username, password or mask, short notes, date.
            Dim idx As Integer = _grid.Rows.Add(rowNumber, e.Id, e.Name, e.Website, e.Username, maskedPassword, ShortNotes(e.Notes), DisplayModified(e))
            ' Storing the entry in Tag ties each row back to its VaultEntry object.
            _grid.Rows(idx).Tag = e
            ' The row is made current, which also makes it the only selected one: adding the
            ' first row made that row current, and the actions read the current row.
            If selectedId IsNot Nothing AndAlso e.Id = selectedId Then
                _grid.CurrentCell = _grid.Rows(idx).Cells(2)
            End If
        Next
        _grid.ResumeLayout()
        ' The folder tree is rebuilt on every grid refresh.
        RebuildFolderTree()
        ' Restore scroll position after the layout is done.
        If firstVisible >= 0 AndAlso firstVisible < _grid.Rows.Count Then
            ' BeginInvoke defers the scroll until the pending layout work has run. The bound check
            ' above skips the restore when filtering left fewer rows: a first visible index of 40
            ' with only 12 rows is not restored. It is made again when the scroll runs, since a
            ' refresh in between, such as selecting a new empty folder, may have left fewer rows.
            BeginInvoke(New Action(Sub() If firstVisible < _grid.Rows.Count Then _grid.FirstDisplayedScrollingRowIndex = firstVisible))
        End If
        ' Shows the total number of entries next to the number of rows that passed the filters.
        SetStatus($"Εγγραφές: {_entries.Count} · Εμφανίζονται: {_grid.Rows.Count}")
        _lblCount.Text = $"Εγγραφές: {_entries.Count} · Εμφανίζονται: {_grid.Rows.Count}"
    End Sub

    ''' <summary>
    ''' Orders entries by name, then website, username and notes, ignoring case under the current
    ''' culture. Nothing compares as an empty string, so an entry without a name sorts before one
    ''' named "A".
    ''' </summary>
    Private Shared Function CompareEntries(a As VaultEntry, b As VaultEntry) As Integer
        Dim c = String.Compare(If(a.Name, ""), If(b.Name, ""), StringComparison.CurrentCultureIgnoreCase)
        If c <> 0 Then
            Return c
        End If
        c = String.Compare(If(a.Website, ""), If(b.Website, ""), StringComparison.CurrentCultureIgnoreCase)
        If c <> 0 Then
            Return c
        End If
        c = String.Compare(If(a.Username, ""), If(b.Username, ""), StringComparison.CurrentCultureIgnoreCase)
        If c <> 0 Then
            Return c
        End If
        Return String.Compare(If(a.Notes, ""), If(b.Notes, ""), StringComparison.CurrentCultureIgnoreCase)
    End Function

    Private Shared Function DisplayModified(e As VaultEntry) As String
        ' DateModified equal to Nothing is the default Date, so an entry with no modification date
        ' shows its DateAdded instead.
        Return If(e.DateModified = Nothing, e.DateAdded, e.DateModified).ToShortDateString()
    End Function

    Private Sub Grid_Sorted(sender As Object, e As EventArgs)
        ' After a column-header sort the grid reorders its rows, so the number column is rewritten
        ' 1..n in the new visible order.
        For i = 0 To _grid.Rows.Count - 1
            _grid.Rows(i).Cells(0).Value = i + 1
        Next
    End Sub

    Private Sub BtnAdd_Click(sender As Object, e As EventArgs)
        ' EntryForm fills a new, empty entry. On OK the entry is merged into _entries through
        ' DuplicateHelper.MergeEntries, with this form as owner, and the merge report becomes the
        ' status text. Cancel adds nothing.
        Dim entry As New VaultEntry()
        Using form As New EntryForm(entry, GetFolderList())
            If form.ShowDialog(Me) = DialogResult.OK Then
                Dim result = DuplicateHelper.MergeEntries(New List(Of VaultEntry) From {entry}, _entries, Me)
                SaveAndRefresh()
                SetStatus(DuplicateHelper.ReportText(result))
            End If
        End Using
    End Sub

    Private Sub BtnEdit_Click(sender As Object, e As EventArgs)
        Dim entry = GetSelectedEntry()
        If entry Is Nothing Then ShowNoSelection() : Return
        ' Snapshot of the fields the duplicate loop may restore. EntryForm edits the live entry in
        ' place, so this copy is what CopyFields(snapshot, entry) uses to roll back.
        Dim snapshot As New VaultEntry With {
            .Name = entry.Name, .Website = entry.Website, .Username = entry.Username,
            .Password = entry.Password, .Notes = entry.Notes, .DateAdded = entry.DateAdded,
            .Folder = entry.Folder, .IsFavorite = entry.IsFavorite, .DateModified = entry.DateModified
        }
        Using form As New EntryForm(entry, GetFolderList())
            If form.ShowDialog(Me) = DialogResult.OK Then
                Dim otherRemoved As Boolean = False
                ' Duplicates are looked up by website and username. The edited entry itself is
                ' passed as the last argument.
                Dim dup = DuplicateHelper.FindDuplicate(_entries, entry.Website, entry.Username, entry)
                ' Loops because removing one duplicate may expose another. Each pass either exits
                ' or removes one entry from _entries, so the loop ends.
                While dup IsNot Nothing
                    Using dupForm As New DuplicateResolveForm(dup, entry, False, entry)
                        If dupForm.ShowDialog(Me) <> DialogResult.OK Then
                            ' Rolls back only while no duplicate has been removed. After a
                            ' removal, the edited values stay.
                            If Not otherRemoved Then DuplicateHelper.CopyFields(snapshot, entry)
                            Exit While
                        End If
                        Select Case dupForm.Result
                            Case DupAction.KeepExisting
                                If Not otherRemoved Then DuplicateHelper.CopyFields(snapshot, entry)
                                Exit While
                            Case DupAction.UseNew
                                ' UseNew copies the edited values onto the duplicate and then
                                ' removes that duplicate from the vault.
                                DuplicateHelper.CopyFields(entry, dup)
                                _entries.Remove(dup)
                                otherRemoved = True
                                dup = DuplicateHelper.FindDuplicate(_entries, entry.Website, entry.Username, entry)
                            Case DupAction.Merge
                                ' Merge writes the merged result into the edited entry, which
                                ' stays in the vault, and removes the duplicate.
                                DuplicateHelper.CopyFields(dupForm.MergedEntry, entry)
                                _entries.Remove(dup)
                                otherRemoved = True
                                dup = DuplicateHelper.FindDuplicate(_entries, entry.Website, entry.Username, entry)
                        End Select
                    End Using
                End While
                ' Runs after any OK from EntryForm, including when the loop rolled the fields
                ' back.
                SaveAndRefresh()
            End If
        End Using
    End Sub

    Private Sub BtnDelete_Click(sender As Object, e As EventArgs)
        ' One entry gets a plain Yes/No prompt, and several get a DeleteConfirmForm listing them.
        ' Either way the entries move to _deleted instead of being dropped.
        Dim selectedEntries = GetSelectedEntries()
        If selectedEntries.Count = 0 Then ShowNoSelection() : Return
        If selectedEntries.Count = 1 Then
            If MessageBox.Show($"Θέλετε να μετακινηθεί η εγγραφή για «{selectedEntries(0).Website}» στον κάδο ανακύκλωσης;",
                               "Μεταφορά στον κάδο", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) <> DialogResult.Yes Then Return
        Else
            Using dlg As New DeleteConfirmForm(selectedEntries, "Επιβεβαίωση διαγραφής", "Πρόκειται να μεταφερθούν στον κάδο ανακύκλωσης ", "Μεταφορά στον κάδο")
                If dlg.ShowDialog(Me) <> DialogResult.Yes Then Return
            End Using
        End If
        For Each ent In selectedEntries
            ' Remove works on the same object references that were selected.
            _entries.Remove(ent)
            _deleted.Add(ent)
        Next
        SaveAndRefresh()
    End Sub

    ''' <summary>
    ''' The entry in the Tag of the current row, or Nothing when there is no current row or the row
    ''' carries no entry.
    ''' </summary>
    Private Function GetSelectedEntry() As VaultEntry
        If _grid.CurrentRow Is Nothing Then Return Nothing
        Return TryCast(_grid.CurrentRow.Tag, VaultEntry)
    End Function

    ''' <summary>The entries of the selected rows; an empty list when none is selected.</summary>
    Private Function GetSelectedEntries() As List(Of VaultEntry)
        Dim result As New List(Of VaultEntry)()
        For Each row As DataGridViewRow In _grid.SelectedRows
            If row.Tag IsNot Nothing Then result.Add(DirectCast(row.Tag, VaultEntry))
        Next
        Return result
    End Function

    Private Sub ShowNoSelection()
        MessageBox.Show("Επιλέξτε πρώτα μια εγγραφή.", "Ειδοποίηση", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub


    ' ── PASSWORD generator (standalone) ──────────────────────────────────────

    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
        ' While the search box has focus, Delete returns False so the key edits the search text
        ' instead of deleting entries.
        If keyData = Keys.Delete AndAlso _txtSearch.Focused Then
            Return False
        End If
        ' Handled shortcuts return True so the key goes no further, and all other keys go to the
        ' base class. Ctrl+N and Ctrl+Shift+N are separate cases because keyData includes every
        ' modifier.
        Select Case keyData
            Case Keys.Control Or Keys.N
                BtnAdd_Click(Nothing, EventArgs.Empty)
            Case Keys.Control Or Keys.Shift Or Keys.N
                MnuTreeNewFolder_Click(Nothing, EventArgs.Empty)
            Case Keys.Control Or Keys.P
                MnuPrintPasswords_Click(Nothing, EventArgs.Empty)
            Case Keys.Control Or Keys.L
                BtnLock_Click(Nothing, EventArgs.Empty)
            Case Keys.Control Or Keys.D
                ' Going through PerformClick runs the menu item's own click handler, so it keeps
                ' control of the checked state.
                _mnuShowPasswords.PerformClick()
            Case Keys.Control Or Keys.G
                MnuGenerateStandalone_Click(Nothing, EventArgs.Empty)
            Case Keys.Control Or Keys.U
                BtnCopyUser_Click(Nothing, EventArgs.Empty)
            Case Keys.Control Or Keys.K
                BtnCopyPass_Click(Nothing, EventArgs.Empty)
            Case Keys.F2
                BtnEdit_Click(Nothing, EventArgs.Empty)
            Case Keys.Delete
                BtnDelete_Click(Nothing, EventArgs.Empty)
            Case Keys.Control Or Keys.Shift Or Keys.Delete
                MnuTreeDelete_Click(Nothing, EventArgs.Empty)
            Case Else
                Return MyBase.ProcessCmdKey(msg, keyData)
        End Select
        Return True
    End Function

    Private Sub MnuGenerateStandalone_Click(sender As Object, e As EventArgs)
        Using gen As New GeneratorForm()
            ' Only OK copies the password. The generated value is not stored in any entry.
            If gen.ShowDialog(Me) = DialogResult.OK Then
                Try
                    Clipboard.SetText(gen.GeneratedPassword)
                    SetStatus("Νέος κωδικός αντιγράφηκε στο πρόχειρο.")
                Catch ex As Exception
                    MessageBox.Show("Αδυναμία αντιγραφής στο πρόχειρο.", "Σφάλμα", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
        End Using
    End Sub
    ' ── Copy ─────────────────────────────────────────────────────────────────

    Private Sub BtnCopyUser_Click(sender As Object, e As EventArgs)
        Dim entry = GetSelectedEntry()
        If entry Is Nothing Then ShowNoSelection() : Return
        ' The clipboard can be held by another process, so a failed copy shows a message instead
        ' of throwing.
        Try
            Clipboard.SetText(entry.Username)
            SetStatus("Το όνομα χρήστη αντιγράφηκε στο πρόχειρο.")
        Catch ex As Exception
            MessageBox.Show("Αδυναμία αντιγραφής στο πρόχειρο.", "Σφάλμα", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub BtnCopyPass_Click(sender As Object, e As EventArgs)
        Dim entry = GetSelectedEntry()
        If entry Is Nothing Then ShowNoSelection() : Return
        ' An empty password is refused before the clipboard is touched.
        If entry.Password = "" Then
            MessageBox.Show("Αυτή η εγγραφή δεν έχει κωδικό πρόσβασης.", "Αντιγραφή κωδικού",
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        ' The copied value is kept in _lastCopiedPassword next to the clipboard.
        _lastCopiedPassword = entry.Password
        Try
            Clipboard.SetText(_lastCopiedPassword)
        Catch ex As Exception
            MessageBox.Show("Αδυναμία αντιγραφής στο πρόχειρο.", "Σφάλμα", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End Try
        ' Stopping and then starting restarts the countdown, so a second copy gets the full
        ' interval again. The messages below promise 30 seconds.
        _clipboardTimer.Stop()
        _clipboardTimer.Start()
        _notifyIcon.ShowBalloonTip(3000, "fenriZa",
            "Ο κωδικός αντιγράφηκε. Θα διαγραφεί από το πρόχειρο σε 30 δευτερόλεπτα.", ToolTipIcon.Info)
        SetStatus("Ο κωδικός αντιγράφηκε στο πρόχειρο. Θα διαγραφεί μετά από 30 δευτερόλεπτα.")
    End Sub

    ' ── Lock ─────────────────────────────────────────────────────────────────
    Private Sub BtnLock_Click(sender As Object, e As EventArgs)
        ' After locking, the main window hides and the tray menu is updated to match the locked
        ' state.
        LockVault("Ο θόλος κλειδώθηκε.")
        Me.Hide()
        UpdateTrayShowItem()
        UpdateTrayMenuForLockState()
    End Sub

    Private Sub LockVault(message As String)
        ' Closes every other open form. The loop walks backwards because closing a form removes it
        ' from OpenForms.
        For i = Application.OpenForms.Count - 1 To 0 Step -1
            Dim frm As Form = Application.OpenForms(i)
            If frm IsNot Me Then
                frm.Close()
            End If
        Next
        ' The timers stop first, so neither one fires against the cleared state. A password still
        ' waiting for its 30-second clear is cleared now, as the timer would have done.
        If _clipboardTimer.Enabled Then ClipboardTimer_Tick(_clipboardTimer, EventArgs.Empty)
        _clipboardTimer.Stop()
        _lastCopiedPassword = ""
        _pendingPasswordForPaste = ""
        _hidePasswordsTimer.Stop()
        _showPasswords = False
        _privateOpened = False
        If _mnuShowPasswords IsNot Nothing Then
            _mnuShowPasswords.Checked = False
        End If
        UpdateShowPassButton()
        ' The entries, the recycle bin and the master password are wiped from memory.
        _entries.Clear()
        _deleted.Clear()
        _masterPassword = ""
        _grid.Rows.Clear()
        _txtSearch.Clear()
        _lblCount.Text = ""
        _folderFilter = ""
        _favoritesOnly = False
        _uncategorizedOnly = False
        ' The filters are reset before the tree is rebuilt, so the tree reflects the emptied
        ' vault.
        RebuildFolderTree()
        UpdateTrayTooltip()
        SetStatus(message)
    End Sub
    ' ── Search filter ────────────────────────────────────────────────────────

    Private Sub Search_TextChanged(sender As Object, e As EventArgs)
        ' Each change to the search text rebuilds the whole grid.
        RefreshGrid()
    End Sub

    ' ── Context menu ─────────────────────────────────────────────────────────

    Private Sub Grid_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs)
        ' A right-click on an unselected row makes it the only selection, so the context menu acts
        ' on it. A right-click on an already selected row keeps a multi-selection. A click outside
        ' the rows, where RowIndex is -1, clears the selection.
        If e.Button = MouseButtons.Right Then
            If e.RowIndex >= 0 Then
                If Not _grid.Rows(e.RowIndex).Selected Then
                    _grid.ClearSelection()
                    _grid.Rows(e.RowIndex).Selected = True
                    ' The current cell moves to column 2 of the clicked row.
                    _grid.CurrentCell = _grid.Rows(e.RowIndex).Cells(2)
                End If
            Else
                _grid.ClearSelection()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The grid menu's items are locals of SetupMenuEventsAndIcons, so they are found in the strip
    ''' by their order there (separators at 2, 5 and 11).
    ''' </summary>
    Private Sub ctx_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs)
        Dim it = DirectCast(sender, ContextMenuStrip).Items
        UpdateContextMenu(it(0), it(1), it(3), it(4), it(6), it(7), it(8), it(9), it(10))
    End Sub

    Private Sub UpdateContextMenu(mnuVisit As ToolStripMenuItem, mnuPrivate As ToolStripMenuItem,
                               mnuCopyUser As ToolStripMenuItem, mnuCopyPass As ToolStripMenuItem,
                               mnuEdit As ToolStripMenuItem, mnuGotoFolder As ToolStripMenuItem,
                               mnuGenerate As ToolStripMenuItem, mnuDelete As ToolStripMenuItem,
                               mnuMoveToFolder As ToolStripMenuItem)
        ' Every entry action is enabled only when an entry is selected. Go to folder also needs a
        ' folder that is not blank.
        Dim entry = GetSelectedEntry()
        Dim hasEntry = entry IsNot Nothing
        For Each mi In {mnuVisit, mnuPrivate, mnuCopyUser, mnuCopyPass,
                        mnuEdit, mnuGenerate, mnuDelete, mnuMoveToFolder}
            mi.Enabled = hasEntry
        Next
        mnuGotoFolder.Enabled = hasEntry AndAlso Not String.IsNullOrWhiteSpace(entry.Folder)
    End Sub

    Private Sub MnuCtxVisit_Click(sender As Object, e As EventArgs)
        Dim entry = GetSelectedEntry()
        ' Passing False opens the site normally; MnuCtxPrivate_Click passes True for private mode.
        If entry IsNot Nothing Then OpenWebsite(entry, False)
    End Sub

    Private Sub MnuCtxPrivate_Click(sender As Object, e As EventArgs)
        Dim entry = GetSelectedEntry()
        If entry IsNot Nothing Then OpenWebsite(entry, True)
    End Sub

    Private Sub MnuCtxGotoFolder_Click(sender As Object, e As EventArgs)
        Dim entry = GetSelectedEntry()
        If entry IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(entry.Folder) Then
            ' The search text is cleared first, so the search cannot hide the entries of the
            ' target folder.
            If _txtSearch IsNot Nothing AndAlso _txtSearch.Text <> "" Then
                _txtSearch.Text = ""
            End If
            SelectTreeTag(entry.Folder)
        End If
    End Sub

    Private Sub MnuCtxMoveToFolder_Click(sender As Object, e As EventArgs)
        Dim selectedEntries = GetSelectedEntries()
        If selectedEntries Is Nothing OrElse selectedEntries.Count = 0 Then Return
        ' The candidate folders are the entries' folders and the vault's own, so a folder no
        ' entry uses yet is offered too.
        Dim allFolders = GetFolderList()
        ' The picker opens at the first selected entry's folder.
        Dim preFolder = If(selectedEntries(0).Folder, "")
        Using dlg As New FolderPickerForm(allFolders, preFolder)
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Return
            Dim target = dlg.SelectedFolder
            Dim changed As Integer = 0
            ' Only entries whose folder actually changes are counted. For three selected entries,
            ' two already in the target folder, changed is 1, and choosing every entry's current
            ' folder saves nothing.
            For Each ent In selectedEntries
                If Not String.Equals(If(ent.Folder, ""), target, StringComparison.OrdinalIgnoreCase) Then
                    ent.Folder = target
                    changed += 1
                End If
            Next
            If changed > 0 Then
                SaveAndRefresh()
                ' An empty target means no folder, so there is no tree node to select.
                If Not String.IsNullOrEmpty(target) Then SelectTreeTag(target)
            End If
        End Using
    End Sub

End Class
