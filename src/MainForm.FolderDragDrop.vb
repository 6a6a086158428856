Partial Public Class MainForm
    Inherits Form


    ' ══════════════════════════════════════════════════
    '  ΔΙΑΧΕΙΡΙΣΗ ΦΑΚΕΛΩΝ — Ctx handlers, CRUD, Drag & Drop
    ' ══════════════════════════════════════════════════

#Region "Folder Context Menu Handlers"

    ''' <summary>
    ''' Creates a folder under the selected tree node. The favorites, trash and uncategorized nodes
    ''' refuse children, and the all node, an empty tag or no selection mean top level. Example:
    ''' selected tag "Work" and name "Mail" give "Work/Mail".
    ''' </summary>
    Private Sub MnuTreeNewFolder_Click(sender As Object, e As EventArgs)
        Dim sel As TreeNode = _treeFolders.SelectedNode
        Dim parentPath As String = ""
        If sel IsNot Nothing Then
            Dim tag As String = CStr(sel.Tag)
            If tag = "favorites" OrElse tag = "trash" OrElse tag = "uncategorized" Then Exit Sub
            parentPath = If(tag = "all" OrElse tag = "", "", tag)
        End If

        ' Trim runs before the empty check, so a name made only of spaces cancels just like
        ' pressing Cancel.
        Dim folderName As String = InputBox("Όνομα νέου φακέλου:", "Δημιουργία φακέλου", "").Trim()
        If folderName = "" Then Exit Sub
        ' The slash is the path separator, so a name containing it would create extra nesting
        ' levels.
        If folderName.Contains("/"c) Then
            MessageBox.Show("Το όνομα φακέλου δεν μπορεί να περιέχει «/».", "Δημιουργία φακέλου", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        Dim newPath As String = If(parentPath = "", folderName, parentPath & "/" & folderName)
        ' The existing-folder check ignores case, so "work/mail" is refused when "Work/Mail" is
        ' already listed.
        If GetFolderList().Any(Function(f) f.Equals(newPath, StringComparison.OrdinalIgnoreCase)) Then
            MessageBox.Show("Υπάρχει ήδη φάκελος με το όνομα «" & newPath & "».", "Δημιουργία φακέλου", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' This second check keeps _vaultFolders itself free of paths that differ only by case.
        If Not _vaultFolders.Any(Function(f) f.Equals(newPath, StringComparison.OrdinalIgnoreCase)) Then
            _vaultFolders.Add(newPath)
        End If

        ' Saving first rebuilds the tree, so the new node exists by the time SelectTreeTag looks
        ' for it.
        SaveAndRefresh()
        SelectTreeTag(newPath)
        SetStatus("Δημιουργήθηκε ο φάκελος «" & newPath & "».")
    End Sub

    ''' <summary>
    ''' Renames only the last segment of oldPath and keeps its parent. Example: "Work/Mail" renamed
    ''' to "Post" becomes "Work/Post", and an entry in "Work/Mail/Old" becomes "Work/Post/Old".
    ''' </summary>
    Private Sub RenameFolder(oldPath As String)
        If String.IsNullOrEmpty(oldPath) Then Exit Sub

        Dim lastSlash As Integer = oldPath.LastIndexOf("/"c)
        Dim parentPath As String = If(lastSlash >= 0, oldPath.Substring(0, lastSlash), "")
        Dim currentName As String = If(lastSlash >= 0, oldPath.Substring(lastSlash + 1), oldPath)

        Dim newName As String = InputBox("Νέο όνομα φακέλου:", "Μετονομασία φακέλου", currentName).Trim()
        If newName = "" Then Exit Sub
        ' The comparison ignores case, so changing only letter case (for example "mail" to "Mail")
        ' exits without any change.
        If String.Equals(newName, currentName, StringComparison.OrdinalIgnoreCase) Then Exit Sub
        If newName.Contains("/"c) Then
            MessageBox.Show("Το όνομα φακέλου δεν μπορεί να περιέχει «/».", "Μετονομασία", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        Dim newPath As String = If(parentPath = "", newName, parentPath & "/" & newName)
        If GetFolderList().Any(Function(f) f.Equals(newPath, StringComparison.OrdinalIgnoreCase)) Then
            MessageBox.Show("Υπάρχει ήδη φάκελος με το όνομα «" & newPath & "».", "Μετονομασία", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' Rewrite rule: an exact match, or any path under oldPath & "/", gets newPath plus the
        ' untouched remainder. The added slash stops "Work/Mailbox" from matching "Work/Mail". A
        ' null Folder is treated as empty and never matches, because oldPath is non-empty.
        For Each entry In _entries
            Dim fp As String = If(entry.Folder, "")
            If fp.Equals(oldPath, StringComparison.OrdinalIgnoreCase) OrElse
               fp.StartsWith(oldPath & "/", StringComparison.OrdinalIgnoreCase) Then
                entry.Folder = newPath & fp.Substring(oldPath.Length)
            End If
        Next
        ' Applies the same prefix rewrite to the stored folder list, so empty folders and
        ' subfolders follow the rename.
        For i As Integer = 0 To _vaultFolders.Count - 1
            If _vaultFolders(i).Equals(oldPath, StringComparison.OrdinalIgnoreCase) Then
                _vaultFolders(i) = newPath
            ElseIf _vaultFolders(i).StartsWith(oldPath & "/", StringComparison.OrdinalIgnoreCase) Then
                _vaultFolders(i) = newPath & _vaultFolders(i).Substring(oldPath.Length)
            End If
        Next

        SaveAndRefresh()
        SelectTreeTag(newPath)
    End Sub

    ''' <summary>
    ''' Clears the folder of every entry in folderPath or below it, and drops those folders from the
    ''' stored list, after the user answers Yes. The count shown in the prompt uses exactly the
    ''' same match as the clearing loop.
    ''' </summary>
    Private Sub DeleteFolder(folderPath As String)
        If String.IsNullOrEmpty(folderPath) Then Exit Sub

        Dim affectedCount As Integer = _entries.Where(Function(e)
                                                          Dim fp As String = If(e.Folder, "")
                                                          Return fp.Equals(folderPath, StringComparison.OrdinalIgnoreCase) OrElse
                                                             fp.StartsWith(folderPath & "/", StringComparison.OrdinalIgnoreCase)
                                                      End Function).Count()

        If MessageBox.Show(
            "Ο φάκελος «" & folderPath & "» θα διαγραφεί." & vbCrLf &
            "Οι " & affectedCount & " εγγραφές του θα παραμείνουν χωρίς φάκελο. Συνέχεια;",
            "Διαγραφή φακέλου", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) <> DialogResult.Yes Then Exit Sub

        For Each entry In _entries
            Dim fp As String = If(entry.Folder, "")
            If fp.Equals(folderPath, StringComparison.OrdinalIgnoreCase) OrElse
               fp.StartsWith(folderPath & "/", StringComparison.OrdinalIgnoreCase) Then
                entry.Folder = ""
            End If
        Next
        ' The folder and its subfolders leave the stored list too, by the same rule.
        _vaultFolders.RemoveAll(Function(f) f.Equals(folderPath, StringComparison.OrdinalIgnoreCase) OrElse f.StartsWith(folderPath & "/", StringComparison.OrdinalIgnoreCase))

        _folderFilter = ""
        SaveAndRefresh()
    End Sub

#End Region

#Region "Grid Drag — Source"

    ''' <summary>
    ''' Arms a grid drag only when the left button goes down on a data cell. Presses on headers or
    ''' empty space reset the start point, so MouseMove ignores them.
    ''' </summary>
    Private Sub Grid_DragMouseDown(sender As Object, e As MouseEventArgs)
        If e.Button <> MouseButtons.Left Then Exit Sub
        Dim hti = _grid.HitTest(e.X, e.Y)
        If hti.Type = DataGridViewHitTestType.Cell AndAlso hti.RowIndex >= 0 Then
            _gridDragStartPoint = New Point(e.X, e.Y)
        Else
            _gridDragStartPoint = Point.Empty
        End If
    End Sub

    ''' <summary>
    ''' Starts dragging entries only while the left button is held and the pointer has left the
    ''' grid. Movement inside the grid stays ordinary row selection.
    ''' </summary>
    Private Sub Grid_DragMouseMove(sender As Object, e As MouseEventArgs)
        If e.Button <> MouseButtons.Left OrElse _gridDragStartPoint = Point.Empty Then Exit Sub
        ' Drag ξεκινά ΜΟΝΟ αν το ποντίκι έχει βγει έξω από το grid.
        ' Αν είναι μέσα, ο χρήστης απλά σέρνει για επιλογή σειρών.
        Dim screenPos = _grid.PointToScreen(New Point(e.X, e.Y))
        ' Both the pointer and the grid rectangle are in screen coordinates, so the containment
        ' test does not depend on where the grid sits on the form.
        Dim gridScreenRect = _grid.RectangleToScreen(_grid.ClientRectangle)
        If gridScreenRect.Contains(screenPos) Then Exit Sub
        ' The pointer must also have moved beyond the system drag rectangle from the press point.
        ' Example: DragSize 4x4 and a press at (10,10); a move to (12,13) is within it and is
        ' ignored.
        If Math.Abs(e.X - _gridDragStartPoint.X) <= SystemInformation.DragSize.Width AndAlso
           Math.Abs(e.Y - _gridDragStartPoint.Y) <= SystemInformation.DragSize.Height Then Exit Sub

        ' Πολλαπλή επιλογή — πρώτα από SelectedRows, αλλιώς η γραμμή κάτω από drag start
        Dim ids As New List(Of String)
        ' Only rows whose Tag is a VaultEntry contribute ids. Rows without one are skipped
        ' silently.
        For Each row As DataGridViewRow In _grid.SelectedRows
            Dim viewEntry = TryCast(row.Tag, VaultEntry)
            If viewEntry IsNot Nothing Then ids.Add(viewEntry.Id)
        Next
        ' When nothing usable is selected, falls back to the single row under the original press
        ' point.
        If ids.Count = 0 Then
            Dim hti = _grid.HitTest(_gridDragStartPoint.X, _gridDragStartPoint.Y)
            If hti.RowIndex >= 0 AndAlso hti.RowIndex < _grid.Rows.Count Then
                Dim e2 = TryCast(_grid.Rows(hti.RowIndex).Tag, VaultEntry)
                If e2 IsNot Nothing Then ids.Add(e2.Id)
            End If
        End If
        If ids.Count > 0 Then
            ' The payload is plain text: "grid:" followed by ids joined with "|", for example
            ' "grid:a1|b2". DoDragDrop returns only when the drag ends, so the reset below runs
            ' afterwards.
            _grid.DoDragDrop("grid:" & String.Join("|", ids), DragDropEffects.Move)
        End If
        ' Reset on every path through here, so the next drag needs a fresh press.
        _gridDragStartPoint = Point.Empty
    End Sub

#End Region

#Region "Tree Drag — Source"

    ''' <summary>
    ''' Starts a folder drag from the tree. Root and special nodes are never dragged, so only real
    ''' folder paths enter the payload.
    ''' </summary>
    Private Sub TreeFolders_ItemDrag(sender As Object, e As ItemDragEventArgs)
        Dim node = TryCast(e.Item, TreeNode)
        If node Is Nothing Then Exit Sub
        Dim tag As String = CStr(node.Tag)
        ' Όχι drag για: "" (Όλα), "all", "favorites", "trash", "uncategorized", null
        If String.IsNullOrEmpty(tag) OrElse tag = "all" OrElse tag = "favorites" OrElse
       tag = "trash" OrElse tag = "uncategorized" Then Exit Sub

        ' Multi-drag: αν ο κόμβος που σέρνεται είναι ανάμεσα στους τρέχοντα επιλεγμένους,
        ' σέρνεται ολόκληρο το σύνολο _treeSelectedTags
        Dim paths As List(Of String)

        ' A selection holding only the dragged path takes the single-drag branch, which yields the
        ' same one-item list.
        If _treeSelectedTags.Contains(tag) AndAlso _treeSelectedTags.Count > 1 Then
            ' Ο κόμβος που σέρνουμε είναι μέσα στο multi-selection: σε όλους
            paths = _treeSelectedTags.ToList()
        Else
            ' Μεμονωμένο drag
            paths = New List(Of String) From {tag}
        End If

        ' Payload format is "tree:" plus the paths joined with "|", for example
        ' "tree:Work|Home/Bank". The drop handlers split it on the same character.
        _treeFolders.DoDragDrop("tree:" & String.Join("|", paths), DragDropEffects.Move)
    End Sub

#End Region

#Region "Tree Drop Target Events"

    ''' <summary>
    ''' Shows a move cursor only for text payloads that carry the tree: or grid: prefixes built by
    ''' this form's drag sources. Anything else is refused.
    ''' </summary>
    Private Sub TreeFolders_DragEnter(sender As Object, e As DragEventArgs)
        If e.Data.GetDataPresent(DataFormats.Text) AndAlso
           (CStr(e.Data.GetData(DataFormats.Text)).StartsWith("tree:", StringComparison.Ordinal) OrElse
            CStr(e.Data.GetData(DataFormats.Text)).StartsWith("grid:", StringComparison.Ordinal)) Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub TreeFolders_DragOver(sender As Object, e As DragEventArgs)
        ' DragEventArgs coordinates are in screen space, hence PointToClient before any hit test.
        Dim pt = _treeFolders.PointToClient(New Point(e.X, e.Y))

        ' Auto-scroll
        If pt.Y < 24 Then
            ' Inside the 24-pixel band at the top, one scroll step is added for every 8 pixels of
            ' depth. Example: pt.Y = 5 gives (24-5)\8+1 = 3 calls to ScrollTreeView(0).
            For i = 1 To (24 - pt.Y) \ 8 + 1
                ScrollTreeView(SB_LINEUP)
            Next
        ElseIf pt.Y > _treeFolders.ClientSize.Height - 24 Then
            ' Mirror case at the bottom edge. With a client height of 200 and pt.Y = 190,
            ' (190-176)\8+1 = 2 calls to ScrollTreeView(1).
            For i = 1 To (pt.Y - (_treeFolders.ClientSize.Height - 24)) \ 8 + 1
                ScrollTreeView(SB_LINEDOWN)
            Next
        End If

        ' With no node under the pointer, the drop is refused and any previous highlight is
        ' removed.
        Dim targetNode = _treeFolders.GetNodeAt(pt)
        If targetNode Is Nothing Then
            e.Effect = DragDropEffects.None
            _dragHighlightNode = Nothing
            _treeFolders.Invalidate()
            Exit Sub
        End If

        ' The If() turns missing text data into an empty string, so the prefix tests below never
        ' see Nothing.
        Dim dragText As String = If(CStr(e.Data.GetData(DataFormats.Text)), "")
        Dim targetTag As String = CStr(targetNode.Tag)

        ' Δεν επιτρέπονται drops στα «Όλοι τα passwords»/Αγαπημένα/Καλάθι/Αφακέλωτα
        If targetTag = "" OrElse targetTag = "all" OrElse targetTag = "favorites" OrElse
       targetTag = "trash" OrElse targetTag = "uncategorized" Then
            e.Effect = DragDropEffects.None
            _dragHighlightNode = Nothing
            _treeFolders.Invalidate()
            Exit Sub
        End If

        ' Έλεγχος αποκλεισμών drop: κάθε sourcePath απέναντι στο targetPath
        Dim blocked As Boolean = False
        ' Every dragged source is checked against the target. One blocked source refuses the whole
        ' drop here.
        If dragText.StartsWith("tree:", StringComparison.Ordinal) Then
            Dim sources As String() = dragText.Substring(5).Split(New Char() {"|"c}, StringSplitOptions.RemoveEmptyEntries)
            For Each src In sources
                If IsFolderMoveBlocked(src, targetTag) Then
                    blocked = True
                    Exit For
                End If
            Next
            If blocked Then
                e.Effect = DragDropEffects.None
                _dragHighlightNode = Nothing
                _treeFolders.Invalidate()
                SetStatus("")
                Exit Sub
            End If

            ' Στατιστικά επηρεαζόμενων εγγραφών και νέου path
            Dim totalAffected As Integer = 0
            ' Subfolder names are counted at the first level below each source only. Example: src
            ' "Work" with entries in "Work", "Work/Mail/A" and "Work/Bank" gives 3 records and 2
            ' subfolders.
            Dim uniqueSubFolders As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            For Each src In sources
                For Each e2 In _entries
                    Dim fp As String = If(e2.Folder, "")
                    If fp.Equals(src, StringComparison.OrdinalIgnoreCase) OrElse
                   fp.StartsWith(src & "/", StringComparison.OrdinalIgnoreCase) Then
                        totalAffected += 1
                        If fp.StartsWith(src & "/", StringComparison.OrdinalIgnoreCase) Then
                            ' Καταγραφή πρώτου επιπέδου υποφακέλου
                            Dim rel = fp.Substring(src.Length + 1)
                            Dim firstLevel = rel.Split("/"c)(0)
                            uniqueSubFolders.Add(firstLevel)
                        End If
                    End If
                Next
            Next

            Dim statusText As String
            If sources.Length = 1 Then
                ' Preview of the single-source destination: the source's leaf name is appended to
                ' the target. Example: dragging "Home/Bank" onto "Archive" shows "Archive/Bank",
                ' the same path MoveFoldersToFolder builds.
                Dim srcName As String = If(sources(0).Contains("/"c), sources(0).Substring(sources(0).LastIndexOf("/"c) + 1), sources(0))
                Dim newPath As String = targetTag & "/" & srcName
                statusText = "Μεταφορά: «" & sources(0) & "» → «" & newPath & "» · Εγγραφές: " & totalAffected
            Else
                statusText = "Μεταφορά: " & sources.Length & " φακέλων → «" & targetTag & "» · Εγγραφές: " & totalAffected
            End If
            If uniqueSubFolders.Count > 0 Then
                statusText &= " · Υποφάκελοι: " & uniqueSubFolders.Count
            End If
            SetStatus(statusText)

        ElseIf dragText.StartsWith("grid:", StringComparison.Ordinal) Then
            ' Entry drags are previewed by name or count only. No blocking check applies to them.
            Dim ids As String() = dragText.Substring(5).Split(New Char() {"|"c}, StringSplitOptions.RemoveEmptyEntries)
            If ids.Length = 1 Then
                Dim entry = _entries.FirstOrDefault(Function(x) x.Id = ids(0))
                If entry IsNot Nothing Then
                    ' Falls back to Website when Name is blank, so the preview always has a label.
                    Dim entryName As String = If(Not String.IsNullOrWhiteSpace(entry.Name), entry.Name, entry.Website)
                    SetStatus("Μεταφορά: «" & entryName & "» → «" & targetTag & "»")
                End If
            ElseIf ids.Length > 1 Then
                SetStatus("Μεταφορά: " & ids.Length & " εγγραφές → «" & targetTag & "»")
            End If
        End If

        ' Reached for every target that passed the special-node check and was not blocked above.
        e.Effect = DragDropEffects.Move

        ' Repaints only when the highlighted node changes, instead of on every DragOver event.
        If _dragHighlightNode IsNot targetNode Then
            _dragHighlightNode = targetNode
            _treeFolders.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Clears the target highlight and the move preview text when the pointer leaves the tree.
    ''' </summary>
    Private Sub TreeFolders_DragLeave(sender As Object, e As EventArgs)
        _dragHighlightNode = Nothing
        _treeFolders.Invalidate()
        SetStatus("")
    End Sub

    ''' <summary>
    ''' Performs the move at the node under the pointer. The highlight is cleared before any early
    ''' exit. The special-node rule is checked again here, because the drop arrives independently of
    ''' the DragOver effect.
    ''' </summary>
    Private Sub TreeFolders_DragDrop(sender As Object, e As DragEventArgs)
        Dim pt = _treeFolders.PointToClient(New Point(e.X, e.Y))
        Dim targetNode = _treeFolders.GetNodeAt(pt)
        _dragHighlightNode = Nothing
        _treeFolders.Invalidate()
        If targetNode Is Nothing Then Exit Sub

        Dim targetTag As String = CStr(targetNode.Tag)
        If String.IsNullOrEmpty(targetTag) OrElse targetTag = "all" OrElse targetTag = "favorites" OrElse
        targetTag = "trash" OrElse targetTag = "uncategorized" Then Exit Sub

        Dim dragText As String = If(CStr(e.Data.GetData(DataFormats.Text)), "")

        If dragText.StartsWith("tree:", StringComparison.Ordinal) Then
            Dim sources = dragText.Substring(5).Split(New Char() {"|"c}, StringSplitOptions.RemoveEmptyEntries).ToList()
            MoveFoldersToFolder(sources, targetTag)
            ' The selected paths were just rewritten, so the selection set is emptied rather than
            ' left pointing at old paths.
            _treeSelectedTags.Clear()

        ElseIf dragText.StartsWith("grid:", StringComparison.Ordinal) Then
            Dim ids = dragText.Substring(5).Split(New Char() {"|"c}, StringSplitOptions.RemoveEmptyEntries)
            ' Entries already in the target folder are skipped inside MoveEntriesToFolder.
            MoveEntriesToFolder(ids, targetTag)

        End If
    End Sub

#End Region

#Region "Folder & Entries — Move ops"

    ''' <summary>
    ''' Moves one folder's entries under destPath, keeping the folder's leaf name and inner
    ''' structure. Example: source "Home/Bank" to "Archive" turns "Home/Bank/Cards" into
    ''' "Archive/Bank/Cards". If no entry matches, it only reports that in the status line.
    ''' </summary>
    Private Sub MoveFolderToFolder(sourcePath As String, destPath As String)
        If String.IsNullOrEmpty(sourcePath) OrElse String.IsNullOrEmpty(destPath) Then Exit Sub
        If IsFolderMoveBlocked(sourcePath, destPath) Then Exit Sub

        ' Συλλογή επηρεαζόμενων εγγραφών: ακριβώς στο sourcePath ή υποφάκελοί του
        Dim affectedCount As Integer = 0
        Dim uniqueSubFolders As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

        For Each entry In _entries
            Dim fp As String = If(entry.Folder, "")
            If fp.Equals(sourcePath, StringComparison.OrdinalIgnoreCase) OrElse
            fp.StartsWith(sourcePath & "/", StringComparison.OrdinalIgnoreCase) Then
                affectedCount += 1
                If fp.StartsWith(sourcePath & "/", StringComparison.OrdinalIgnoreCase) Then
                    ' Καταγραφή μοναδικού πρώτου υποφακέλου
                    Dim rel = fp.Substring(sourcePath.Length + 1)
                    Dim firstLevel = rel.Split("/"c)(0)
                    uniqueSubFolders.Add(firstLevel)
                End If
            End If
        Next
        If affectedCount = 0 Then
            SetStatus("Δεν βρέθηκαν εγγραφές στο φάκελο «" & sourcePath & "».")
            Exit Sub
        End If

        Dim sourceName As String = If(sourcePath.Contains("/"c), sourcePath.Substring(sourcePath.LastIndexOf("/"c) + 1), sourcePath)
        Dim newPath As String = destPath & "/" & sourceName

        For Each entry In _entries
            Dim fp As String = If(entry.Folder, "")
            If fp.Equals(sourcePath, StringComparison.OrdinalIgnoreCase) OrElse
           fp.StartsWith(sourcePath & "/", StringComparison.OrdinalIgnoreCase) Then
                entry.Folder = newPath & fp.Substring(sourcePath.Length)
            End If
        Next

        SaveAndRefresh()
        SelectTreeTag(newPath)
    End Sub

    ''' <summary>
    ''' Assigns each listed entry to destPath. Empty ids, unknown ids and entries already in
    ''' destPath (ignoring case) are skipped. Nothing is saved unless at least one entry actually
    ''' moved.
    ''' </summary>
    Private Sub MoveEntriesToFolder(entryIds As String(), destPath As String)
        If entryIds Is Nothing OrElse entryIds.Length = 0 Then Exit Sub
        Dim movedCount As Integer = 0
        For Each id In entryIds
            If String.IsNullOrEmpty(id) Then Continue For
            ' Each id does a linear search, so cost grows with the number of ids times the number
            ' of entries.
            Dim entry = _entries.FirstOrDefault(Function(e2) e2.Id = id)
            If entry Is Nothing Then Continue For
            Dim current As String = If(entry.Folder, "")
            If current.Equals(destPath, StringComparison.OrdinalIgnoreCase) Then Continue For
            entry.Folder = destPath
            movedCount += 1
        Next
        If movedCount > 0 Then SaveAndRefresh()
    End Sub

    ''' <summary>
    ''' Returns True for moves that are meaningless or would nest a folder inside itself: empty
    ''' paths, a folder onto itself, a folder onto its own descendant (for example "Work" into
    ''' "Work/Mail"), or a folder onto its current parent.
    ''' </summary>
    Private Function IsFolderMoveBlocked(sourcePath As String, destPath As String) As Boolean
        If String.IsNullOrEmpty(sourcePath) OrElse String.IsNullOrEmpty(destPath) Then Return True
        If sourcePath.Equals(destPath, StringComparison.OrdinalIgnoreCase) Then Return True
        If destPath.StartsWith(sourcePath & "/", StringComparison.OrdinalIgnoreCase) Then Return True
        ' Moving onto the current parent would produce the same path again. For example,
        ' "Work/Mail" dropped on "Work" stays "Work/Mail".
        If String.Equals(GetParentFolder(sourcePath), destPath, StringComparison.OrdinalIgnoreCase) Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Moves several folders under destPath and skips blocked sources one by one. For each source
    ''' it applies the same prefix rewrite to entry folders and to _vaultFolders, so subfolders move
    ''' along.
    ''' </summary>
    Private Sub MoveFoldersToFolder(sources As List(Of String), destPath As String)
        If sources Is Nothing OrElse sources.Count = 0 OrElse String.IsNullOrEmpty(destPath) Then Exit Sub
        Dim affectedCount As Integer = 0
        Dim anyChanged As Boolean = False

        For Each sourcePath In sources
            If IsFolderMoveBlocked(sourcePath, destPath) Then Continue For

            ' 1. Ενημέρωση Folder των entries
            For Each entry In _entries
                Dim fp As String = If(entry.Folder, "")
                If fp.Equals(sourcePath, StringComparison.OrdinalIgnoreCase) OrElse
                   fp.StartsWith(sourcePath & "/", StringComparison.OrdinalIgnoreCase) Then
                    Dim leaf = If(sourcePath.Contains("/"c), sourcePath.Substring(sourcePath.LastIndexOf("/"c) + 1), sourcePath)
                    ' Example: source "Home/Bank", dest "Archive", entry in "Home/Bank/Cards"; the
                    ' leaf is "Bank" and the remainder "/Cards", giving "Archive/Bank/Cards".
                    entry.Folder = destPath & "/" & leaf & fp.Substring(sourcePath.Length)
                    affectedCount += 1
                End If
            Next

            ' 2. Ενημέρωση _vaultFolders
            Dim sourceName As String = If(sourcePath.Contains("/"c), sourcePath.Substring(sourcePath.LastIndexOf("/"c) + 1), sourcePath)
            Dim newPath As String = destPath & "/" & sourceName
            For i As Integer = 0 To _vaultFolders.Count - 1
                If _vaultFolders(i).Equals(sourcePath, StringComparison.OrdinalIgnoreCase) Then
                    _vaultFolders(i) = newPath
                    anyChanged = True
                ElseIf _vaultFolders(i).StartsWith(sourcePath & "/", StringComparison.OrdinalIgnoreCase) Then
                    _vaultFolders(i) = newPath & _vaultFolders(i).Substring(sourcePath.Length)
                    anyChanged = True
                End If
            Next
        Next

        ' Saves if either entries or stored folder paths changed. The selection moves to destPath
        ' because several new paths may exist under it.
        If affectedCount > 0 OrElse anyChanged Then
            SaveAndRefresh()
            SelectTreeTag(destPath)
        End If
    End Sub

#End Region

End Class
