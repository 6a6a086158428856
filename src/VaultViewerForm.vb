Imports System.ComponentModel

Partial Public Class VaultViewerForm

    ' ===============================================================
    '                           ΠΕΔΙΑ
    ' ===============================================================
    Private _data As VaultData
    ''' <summary>
    ''' Kept on the form exactly as the constructor receives them; nothing else in this class
    ''' assigns them after construction.
    ''' </summary>
    Private _backupPath As String
    Private _masterPassword As String
    Private _view As Integer = 0          ' 0 = entries, 1 = deleted
    ''' <summary>
    ''' Holds a full slash-separated folder path taken from a tree node tag, such as "Work/Mail". It
    ''' matches that folder and every folder below it, and it is only applied while _view is 0.
    ''' </summary>
    Private _folderFilter As String = ""  ' "" = όλα
    ''' <summary>
    ''' When False, the grid shows a fixed mask, and the search ignores the Password field, so a
    ''' masked password cannot be found by typing its text.
    ''' </summary>
    Private _showPasswords As Boolean = False
    ''' <summary>
    ''' Used as a one-shot timer: it is created in Load, restarted each time passwords are shown,
    ''' and stopped in its own Tick handler and when the form closes.
    ''' </summary>
    Private _hideTimer As Timer
    ''' <summary>
    ''' Loaded in Load after the tree is built. It stays Nothing before that, which is why
    ''' BtnShowPass_Click checks it for Nothing.
    ''' </summary>
    Private _settings As AppSettings

    ' Callbacks προς την τρέχουσα βάση
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property CopyToVault As Func(Of List(Of VaultEntry), MergeResult)
    ''' <summary>
    ''' CurrentFolders returns the folder list of the vault in use. It feeds the folder picker and
    ''' the "folders created" part of the restore report. The Hidden attribute keeps the designer
    ''' from writing these callback properties into InitializeComponent.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property CurrentFolders As Func(Of List(Of String))
    ''' <summary>
    ''' Set only by BtnRestoreAll_Click, together with DialogResult OK. It is how the whole-vault
    ''' restore request leaves this form; this form never replaces the vault itself.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property RestoreRequested As Boolean = False

    ' Ribbon refs
    Private _btnShowPass As RibbonButton
    ''' <summary>
    ''' Holds references to the ribbon buttons so their text, glyph and Enabled state can be changed
    ''' later. They stay Nothing until BuildRibbon runs, which is why UpdateRibbonState and
    ''' UpdateShowPassButton check for Nothing first.
    ''' </summary>
    Private _btnTrash As RibbonButton
    Private _btnRestoreSel As RibbonButton
    Private _btnRestoreFolder As RibbonButton
    Private _btnCopy As RibbonButton
    Private _btnRestoreAll As RibbonButton
    ''' <summary>
    ''' The drop-down menus attached to the two big restore buttons. Each offers the same two
    ''' choices: the original folder or another folder.
    ''' </summary>
    Private _mnuRestoreSel As ContextMenuStrip
    Private _mnuRestoreFolder As ContextMenuStrip
    Private _treeCtx As ContextMenuStrip

    ' ---- split folders↔grid ----
    Private _splitDragging As Boolean = False
    ''' <summary>
    ''' The drag start is recorded in screen coordinates from Control.MousePosition, not in
    ''' bar-relative coordinates. The bar moves while it is dragged, so bar-relative values would
    ''' shift under the pointer.
    ''' </summary>
    Private _splitDragStartX As Integer = 0
    Private _splitDragStartWidth As Integer = 0
    ''' <summary>
    ''' Matches the 6-pixel width that the designer gives _splitBar; the width limit in
    ''' SplitBar_MouseMove relies on it.
    ''' </summary>
    Private Const SplitBarWidth As Integer = 6
    Private Const FolderPanelMinWidth As Integer = 60
    Private Const GridPanelMinWidth As Integer = 200

    ''' <summary>
    ''' The parameterless constructor gives the form an empty VaultData, so the tree and grid code,
    ''' which read _data.Entries, work with no rows.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        BuildGridColumns()
        _data = New VaultData()
        _backupPath = ""
        _masterPassword = ""
    End Sub

    ''' <summary>
    ''' Builds the viewer over an already-opened backup; data supplies the entries and deleted
    ''' entries shown in the grid and the tree.
    ''' </summary>
    Public Sub New(data As VaultData, backupPath As String, masterPassword As String)
        InitializeComponent()
        BuildGridColumns()
        _data = data
        _backupPath = backupPath
        _masterPassword = masterPassword
    End Sub

    ' ===============================================================
    '                           LOAD
    ' ===============================================================
    Private Sub VaultViewerForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The application icon is cloned, so this form owns its own Icon instance and does not
        ' share MainForm's.
        Icon = CType(MainForm.AppIcon.Clone(), Icon)
        ThemeManager.Apply(Me)
        ' The theme is applied before the ribbon is built; BuildRibbon later calls RefreshTheme on
        ' the ribbon.
        ControlHoverHelper.ApplyHover(Me, "_ribbon")

        ' Tree setup
        _treeFolders.HideSelection = False
        ' Owner-draw text mode is what makes TreeFolders_DrawNode run for each node.
        _treeFolders.DrawMode = TreeViewDrawMode.OwnerDrawText
        AddHandler _treeFolders.AfterSelect, AddressOf TreeFolders_AfterSelect
        AddHandler _treeFolders.NodeMouseClick, AddressOf TreeFolders_NodeMouseClick
        AddHandler _treeFolders.DrawNode, AddressOf TreeFolders_DrawNode
        TreeHoverHelper.WireTreeHover(_treeFolders)

        ' Split handlers
        AddHandler _splitBar.MouseDown, AddressOf SplitBar_MouseDown
        AddHandler _splitBar.MouseMove, AddressOf SplitBar_MouseMove
        AddHandler _splitBar.MouseUp, AddressOf SplitBar_MouseUp

        ' BuildRibbon must run before RebuildTree. RebuildTree calls ApplyTreeFilterFromSelection,
        ' which calls UpdateRibbonState, and that only does something once the buttons exist.
        BuildRibbon()
        RebuildTree()
        ' Settings are read here, after the tree is built; the first grid fill inside RebuildTree
        ' does not use them.
        _settings = SettingsService.Load()
        ' The timer is created before the second RefreshGrid, and it is not started until
        ' passwords are shown.
        _hideTimer = New Timer()
        AddHandler _hideTimer.Tick, AddressOf HideTimer_Tick
        ' Fills the grid again. RebuildTree has already filled it once through
        ' ApplyTreeFilterFromSelection.
        RefreshGrid()

        UpdateRibbonState()
        ' Puts keyboard focus in the search box when the form opens.
        If _txtSearch IsNot Nothing Then ActiveControl = _txtSearch
    End Sub

    Private Sub VaultViewerForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Stopping the timer here keeps a pending Tick from refreshing a form that is closing.
        If _hideTimer IsNot Nothing Then _hideTimer.Stop()
    End Sub

    ' ===============================================================
    '                      RIBBON
    ' ===============================================================
    Private Sub BuildRibbon()
        ' Ribbon layout goes in this order: tab, groups, buttons, header button, menus, drop-down
        ' attachment, then FinalizeLayout, SelectTab and RefreshTheme last.
        Dim r = _ribbon

        Dim tab = r.AddTab("Αντίγραφο ασφαλείας")

        ' --- Προβολή ---
        Dim gView = r.AddGroup(tab, "Προβολή")
        _btnShowPass = r.AddSmallButton(gView, "Εμφάνιση κωδικών", ChrW(&HE7B3), AddressOf BtnShowPass_Click)
        _btnTrash = r.AddSmallButton(gView, "Κάδος ανακύκλωσης", ChrW(&HE74D), AddressOf BtnTrash_Click)

        ' --- Επαναφορά ---
        Dim gRest = r.AddGroup(tab, "Επαναφορά")
        _btnRestoreSel = r.AddBigButton(gRest, "Επαναφορά επιλεγμένων", ChrW(&HE8B5), AddressOf RestoreSel_Default)
        _btnRestoreFolder = r.AddBigButton(gRest, "Επαναφορά φακέλου", ChrW(&HE8F4), AddressOf RestoreFolder_Default)

        Dim gCopy = r.AddGroup(tab, "Θόλος")
        _btnCopy = r.AddBigButton(gCopy, "Αντιγραφή στον τρέχοντα", ChrW(&HE8C8), AddressOf BtnCopy_Click)
        _btnRestoreAll = r.AddBigButton(gCopy, "Επαναφορά όλου του θόλου", ChrW(&HE777), AddressOf BtnRestoreAll_Click)

        r.AddHeaderButton("Κλείσιμο", ChrW(&HE8BB), Sub(s, ev) Close())

        ' --- Context μενού για τα κουμπιά επαναφοράς ---
        _mnuRestoreSel = New ContextMenuStrip()
        ' Adding each menu to components ties its lifetime to the form, because the designer's
        ' Dispose disposes every item in components.
        components.Add(_mnuRestoreSel)
        _mnuRestoreSel.Items.Add(New ToolStripMenuItem("Στον αρχικό φάκελο", Nothing, AddressOf RestoreSel_Original))
        _mnuRestoreSel.Items.Add(New ToolStripMenuItem("Σε άλλο φάκελο…", Nothing, AddressOf RestoreSel_Other))

        _mnuRestoreFolder = New ContextMenuStrip()
        components.Add(_mnuRestoreFolder)
        _mnuRestoreFolder.Items.Add(New ToolStripMenuItem("Στον αρχικό φάκελο", Nothing, AddressOf RestoreFolder_Original))
        _mnuRestoreFolder.Items.Add(New ToolStripMenuItem("Σε άλλο φάκελο…", Nothing, AddressOf RestoreFolder_Other))

        ' Context μενού για το tree (ανοίγει μόνο του με δεξί κλικ)
        _treeCtx = New ContextMenuStrip()
        components.Add(_treeCtx)
        _treeCtx.Items.Add(New ToolStripMenuItem("Επαναφορά φακέλου στον αρχικό", Nothing, AddressOf TreeRestore_Original))
        _treeCtx.Items.Add(New ToolStripMenuItem("Επαναφορά φακέλου σε άλλο…", Nothing, AddressOf TreeRestore_Other))
        ' The tree menu opens by itself on right-click. The Opening handler only turns its items
        ' on or off, based on the node that NodeMouseClick has just selected.
        AddHandler _treeCtx.Opening, AddressOf TreeCtx_Opening
        _treeFolders.ContextMenuStrip = _treeCtx

        ' --- Μετατρέπουμε τα μεγάλα κουμπιά επαναφοράς σε drop-down με βελάκι ---
        r.AttachDropDown(_btnRestoreSel, _mnuRestoreSel, False)
        r.AttachDropDown(_btnRestoreFolder, _mnuRestoreFolder, False)

        ' Runs after every group, button and drop-down has been added.
        r.FinalizeLayout()
        r.SelectTab(0)
        r.RefreshTheme()

        ' The two button updates are called here, after the buttons exist, to set their initial
        ' text and glyph.
        UpdateShowPassButton()
        UpdateTrashButton()
    End Sub

    ' Εμφανίζει το αντίστοιχο μενού ακριβώς κάτω από το κουμπί (για το split click).
    Private Sub ShowRestoreSelMenu(btn As Button)
        ' The point (0, btn.Height) is relative to the button, so the menu opens flush under the
        ' button's bottom-left corner.
        If btn IsNot Nothing AndAlso _mnuRestoreSel IsNot Nothing Then _mnuRestoreSel.Show(btn, New Point(0, btn.Height))
    End Sub

    Private Sub ShowRestoreFolderMenu(btn As Button)
        If btn IsNot Nothing AndAlso _mnuRestoreFolder IsNot Nothing Then _mnuRestoreFolder.Show(btn, New Point(0, btn.Height))
    End Sub

    ' --- Προεπιλογή: στον αρχικό φάκελο ---
    Private Sub RestoreSel_Default(sender As Object, e As EventArgs)
        ' A plain click on the big button takes the first menu choice, the original folder.
        RestoreSel_Original(sender, e)
    End Sub

    Private Sub RestoreFolder_Default(sender As Object, e As EventArgs)
        RestoreFolder_Original(sender, e)
    End Sub

    ' --- Επαναφορά επιλεγμένων ---
    Private Sub RestoreSel_Original(sender As Object, e As EventArgs)
        ' Returns an empty list in trash view or when no rows are selected, and the sub then ends
        ' without a message.
        Dim chosen = GatherSelectedEntries()
        If chosen.Count = 0 Then Exit Sub
        ' The clones keep each entry's own folder. The backup's entry objects, which the grid row
        ' tags still point to, are never passed on.
        DoRestore(CloneEntries(chosen), "Στον αρχικό φάκελο")
    End Sub

    Private Sub RestoreSel_Other(sender As Object, e As EventArgs)
        Dim chosen = GatherSelectedEntries()
        If chosen.Count = 0 Then Exit Sub
        ' The folder selected in the tree is passed to the picker as the previous folder; it is ""
        ' when "Όλα" or "Κάδος" is selected.
        Dim prev = CurrentFolderTag()
        ' With no CurrentFolders callback, the picker gets an empty list.
        Dim cur = If(CurrentFolders IsNot Nothing, CurrentFolders.Invoke(), New List(Of String))
        Using picker As New FolderPickerForm(cur, prev)
            If picker.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            Dim target = picker.SelectedFolder
            ' Every chosen entry is put directly into the one target folder, and its own folder
            ' path is dropped. The folder restore below keeps sub-paths instead.
            DoRestore(CloneEntries(chosen, target),
                      "Σε άλλο φάκελο: " & If(target = "", "(ρίζα)", target))
        End Using
    End Sub

    ' --- Επαναφορά φακέλου (με το πρόθεμα του δέντρου) ---
    Private Sub RestoreFolder_Original(sender As Object, e As EventArgs)
        ' Only a user folder node gives a non-empty tag; "Όλα" and "Κάδος" make both folder
        ' restores do nothing.
        Dim prev = CurrentFolderTag()
        If prev = "" Then Exit Sub ' "Όλα", "Κάδος"
        ' Collects the folder's entries and all of its subfolders' entries, from the active list
        ' only; deleted entries are not included.
        Dim all = EntriesUnderFolder(prev)
        If all.Count = 0 Then
            MessageBox.Show("Ο φάκελος «" & prev & "» δεν περιέχει εγγραφές.",
                            "Επαναφορά φακέλου", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' Entries keep their full original paths, so subfolders are restored as they were.
        DoRestore(CloneEntries(all), "Φάκελος «" & prev & "» στον αρχικό")
    End Sub

    Private Sub RestoreFolder_Other(sender As Object, e As EventArgs)
        Dim prev = CurrentFolderTag()
        If prev = "" Then Exit Sub
        Dim all = EntriesUnderFolder(prev)
        If all.Count = 0 Then
            MessageBox.Show("Ο φάκελος «" & prev & "» δεν περιέχει εγγραφές.",
                            "Επαναφορά φακέλου", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Dim cur = If(CurrentFolders IsNot Nothing, CurrentFolders.Invoke(), New List(Of String))
        Using picker As New FolderPickerForm(cur, prev)
            If picker.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            Dim target = picker.SelectedFolder
            ' Η σχετική διαδρομή κάτω από τον πηγαίο φάκελο διατηρείται
            ' κάτω από τον φάκελο προορισμού.
            Dim toRestore As New List(Of VaultEntry)
            For Each entry In all
                ' Cuts the source prefix and the slash after it. For example, with prev "Work" and
                ' folder "Work/Mail/Old", relative becomes "Mail/Old"; an entry directly in "Work"
                ' gets "".
                Dim relative = If(prev = "", entry.Folder, entry.Folder.Substring(prev.Length).TrimStart("/"c))
                ' Continuing the example with target "Archive": "Mail/Old" becomes
                ' "Archive/Mail/Old", and an entry directly in "Work" goes to "Archive". With the
                ' root as target, "Mail/Old" stays "Mail/Old".
                Dim actual = If(relative = "", target, If(target = "", relative, target & "/" & relative))
                ' Each entry is cloned one at a time because each clone can get a different
                ' folder.
                toRestore.Add(CloneOne(entry, actual))
            Next
            DoRestore(toRestore, "Φάκελος «" & prev & "» σε άλλο: " &
                                 If(target = "", "(ρίζα)", target))
        End Using
    End Sub

    ' --- Επαναφορά φακέλου από το treeFolders (ίδιες επιλογές) ---
    Private Sub TreeRestore_Original(sender As Object, e As EventArgs)
        RestoreFolder_Original(sender, e)
    End Sub

    Private Sub TreeRestore_Other(sender As Object, e As EventArgs)
        RestoreFolder_Other(sender, e)
    End Sub

    ' Απενεργοποιεί τα items αν ο επιλεγμένος κόμβος δεν είναι φάκελος.
    Private Sub TreeCtx_Opening(sender As Object, e As CancelEventArgs)
        ' Items are disabled, not hidden, for the "all" and "trash" nodes and when no node is
        ' selected.
        Dim isFolder = CurrentFolderTag() <> ""
        For Each it As ToolStripItem In _treeCtx.Items
            it.Enabled = isFolder
        Next
    End Sub

    Private Sub BtnCopy_Click(sender As Object, e As EventArgs)
        Dim chosen = GatherSelectedEntries()
        If chosen.Count = 0 Then Exit Sub
        DoRestore(CloneEntries(chosen), "Αντιγραφή στον τρέχοντα θόλο")
    End Sub

    ' ---- Επαναφορά όλου του θόλου: επιβεβαίωση + κλείσιμο ----
    Private Sub BtnRestoreAll_Click(sender As Object, e As EventArgs)
        ' Only Yes continues; No or closing the box leaves the form open and the flag unset.
        If MessageBox.Show(
            "Η επαναφορά θα αντικαταστήσει τον τρέχοντα θόλο με αυτό το αντίγραφο. " &
            "Συνέχεια;", "Επαναφορά όλου του θόλου",
            MessageBoxButtons.YesNo, MessageBoxIcon.Warning) <> DialogResult.Yes Then
            Exit Sub
        End If
        RestoreRequested = True
        ' Setting DialogResult on the form is what a ShowDialog caller receives; Close then ends
        ' the modal loop.
        DialogResult = DialogResult.OK
        Close()
    End Sub

    ' ---- Ενιαίος διάλογος επαναφοράς: επιβεβαίωση, συγχώνευση, αναφορά ----
    Private Sub DoRestore(entries As List(Of VaultEntry), actionLabel As String)
        ' Every restore path passes through here, so both the empty check and the confirmation
        ' apply to selection, folder and copy alike.
        If entries Is Nothing OrElse entries.Count = 0 Then
            MessageBox.Show("Δεν υπάρχουν εγγραφές για επαναφορά.", "Επαναφορά",
                            MessageBoxButtons.OK, MessageBoxIcon.Information) : Exit Sub
        End If
        ' The count shown is the number of cloned entries sent, not the number the merge ends up
        ' adding.
        If MessageBox.Show("Θα επαναφερθούν " & entries.Count &
                           " εγγραφές (" & actionLabel & "). Συνέχεια;",
                           "Επαναφορά",
                           MessageBoxButtons.YesNo, MessageBoxIcon.Warning) <> DialogResult.Yes Then Exit Sub

        ' The folder list is read before the merge. That way, folders the merge creates still
        ' count as new in the report below.
        Dim existingFolders = If(CurrentFolders IsNot Nothing, CurrentFolders.Invoke(), New List(Of String))
        ' A missing CopyToVault callback, or one that returns Nothing, both lead to the failure
        ' message.
        Dim result = If(CopyToVault IsNot Nothing, CopyToVault(entries), Nothing)
        Dim msg As String
        If result Is Nothing Then
            msg = "Η επαναφορά απέτυχε."
        Else
            ' The summary text is built by DuplicateHelper.ReportText from the merge result; the
            ' new-folder line is added after it.
            msg = DuplicateHelper.ReportText(result)
            ' Φάκελοι που δημιουργήθηκαν (όσοι δεν υπήρχαν πριν στη βάση)
            Dim newFolders As New List(Of String)
            For Each entry In entries
                ' Null folders become "" and are trimmed, and root-level entries add nothing to
                ' the list.
                Dim f = If(entry.Folder, "").Trim()
                ' Folders are compared case-insensitively with the old list and with those already
                ' collected, so "Mail" and "mail" are reported once. Only full entry paths are
                ' compared; parent segments such as "Archive" in "Archive/Mail" are not listed on
                ' their own.
                If f <> "" AndAlso Not existingFolders.Any(Function(x) String.Equals(x, f,
                        StringComparison.OrdinalIgnoreCase)) AndAlso
                   Not newFolders.Any(Function(x) String.Equals(x, f,
                        StringComparison.OrdinalIgnoreCase)) Then newFolders.Add(f)
            Next
            If newFolders.Count > 0 Then
                msg &= vbCrLf & "Δημιουργήθηκαν οι φάκελοι: " & String.Join(", ", newFolders)
            End If
        End If
        MessageBox.Show(msg, "Επαναφορά", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub BtnShowPass_Click(sender As Object, e As EventArgs)
        ' Asks for confirmation only when turning passwords on; hiding them needs none.
        Dim newVal = Not _showPasswords
        If newVal Then
            If MessageBox.Show("Θα εμφανιστούν οι κωδικοί πρόσβασης στον πίνακα. Συνέχεια;",
                               "Εμφάνιση κωδικών", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) <> DialogResult.Yes Then
                Exit Sub
            End If
        End If
        _showPasswords = newVal
        ' The auto-hide timer runs only if passwords are now shown and the setting is on. In every
        ' other case it is stopped, so a timer from an earlier showing cannot hide passwords
        ' later.
        If _showPasswords AndAlso _settings IsNot Nothing AndAlso _settings.HidePasswordsEnabled Then
            ' The interval is in milliseconds, so minutes are multiplied by 60000; for example, 5
            ' minutes gives 300000.
            _hideTimer.Interval = _settings.HidePasswordsMinutes * 60000
            ' Calling Stop before Start restarts the countdown from zero whenever the setting's
            ' interval is applied again.
            _hideTimer.Stop()
            _hideTimer.Start()
        Else
            _hideTimer.Stop()
        End If
        UpdateShowPassButton()
        RefreshGrid()
    End Sub

    Private Sub UpdateShowPassButton()
        If _btnShowPass Is Nothing OrElse _ribbon Is Nothing Then Exit Sub
        If _showPasswords Then
            _btnShowPass.Text = "Απόκρυψη κωδικών"
            _ribbon.SetButtonGlyph(_btnShowPass, ChrW(&HE72E))
        Else
            _btnShowPass.Text = "Εμφάνιση κωδικών"
            _ribbon.SetButtonGlyph(_btnShowPass, ChrW(&HE7B3))
        End If
    End Sub

    Private Sub BtnTrash_Click(sender As Object, e As EventArgs)
        ' The trash button switches views by selecting a tree node. AfterSelect then sets _view
        ' and the grid, so the button and the tree cannot disagree.
        If _view = 1 Then
            SelectTreeTag("all")
        Else
            SelectTreeTag("trash")
        End If
        UpdateTrashButton()
    End Sub

    Private Sub UpdateTrashButton()
        If _btnTrash IsNot Nothing Then
            ' Called whenever the tree selection has changed _view, so the label names the view
            ' the button will switch to.
            If _view = 1 Then _btnTrash.Text = "Ενεργές εγγραφές" Else _btnTrash.Text = "Κάδος ανακύκλωσης"
            UpdateRibbonState()
        End If
    End Sub

    Private Sub HideTimer_Tick(sender As Object, e As EventArgs)
        ' Stopping first makes each showing hide passwords only once.
        If _hideTimer IsNot Nothing Then _hideTimer.Stop()
        ' Guards against a Tick that arrives while the form or grid is being torn down.
        If IsDisposed OrElse _grid.IsDisposed Then Exit Sub
        _showPasswords = False
        UpdateShowPassButton()
        RefreshGrid()
    End Sub

    ' ===============================================================
    '                      FOLDERS TREE
    ' ===============================================================
    Private Sub RebuildTree()
        ' The selected tag is remembered before the nodes are cleared, so the same folder can be
        ' selected again after the rebuild.
        Dim currentTag As String = If(_treeFolders.SelectedNode IsNot Nothing, CStr(_treeFolders.SelectedNode.Tag), "all")

        _treeFolders.BeginUpdate()
        ' BeginUpdate and EndUpdate around the clear and refill stop the tree from redrawing for
        ' each added node.
        _treeFolders.Nodes.Clear()

        Dim nAll = _treeFolders.Nodes.Add("Όλα")
        nAll.Tag = "all"

        ' The list holds unique, trimmed, sorted paths; AddFolderPath still creates any parent
        ' node a path needs.
        Dim backupFolders = GetBackupFolders()
        For Each f In backupFolders : AddFolderPath(_treeFolders.Nodes, f) : Next

        Dim nTrash = _treeFolders.Nodes.Add("Κάδος")
        nTrash.Tag = "trash"

        ' Only the top-level nodes are expanded; deeper folders start collapsed.
        For Each n As TreeNode In _treeFolders.Nodes : n.Expand() : Next

        _treeFolders.EndUpdate()

        Dim sn = FindNode(_treeFolders.Nodes, currentTag)
        ' If the old tag is gone, selection falls back to the first node, "Όλα".
        If sn Is Nothing Then sn = _treeFolders.Nodes(0)
        _treeFolders.SelectedNode = sn
        ' Called directly because setting SelectedNode to the node already selected may not raise
        ' AfterSelect; the filter and grid must match the selection either way.
        ApplyTreeFilterFromSelection()
    End Sub

    Private Function GetBackupFolders() As List(Of String)
        ' Blank folders are dropped. Names that differ only in case are merged; Distinct keeps the
        ' first one found in entry order.
        Return _data.Entries _
            .Where(Function(e) Not String.IsNullOrWhiteSpace(e.Folder)) _
            .Select(Function(e) e.Folder.Trim()) _
            .Distinct(StringComparer.OrdinalIgnoreCase) _
            .OrderBy(Function(f) f, StringComparer.OrdinalIgnoreCase) _
            .ToList()
    End Function

    Private Sub AddFolderPath(nodes As TreeNodeCollection, path As String)
        ' A path such as "Work/Mail" makes a node "Work" tagged "Work" and, under it, a node
        ' "Mail" tagged "Work/Mail".
        Dim parts = path.Split("/"c)
        Dim parent As TreeNodeCollection = nodes
        Dim accum As String = ""
        For i As Integer = 0 To parts.Length - 1
            Dim seg = parts(i).Trim()
            ' Empty segments are skipped, so "Work//Mail" and "/Work/Mail" build the same nodes as
            ' "Work/Mail".
            If seg = "" Then Continue For
            accum = If(accum = "", seg, accum & "/" & seg)
            ' Tags are full paths, so a search below parent finds the same path added earlier by
            ' another entry, and no duplicate node is made.
            Dim existing = FindNode(parent, accum)
            If existing Is Nothing Then
                existing = parent.Add(seg)
                ' The node shows only its last segment, while the tag keeps the full path used by
                ' filtering and restore.
                existing.Tag = accum
            End If
            parent = existing.Nodes
        Next
    End Sub

    Private Function FindNode(nodes As TreeNodeCollection, tag As String) As TreeNode
        ' Searches depth-first and returns the first node whose tag equals the given tag exactly;
        ' it returns Nothing when none does.
        For Each n As TreeNode In nodes
            If CStr(n.Tag) = tag Then Return n
            If n.Nodes.Count > 0 Then
                Dim found = FindNode(n.Nodes, tag)
                If found IsNot Nothing Then Return found
            End If
        Next
        Return Nothing
    End Function

    Private Sub TreeFolders_AfterSelect(sender As Object, e As TreeViewEventArgs)
        ApplyTreeFilterFromSelection()
    End Sub

    ' Δεξί κλικ επιλέγει τον κόμβο — το context menu ανοίγει μόνο του από _treeCtx.
    Private Sub TreeFolders_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs)
        ' A right-click otherwise would not change the selection. Selecting the node here makes
        ' the tree menu and CurrentFolderTag act on the clicked folder, and AfterSelect also
        ' refilters the grid.
        If e.Button = MouseButtons.Right AndAlso e.Node IsNot Nothing Then
            ' Setting SelectedNode raises AfterSelect, so the grid filter follows the
            ' right-clicked node too.
            _treeFolders.SelectedNode = e.Node
        End If
    End Sub

    Private Sub ApplyTreeFilterFromSelection()
        ' With no selected node, the form behaves as if "Όλα" were chosen.
        Dim t = If(_treeFolders.SelectedNode IsNot Nothing, CStr(_treeFolders.SelectedNode.Tag), "all")
        ' The trash view clears the folder filter; RefreshGrid never filters deleted entries by
        ' folder.
        If t = "trash" Then
            _view = 1 : _folderFilter = ""
        ElseIf t = "all" OrElse t = "" Then
            _view = 0 : _folderFilter = ""
        Else
            ' Any other tag is a folder path and becomes the prefix filter used by RefreshGrid.
            _view = 0 : _folderFilter = t
        End If
        UpdateTrashButton()
        RefreshGrid()
    End Sub

    ' Επιστρέφει τον φάκελο που είναι επιλεγμένος στο treeFolders.
    ' "" = "Όλα" ή "Κάδος"  (δεν είναι φάκελος χρήστη)
    Private Function CurrentFolderTag() As String
        ' Returns "" for the special nodes and for no selection. Callers treat "" as "no user
        ' folder".
        If _treeFolders Is Nothing OrElse _treeFolders.SelectedNode Is Nothing Then Return ""
        Dim t = CStr(_treeFolders.SelectedNode.Tag)
        If t = "" OrElse t = "all" OrElse t = "favorites" OrElse t = "trash" Then Return ""
        Return t
    End Function

    Private Sub SelectTreeTag(tag As String)
        If _treeFolders Is Nothing Then Exit Sub
        ' Does nothing when the tag is not in the tree.
        Dim n = FindNode(_treeFolders.Nodes, tag)
        If n IsNot Nothing Then _treeFolders.SelectedNode = n
    End Sub

    ' Ζωγραφίζει τον κόμβο με τα χρώματα του θέματος (επιλογή / hover).
    Private Sub TreeFolders_DrawNode(sender As Object, e As DrawTreeNodeEventArgs)
        ' Returning without drawing leaves the node unpainted; this only happens when the node or
        ' Graphics is missing.
        If e.Node Is Nothing OrElse e.Graphics Is Nothing Then Exit Sub
        Try
            ' Empty bounds can occur for nodes that are not visible; there is nothing to paint
            ' then.
            If e.Bounds.Width <= 0 OrElse e.Bounds.Height <= 0 Then Exit Sub
            Dim col As ThemeColors = ThemeManager.GetColors()
            Dim bg As Color = _treeFolders.BackColor
            Dim fg As Color = _treeFolders.ForeColor
            ' The hovered node comes from TreeHoverHelper, which WireTreeHover hooks up in Load.
            Dim isHover As Boolean = (e.Node Is TreeHoverHelper.GetHoveredNode(_treeFolders))
            ' Selected and hovered nodes use the same theme highlight colours; all other nodes use
            ' the tree's own back and fore colours.
            If (e.State And TreeNodeStates.Selected) = TreeNodeStates.Selected Then
                bg = col.MenuHighlight : fg = col.MenuFore
            ElseIf isHover Then
                bg = col.MenuHighlight : fg = col.MenuFore
            End If
            ' The node's whole bounds are filled first, so the highlight covers the full text area
            ' before the text is drawn.
            Using br = New SolidBrush(bg)
                e.Graphics.FillRectangle(br, e.Bounds)
            End Using
            ' NoPrefix keeps "&" in folder names literal; EndEllipsis cuts names that are too wide
            ' with "…". The node's own font is used when one is set.
            TextRenderer.DrawText(e.Graphics, e.Node.Text, If(e.Node.NodeFont, _treeFolders.Font), e.Bounds, fg,
                                  TextFormatFlags.Left Or TextFormatFlags.VerticalCenter Or
                                  TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix)
        Catch ex As System.Runtime.InteropServices.ExternalException
        End Try
    End Sub

    ' ===============================================================
    '                 SPLIT (folders↔grid)
    ' ===============================================================
    Private Sub SplitBar_MouseDown(sender As Object, e As MouseEventArgs)
        ' Only the left button starts a drag, and it records the pointer X and the panel width at
        ' that moment.
        If e.Button = MouseButtons.Left AndAlso _pnlFolders IsNot Nothing Then
            _splitDragging = True
            _splitDragStartX = Control.MousePosition.X
            _splitDragStartWidth = _pnlFolders.Width
            ' Capturing the mouse keeps MouseMove and MouseUp coming to the bar even when the
            ' pointer leaves it.
            _splitBar.Capture = True
        End If
    End Sub

    Private Sub SplitBar_MouseMove(sender As Object, e As MouseEventArgs)
        If Not _splitDragging OrElse _pnlFolders Is Nothing OrElse _pnlSplitHost Is Nothing Then Exit Sub
        ' The change is measured from where the drag started, not from the last move, so clamping
        ' does not add up error over the drag.
        Dim dx = Control.MousePosition.X - _splitDragStartX
        ' With a host width of 1000, the limit is max(60, 1000 - 200 - 6) = 794. The max with 60
        ' stops the limit from going below the minimum in a narrow window.
        Dim maxW = Math.Max(FolderPanelMinWidth, _pnlSplitHost.ClientSize.Width - GridPanelMinWidth - SplitBarWidth)
        ' Starting at 220, a drag of +700 gives 920, which is clamped to 794; a drag of -200 gives
        ' 20, which is clamped to 60.
        Dim newW = Math.Max(FolderPanelMinWidth, Math.Min(maxW, _splitDragStartWidth + dx))
        If newW <> _pnlFolders.Width Then
            _pnlFolders.Width = newW
            ' Layout and Update are forced so the grid follows the bar at once during the drag,
            ' rather than on a later paint.
            _pnlSplitHost.PerformLayout()
            _pnlSplitHost.Update()
        End If
    End Sub

    Private Sub SplitBar_MouseUp(sender As Object, e As MouseEventArgs)
        If _splitDragging Then
            _splitDragging = False
            ' Releasing capture ends the drag; MouseMove does nothing again until the next
            ' MouseDown.
            _splitBar.Capture = False
        End If
    End Sub

    ' ===============================================================
    '                      GRID
    ' ===============================================================
    Private Sub BuildGridColumns()
        ' Called from both constructors and from RefreshGrid; this check keeps columns from being
        ' added twice.
        If _grid.Columns.Count > 0 Then Exit Sub
        ' FillWeight values set each column's share of the width in Fill mode; for example, the
        ' Website column gets 30 out of a total of 120.
        Dim colNum As New DataGridViewTextBoxColumn() With {.Name = "colNum", .HeaderText = "Α/Α", .FillWeight = 6, .ReadOnly = True}
        Dim colName As New DataGridViewTextBoxColumn() With {.Name = "colName", .HeaderText = "Όνομα", .FillWeight = 18}
        Dim colWeb As New DataGridViewTextBoxColumn() With {.Name = "colWebsite", .HeaderText = "Ιστοσελίδα", .FillWeight = 30}
        Dim colUser As New DataGridViewTextBoxColumn() With {.Name = "colUsername", .HeaderText = "Όνομα χρήστη", .FillWeight = 20}
        Dim colPass As New DataGridViewTextBoxColumn() With {.Name = "colPassword", .HeaderText = "Κωδικός", .FillWeight = 12}
        Dim colNotes As New DataGridViewTextBoxColumn() With {.Name = "colNotes", .HeaderText = "Σημειώσεις", .FillWeight = 22}
        Dim colDate As New DataGridViewTextBoxColumn() With {.Name = "colDate", .HeaderText = "Ημερομηνία", .FillWeight = 12}
        ' The column order must match the order of the values passed to Rows.Add in RefreshGrid.
        _grid.Columns.AddRange(New DataGridViewColumn() {colNum, colName, colWeb, colUser, colPass, colNotes, colDate})
    End Sub

    Private Shared Function MaskPassword() As String
        ' The mask has a fixed length, so the grid does not show how long the real password is.
        Return "••••••••"
    End Function

    Private Shared Function ShortNotes(notes As String) As String
        If String.IsNullOrEmpty(notes) Then Return ""
        ' Notes of 50 characters or fewer are shown whole. A 60-character note shows its first 50
        ' characters followed by "…".
        If notes.Length <= 50 Then Return notes
        Return notes.Substring(0, 50) & "…"
    End Function

    Private Sub RefreshGrid()
        If _grid.Columns.Count = 0 Then BuildGridColumns()
        ' The grid is rebuilt from scratch on every call, which clears the current row selection.
        _grid.Rows.Clear()

        ' --- πηγή ---
        Dim src As List(Of VaultEntry) = If(_view = 1, (If(_data.Deleted, New List(Of VaultEntry)())), (If(_data.Entries, New List(Of VaultEntry)())))
        Dim filtered = src
        ' A folder filter of "Work" matches "Work" and "Work/Mail" but not "Workshop", because the
        ' prefix test includes the trailing slash. Both tests ignore case.
        If _view = 0 AndAlso _folderFilter <> "" Then
            filtered = src.Where(Function(en)
                                     Dim folder = If(en.Folder, "")
                                     Return String.Equals(folder, _folderFilter, StringComparison.OrdinalIgnoreCase) OrElse
                                            folder.StartsWith(_folderFilter & "/", StringComparison.OrdinalIgnoreCase)
                                 End Function).ToList()
        End If

        ' --- αναζήτηση ---
        Dim q = _txtSearch.Text.Trim().ToLowerInvariant()

        ' --- ταξινόμηση: Όνομα, Ιστοσελίδα, Όνομα χρήστη, Σημειώσεις ---
        Dim sorted = New List(Of VaultEntry)(filtered)
        ' Entries are sorted by Name, then Website, then Username, then Notes. The sort runs on a
        ' copy, so the order of _data's lists is left unchanged.
        sorted.Sort(AddressOf CompareEntries)

        ' --- γράψιμο γραμμών ---
        Dim idx As Integer = 0
        ' Search filtering happens in this loop after sorting, so the numbers shown stay
        ' continuous in the sorted order.
        For Each e In sorted
            ' The search text is trimmed and lowercased, and each field is lowercased the same
            ' way. A match is any substring of any listed field, and null fields never match.
            If q <> "" Then
                Dim matches = (e.Name IsNot Nothing AndAlso e.Name.ToLowerInvariant().Contains(q)) OrElse
                              (e.Website IsNot Nothing AndAlso e.Website.ToLowerInvariant().Contains(q)) OrElse
                              (e.Username IsNot Nothing AndAlso e.Username.ToLowerInvariant().Contains(q)) OrElse
                              (e.Notes IsNot Nothing AndAlso e.Notes.ToLowerInvariant().Contains(q)) OrElse
                              (_showPasswords AndAlso e.Password IsNot Nothing AndAlso e.Password.ToLowerInvariant().Contains(q))
                If Not matches Then Continue For
            End If
            ' The number column counts only the rows shown, starting at 1; it is not the entry's
            ' position in the vault.
            idx += 1
            Dim pass = If(_showPasswords, e.Password, MaskPassword())
            ' The date is shown in the current culture's short date format.
            Dim rowIdx = _grid.Rows.Add(idx, e.Name, e.Website, e.Username, pass, ShortNotes(e.Notes), e.DateAdded.ToShortDateString())
            ' The row tag holds the backup's own entry object; GatherSelectedEntries reads it back
            ' from there.
            _grid.Rows(rowIdx).Tag = e
        Next
        ' Called after the refill because Rows.Clear and Rows.Add change the selection that the
        ' buttons depend on.
        UpdateRibbonState()
    End Sub

    Private Sub _txtSearch_TextChanged(sender As Object, e As EventArgs) Handles _txtSearch.TextChanged
        ' Every keystroke refills the whole grid.
        RefreshGrid()
    End Sub

    Private Shared Function CompareEntries(a As VaultEntry, b As VaultEntry) As Integer
        ' Null values count as "" and the comparison uses the current culture, ignoring case, so
        ' entries with no name sort first.
        Dim c = String.Compare(If(a.Name, ""), If(b.Name, ""), StringComparison.CurrentCultureIgnoreCase)
        If c <> 0 Then Return c
        c = String.Compare(If(a.Website, ""), If(b.Website, ""), StringComparison.CurrentCultureIgnoreCase)
        If c <> 0 Then Return c
        c = String.Compare(If(a.Username, ""), If(b.Username, ""), StringComparison.CurrentCultureIgnoreCase)
        If c <> 0 Then Return c
        Return String.Compare(If(a.Notes, ""), If(b.Notes, ""), StringComparison.CurrentCultureIgnoreCase)
    End Function

    ' ---- ενεργοποίηση κουμπιών επαναφοράς ανάλογα με την επιλογή ----
    Private Sub UpdateRibbonState()
        If _btnRestoreSel Is Nothing Then Exit Sub
        ' Selection-based restore and copy are offered only in the entries view; in trash view the
        ' buttons stay off even with rows selected.
        Dim hasSel = (_view = 0 AndAlso _grid.SelectedRows.Count > 0)
        _btnRestoreSel.Enabled = hasSel
        If _btnCopy IsNot Nothing Then _btnCopy.Enabled = hasSel
        If _btnRestoreFolder IsNot Nothing Then
            ' Folder restore needs a user folder selected in the tree, which uses the same rule as
            ' the tree menu's Opening handler.
            _btnRestoreFolder.Enabled = (_view = 0 AndAlso CurrentFolderTag() <> "")
        End If
    End Sub

    Private Sub _grid_SelectionChanged(sender As Object, e As EventArgs) Handles _grid.SelectionChanged
        ' Keeps the button states in step with every change of row selection in the grid.
        UpdateRibbonState()
    End Sub

    Private Function GatherSelectedEntries() As List(Of VaultEntry)
        Dim result As New List(Of VaultEntry)
        ' In trash view this always returns an empty list, so deleted entries never reach a
        ' restore from here.
        If _view <> 0 Then Return result
        For Each row As DataGridViewRow In _grid.SelectedRows
            ' Rows without a tag are skipped; every row filled by RefreshGrid has one. Entries
            ' come back in SelectedRows order, not grid order.
            If row.Tag Is Nothing Then Continue For
            result.Add(CType(row.Tag, VaultEntry))
        Next
        Return result
    End Function

    ''' Όλες οι εγγραφές που ανήκουν στον φάκελο <paramref name="folderPath"/>
    ''' ή τους υποφακέλους του.
    Private Function EntriesUnderFolder(folderPath As String) As List(Of VaultEntry)
        Dim result As New List(Of VaultEntry)
        ' Reads _data.Entries directly, not the grid, so the search text does not limit a folder
        ' restore.
        For Each e In _data.Entries
            Dim f = If(e.Folder, "")
            ' Uses the same case-insensitive rule as the grid filter: the exact folder or anything
            ' below it followed by "/".
            If String.Equals(f, folderPath, StringComparison.OrdinalIgnoreCase) OrElse
               f.StartsWith(folderPath & "/", StringComparison.OrdinalIgnoreCase) Then result.Add(e)
        Next
        Return result
    End Function

    ''' Δημιουργεί ένα νέο VaultEntry κατ' εικόνα του <paramref name="e"/>
    ''' με νέο φάκελο. Το νέο αντικείμενο είναι δικό του (όχι το ίδιο instance).
    Private Function CloneOne(e As VaultEntry, newFolder As String) As VaultEntry
        ' Copies these nine fields one by one; any other field of VaultEntry keeps the value a new
        ' instance has.
        Return New VaultEntry() With {
            .Name = e.Name, .Website = e.Website, .Username = e.Username,
            .Password = e.Password, .Notes = e.Notes, .DateAdded = e.DateAdded,
            .DateModified = e.DateModified, .Folder = newFolder, .IsFavorite = e.IsFavorite}
    End Function

    Private Function CloneEntries(list As List(Of VaultEntry)) As List(Of VaultEntry)
        ' Passing Nothing means each clone keeps its own folder.
        Return CloneEntries(list, Nothing)
    End Function

    ''' Επιστρέφει αντίγραφο της λίστας. Αν δοθεί <paramref name="newFolder"/>,
    ''' αντικαθιστά τον φάκελο στο αντίγραφο χωρίς να πειράξει τα πρωτότυπα.
    Private Function CloneEntries(list As List(Of VaultEntry), newFolder As String) As List(Of VaultEntry)
        Dim result As New List(Of VaultEntry)
        For Each e In list
            ' Only Nothing keeps the original folder. An empty string is a real target and puts
            ' every clone at the root.
            Dim f = If(newFolder Is Nothing, e.Folder, newFolder)
            result.Add(CloneOne(e, f))
        Next
        Return result
    End Function

End Class
