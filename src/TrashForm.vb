''' <summary>
''' Φόρμα διαχείρισης του Κάδου ανακύκλωσης (εγγραφές και φάκελοι).
''' </summary>
Public Class TrashForm

    ''' <summary>
    ''' Live list of active vault entries. The constructor keeps the caller's list reference, so
    ''' restores that merge into it change the caller's data directly.
    ''' </summary>
    Private ReadOnly _entries As List(Of VaultEntry)
    ''' <summary>
    ''' Trash entries shown in the grid. Every restore or permanent delete removes items from this
    ''' same list, and `_save` is called afterwards.
    ''' </summary>
    Private ReadOnly _deleted As List(Of VaultEntry)
    ''' <summary>
    ''' Registered active folder paths. `EnsureFolderExists` and `RestoreFolders` append to it when
    ''' a restored item needs a folder that does not exist yet.
    ''' </summary>
    Private ReadOnly _vaultFolders As List(Of String)
    ''' <summary>
    ''' Folder records in the trash. Each has a `Path`, a `ParentPath` and `SubFolders`, and they
    ''' feed the tree together with the folders of `_deleted` entries.
    ''' </summary>
    Private ReadOnly _deletedFolders As List(Of DeletedFolder)
    ''' <summary>
    ''' Persists the shared lists. Every action that changes them calls this once, after all its
    ''' list changes and before the tree and grid are rebuilt.
    ''' </summary>
    Private ReadOnly _save As Action

    ''' <summary>
    ''' When False, the grid shows a fixed mask in place of passwords and the search skips the
    ''' password field.
    ''' </summary>
    Private _showPasswords As Boolean = False
    ''' <summary>
    ''' Folder path from the selected tree node. Empty means no folder restriction. A value such as
    ''' "Work" matches "Work" and anything under "Work/".
    ''' </summary>
    Private _folderFilter As String = ""
    ''' <summary>
    ''' Set only by the uncategorized node. It takes priority over `_folderFilter` in `RefreshGrid`.
    ''' </summary>
    Private _uncategorizedOnly As Boolean = False
    ''' <summary>
    ''' Ctrl-click multi-selection of folder nodes, kept apart from the TreeView's single
    ''' `SelectedNode`. Comparison is case-insensitive. It drives the highlight in
    ''' `TreeTrash_DrawNode` and is what `GetSelectedFolderTags` returns first.
    ''' </summary>
    Private ReadOnly _treeSelectedTags As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

    Private _btnShowPass As RibbonButton
    Private _btnRestoreEntry As RibbonButton
    Private _btnDeleteEntry As RibbonButton
    Private _btnRestoreFolder As RibbonButton
    Private _btnDeleteFolder As RibbonButton
    Private _btnEmpty As RibbonButton
    Private _mnuRestoreEntry As ContextMenuStrip
    Private _mnuDeleteEntry As ContextMenuStrip
    Private _mnuRestoreFolder As ContextMenuStrip
    Private _mnuDeleteFolder As ContextMenuStrip

    ''' <summary>
    ''' Drag state for the splitter. The start mouse X and start panel width are recorded at
    ''' MouseDown, and each move computes the width from them instead of adding up small steps.
    ''' </summary>
    Private _splitDragging As Boolean = False
    Private _splitDragStartX As Integer = 0
    Private _splitDragStartWidth As Integer = 0
    ''' <summary>
    ''' Must match the bar's designer width. It is subtracted when working out how wide the folder
    ''' panel may grow.
    ''' </summary>
    Private Const SplitBarWidth As Integer = 6
    Private Const FolderPanelMinWidth As Integer = 60
    Private Const GridPanelMinWidth As Integer = 200

    ''' <summary>
    ''' Parameterless form: empty lists and a save callback that does nothing, so every action runs
    ''' but nothing is persisted.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' Columns are created right after `InitializeComponent` so the grid has them before any
        ' `RefreshGrid` runs.
        BuildGridColumns()
        _entries = New List(Of VaultEntry)()
        _deleted = New List(Of VaultEntry)()
        _vaultFolders = New List(Of String)()
        _deletedFolders = New List(Of DeletedFolder)()
        _save = Sub() Exit Sub
    End Sub

    ''' <summary>
    ''' The lists and the save callback are held by reference and changed in place. The caller sees
    ''' every restore and delete without reading anything back from the form.
    ''' </summary>
    Public Sub New(entries As List(Of VaultEntry),
                   deleted As List(Of VaultEntry),
                   vaultFolders As List(Of String),
                   deletedFolders As List(Of DeletedFolder),
                   save As Action)
        InitializeComponent()
        BuildGridColumns()
        _entries = entries
        _deleted = deleted
        _vaultFolders = vaultFolders
        _deletedFolders = deletedFolders
        _save = save
    End Sub

    '─────────────────────────────────────────────────────────────────
    '  Φόρτωση
    '─────────────────────────────────────────────────────────────────

    Private Sub TrashForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The shared application icon is cloned, so the form gets its own instance.
        Me.Icon = CType(MainForm.AppIcon.Clone(), Icon)
        ThemeManager.Apply(Me)
        ControlHoverHelper.ApplyHover(Me, "_ribbon")

        ' Keeps the selected node highlighted after focus moves to the grid or the search box, so
        ' the active folder filter stays visible.
        _treeTrash.HideSelection = False
        AddHandler _treeTrash.AfterSelect, AddressOf TreeTrash_AfterSelect
        AddHandler _treeTrash.NodeMouseClick, AddressOf TreeTrash_NodeMouseClick
        AddHandler _treeTrash.DrawNode, AddressOf TreeTrash_DrawNode
        TreeHoverHelper.WireTreeHover(_treeTrash)

        ' The splitter is a plain panel, so dragging is done by hand through these three mouse
        ' handlers.
        AddHandler _splitBar.MouseDown, AddressOf SplitBar_MouseDown
        AddHandler _splitBar.MouseMove, AddressOf SplitBar_MouseMove
        AddHandler _splitBar.MouseUp, AddressOf SplitBar_MouseUp

        ' The ribbon is built before the tree. `RebuildTree` leads to `UpdateRibbonState`, which
        ' does nothing until the buttons exist.
        BuildRibbon()
        RebuildTree()
        RefreshGrid()
        UpdateRibbonState()

        If _txtSearch IsNot Nothing Then Me.ActiveControl = _txtSearch
    End Sub

    '─────────────────────────────────────────────────────────────────
    '  Ταινία εργαλείων
    '─────────────────────────────────────────────────────────────────
    Private Sub BuildRibbon()
        Dim r = _ribbon
        Dim tabTrash = r.AddTab("Κάδος ανακύκλωσης")

        Dim gEntries = r.AddGroup(tabTrash, "Εγγραφές")
        ' The big buttons are wired to handlers that only open their dropdown menus. The real
        ' actions live in the menu items created below.
        _btnRestoreEntry = r.AddBigButton(gEntries, "Επαναφορά εγγραφών", ChrW(&HE8B5), AddressOf RestoreEntry_Default)
        _btnDeleteEntry = r.AddBigButton(gEntries, "Οριστική διαγραφή", ChrW(&HE74D), AddressOf DeleteEntry_Default)

        Dim gFolders = r.AddGroup(tabTrash, "Φάκελοι")
        _btnRestoreFolder = r.AddBigButton(gFolders, "Επαναφορά φακέλων", ChrW(&HE8F4), AddressOf RestoreFolder_Default)
        _btnDeleteFolder = r.AddBigButton(gFolders, "Οριστική διαγραφή φακέλων", ChrW(&HE74D), AddressOf DeleteFolder_Default)

        Dim gView = r.AddGroup(tabTrash, "Προβολή")
        _btnShowPass = r.AddSmallButton(gView, "Εμφάνιση κωδικών", ChrW(&HE7B3), AddressOf BtnShowPass_Click)

        Dim gEmpty = r.AddGroup(tabTrash, "Άδειασμα")
        _btnEmpty = r.AddBigButton(gEmpty, "Άδειασμα κάδου", ChrW(&HE74D), AddressOf EmptyTrash_Click)

        ' The close button is in the ribbon header, and the designer leaves `CancelButton` empty.
        r.AddHeaderButton("Κλείσιμο", ChrW(&HE8BB), Sub(s, ev) Me.Close())

        _mnuRestoreEntry = New ContextMenuStrip()
        ' Each menu is added to `components`, so the form's `Dispose` also disposes it.
        components.Add(_mnuRestoreEntry)
        _mnuRestoreEntry.Items.Add(New ToolStripMenuItem("Επαναφορά επιλεγμένων εγγραφών", Nothing, AddressOf RestoreEntry_Selected))
        _mnuRestoreEntry.Items.Add(New ToolStripMenuItem("Επαναφορά όλων των εγγραφών", Nothing, AddressOf RestoreEntry_All))

        _mnuDeleteEntry = New ContextMenuStrip()
        components.Add(_mnuDeleteEntry)
        _mnuDeleteEntry.Items.Add(New ToolStripMenuItem("Διαγραφή επιλεγμένων εγγραφών", Nothing, AddressOf DeleteEntry_Selected))
        _mnuDeleteEntry.Items.Add(New ToolStripMenuItem("Διαγραφή όλων των εγγραφών", Nothing, AddressOf DeleteEntry_All))

        _mnuRestoreFolder = New ContextMenuStrip()
        components.Add(_mnuRestoreFolder)
        _mnuRestoreFolder.Items.Add(New ToolStripMenuItem("Επαναφορά επιλεγμένων φακέλων", Nothing, AddressOf RestoreFolder_Selected))
        _mnuRestoreFolder.Items.Add(New ToolStripMenuItem("Επαναφορά όλων των φακέλων", Nothing, AddressOf RestoreFolder_All))

        _mnuDeleteFolder = New ContextMenuStrip()
        components.Add(_mnuDeleteFolder)
        _mnuDeleteFolder.Items.Add(New ToolStripMenuItem("Διαγραφή επιλεγμένων φακέλων", Nothing, AddressOf DeleteFolder_Selected))
        _mnuDeleteFolder.Items.Add(New ToolStripMenuItem("Διαγραφή όλων των φακέλων", Nothing, AddressOf DeleteFolder_All))

        ' The renderer is reapplied on every Opening, so a menu always opens with the theme colors
        ' current at that moment.
        AddHandler _mnuRestoreEntry.Opening, AddressOf ApplyCtxTheme
        AddHandler _mnuDeleteEntry.Opening, AddressOf ApplyCtxTheme
        AddHandler _mnuRestoreFolder.Opening, AddressOf ApplyCtxTheme
        AddHandler _mnuDeleteFolder.Opening, AddressOf ApplyCtxTheme
        r.AttachDropDown(_btnRestoreEntry, _mnuRestoreEntry, False)
        r.AttachDropDown(_btnDeleteEntry, _mnuDeleteEntry, False)
        r.AttachDropDown(_btnRestoreFolder, _mnuRestoreFolder, False)
        r.AttachDropDown(_btnDeleteFolder, _mnuDeleteFolder, False)

        ' Layout, tab selection and theming come last, after every group and button exists. The
        ' glyph of the password toggle is then synced with `_showPasswords`.
        r.FinalizeLayout()
        r.SelectTab(0)
        r.RefreshTheme()
        UpdateShowPassButton()
    End Sub

    ''' <summary>
    ''' Pops the menu at the current screen cursor position. `btn` is not used for placement.
    ''' </summary>
    Private Sub ShowMenu(mnu As ContextMenuStrip, btn As Object)
        If mnu IsNot Nothing Then mnu.Show(Control.MousePosition)
    End Sub

    Private Sub ApplyCtxTheme(sender As Object, e As System.ComponentModel.CancelEventArgs)
        Dim mnu = TryCast(sender, ContextMenuStrip)
        If mnu IsNot Nothing Then
            mnu.Renderer = New ThemeMenuRenderer(ThemeManager.GetColors())
            ThemeManager.RefreshContextIcons(mnu)
        End If
    End Sub

    Private Sub BtnShowPass_Click(sender As Object, e As EventArgs)
        ' Confirmation is asked only when passwords are about to be shown. Hiding them takes
        ' effect at once.
        Dim willShow = Not _showPasswords
        If willShow AndAlso MessageBox.Show(
            "Θα εμφανιστούν οι κωδικοί πρόσβασης στον πίνακα. Συνέχεια;",
            "Εμφάνιση κωδικών", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) <> DialogResult.Yes Then
            Exit Sub
        End If
        _showPasswords = willShow
        UpdateShowPassButton()
        ' The grid is rebuilt because both the password cells and the search matching depend on
        ' `_showPasswords`.
        RefreshGrid()
    End Sub

    Private Sub UpdateShowPassButton()
        ' Guards the call from `BuildRibbon` and any call made before the ribbon exists.
        If _btnShowPass Is Nothing OrElse _ribbon Is Nothing Then Exit Sub
        If _showPasswords Then
            _btnShowPass.Text = "Απόκρυψη κωδικών"
            _ribbon.SetButtonGlyph(_btnShowPass, ChrW(&HE72E))
        Else
            _btnShowPass.Text = "Εμφάνιση κωδικών"
            _ribbon.SetButtonGlyph(_btnShowPass, ChrW(&HE7B3))
        End If
    End Sub

    '─────────────────────────────────────────────────────────────────
    '  Δέντρο φακέλων
    '─────────────────────────────────────────────────────────────────
    Private Sub RebuildTree()
        ' The selection is remembered by tag (full folder path or pseudo tag), not by node,
        ' because every node is recreated below.
        Dim selTag = If(_treeTrash.SelectedNode IsNot Nothing, CStr(_treeTrash.SelectedNode.Tag), "all")

        _treeTrash.BeginUpdate()
        _treeTrash.Nodes.Clear()
        ' Two pseudo nodes always come first, with tags "all" and "uncategorized".
        ' `CurrentFolderTag` and the click handler treat them as "no folder".
        _treeTrash.Nodes.Add("Όλα").Tag = "all"
        _treeTrash.Nodes.Add("Χωρίς κατηγορία").Tag = "uncategorized"

        For Each fp In GetTrashFolders()
            AddFolderPath(_treeTrash.Nodes, fp)
        Next

        ' Only the top-level nodes are expanded, so deeper folders stay collapsed.
        For Each n As TreeNode In _treeTrash.Nodes
            n.Expand()
        Next
        _treeTrash.EndUpdate()
        ' Ctrl-chosen folders that left the trash leave the multi-selection too.
        _treeSelectedTags.RemoveWhere(Function(t) FindNode(_treeTrash.Nodes, t) Is Nothing)

        ' If the previous folder disappeared (for example its last entry was restored), the
        ' selection falls back to the "all" node at index 0.
        Dim targetNode = FindNode(_treeTrash.Nodes, selTag)
        If targetNode Is Nothing Then targetNode = _treeTrash.Nodes(0)
        _treeTrash.SelectedNode = targetNode
        ' Called directly so the filter fields and grid always follow the node chosen here.
        ApplyTreeFilterFromSelection()
    End Sub

    ''' <summary>
    ''' Gathers every folder path the trash refers to: deleted folder records, their subfolders, and
    ''' the non-blank folders of deleted entries. Duplicates that differ only in case keep the first
    ''' spelling added. Example: "Home", "work" and "Work/Mail" sort as Home, work, Work/Mail,
    ''' because a prefix sorts before its longer path.
    ''' </summary>
    Private Function GetTrashFolders() As List(Of String)
        Dim folderSet As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

        For Each dfd In _deletedFolders
            folderSet.Add(dfd.Path)
            For Each fp In dfd.SubFolders
                folderSet.Add(fp)
            Next
        Next

        For Each e In _deleted
            ' A null folder counts as blank. Blank entries belong under the uncategorized node,
            ' not in the folder tree.
            Dim fld As String = If(e.Folder, "").Trim()
            If fld <> "" Then folderSet.Add(fld)
        Next

        Return folderSet.OrderBy(Function(f) f, StringComparer.OrdinalIgnoreCase).ToList()
    End Function

    ''' <summary>
    ''' Builds one node per path segment, creating only missing ones. Each node's tag is the
    ''' accumulated full path. Example: "Work//Mail " gives "Work" (tag "Work") with child "Mail"
    ''' (tag "Work/Mail"). The empty middle segment is skipped and the trailing space trimmed.
    ''' </summary>
    Private Sub AddFolderPath(nodes As TreeNodeCollection, path As String)
        Dim parts = path.Split("/"c)
        Dim current = nodes
        Dim accumulated As String = ""
        For i As Integer = 0 To parts.Length - 1
            Dim part = parts(i).Trim()
            If part = "" Then Continue For
            accumulated = If(accumulated = "", part, accumulated & "/" & part)
            ' The lookup uses the full accumulated path, so two folders with the same leaf name
            ' under different parents never merge.
            Dim node = FindNode(current, accumulated)
            If node Is Nothing Then
                node = current.Add(part)
                node.Tag = accumulated
            End If
            current = node.Nodes
        Next
    End Sub

    ''' <summary>
    ''' Depth-first search over the whole subtree. Returns the first node whose tag equals `tag` in any
    ''' letter case, or Nothing. Tags are full paths, so at most one real folder node can match.
    ''' </summary>
    Private Function FindNode(nodes As TreeNodeCollection, tag As String) As TreeNode
        For Each n As TreeNode In nodes
            If String.Equals(CStr(n.Tag), tag, StringComparison.OrdinalIgnoreCase) Then Return n
            Dim found = FindNode(n.Nodes, tag)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    Private Sub TreeTrash_AfterSelect(sender As Object, e As TreeViewEventArgs)
        ApplyTreeFilterFromSelection()
    End Sub

    ''' <summary>
    ''' Maintains the Ctrl-click multi-selection. The TreeView itself still moves its single
    ''' `SelectedNode`, which drives the grid filter through `AfterSelect`.
    ''' </summary>
    Private Sub TreeTrash_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs)
        If e.Node Is Nothing Then Exit Sub
        Dim tag As String = CStr(e.Node.Tag)

        Select Case tag
            ' Clicking a pseudo node drops any folder multi-selection, because those nodes cannot
            ' be restored or deleted.
            Case "", "all", "uncategorized"
                _treeSelectedTags.Clear()
                Exit Sub
        End Select

        ' Right-click only moves the real selection and leaves the multi-selection set unchanged.
        If e.Button = MouseButtons.Right Then
            _treeTrash.SelectedNode = e.Node
            Exit Sub
        End If

        ' Exact comparison: only Ctrl alone toggles. Ctrl+Shift, like a plain click, replaces the
        ' set with this one node.
        If Control.ModifierKeys = Keys.Control Then
            If _treeSelectedTags.Contains(tag) Then
                _treeSelectedTags.Remove(tag)
            Else
                _treeSelectedTags.Add(tag)
            End If
        Else
            _treeSelectedTags.Clear()
            _treeSelectedTags.Add(tag)
        End If

        ' The tree is repainted because highlight colors come from `_treeSelectedTags`, which the
        ' TreeView does not know about.
        _treeTrash.Invalidate()
        UpdateRibbonState()
    End Sub

    ''' <summary>
    ''' Owner-draws node text (`OwnerDrawText` mode). Color priority: multi-selected node, then the
    ''' native selection, then the hovered node, else the tree's own colors.
    ''' </summary>
    Private Sub TreeTrash_DrawNode(sender As Object, e As DrawTreeNodeEventArgs)
        If e.Node Is Nothing OrElse e.Graphics Is Nothing Then Exit Sub
        Try
            ' Zero-size bounds can occur for nodes that are not visible. Nothing is painted for
            ' them.
            If e.Bounds.Width <= 0 OrElse e.Bounds.Height <= 0 Then Exit Sub

            Dim c = ThemeManager.GetColors()
            Dim backColor = _treeTrash.BackColor
            Dim foreColor = _treeTrash.ForeColor

            Dim nodeTag As String = If(e.Node.Tag IsNot Nothing, CStr(e.Node.Tag), "")
            Dim isHovered As Boolean = (e.Node Is TreeHoverHelper.GetHoveredNode(_treeTrash))

            If _treeSelectedTags.Contains(nodeTag) Then
                backColor = c.Accent
                foreColor = c.AccentFore
            ElseIf (e.State And TreeNodeStates.Selected) = TreeNodeStates.Selected Then
                backColor = c.MenuHighlight
                foreColor = c.MenuFore
            ElseIf isHovered Then
                backColor = c.MenuHighlight
                foreColor = c.MenuFore
            End If

            Using brush As New SolidBrush(backColor)
                e.Graphics.FillRectangle(brush, e.Bounds)
            End Using
            ' `NoPrefix` draws "&" in folder names literally, and `EndEllipsis` cuts long names to
            ' the node's bounds.
            TextRenderer.DrawText(e.Graphics, e.Node.Text,
                                  If(e.Node.NodeFont, _treeTrash.Font),
                                  e.Bounds, foreColor,
                                  TextFormatFlags.VerticalCenter Or TextFormatFlags.NoPrefix Or TextFormatFlags.EndEllipsis)
        Catch ex As System.Runtime.InteropServices.ExternalException
        End Try
    End Sub

    ''' <summary>
    ''' Turns the selected node's tag into the two filter fields. "all" or an empty tag clears both,
    ''' "uncategorized" sets the blank-folder flag, and any other tag becomes the folder prefix
    ''' filter.
    ''' </summary>
    Private Sub ApplyTreeFilterFromSelection()
        Dim tag As String = If(_treeTrash.SelectedNode IsNot Nothing, CStr(_treeTrash.SelectedNode.Tag), "all")
        If tag = "" OrElse tag = "all" Then
            _folderFilter = ""
            _uncategorizedOnly = False
        ElseIf tag = "uncategorized" Then
            _folderFilter = ""
            _uncategorizedOnly = True
        Else
            _folderFilter = tag
            _uncategorizedOnly = False
        End If
        ' The ribbon is updated before the grid refresh, and `RefreshGrid` updates it again once
        ' the rows are rebuilt.
        UpdateRibbonState()
        RefreshGrid()
    End Sub

    ''' <summary>
    ''' Returns the selected node's folder path, or "" when nothing is selected or a pseudo node is
    ''' selected.
    ''' </summary>
    Private Function CurrentFolderTag() As String
        If _treeTrash Is Nothing OrElse _treeTrash.SelectedNode Is Nothing Then Return ""
        Dim t As String = CStr(_treeTrash.SelectedNode.Tag)
        If t = "" OrElse t = "all" OrElse t = "uncategorized" Then Return ""
        Return t
    End Function

    ''' <summary>
    ''' Folder targets for restore or delete: the Ctrl-click set if it has any, else the one
    ''' selected folder node, else an empty list. Callers treat the empty list as "all folders".
    ''' </summary>
    Private Function GetSelectedFolderTags() As List(Of String)
        If _treeSelectedTags.Count > 0 Then
            Return New List(Of String)(_treeSelectedTags)
        End If
        Dim tag As String = CurrentFolderTag()
        If tag <> "" Then Return New List(Of String) From {tag}
        Return New List(Of String)()
    End Function

    '─────────────────────────────────────────────────────────────────
    '  Μπάρα διαχωρισμού
    '─────────────────────────────────────────────────────────────────
    Private Sub SplitBar_MouseDown(sender As Object, e As MouseEventArgs)
        If e.Button <> MouseButtons.Left OrElse _pnlFolders Is Nothing Then Exit Sub
        _splitDragging = True
        ' Screen coordinates are used because the bar moves while the panel resizes. A position
        ' relative to the bar would shift under the cursor.
        _splitDragStartX = Control.MousePosition.X
        _splitDragStartWidth = _pnlFolders.Width
        ' Mouse capture keeps MouseMove and MouseUp arriving when the cursor leaves the narrow
        ' bar.
        _splitBar.Capture = True
    End Sub

    Private Sub SplitBar_MouseMove(sender As Object, e As MouseEventArgs)
        If Not _splitDragging OrElse _pnlFolders Is Nothing OrElse _pnlSplitHost Is Nothing Then Exit Sub

        Dim dx As Integer = Control.MousePosition.X - _splitDragStartX
        ' Clamps the width between `FolderPanelMinWidth` and the host width minus the grid minimum
        ' and the bar. Example: host 1000 gives a maximum of 1000-200-6 = 794. From width 240, a
        ' drag of +600 stops at 794, and a drag of -300 stops at 60.
        Dim maxWidth As Integer = Math.Max(FolderPanelMinWidth, _pnlSplitHost.ClientSize.Width - GridPanelMinWidth - SplitBarWidth)
        Dim newWidth As Integer = Math.Max(FolderPanelMinWidth, Math.Min(maxWidth, _splitDragStartWidth + dx))

        If newWidth <> _pnlFolders.Width Then
            _pnlFolders.Width = newWidth
            ' Layout and repaint are forced now, so the grid follows the bar during the drag and
            ' not only after it.
            _pnlSplitHost.PerformLayout()
            _pnlSplitHost.Update()
        End If
    End Sub

    Private Sub SplitBar_MouseUp(sender As Object, e As MouseEventArgs)
        If _splitDragging Then
            _splitDragging = False
            _splitBar.Capture = False
        End If
    End Sub

    '─────────────────────────────────────────────────────────────────
    '  Πλέγμα εγγραφών
    '─────────────────────────────────────────────────────────────────
    Private Sub BuildGridColumns()
        ' Returns early when the columns exist, so calls from both the constructor and
        ' `RefreshGrid` create them only once.
        If _grid.Columns.Count > 0 Then Exit Sub
        ' `FillWeight` values are relative shares in Fill mode. For example, the website column
        ' gets 30 of the 136 total weight.
        Dim colNum As New DataGridViewTextBoxColumn() With {.Name = "colNum", .HeaderText = "Α/Α", .FillWeight = 6, .ReadOnly = True}
        Dim colName As New DataGridViewTextBoxColumn() With {.Name = "colName", .HeaderText = "Όνομα", .FillWeight = 18}
        Dim colWeb As New DataGridViewTextBoxColumn() With {.Name = "colWebsite", .HeaderText = "Ιστοσελίδα", .FillWeight = 30}
        Dim colUser As New DataGridViewTextBoxColumn() With {.Name = "colUsername", .HeaderText = "Όνομα χρήστη", .FillWeight = 20}
        Dim colPass As New DataGridViewTextBoxColumn() With {.Name = "colPassword", .HeaderText = "Κωδικός", .FillWeight = 12}
        Dim colNotes As New DataGridViewTextBoxColumn() With {.Name = "colNotes", .HeaderText = "Σημειώσεις", .FillWeight = 22}
        Dim colFolder As New DataGridViewTextBoxColumn() With {.Name = "colFolder", .HeaderText = "Φάκελος", .FillWeight = 16}
        Dim colDate As New DataGridViewTextBoxColumn() With {.Name = "colDate", .HeaderText = "Ημερομηνία", .FillWeight = 12}
        _grid.Columns.AddRange(New DataGridViewColumn() {colNum, colName, colWeb, colUser, colPass, colNotes, colFolder, colDate})
    End Sub

    Private Sub _txtSearch_TextChanged(sender As Object, e As EventArgs) Handles _txtSearch.TextChanged
        RefreshGrid()
    End Sub

    ''' <summary>
    ''' After a header-click sort, column 0 is renumbered 1..n in the new display order. The numbers
    ''' from `RefreshGrid` would otherwise be scrambled.
    ''' </summary>
    Private Sub _grid_Sorted(sender As Object, e As EventArgs) Handles _grid.Sorted
        For i As Integer = 0 To _grid.Rows.Count - 1
            _grid.Rows(i).Cells(0).Value = i + 1
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds every row from `_deleted`. It applies the tree filter, then a fixed sort, then the
    ''' search text, and tags each row with its entry object for the selection methods.
    ''' </summary>
    Private Sub RefreshGrid()
        If _grid.Columns.Count = 0 Then BuildGridColumns()
        _grid.Rows.Clear()

        Dim filtered As List(Of VaultEntry)
        If _uncategorizedOnly Then
            filtered = _deleted.Where(Function(en) String.IsNullOrWhiteSpace(en.Folder)).ToList()
        ElseIf _folderFilter <> "" Then
            ' The prefix test adds "/", so the filter "Work" matches "Work" and "work/Mail" but
            ' not "Workshop".
            filtered = _deleted.Where(Function(en)
                                          Dim f = If(en.Folder, "")
                                          Return String.Equals(f, _folderFilter, StringComparison.OrdinalIgnoreCase) OrElse
                                                 f.StartsWith(_folderFilter & "/", StringComparison.OrdinalIgnoreCase)
                                      End Function).ToList()
        Else
            filtered = _deleted
        End If

        Dim q = _txtSearch.Text.Trim().ToLowerInvariant()
        ' Sorting works on a copy. When no filter applies, `filtered` is `_deleted` itself, and
        ' the stored trash order must not change.
        Dim sorted As New List(Of VaultEntry)(filtered)
        sorted.Sort(AddressOf CompareEntries)

        Dim rowNum As Integer = 0
        For Each entry In sorted
            If q <> "" Then
                ' Case-insensitive substring match over the visible text fields. The password is
                ' searched only while shown, so masked passwords cannot be found by typing
                ' guesses.
                Dim match As Boolean =
                    (entry.Name IsNot Nothing AndAlso entry.Name.ToLowerInvariant().Contains(q)) OrElse
                    (entry.Website IsNot Nothing AndAlso entry.Website.ToLowerInvariant().Contains(q)) OrElse
                    (entry.Username IsNot Nothing AndAlso entry.Username.ToLowerInvariant().Contains(q)) OrElse
                    (entry.Notes IsNot Nothing AndAlso entry.Notes.ToLowerInvariant().Contains(q)) OrElse
                    (entry.Folder IsNot Nothing AndAlso entry.Folder.ToLowerInvariant().Contains(q)) OrElse
                    (_showPasswords AndAlso entry.Password IsNot Nothing AndAlso entry.Password.ToLowerInvariant().Contains(q))
                If Not match Then Continue For
            End If

            ' Row numbers count only rows that pass the search, so they stay 1..n without gaps.
            rowNum += 1
            Dim pw As String = If(_showPasswords, entry.Password, "••••••••")
            Dim dateStr As String = entry.DateAdded.ToShortDateString()

            Dim idx = _grid.Rows.Add(rowNum, entry.Name, entry.Website, entry.Username, pw,
                                     ShortNotes(entry.Notes), entry.Folder, dateStr)
            _grid.Rows(idx).Tag = entry
        Next

        ' Totals are for the whole trash, while the last figure counts only the rows now shown.
        _lblStatus.Text = $"Κάδος: {_deleted.Count} εγγραφές · {_deletedFolders.Count} φάκελοι · Εμφανίζονται: {_grid.Rows.Count}"
        UpdateRibbonState()
    End Sub

    ''' <summary>
    ''' Truncates notes for display only. Example: 75 characters become the first 60 plus "…". Null
    ''' or empty gives "".
    ''' </summary>
    Private Shared Function ShortNotes(notes As String) As String
        If String.IsNullOrEmpty(notes) Then Return ""
        Return If(notes.Length <= 60, notes, notes.Substring(0, 60) & "…")
    End Function

    ''' <summary>
    ''' Sort order is Name, then Website, then Username, then Notes. Each comparison is
    ''' case-insensitive in the current culture, and null counts as "".
    ''' </summary>
    Private Shared Function CompareEntries(a As VaultEntry, b As VaultEntry) As Integer
        Dim r As Integer = String.Compare(If(a.Name, ""), If(b.Name, ""), StringComparison.CurrentCultureIgnoreCase)
        If r <> 0 Then Return r
        r = String.Compare(If(a.Website, ""), If(b.Website, ""), StringComparison.CurrentCultureIgnoreCase)
        If r <> 0 Then Return r
        r = String.Compare(If(a.Username, ""), If(b.Username, ""), StringComparison.CurrentCultureIgnoreCase)
        If r <> 0 Then Return r
        Return String.Compare(If(a.Notes, ""), If(b.Notes, ""), StringComparison.CurrentCultureIgnoreCase)
    End Function

    Private Sub _grid_SelectionChanged(sender As Object, e As EventArgs) Handles _grid.SelectionChanged
        UpdateRibbonState()
    End Sub

    '─────────────────────────────────────────────────────────────────
    '  Εγγραφές: επαναφορά/οριστική διαγραφή
    '─────────────────────────────────────────────────────────────────
    Private Function GetSelectedEntries() As List(Of VaultEntry)
        ' Rows without a `Tag` are skipped. Every row built by `RefreshGrid` carries its
        ' `VaultEntry`.
        Dim result As New List(Of VaultEntry)()
        For Each row As DataGridViewRow In _grid.SelectedRows
            If row.Tag IsNot Nothing Then result.Add(DirectCast(row.Tag, VaultEntry))
        Next
        Return result
    End Function

    Private Sub RestoreEntry_Default(sender As Object, e As EventArgs)
        ShowMenu(_mnuRestoreEntry, _btnRestoreEntry)
    End Sub

    Private Sub RestoreEntry_Selected(sender As Object, e As EventArgs)
        Dim sel = GetSelectedEntries()
        If sel.Count = 0 Then
            MessageBox.Show("Επιλέξτε πρώτα εγγραφές προς επαναφορά.", "Επαναφορά εγγραφών",
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        RestoreEntries(sel)
    End Sub

    Private Sub RestoreEntry_All(sender As Object, e As EventArgs)
        If _deleted.Count = 0 Then
            MessageBox.Show("Ο κάδος δεν περιέχει εγγραφές.", "Επαναφορά εγγραφών",
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' A copy is passed because `RestoreEntries` removes items from `_deleted` while looping
        ' over `list`. Passing `_deleted` itself would change the collection during enumeration.
        RestoreEntries(_deleted.ToList())
    End Sub

    ''' <summary>
    ''' Επαναφέρει τις εγγραφές και τους φακέλους τους. Οι εγγραφές που
    ''' προκαλούν διπλότυπο δεν επαναφέρονται αλλά συγχωνεύονται με την υπάρχουσα.
    ''' Αν ο φάκελος της εγγραφής δεν υπάρχει, δημιουργείται.
    ''' </summary>
    Private Sub RestoreEntries(list As List(Of VaultEntry))
        If list Is Nothing OrElse list.Count = 0 Then Exit Sub
        ' Collects every folder path created here, with case-insensitive duplicate removal, for
        ' the final message.
        Dim created As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        ' Folders are made first so restored entries land in existing folders. Example: folder
        ' "Work/Mail" with neither in the active vault adds "Work" and then "Work/Mail".
        For Each en In list
            Dim f As String = If(en.Folder, "").Trim()
            If f = "" Then Continue For
            EnsureFolderExists(f, created)
        Next
        ' Entries leave the trash once merged, so each one ends up in only one of the two lists; a
        ' cancelled merge leaves the entries it did not apply in the trash.
        Dim result As MergeResult = DuplicateHelper.MergeEntries(list, _entries, Me)
        For Each entry In If(result.Cancelled, result.AppliedIncoming, list)
            _deleted.Remove(entry)
        Next
        ' Saved after both lists have changed, then the tree is rebuilt because folders of
        ' restored entries may no longer be referenced by the trash.
        _save()
        RebuildTree()
        RefreshGrid()
        UpdateRibbonState()
        Dim msg As String = DuplicateHelper.ReportText(result)
        If created.Count > 0 Then
            msg &= vbCrLf & "Οι παρακάτω φάκελοι δεν υπήρχαν και δημιουργήθηκαν:" & vbCrLf &
                   String.Join(", ", created)
        End If
        MessageBox.Show(msg, "Επαναφορά εγγραφών", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub DeleteEntry_Default(sender As Object, e As EventArgs)
        ShowMenu(_mnuDeleteEntry, _btnDeleteEntry)
    End Sub

    Private Sub DeleteEntry_Selected(sender As Object, e As EventArgs)
        Dim sel = GetSelectedEntries()
        If sel.Count = 0 Then
            MessageBox.Show("Επιλέξτε πρώτα εγγραφές για οριστική διαγραφή.", "Οριστική διαγραφή",
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' The label for the single-entry prompt falls back to the website when the name is blank.
        Dim entryName As String = If(Not String.IsNullOrWhiteSpace(sel(0).Name), sel(0).Name, sel(0).Website)

        If sel.Count = 1 Then
            If MessageBox.Show("Η εγγραφή για «" & entryName & "» θα διαγραφεί οριστικά και δεν θα μπορεί να επαναφερθεί.",
                               "Οριστική διαγραφή", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) <> DialogResult.Yes Then Exit Sub
        Else
            ' Two or more entries are confirmed in a separate dialog built from the selection.
            ' Deletion goes ahead only when it returns Yes.
            Using dlg As New DeleteConfirmForm(sel, "Οριστική διαγραφή", "Πρόκειται να διαγραφούν οριστικά ", "Οριστική διαγραφή")
                If dlg.ShowDialog(Me) <> DialogResult.Yes Then Exit Sub
            End Using
        End If

        ' Removing entries from `_deleted` only, then saving, is what makes the deletion
        ' permanent. They are not added anywhere else.
        For Each en In sel
            _deleted.Remove(en)
        Next
        _save()
        RebuildTree()
        RefreshGrid()
        UpdateRibbonState()
    End Sub

    Private Sub DeleteEntry_All(sender As Object, e As EventArgs)
        ' An empty trash makes this a silent no-op, unlike restore-all, which shows a message.
        If _deleted.Count = 0 Then Exit Sub
        If MessageBox.Show("Θα διαγραφούν οριστικά όλες οι εγγραφές του κάδου (" & _deleted.Count & "). Συνέχεια;",
                           "Οριστική διαγραφή", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) <> DialogResult.Yes Then Exit Sub
        _deleted.Clear()
        _save()
        RebuildTree()
        RefreshGrid()
        UpdateRibbonState()
    End Sub

    Private Sub EmptyTrash_Click(sender As Object, e As EventArgs)
        If _deleted.Count = 0 AndAlso _deletedFolders.Count = 0 Then Exit Sub
        If MessageBox.Show(
            "Θα διαγραφούν οριστικά ΟΛΕΣ οι εγγραφές και ΟΛΟΙ οι φάκελοι του κάδου. Συνέχεια;",
            "Άδειασμα κάδου", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) <> DialogResult.Yes Then Exit Sub
        ' Both trash lists are cleared before the single save.
        _deleted.Clear()
        _deletedFolders.Clear()
        _save()
        RebuildTree()
        RefreshGrid()
        UpdateRibbonState()
    End Sub

    '─────────────────────────────────────────────────────────────────
    '  Φάκελοι: επαναφορά/οριστική διαγραφή
    '─────────────────────────────────────────────────────────────────
    Private Sub DeleteFolder_Default(sender As Object, e As EventArgs)
        ShowMenu(_mnuDeleteFolder, _btnDeleteFolder)
    End Sub

    Private Sub RestoreFolder_Default(sender As Object, e As EventArgs)
        ShowMenu(_mnuRestoreFolder, _btnRestoreFolder)
    End Sub

    Private Sub RestoreFolder_Selected(sender As Object, e As EventArgs)
        ' With no folder targeted, this falls back to restoring every trash folder, so the button
        ' works with nothing selected.
        Dim tags As List(Of String) = GetSelectedFolderTags()
        If tags.Count = 0 Then
            RestoreFolder_All(sender, e)
            Exit Sub
        End If
        Dim toRestore = CollectDeletedFolders(tags)
        If toRestore.Count = 0 Then
            MessageBox.Show("Δεν βρέθηκαν φάκελοι για επαναφορά.", "Επαναφορά φακέλων",
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        RestoreFolders(toRestore)
    End Sub

    Private Sub RestoreFolder_All(sender As Object, e As EventArgs)
        If _deletedFolders.Count = 0 Then
            MessageBox.Show("Ο κάδος δεν περιέχει φακέλους.", "Επαναφορά φακέλων",
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        RestoreFolders(_deletedFolders.ToList())
    End Sub

    ''' <summary>
    ''' Συλλέγει όλους τους φακέλους του κάδου των οποίων η διαδρομή ταυτίζεται
    ''' ή είναι θυγατρικός/πρόγονος οποιασδήποτε από τις δοσμένες επιλεγμένες διαδρομές.
    ''' </summary>
    Private Function CollectDeletedFolders(tags As List(Of String)) As List(Of DeletedFolder)
        Dim result As New List(Of DeletedFolder)()
        For Each dfd In _deletedFolders
            For Each t In tags
                If String.Equals(t, dfd.Path, StringComparison.OrdinalIgnoreCase) OrElse
                    t.StartsWith(dfd.Path & "/", StringComparison.OrdinalIgnoreCase) OrElse
                    dfd.Path.StartsWith(t & "/", StringComparison.OrdinalIgnoreCase) Then
                    result.Add(dfd)
                    Exit For
                End If
            Next
        Next
        Return result
    End Function

    ''' <summary>
    ''' Επαναφέρει τους δοθέντες φακέλους του κάδου στον κύριο κατάλογο:
    ''' δημιουργεί τους γονικούς φακέλους όπου λείπουν, δημιουργεί τους
    ''' υποφακέλους, επαναφέρει τις εγγραφές τους (με συγχώνευση διπλοτύπων)
    ''' και τους αφαιρεί από τον κάδο.
    ''' </summary>
    Private Sub RestoreFolders(list As List(Of DeletedFolder))
        If list Is Nothing OrElse list.Count = 0 Then Exit Sub
        Dim created As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        Dim mergeReport As New System.Text.StringBuilder()

        For Each dfd In list
            ' The parent chain is ensured first, so the folder is not restored as an orphan path.
            Dim parent As String = If(dfd.ParentPath, "").Trim()
            If parent <> "" Then EnsureFolderExists(parent, created)

            ' The folder and all its recorded subfolders are added unless a folder with that path
            ' already exists in the active vault, ignoring case.
            Dim allToAdd As New List(Of String) From {dfd.Path}
            allToAdd.AddRange(dfd.SubFolders)
            For Each fp In allToAdd
                If Not FolderExistsInActive(fp) AndAlso
                   Not _vaultFolders.Any(Function(f) String.Equals(f, fp, StringComparison.OrdinalIgnoreCase)) Then
                    _vaultFolders.Add(fp)
                    created.Add(fp)
                End If
            Next

            ' Takes the trash entries in this folder or any folder below it. If the list holds
            ' both "Work" and "Work/Mail", processing "Work" already takes the "Work/Mail"
            ' entries, and the later record finds none and adds no merge report.
            Dim folderEntries = _deleted.Where(
                Function(en)
                    Dim eFolder As String = If(en.Folder, "")
                    Return String.Equals(eFolder, dfd.Path, StringComparison.OrdinalIgnoreCase) OrElse
                           eFolder.StartsWith(dfd.Path & "/", StringComparison.OrdinalIgnoreCase)
                End Function).ToList()
            If folderEntries.Count > 0 Then
                Dim res = DuplicateHelper.MergeEntries(folderEntries, _entries, Me)
                mergeReport.AppendLine(DuplicateHelper.ReportText(res))
                For Each entry In If(res.Cancelled, res.AppliedIncoming, folderEntries)
                    _deleted.Remove(entry)
                Next
            End If

            ' Removed from `_deletedFolders` in the loop. Restore-all passes a copy for this
            ' reason.
            _deletedFolders.Remove(dfd)
        Next

        _save()
        RebuildTree()
        RefreshGrid()
        UpdateRibbonState()
        ' The count is the number of records requested, including ones whose entries were already
        ' taken by an ancestor.
        Dim msg As String = "Επαναφέρθηκαν " & list.Count & " φάκελοι."
        If mergeReport.Length > 0 Then msg &= vbCrLf & mergeReport.ToString().TrimEnd()
        If created.Count > 0 Then
            msg &= vbCrLf & "Ο γονικός φάκελος δεν υπήρχε και δημιουργήθηκε, μαζί με τους παρακάτω φακέλους:" & vbCrLf &
                   String.Join(", ", created)
        End If
        MessageBox.Show(msg, "Επαναφορά φακέλων", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub DeleteFolder_Selected(sender As Object, e As EventArgs)
        Dim tags As List(Of String) = GetSelectedFolderTags()
        If tags.Count = 0 Then
            DeleteFolder_All(sender, e)
            Exit Sub
        End If

        Dim toDelete = CollectDeletedFolders(tags)

        If toDelete.Count = 0 Then
            MessageBox.Show("Δεν βρέθηκαν φάκελοι για οριστική διαγραφή.", "Οριστική διαγραφή φακέλων",
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' Only the folder records go. Entries stay in `_deleted`, and `GetTrashFolders` also reads
        ' entry folders, so their paths still appear in the tree.
        If MessageBox.Show(
            "Οι " & toDelete.Count & " φάκελοι του κάδου θα διαγραφούν οριστικά " &
            "(οι εγγραφές τους παραμένουν στον κάδο). Συνέχεια;",
            "Οριστική διαγραφή φακέλων", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) <> DialogResult.Yes Then Exit Sub

        For Each d In toDelete
            _deletedFolders.Remove(d)
        Next

        _save()
        RebuildTree()
        RefreshGrid()
        UpdateRibbonState()
    End Sub

    Private Sub DeleteFolder_All(sender As Object, e As EventArgs)
        If _deletedFolders.Count = 0 Then Exit Sub
        If MessageBox.Show("Θα διαγραφούν οριστικά όλοι οι φάκέλοι του κάδου (" & _deletedFolders.Count & "). Συνέχεια;",
                           "Οριστική διαγραφή φακέλων", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) <> DialogResult.Yes Then Exit Sub
        _deletedFolders.Clear()
        _save()
        RebuildTree()
        RefreshGrid()
        UpdateRibbonState()
    End Sub

    '─────────────────────────────────────────────────────────────────
    '  Φάκελοι: έλεγχοι ύπαρξης/δημιουργίας
    '─────────────────────────────────────────────────────────────────
    Private Function GetParentFolder(path As String) As String
        ' Returns the text before the last "/". Example: "Work/Mail/Old" gives "Work/Mail", while
        ' "Work", null and "" give "".
        If String.IsNullOrEmpty(path) Then Return ""
        Dim m As Integer = path.LastIndexOf("/"c)
        If m < 0 Then Return ""
        Return path.Substring(0, m)
    End Function

    ''' <summary>
    ''' Ελέγχει αν ένας φάκελος υπάρχει στον ΕΝΕΡΓΟ κατάλογο (είτε ως
    ''' καταχωρημένος φάκελος είτε ως τιμή μιας υπάρχουσας ενεργής εγγραφής).
    ''' </summary>
    Private Function FolderExistsInActive(path As String) As Boolean
        ' A folder exists if it is registered, ignoring case, or if any active entry sits in it or
        ' below it. Example: an active entry in "Work/Mail" makes "Work" count as existing without
        ' a registration.
        If _vaultFolders.Any(Function(f) String.Equals(f, path, StringComparison.OrdinalIgnoreCase)) Then Return True
        Return _entries.Any(Function(en)
                                   Dim f As String = If(en.Folder, "")
                                   Return String.Equals(f, path, StringComparison.OrdinalIgnoreCase) OrElse
                                          f.StartsWith(path & "/", StringComparison.OrdinalIgnoreCase)
                               End Function)
    End Function

    ''' <summary>
    ''' Δημιουργεί φάκελο και όλους τους γονικούς του στον ενεργό κατάλογο αν
    ''' λείπουν, καταγράφοντας τους νέους.
    ''' </summary>
    Private Sub EnsureFolderExists(path As String, created As HashSet(Of String))
        ' Walks the path prefix by prefix, trimming segments and skipping empty ones. Only missing
        ' prefixes are registered and recorded. Example: " Work / Mail" checks "Work", then
        ' "Work/Mail".
        Dim parts = path.Split("/"c)
        Dim cur As String = ""
        For i As Integer = 0 To parts.Length - 1
            Dim part = parts(i).Trim()
            If part = "" Then Continue For
            cur = If(cur = "", part, cur & "/" & part)
            If Not FolderExistsInActive(cur) AndAlso
                Not _vaultFolders.Any(Function(f) String.Equals(f, cur, StringComparison.OrdinalIgnoreCase)) Then
                _vaultFolders.Add(cur)
                created.Add(cur)
            End If
        Next
    End Sub

    '─────────────────────────────────────────────────────────────────
    '  Κατάσταση της ταινίας
    '─────────────────────────────────────────────────────────────────
    Private Sub UpdateRibbonState()
        ' Called from `RebuildTree` and `RefreshGrid` before `BuildRibbon` may have run, so it
        ' returns until the buttons exist.
        If _btnRestoreEntry Is Nothing Then Exit Sub
        Dim selCount As Integer = _grid.SelectedRows.Count
        ' Entry actions need at least one selected grid row.
        _btnRestoreEntry.Enabled = selCount > 0
        _btnDeleteEntry.Enabled = selCount > 0

        Dim hasFolderSel As Boolean = _treeSelectedTags.Count > 0 OrElse CurrentFolderTag() <> ""
        ' In effect, the folder buttons depend only on whether the trash holds folder records,
        ' because an empty folder selection falls back to all folders.
        _btnRestoreFolder.Enabled = _deletedFolders.Count > 0 AndAlso (hasFolderSel OrElse _deletedFolders.Count > 0)
        _btnDeleteFolder.Enabled = _deletedFolders.Count > 0 AndAlso (hasFolderSel OrElse _deletedFolders.Count > 0)

        If _btnEmpty IsNot Nothing Then
            _btnEmpty.Enabled = (_deleted.Count > 0 OrElse _deletedFolders.Count > 0)
        End If
    End Sub

    Private Sub TrashForm_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        ' Ctrl+D is a shortcut for the same toggle as the ribbon button, confirmation included.
        ' The key is marked handled so it goes no further.
        If e.Control AndAlso e.KeyCode = Keys.D Then
            e.Handled = True
            e.SuppressKeyPress = True
            BtnShowPass_Click(Me, EventArgs.Empty)
        End If
    End Sub

End Class
