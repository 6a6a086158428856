Imports System.ComponentModel

Partial Public Class MainForm
    Inherits Form

    ' === Theme context menu ===

    ''' <summary>
    ''' Fills the Theme menu and, once BuildRibbon has created it, the ribbon's theme drop-down
    ''' with one item per built-in theme (Tag = theme Name) plus Custom. Each list is cleared
    ''' first, so a second call rebuilds instead of adding twice.
    ''' </summary>
    Private Sub BuildThemeMenus()
        If mnuTheme IsNot Nothing Then FillThemeItems(mnuTheme.DropDownItems)
        If _themeCtx IsNot Nothing Then FillThemeItems(_themeCtx.Items)
    End Sub

    Private Sub FillThemeItems(items As ToolStripItemCollection)
        items.Clear()
        For Each t In ThemeManager.AvailableThemes
            items.Add(New ToolStripMenuItem(t.DisplayName, Nothing, AddressOf ThemeItem_Click) With {.Tag = t.Name})
        Next
        items.Add(New ToolStripSeparator())
        items.Add(New ToolStripMenuItem(ThemeManager.DisplayName("Custom") & "…", Nothing, AddressOf ThemeItem_Click) With {.Tag = "Custom"})
    End Sub

    ''' <summary>
    ''' Sets the chosen theme (Custom only after OK in ThemeCustomForm), stores its name in
    ''' settings.json for the next start and re-themes the window, the menus and the tray menu.
    ''' </summary>
    Private Sub ThemeItem_Click(sender As Object, e As EventArgs)
        Dim name = CStr(DirectCast(sender, ToolStripItem).Tag)
        If name = "Custom" Then
            Using dlg As New ThemeCustomForm()
                If dlg.ShowDialog(Me) <> DialogResult.OK Then Return
                ThemeManager.SetCustomColors(dlg.ResultColors)
                ThemeManager.SaveCustomToSettings(_settings)
            End Using
        Else
            ThemeManager.SetTheme(name)
        End If
        _settings.ThemeName = ThemeManager.CurrentThemeName
        SettingsService.Save(_settings)

        ThemeManager.Apply(Me)
        ApplyRibbonTheme()
        ThemeManager.RefreshMenuIcons(_mainMenu)
        If _trayCtx IsNot Nothing Then ThemeManager.RefreshTrayIcons(_trayCtx)
        DwmHelper.ApplyTitleBarTheme(Me, DwmHelper.IsDarkTheme())
        RefreshFolderHighlight()
        UpdateThemeMenu()
        SetStatus("Θέμα: " & ThemeManager.DisplayName(_settings.ThemeName))
    End Sub

    ''' <summary>
    ''' Ticks the item whose Tag equals the current theme name in both the context menu and the
    ''' Theme menu, and unticks the others; items without a Tag are skipped, and nothing runs until
    ''' both menus exist.
    ''' </summary>
    Private Sub UpdateThemeMenu()
        If _themeCtx Is Nothing OrElse mnuTheme Is Nothing Then Return
        Dim current = ThemeManager.CurrentThemeName
        For Each item As ToolStripItem In _themeCtx.Items
            If TypeOf item Is ToolStripMenuItem AndAlso item.Tag IsNot Nothing Then
                DirectCast(item, ToolStripMenuItem).Checked = (CStr(item.Tag) = current)
            End If
        Next
        For Each item As ToolStripItem In mnuTheme.DropDownItems
            If TypeOf item Is ToolStripMenuItem AndAlso item.Tag IsNot Nothing Then
                DirectCast(item, ToolStripMenuItem).Checked = (CStr(item.Tag) = current)
            End If
        Next
    End Sub


    ' === VS-Code-style layout: TreeView left, DataGridView right ===
    Private Sub SetupBookmarkLayout()
        ' Create the folder tree control (filled by RebuildFolderTree)
        _treeFolders = New TreeView With {
            .Dock = DockStyle.Fill,
            .HideSelection = False,
            .BorderStyle = BorderStyle.None,
            .Indent = 16,
            .DrawMode = TreeViewDrawMode.OwnerDrawText
        }

        ' Build the split panels programmatically and move the grid into them
        Dim panelWidth = Math.Max(FolderPanelMinWidth, Math.Min(_settings.FolderPanelWidth, 500))
        ' The saved width was clamped to 60–500 just above, so a stored 20 becomes 60 and a stored
        ' 900 becomes 500.
        _pnlFolders = New Panel With {
            .Dock = DockStyle.Left,
            .Width = panelWidth,
            .MinimumSize = New Size(FolderPanelMinWidth, 0)
        }
        _pnlFolders.Controls.Add(_treeFolders)

        _splitBar = New Panel With {
            .Name = "_splitBar",
            .Dock = DockStyle.Left,
            .Width = SplitBarWidth,
            .Cursor = Cursors.VSplit
        }
        AddHandler _splitBar.MouseDown, AddressOf SplitBar_MouseDown
        AddHandler _splitBar.MouseMove, AddressOf SplitBar_MouseMove
        AddHandler _splitBar.MouseUp, AddressOf SplitBar_MouseUp

        _pnlSplitHost = New Panel With {
            .Dock = DockStyle.Fill,
            .Name = "_pnlSplitHost"
        }
        ' The grid leaves the form and is rehosted, so it fills whatever the folder panel and
        ' split bar leave over.
        Controls.Remove(_grid)
        _grid.Dock = DockStyle.Fill
        _pnlSplitHost.Controls.Add(_grid)
        _pnlSplitHost.Controls.Add(_splitBar)
        ' Docked controls are laid out from the last added to the first, so the folder panel takes
        ' the left edge, the bar sits to its right and the grid fills the rest; reordering these
        ' adds reorders the layout.
        _pnlSplitHost.Controls.Add(_pnlFolders)
        Controls.Add(_pnlSplitHost)
        ' Bringing the host to the front makes it dock last, so it fills only the space left by
        ' the form's other docked controls.
        Controls.SetChildIndex(_pnlSplitHost, 0)

        AddHandler _treeFolders.AfterSelect, AddressOf FolderTree_AfterSelect
        AddHandler _treeFolders.NodeMouseClick, AddressOf Tree_NodeMouseClick
        AddHandler _treeFolders.DrawNode, AddressOf TreeFolders_DrawNode

        ' Wire hover-expand for collapsed nodes during drag-and-drop
        TreeHoverHelper.WireTreeHover(_treeFolders)

        ' === Tree drag-and-drop ===
        _treeFolders.AllowDrop = True
        AddHandler _treeFolders.ItemDrag, AddressOf TreeFolders_ItemDrag
        AddHandler _treeFolders.DragEnter, AddressOf TreeFolders_DragEnter
        AddHandler _treeFolders.DragOver, AddressOf TreeFolders_DragOver
        AddHandler _treeFolders.DragLeave, AddressOf TreeFolders_DragLeave
        AddHandler _treeFolders.DragDrop, AddressOf TreeFolders_DragDrop

        ' Build tree context menu
        _treeCtx = New ContextMenuStrip()
        _mnuTreeNewFolder = New ToolStripMenuItem("Δημιουργία φακέλου")
        _mnuTreeMoveToFolder = New ToolStripMenuItem("Μεταφορά σε φάκελο...")
        _mnuTreeRename = New ToolStripMenuItem("Μετονομασία φακέλου")
        _mnuTreeDelete = New ToolStripMenuItem("Διαγραφή φακέλου")
        _treeCtx.Items.Add(_mnuTreeNewFolder)
        _treeCtx.Items.Add(_mnuTreeMoveToFolder)
        _treeCtx.Items.Add(_mnuTreeRename)
        _treeCtx.Items.Add(_mnuTreeDelete)
        _treeFolders.ContextMenuStrip = _treeCtx
        AddHandler _treeCtx.Opening, AddressOf TreeCtx_Opening
        AddHandler _mnuTreeNewFolder.Click, AddressOf MnuTreeNewFolder_Click
        AddHandler _mnuTreeMoveToFolder.Click, AddressOf MnuTreeMoveToFolder_Click
        AddHandler _mnuTreeRename.Click, AddressOf MnuTreeRename_Click
        AddHandler _mnuTreeDelete.Click, AddressOf MnuTreeDelete_Click

        RebuildFolderTree()
    End Sub

    ' === Split bar drag events ===
    Private Sub SplitBar_MouseDown(sender As Object, e As MouseEventArgs)
        If e.Button = MouseButtons.Left AndAlso _pnlFolders IsNot Nothing Then
            _splitDragging = True
            ' Screen coordinates are used because the bar itself moves as the width changes, so a
            ' position relative to the bar would drift during the drag.
            _splitDragStartX = Control.MousePosition.X
            _splitDragStartWidth = _pnlFolders.Width
            ' Capture keeps MouseMove and MouseUp arriving at the bar even when a fast drag takes
            ' the pointer off it.
            _splitBar.Capture = True
        End If
    End Sub
    Private Sub SplitBar_MouseMove(sender As Object, e As MouseEventArgs)
        If _splitDragging AndAlso _pnlFolders IsNot Nothing AndAlso _pnlSplitHost IsNot Nothing Then
            Dim deltaX As Integer = Control.MousePosition.X - _splitDragStartX
            ' The 6 is the bar's width: an 800-pixel host allows at most 800 - 200 - 6 = 594, and
            ' a host narrower than 266 still allows the 60-pixel minimum.
            Dim maxW = Math.Max(FolderPanelMinWidth, _pnlSplitHost.ClientSize.Width - GridPanelMinWidth - SplitBarWidth)
            ' Width at press time plus the pointer's travel, clamped: starting at 200 and moving
            ' 500 right gives 700, cut back to 594 in an 800-pixel host.
            Dim newW = Math.Max(FolderPanelMinWidth, Math.Min(maxW, _splitDragStartWidth + deltaX))
            If newW <> _pnlFolders.Width Then
                _pnlFolders.Width = newW
                ' Layout and repaint are forced at once so the grid follows the bar during the
                ' drag rather than after release.
                _pnlSplitHost.PerformLayout()
                _pnlSplitHost.Update()
            End If
        End If
    End Sub
    Private Sub SplitBar_MouseUp(sender As Object, e As MouseEventArgs)
        If _splitDragging Then
            _splitDragging = False
            _splitBar.Capture = False
        End If
    End Sub

    ' === Rebuild the folder tree: special nodes plus all folders ===
    Private Sub RebuildFolderTree()
        ' Returning while the flag is set keeps one rebuild from nesting inside another.
        If _treeFolders Is Nothing OrElse _suppressTreeEvents Then Return

        ' Remember selected path, top visible node, and expanded set
        Dim savedPath As String = Nothing
        ' Selection, scroll position and expanded state are captured by tag before the nodes are
        ' cleared; the expanded set ignores case.
        If _treeFolders.SelectedNode IsNot Nothing Then savedPath = CStr(_treeFolders.SelectedNode.Tag)
        Dim topPath As String = Nothing
        If _treeFolders.TopNode IsNot Nothing Then topPath = CStr(_treeFolders.TopNode.Tag)
        Dim expandedSet As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        CollectExpandedTags(_treeFolders.Nodes, expandedSet)

        ' Assigning SelectedNode below raises AfterSelect, which returns at once while this flag
        ' is set, so filters are not reapplied mid-rebuild.
        _suppressTreeEvents = True
        Try
            _treeFolders.BeginUpdate()
            _treeFolders.Nodes.Clear()

            ' Add special nodes
            _treeFolders.Nodes.Add("Όλα").Tag = "all"
            _treeFolders.Nodes.Add("Αγαπημένα").Tag = "favorites"
            _treeFolders.Nodes.Add("Χωρίς κατηγορία").Tag = "uncategorized"

            ' Paths are added part by part, so "Work/Sites" also yields a "Work" node even when
            ' nothing uses "Work" on its own.
            For Each folderPath In GetFolderList()
                AddFolderPath(_treeFolders.Nodes, folderPath)
            Next

            ' Add Trash node at end
            _treeFolders.Nodes.Add("Κάδος").Tag = "trash"

            ' Expand all top-level nodes
            For Each n As TreeNode In _treeFolders.Nodes
                ' All top-level nodes open first; deeper nodes reopen only if their tag was in the
                ' saved expanded set.
                n.Expand()
            Next

            ' Restore previously expanded nodes
            RestoreExpandedTags(_treeFolders.Nodes, expandedSet)

            _treeFolders.EndUpdate()

            ' Restore selection to previously selected node if it still exists
            Dim restored As TreeNode = Nothing
            If savedPath IsNot Nothing Then restored = FindNode(_treeFolders.Nodes, savedPath)
            ' If the old selection no longer exists, for example after its folder was deleted,
            ' selection falls back to the first node, "all", and the filters are reset here by
            ' hand because AfterSelect is suppressed.
            If restored Is Nothing Then
                restored = _treeFolders.Nodes(0)
                _favoritesOnly = False
                _folderFilter = ""
            End If
            _treeFolders.SelectedNode = restored
            RefreshFolderHighlight()
            UpdateFolderRibbonState()

            ' Restore top visible node position after EndUpdate
            If topPath IsNot Nothing Then
                ' The top node is restored last, after EndUpdate, so the tree scrolls back to
                ' where it was instead of to the newly selected node.
                Dim topNode = FindNode(_treeFolders.Nodes, topPath)
                If topNode IsNot Nothing Then
                    _treeFolders.TopNode = topNode
                End If
            End If
        Finally
            ' Reset in Finally so a failure during the rebuild cannot leave tree events silenced.
            _suppressTreeEvents = False
        End Try
    End Sub
    ' === Folder tree: collect the tags of all expanded nodes ===
    Private Sub CollectExpandedTags(nodes As TreeNodeCollection, result As HashSet(Of String))
        ' Walks every level, children of collapsed nodes included, so an expanded subfolder under
        ' a collapsed parent is remembered too.
        For Each node As TreeNode In nodes
            If node.IsExpanded AndAlso node.Tag IsNot Nothing Then result.Add(CStr(node.Tag))
            CollectExpandedTags(node.Nodes, result)
        Next
    End Sub

    Private Sub RestoreExpandedTags(nodes As TreeNodeCollection, expandedTags As HashSet(Of String))
        For Each node As TreeNode In nodes
            If node.Tag IsNot Nothing AndAlso expandedTags.Contains(CStr(node.Tag)) Then node.Expand()
            RestoreExpandedTags(node.Nodes, expandedTags)
        Next
    End Sub

    ''' <summary>
    ''' Splits on "/", trims each part, skips empty ones and creates any missing node: "Work//Sites
    ''' " gives nodes tagged "Work" and "Work/Sites". Existing nodes are reused, so shared prefixes
    ''' merge into one branch.
    ''' </summary>
    Private Sub AddFolderPath(nodes As TreeNodeCollection, path As String)
        Dim parts = path.Split("/"c)
        Dim current As TreeNodeCollection = nodes
        Dim accumulated As String = ""
        For i = 0 To parts.Length - 1
            Dim part = parts(i).Trim()
            If part = "" Then Continue For
            accumulated = If(accumulated = "", part, accumulated & "/" & part)
            Dim existing = FindNode(current, accumulated)
            If existing Is Nothing Then
                existing = current.Add(part)
                existing.Tag = accumulated
            End If
            current = existing.Nodes
        Next
    End Sub

    ''' <summary>
    ''' Depth-first, pre-order search returning the first node whose Tag matches, or Nothing; a node
    ''' without a Tag compares equal to an empty tag.
    ''' </summary>
    Private Function FindNode(nodes As TreeNodeCollection, tag As String) As TreeNode
        For Each node As TreeNode In nodes
            If CStr(node.Tag) = tag Then Return node
            Dim found = FindNode(node.Nodes, tag)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ''' <summary>Every node of the collection and below it, depth-first, parents before children.</summary>
    Private Iterator Function AllTreeNodes(nodes As TreeNodeCollection) As IEnumerable(Of TreeNode)
        For Each node As TreeNode In nodes
            Yield node
            For Each child In AllTreeNodes(node.Nodes)
                Yield child
            Next
        Next
    End Function

    ' === Folder tree highlight: current folder filter or uncategorized node highlighted with accent ===
    Private Sub RefreshFolderHighlight()
        If _treeFolders Is Nothing Then Return
        Dim colors = ThemeManager.GetColors()
        For Each node In AllTreeNodes(_treeFolders.Nodes)
            ' Only a folder filter or the uncategorised view gets the accent; under "all" or
            ' favourites every node keeps the tree's own colours.
            If (_folderFilter <> "" AndAlso node.Tag IsNot Nothing AndAlso CStr(node.Tag) = _folderFilter) OrElse
               (_uncategorizedOnly AndAlso node.Tag IsNot Nothing AndAlso CStr(node.Tag) = "uncategorized") Then
                node.BackColor = colors.Accent
                node.ForeColor = colors.AccentFore
            Else
                node.BackColor = _treeFolders.BackColor
                node.ForeColor = _treeFolders.ForeColor
            End If
        Next
    End Sub

    ' === Get list of folder path strings from entries and vault folders, alphabetically sorted ===
    Private Function GetFolderList() As List(Of String)
        ' Entry folders are trimmed and de-duplicated ignoring case, then vault folders are
        ' appended and de-duplicated again; the first spelling wins, so an entry's "Work" hides a
        ' vault "WORK". The result is sorted ignoring case.
        Return _entries _
            .Where(Function(e) Not String.IsNullOrWhiteSpace(e.Folder)) _
            .Select(Function(e) e.Folder.Trim()) _
            .Distinct(StringComparer.OrdinalIgnoreCase) _
            .Concat(_vaultFolders.Where(Function(f) Not String.IsNullOrWhiteSpace(f))) _
            .Distinct(StringComparer.OrdinalIgnoreCase) _
            .OrderBy(Function(f) f, StringComparer.OrdinalIgnoreCase) _
            .ToList()
    End Function
    ''' <summary>
    ''' Turns the chosen node into filter state: at most one of favourites, uncategorised or a
    ''' folder path is active ("all" clears them all), and the grid is then refreshed.
    ''' </summary>
    Private Sub FolderTree_AfterSelect(sender As Object, e As TreeViewEventArgs)
        ' With Ctrl held alone the click is building a multi-selection in Tree_NodeMouseClick, so
        ' the filter stays as it is.
        If _suppressTreeEvents OrElse ModifierKeys = Keys.Control Then Return

        Dim tag As String = If(e.Node IsNot Nothing, CStr(e.Node.Tag), "")
        ' A node reached by the arrow keys or by the program, outside the chosen folders, ends the
        ' multi-selection, so Move and Delete act on it; a click chooses it again afterwards.
        If Not _treeSelectedTags.Contains(tag) Then _treeSelectedTags.Clear() : _treeFolders.Invalidate()

        ' Trash is not a filter: selecting "all" raises AfterSelect again, which clears the
        ' filters and refreshes the grid, and then the trash view opens.
        If tag = "trash" Then
            SelectTreeTag("all")
            MnuTrash_Click(Me, EventArgs.Empty)
            Return
        ElseIf tag = "favorites" Then
            _favoritesOnly = True
            _uncategorizedOnly = False
            _folderFilter = ""
        ElseIf tag = "uncategorized" Then
            _favoritesOnly = False
            _uncategorizedOnly = True
            _folderFilter = ""
        ElseIf tag = "all" OrElse tag = "" Then
            _favoritesOnly = False
            _uncategorizedOnly = False
            _folderFilter = ""
        Else
            _favoritesOnly = False
            _uncategorizedOnly = False
            _folderFilter = tag
        End If
        UpdateFolderRibbonState()
        RefreshGrid()
    End Sub

    ''' <summary>
    ''' Returns the part before the last slash: "Work/Sites/News" gives "Work/Sites", while "Work"
    ''' or an empty path gives "".
    ''' </summary>
    Private Function GetParentFolder(path As String) As String
        If String.IsNullOrEmpty(path) Then Return ""
        Dim slashIndex = path.LastIndexOf("/"c)
        If slashIndex < 0 Then Return ""
        Return path.Substring(0, slashIndex)
    End Function

    ''' <summary>
    ''' Selecting the node raises AfterSelect unless tree events are suppressed; a tag with no
    ''' matching node changes nothing.
    ''' </summary>
    Private Sub SelectTreeTag(tag As String)
        If _treeFolders Is Nothing Then Return
        Dim node = FindNode(_treeFolders.Nodes, tag)
        If node IsNot Nothing Then
            _treeFolders.SelectedNode = node
            RefreshFolderHighlight()
        End If
    End Sub

    Private Sub Tree_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs)
        If e.Node IsNot Nothing Then
            Dim tag As String = CStr(e.Node.Tag)
            ' Clicking a special node ends any multi-selection, since those nodes cannot be moved,
            ' renamed or deleted.
            If tag = "" OrElse tag = "all" OrElse tag = "favorites" OrElse tag = "trash" OrElse tag = "uncategorized" Then
                _treeSelectedTags.Clear()
                Return
            End If
            ' A right click only makes the node current for the context menu's checks. On a chosen
            ' folder the set is kept, so Move and Delete still act on all chosen folders; on any
            ' other folder the set is dropped, so they act on the right-clicked one.
            If e.Button = MouseButtons.Right Then
                _treeFolders.SelectedNode = e.Node
                If Not _treeSelectedTags.Contains(tag) Then _treeSelectedTags.Clear() : _treeFolders.Invalidate()
                Return
            End If
            ' Ctrl alone toggles the clicked folder; any other modifier combination is treated as
            ' a plain click.
            If ModifierKeys = Keys.Control Then
                If _treeSelectedTags.Contains(tag) Then
                    _treeSelectedTags.Remove(tag)
                Else
                    ' A folder joins only if it has the same parent as those already chosen: with
                    ' {"Work/A"}, "Work/B" is added while "Home/C" only beeps. All top-level
                    ' folders share the parent "".
                    Dim thisParent = GetParentFolder(tag)
                    If _treeSelectedTags.Count > 0 Then
                        Dim firstParent = GetParentFolder(_treeSelectedTags.First())
                        If Not String.Equals(thisParent, firstParent, StringComparison.OrdinalIgnoreCase) Then
                            System.Media.SystemSounds.Beep.Play()
                            Return
                        End If
                    End If
                    _treeSelectedTags.Add(tag)
                End If
            Else
                _treeSelectedTags.Clear()
                _treeSelectedTags.Add(tag)
            End If
            ' Repaints the owner-drawn tree after the set changes.
            _treeFolders.Invalidate()
            UpdateFolderRibbonState()
        End If
    End Sub
    ''' <summary>
    ''' With two folders Ctrl-selected, Move and Delete stay enabled but New folder and Rename are
    ''' off; on a special node only New folder can be enabled.
    ''' </summary>
    Private Sub TreeCtx_Opening(sender As Object, e As CancelEventArgs)
        Dim node As TreeNode = _treeFolders.SelectedNode
        Dim tag As String = If(node IsNot Nothing, CStr(node.Tag), "")
        Dim isCustomFolder As Boolean = tag <> "" AndAlso tag <> "all" AndAlso tag <> "favorites" AndAlso
            tag <> "trash" AndAlso tag <> "uncategorized"
        Dim hasMultiSelect As Boolean = _treeSelectedTags.Count > 1

        _mnuTreeNewFolder.Enabled = Not hasMultiSelect
        _mnuTreeMoveToFolder.Enabled = isCustomFolder
        _mnuTreeRename.Enabled = isCustomFolder AndAlso Not hasMultiSelect
        _mnuTreeDelete.Enabled = isCustomFolder
    End Sub

    ''' <summary>
    ''' The Ctrl-selected set takes priority; with an empty set the selected node counts only if it
    ''' is a real folder, so special nodes yield an empty list.
    ''' </summary>
    Private Function GetTreeMenuSources() As List(Of String)
        Dim sources As New List(Of String)
        If _treeSelectedTags.Count > 0 Then
            sources.AddRange(_treeSelectedTags)
        ElseIf _treeFolders.SelectedNode IsNot Nothing Then
            Dim tag As String = CStr(_treeFolders.SelectedNode.Tag)
            If tag <> "" AndAlso tag <> "all" AndAlso tag <> "favorites" AndAlso
               tag <> "trash" AndAlso tag <> "uncategorized" Then
                sources.Add(tag)
            End If
        End If
        Return sources
    End Function

    Private Sub MnuTreeMoveToFolder_Click(sender As Object, e As EventArgs)
        Dim sources = GetTreeMenuSources()
        If sources.Count = 0 Then Return

        ' The entries' and the vault's folders are offered here; the first source is handed to the
        ' picker with them.
        Using picker As New FolderPickerForm(GetFolderList(), sources(0))
            If picker.ShowDialog(Me) <> DialogResult.OK Then Return
            Dim newFolder As String = picker.SelectedFolder

            If String.IsNullOrEmpty(newFolder) Then Return

            ' Every source is checked before anything moves; the first blocked one is reported and
            ' the whole move is abandoned.
            For Each folderPath In sources
                If IsFolderMoveBlocked(folderPath, newFolder) Then
                    MessageBox.Show("Δεν μπορείτε να μεταφέρετε τον φάκελο «" & folderPath & "» μέσα στον εαυτό του, σε υποφάκελο του ή στον γονέα του.", "Μεταφορά φακέλου", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return
                End If
            Next

            ' The set is cleared only after a move actually runs; cancelling or a blocked move
            ' keeps it.
            MoveFoldersToFolder(sources, newFolder)
            _treeSelectedTags.Clear()
        End Using
    End Sub

    ''' <summary>
    ''' Acts on the selected node alone; the menu disables this item for special nodes and when more
    ''' than one folder is chosen.
    ''' </summary>
    Private Sub MnuTreeRename_Click(sender As Object, e As EventArgs)
        Dim node As TreeNode = _treeFolders.SelectedNode
        If node IsNot Nothing Then RenameFolder(CStr(node.Tag))
    End Sub

    Private Sub MnuTreeDelete_Click(sender As Object, e As EventArgs)
        Dim sources = GetTreeMenuSources()
        If sources.Count = 0 Then Return

        Using dlg As New FolderDeleteForm()
            ' Any result but Cancel goes on to delete, using the mode chosen in the dialog.
            If dlg.ShowDialog(Me) <> DialogResult.Cancel Then
                DeleteFolders(sources, dlg.DeleteMode)
            End If
        End Using
    End Sub

End Class
