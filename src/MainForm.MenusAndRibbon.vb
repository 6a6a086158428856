Imports System.ComponentModel

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "  MENU EVENTS & NATIVE-ICON SETUP"
    ''' <summary>Wires menu events and sets up the native ToolStrip
    ''' glyph icons.</summary>
    Private Sub SetupMenuEventsAndIcons()
        ' Context menus
        Dim ctx As New ContextMenuStrip()
        ' The context-menu items are locals. Only the strip itself outlives this method, through
        ' _grid.ContextMenuStrip and _gridCtx, so other code reaches the items only through that
        ' strip.
        Dim ctxMenuVisit As New ToolStripMenuItem("Επίσκεψη ιστοσελίδας")
        Dim ctxPrivateNav As New ToolStripMenuItem("Ιδιωτική περιήγηση")
        Dim ctxCopyUser As New ToolStripMenuItem("Αντιγραφή ονόματος χρήστη")
        Dim ctxCopyPass As New ToolStripMenuItem("Αντιγραφή κωδικού")
        Dim ctxEdit As New ToolStripMenuItem("Επεξεργασία…")
        Dim ctxGotoFolder As New ToolStripMenuItem("Πήγαινε στην κατηγορία σελιδοδείκτη")
        Dim ctxGenerate As New ToolStripMenuItem("Δημιουργία ισχυρού κωδικού πρόσβασης…")
        Dim ctxDelete As New ToolStripMenuItem("Διαγραφή")
        Dim ctxMoveToFolder As New ToolStripMenuItem("Μεταφορά σε φάκελο…")
        Dim ctxNew As New ToolStripMenuItem("Νέα εγγραφή…")
        ' The order of this array is the display order. The separators split the items into three
        ' groups: web actions, clipboard copies, and record and folder actions, with the
        ' new-record item kept last.
        ctx.Items.AddRange(New ToolStripItem() {
            ctxMenuVisit, ctxPrivateNav, New ToolStripSeparator(),
            ctxCopyUser, ctxCopyPass, New ToolStripSeparator(),
            ctxEdit, ctxGotoFolder, ctxGenerate, ctxDelete, ctxMoveToFolder,
            New ToolStripSeparator(), ctxNew})
        ' Assigning the strip to the grid makes the grid open it on right-click. _gridCtx keeps a
        ' second reference so other code can reach the same instance.
        _grid.ContextMenuStrip = ctx
        _gridCtx = ctx

        ' CellMouseDown is raised before the context menu's Opening event. Opening passes
        ' CancelEventArgs, so ctx_Opening is able to cancel the menu.
        AddHandler _grid.CellMouseDown, AddressOf Grid_CellMouseDown
        AddHandler ctx.Opening, AddressOf ctx_Opening

        ' wire every ctx‑menu item click
        AddHandler ctxMenuVisit.Click, AddressOf MnuCtxVisit_Click
        AddHandler ctxPrivateNav.Click, AddressOf MnuCtxPrivate_Click
        ' These handlers are the same methods the main menu and ribbon buttons use, so copying,
        ' editing, deleting and adding run the same code whatever the entry point.
        AddHandler ctxCopyUser.Click, AddressOf BtnCopyUser_Click
        AddHandler ctxCopyPass.Click, AddressOf BtnCopyPass_Click
        AddHandler ctxEdit.Click, AddressOf BtnEdit_Click
        AddHandler ctxGotoFolder.Click, AddressOf MnuCtxGotoFolder_Click
        AddHandler ctxGenerate.Click, AddressOf MnuGenerateStandalone_Click
        AddHandler ctxDelete.Click, AddressOf BtnDelete_Click
        AddHandler ctxMoveToFolder.Click, AddressOf MnuCtxMoveToFolder_Click
        AddHandler ctxNew.Click, AddressOf BtnAdd_Click

        AddHandler _grid.CellDoubleClick, AddressOf Grid_CellDoubleClick

        AddHandler _grid.KeyDown, AddressOf Grid_KeyDown

        AddHandler _grid.Sorted, AddressOf Grid_Sorted

        ' Drag-and-drop records into folders in the treeview
        AddHandler _grid.MouseDown, AddressOf Grid_DragMouseDown
        AddHandler _grid.MouseMove, AddressOf Grid_DragMouseMove

        AddHandler _txtSearch.TextChanged, AddressOf Search_TextChanged

        ' wire every MainMenu item click
        AddHandler mnuNew.Click, AddressOf BtnAdd_Click
        AddHandler mnuImport.Click, AddressOf MnuImport_Click
        AddHandler mnuExport.Click, AddressOf MnuExport_Click
        AddHandler mnuBackups.Click, AddressOf MnuBackups_Click
        AddHandler _mnuShowPasswords.Click, AddressOf MnuShowPasswords_Click
        AddHandler mnuShortcuts.Click, AddressOf MnuShortcuts_Click
        AddHandler mnuTimeSettings.Click, AddressOf MnuTimeSettings_Click
        AddHandler mnuTrash.Click, AddressOf MnuTrash_Click
        AddHandler mnuPrint.Click, AddressOf MnuPrintPasswords_Click
        AddHandler mnuChangePassword.Click, AddressOf MnuChangePassword_Click
        AddHandler mnuEdit.Click, AddressOf BtnEdit_Click
        AddHandler mnuDelete.Click, AddressOf BtnDelete_Click
        AddHandler mnuGenerate.Click, AddressOf MnuGenerateStandalone_Click
        AddHandler mnuCopyUser.Click, AddressOf BtnCopyUser_Click
        AddHandler mnuCopyPass.Click, AddressOf BtnCopyPass_Click
        AddHandler mnuLock.Click, AddressOf BtnLock_Click
        AddHandler mnuExit.Click, AddressOf MnuExit_Click
        AddHandler mnuManual.Click, AddressOf MnuManual_Click
        AddHandler mnuUpdateSettings.Click, AddressOf MnuUpdateSettings_Click
        AddHandler mnuCheckUpdateNow.Click, AddressOf MnuCheckUpdateNow_Click
        AddHandler mnuAbout.Click, AddressOf MnuAbout_Click

        ' The theme menus are built first and then updated. BuildRibbon calls this same pair again
        ' after it creates _themeCtx.
        BuildThemeMenus()
        UpdateThemeMenu()

        ' Bookmarks import/export entries are added next to the
        ' existing password import/export entries in the Εργαλεία menu.
        Dim mnuBookmarkImport As New ToolStripMenuItem("Εισαγωγή σελιδοδεικτών…")
        Dim mnuBookmarkExport As New ToolStripMenuItem("Εξαγωγή σελιδοδεικτών…")
        ' Finds where the password Export entry sits in the Tools drop-down. If it is missing,
        ' IndexOf returns -1 and the bookmark items are never added to any menu, although their
        ' handlers and glyphs are still set below.
        Dim idx As Integer = mnuTools.DropDownItems.IndexOf(mnuExport)
        If idx >= 0 Then
            mnuTools.DropDownItems.Insert(idx + 1, mnuBookmarkExport)
            ' Both items are inserted at the same index, so the one inserted second lands first.
            ' If mnuExport is at index 3, the bookmark export goes to 4. The bookmark import then
            ' takes 4 and pushes the bookmark export to 5.
            mnuTools.DropDownItems.Insert(idx + 1, mnuBookmarkImport)
        End If
        AddHandler mnuBookmarkImport.Click, AddressOf MnuImportBookmarks_Click
        AddHandler mnuBookmarkExport.Click, AddressOf MnuExportBookmarks_Click

        ' Native ToolStrip glyph icons
        SetMenuItemGlyph(mnuBookmarkImport, &HE896I)
        SetMenuItemGlyph(mnuBookmarkExport, &HE8B5I)
        ' MainMenu icons — File
        SetMenuItemGlyph(mnuNew, &HE710I)
        SetMenuItemGlyph(mnuTrash, &HE74DI)
        SetMenuItemGlyph(mnuChangePassword, &HE72CI)
        SetMenuItemGlyph(mnuLock, &HE72EI)
        SetMenuItemGlyph(mnuExit, &HE8BBI)
        ' MainMenu icons — Tools
        SetMenuItemGlyph(mnuImport, &HE896I)
        SetMenuItemGlyph(mnuExport, &HE8B5I)
        SetMenuItemGlyph(_mnuShowPasswords, &HE8E9I)
        SetMenuItemGlyph(mnuShortcuts, &HE713I)
        SetMenuItemGlyph(mnuTimeSettings, &HE72EI)
        SetMenuItemGlyph(mnuPrint, &HE749I)
        ' MainMenu icons — Settings
        SetMenuItemGlyph(mnuEdit, &HE70FI)
        SetMenuItemGlyph(mnuDelete, &HE74DI)
        SetMenuItemGlyph(mnuGenerate, &HE8B1I)
        SetMenuItemGlyph(mnuCopyUser, &HE8C8I)
        SetMenuItemGlyph(mnuCopyPass, &HE8C8I)
        ' MainMenu icons — Help
        SetMenuItemGlyph(mnuManual, &HEA5FI)
        SetMenuItemGlyph(mnuUpdateSettings, &HE771I)
        SetMenuItemGlyph(mnuCheckUpdateNow, &HE895I)
        SetMenuItemGlyph(mnuAbout, &HE946I)
        ' Context-menu icons
        SetMenuItemGlyph(ctxMenuVisit, &HE774I)
        SetMenuItemGlyph(ctxPrivateNav, &HE7B3I)
        SetMenuItemGlyph(ctxCopyUser, &HE8C8I)
        SetMenuItemGlyph(ctxCopyPass, &HE8C8I)
        SetMenuItemGlyph(ctxEdit, &HE70FI)
        SetMenuItemGlyph(ctxGenerate, &HE8B1I)
        SetMenuItemGlyph(ctxDelete, &HE74DI)
        SetMenuItemGlyph(ctxNew, &HE710I)

        ' This must run after every SetMenuItemGlyph call, because SetMenuImagesNative only
        ' changes items that already have an Image.
        SetMenuImagesNative(_mainMenu)
        SetMenuImagesNative(ctx)
    End Sub

    ''' <summary>Assigns a glyph icon and tag to a menu item.</summary>
    Private Sub SetMenuItemGlyph(item As ToolStripMenuItem, glyph As Integer)
        ' The glyph character is kept in Tag as well as drawn into the image. The image is 16
        ' pixels, uses the colour with RGB 0, 120, 212, and passes 0.7 to IconHelper.Create as
        ' given.
        item.Tag = ChrW(glyph)
        item.Image = IconHelper.Create(ChrW(glyph), 16, Color.FromArgb(0, 120, 212), 0.7!)
    End Sub


    ''' <summary>
    ''' Builds the ribbon tabs, groups and buttons and their dropdown menus.
    ''' </summary>
    Private Sub BuildRibbon()
        ' Removing the main-menu ShortcutKeys first, including nested ones through recursion,
        ' keeps menu shortcuts from firing alongside the key hints shown on the ribbon buttons.
        ClearShortcutKeys(_mainMenu.Items)

        ' ── Build theme context menu ──
        _themeCtx = New ContextMenuStrip()
        ' _themeCtx has to exist before BuildThemeMenus and UpdateThemeMenu run here, because
        ' ApplyRibbonTheme and the theme button's drop-down both use this instance.
        BuildThemeMenus()
        UpdateThemeMenu()

        ' ── Build import/export context menus for the ribbon buttons ──
        _importCtx = New ContextMenuStrip()
        ' The Chrome entry calls MnuImport_Click, the same handler as the main-menu Import item,
        ' while each other source has its own handler.
        _importCtx.Items.AddRange({
            New ToolStripMenuItem("Από Chrome", Nothing, AddressOf MnuImport_Click),
            New ToolStripMenuItem("Από Firefox", Nothing, AddressOf MnuImportFirefox_Click),
            New ToolStripMenuItem("Από LastPass", Nothing, AddressOf MnuImportLastPass_Click),
            New ToolStripMenuItem("Από Bitwarden (JSON)", Nothing, AddressOf MnuImportBitwarden_Click),
            New ToolStripMenuItem("Από KeePass (CSV)", Nothing, AddressOf MnuImportKeePass_Click),
            New ToolStripMenuItem("Γενικό CSV", Nothing, AddressOf MnuImportGeneric_Click)
        })
        _printCtx = New ContextMenuStrip()
        _printCtx.Items.AddRange({
            New ToolStripMenuItem("Εκτύπωση κωδικών", Nothing, AddressOf MnuPrintPasswords_Click),
            New ToolStripMenuItem("Εκτύπωση σελιδοδεικτών", Nothing, AddressOf MnuPrintBookmarks_Click)
        })
        _exportCtx = New ContextMenuStrip()
        ' The lambdas drop the sender and event arguments, because each export method is called
        ' without parameters.
        _exportCtx.Items.AddRange({
            New ToolStripMenuItem("Chrome", Nothing, Sub() ExportPasswords()),
            New ToolStripMenuItem("Firefox", Nothing, Sub() ExportPasswordsFirefox()),
            New ToolStripMenuItem("LastPass", Nothing, Sub() ExportPasswordsLastPass()),
            New ToolStripMenuItem("Bitwarden (JSON)", Nothing, Sub() ExportPasswordsBitwarden()),
            New ToolStripMenuItem("KeePass (CSV)", Nothing, Sub() ExportPasswordsKeePass()),
            New ToolStripMenuItem("Excel 2007+ (.xlsx)", Nothing, Sub() ExportPasswordsXlsx()),
            New ToolStripMenuItem("Excel 97-2003 (.xls)", Nothing, Sub() ExportPasswordsXls()),
            New ToolStripMenuItem("XML", Nothing, Sub() ExportPasswordsXml()),
            New ToolStripMenuItem("Κείμενο με κόμματα (.txt)", Nothing, Sub() ExportPasswordsTxt())
        })
        _deleteCtx = New ContextMenuStrip()
        ' The two entries are the only way to trigger a ribbon folder delete, since
        ' _btnRibbonDelete is created with no click handler. One moves the folders together with
        ' their records; the other moves only the folders.
        _deleteCtx.Items.AddRange({
            New ToolStripMenuItem("Μεταφορά φακέλου και εγγραφών στον κάδο", Nothing, Sub() DeleteFoldersWithRecords()),
            New ToolStripMenuItem("Μεταφορά μόνο του φακέλου στον κάδο (οι εγγραφές παραμένουν)", Nothing, Sub() DeleteFoldersOnly())
        })
        ' Theme the ribbon menus on every open.
        AddHandler _importCtx.Opening, AddressOf ApplyCtxTheme
        AddHandler _exportCtx.Opening, AddressOf ApplyCtxTheme
        AddHandler _printCtx.Opening, AddressOf ApplyCtxTheme
        AddHandler _deleteCtx.Opening, AddressOf ApplyCtxTheme

        With _ribbon
            .SetLayoutMode(RibbonLayoutMode.Grid2xN)

            ' Header buttons
            .SetButtonTip(.AddHeaderButton("Κλείδωμα", ChrW(&HE72EI), AddressOf BtnLock_Click), "Ctrl+L")
            .AddHeaderButton("Έξοδος", ChrW(&HE8BBI), AddressOf MnuExit_Click)

            ' ── Αρχική tab ──
            Dim tabHome = .AddTab("Αρχική")

            Dim gFile = .AddGroup(tabHome, "Εγγραφή")
            .SetButtonTip(.AddBigButton(gFile, "Νέα εγγραφή", ChrW(&HE710I), AddressOf BtnAdd_Click), "Ctrl+N")
            .SetButtonTip(.AddSmallButton(gFile, "Επεξεργασία", ChrW(&HE70FI), AddressOf BtnEdit_Click), "F2")
            .SetButtonTip(.AddSmallButton(gFile, "Δημιουργία κωδικού", ChrW(&HE8B1I), AddressOf MnuGenerateStandalone_Click), "Ctrl+G")
            .SetButtonTip(.AddSmallButton(gFile, "Διαγραφή", ChrW(&HE74DI), AddressOf BtnDelete_Click), "Delete")

            Dim gFolders = .AddGroup(tabHome, "Φάκελος")
            ' The folder buttons are kept in fields so UpdateFolderRibbonState can enable or
            ' disable them each time the tree selection changes.
            _btnRibbonNewFolder = .AddSmallButton(gFolders, "Νέος φάκελος", ChrW(&HE8F4I), AddressOf MnuTreeNewFolder_Click)
            .SetButtonTip(_btnRibbonNewFolder, "Shift+Ctrl+N")
            _btnRibbonRename = .AddSmallButton(gFolders, "Μετονομασία", ChrW(&HE8ECI), AddressOf MnuTreeRename_Click)
            ' No click handler is given here. The button acts only through _deleteCtx, which is
            ' attached after FinalizeLayout.
            _btnRibbonDelete = .AddSmallButton(gFolders, "Διαγραφή", ChrW(&HE74DI), Nothing)
            .SetButtonTip(_btnRibbonDelete, "Shift+Ctrl+Del")

            _btnRibbonMove = .AddSmallButton(gFolders, "Μεταφορά σε φάκελο", ChrW(&HE8E5I), AddressOf MnuTreeMoveToFolder_Click)

            Dim gClipboard = .AddGroup(tabHome, "Πρόχειρο")
            .SetButtonTip(.AddSmallButton(gClipboard, "Αντιγραφή ονόματος χρήστη", ChrW(&HE8C8I), AddressOf BtnCopyUser_Click), "Ctrl+U")
            .SetButtonTip(.AddSmallButton(gClipboard, "Αντιγραφή κωδικού", ChrW(&HE8C8I), AddressOf BtnCopyPass_Click), "Ctrl+K")

            Dim gView = .AddGroup(tabHome, "Προβολή")
            ' The button clicks _mnuShowPasswords rather than toggling a flag itself. This keeps
            ' the menu item's Checked state as the one value that UpdateShowPassButton and
            ' HidePasswordsTimer_Tick read and reset.
            _btnShowPass = .AddSmallButton(gView, "Εμφάνιση κωδικών", ChrW(&HE7B3I), Sub(s As Object, ev As EventArgs) _mnuShowPasswords.PerformClick())
            .SetButtonTip(_btnShowPass, "Ctrl+D")

            Dim gWeb = .AddGroup(tabHome, "Ιστός")
            .AddSmallButton(gWeb, "Επίσκεψη ιστοσελίδας", ChrW(&HE774I), AddressOf MnuCtxVisit_Click)
            .AddSmallButton(gWeb, "Ιδιωτική περιήγηση", ChrW(&HE7B3I), AddressOf MnuCtxPrivate_Click)

            ' ── Εργαλεία tab ──
            Dim tabTools = .AddTab("Εργαλεία")

            Dim gData = .AddGroup(tabTools, "Δεδομένα")
            Dim btnImportBig As RibbonButton = Nothing
            ' Like Delete, the import, export, theme and print big buttons get a Nothing handler
            ' and work only through the drop-downs attached below.
            btnImportBig = .AddBigButton(gData, "Εισαγωγή κωδικών", ChrW(&HE896I), Nothing)
            Dim btnExportBig As RibbonButton = Nothing
            btnExportBig = .AddBigButton(gData, "Εξαγωγή κωδικών", ChrW(&HE8B5I), Nothing)
            .AddSmallButton(gData, "Εισαγωγή σελιδοδεικτών", ChrW(&HE896I), AddressOf MnuImportBookmarks_Click)
            .AddSmallButton(gData, "Εξαγωγή σελιδοδεικτών", ChrW(&HE8B5I), AddressOf MnuExportBookmarks_Click)

            Dim gSecurity = .AddGroup(tabTools, "Ασφάλεια")
            .AddSmallButton(gSecurity, "Αλλαγή κύριου κωδικού", ChrW(&HE72CI), AddressOf MnuChangePassword_Click)
            .AddSmallButton(gSecurity, "Ρύθμιση χρόνου κλειδώματος", ChrW(&HE823I), AddressOf MnuTimeSettings_Click)
            .AddSmallButton(gSecurity, "Αντίγραφα ασφαλείας", ChrW(&HE777I), AddressOf MnuBackups_Click)
            .AddSmallButton(gSecurity, "Κάδος ανακύκλωσης", ChrW(&HE74DI), AddressOf MnuTrash_Click)

            Dim gSettings = .AddGroup(tabTools, "Εμφάνιση")
            Dim btnThemeBig As RibbonButton = Nothing
            btnThemeBig = .AddBigButton(gSettings, "Θέμα", ChrW(&HE790I), Nothing)

            ' ── Βοήθεια tab ──
            Dim tabHelp = .AddTab("Βοήθεια")

            Dim gHelpUtils = .AddGroup(tabHelp, "Διάφορα")
            .AddSmallButton(gHelpUtils, "Συντομεύσεις συστήματος", ChrW(&HE713I), AddressOf MnuShortcuts_Click)
            Dim btnPrint As RibbonButton = Nothing
            btnPrint = .AddBigButton(gHelpUtils, "Εκτύπωση", ChrW(&HE749I), Nothing)
            .SetButtonTip(btnPrint, "Ctrl+P")

            Dim gHelpUpdates = .AddGroup(tabHelp, "Ενημερώσεις")
            .AddSmallButton(gHelpUpdates, "Έλεγχος για αναβάθμιση", ChrW(&HE895I), AddressOf MnuCheckUpdateNow_Click)
            .AddSmallButton(gHelpUpdates, "Ρυθμίσεις αναβάθμισης", ChrW(&HE771I), AddressOf MnuUpdateSettings_Click)

            Dim gHelpInfo = .AddGroup(tabHelp, "Πληροφορίες")
            .AddBigButton(gHelpInfo, "Εγχειρίδιο", ChrW(&HEA5FI), AddressOf MnuManual_Click)
            .AddSmallButton(gHelpInfo, "Σχετικά με το πρόγραμμα", ChrW(&HE946I), AddressOf MnuAbout_Click)

            ' The drop-downs are attached only after the layout is finalised and the first tab is
            ' selected.
            .FinalizeLayout()
            .SelectTab(0)

            ' Set dropdown menus for the buttons.
            .AttachDropDown(_btnRibbonDelete, _deleteCtx, True)
            .AttachDropDown(btnImportBig, _importCtx, True)
            .AttachDropDown(btnExportBig, _exportCtx, True)
            .AttachDropDown(btnThemeBig, _themeCtx, True)
            .AttachDropDown(btnPrint, _printCtx, True)

            ' Apply the current theme to the ribbon.
            ApplyRibbonTheme()
            ' Initialize the password visibility button state.
            UpdateShowPassButton()
            ' Initialize folder button enabled/disabled state.
            UpdateFolderRibbonState()
        End With
    End Sub


    ''' <summary>Updates the text and glyph of the show-passwords ribbon button.</summary>
    Private Sub UpdateShowPassButton()
        ' The guard makes the method a no-op if it runs before BuildRibbon has created the ribbon
        ' and button, for example from the hide timer.
        If _btnShowPass IsNot Nothing AndAlso _ribbon IsNot Nothing Then
            If _mnuShowPasswords IsNot Nothing AndAlso _mnuShowPasswords.Checked Then
                _btnShowPass.Text = "Απόκρυψη κωδικών"
                _ribbon.SetButtonGlyph(_btnShowPass, ChrW(&HE72EI)) ' Lock icon
            Else
                _btnShowPass.Text = "Εμφάνιση κωδικών"
                _ribbon.SetButtonGlyph(_btnShowPass, ChrW(&HE7B3I))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the menu at (0, btn.Height) relative to the button, which is its bottom-left corner,
    ''' so the list drops straight down from it. It returns quietly if either the button or the menu
    ''' is missing.
    ''' </summary>
    Private Sub ShowImportMenu(btn As Windows.Forms.Button)
        If btn Is Nothing OrElse _importCtx Is Nothing Then Return
        _importCtx.Show(btn, New Point(0, btn.Height))
    End Sub

    Private Sub ShowExportMenu(btn As Windows.Forms.Button)
        If btn Is Nothing OrElse _exportCtx Is Nothing Then Return
        _exportCtx.Show(btn, New Point(0, btn.Height))
    End Sub

    Private Sub ShowDeleteMenu(btn As Windows.Forms.Button)
        If btn Is Nothing OrElse _deleteCtx Is Nothing Then Return
        _deleteCtx.Show(btn, New Point(0, btn.Height))
    End Sub

    ''' <summary>
    ''' An empty tree selection returns without calling DeleteFolders. Otherwise mode is passed
    ''' through unchanged.
    ''' </summary>
    Private Sub DeleteSelectedFolders(mode As Integer)
        Dim sources As List(Of String) = GetTreeMenuSources()
        If sources.Count = 0 Then Return
        DeleteFolders(sources, mode)
    End Sub

    ''' <summary>Mode 1: οι εγγραφές των φακέλων πηγαίνουν κι αυτές στον κάδο.</summary>
    Private Sub DeleteFoldersWithRecords()
        DeleteSelectedFolders(1)
    End Sub

    ''' <summary>Mode 2: οι εγγραφές μένουν στον θόλο χωρίς φάκελο.</summary>
    Private Sub DeleteFoldersOnly()
        DeleteSelectedFolders(2)
    End Sub

    Private Sub ShowPrintMenu(btn As Windows.Forms.Button)
        If btn Is Nothing OrElse _printCtx Is Nothing Then Return
        _printCtx.Show(btn, New Point(0, btn.Height))
    End Sub

    ''' <summary>Applies the active theme to a context menu strip just
    ''' before it opens.</summary>
    Private Sub ApplyCtxTheme(sender As Object, e As CancelEventArgs)
        ' sender is cast rather than trusted, so an event from any other kind of object is
        ' ignored.
        Dim ctx As ContextMenuStrip = TryCast(sender, ContextMenuStrip)
        If ctx Is Nothing Then Return
        ctx.Renderer = New ThemeMenuRenderer(ThemeManager.GetColors())
        ThemeManager.RefreshContextIcons(ctx)
    End Sub

    ''' <summary>Enables or disables folder-specific buttons based on the
    ''' currently selected treeview folder.</summary>
    Friend Sub UpdateFolderRibbonState()
        ' Returns before BuildRibbon has run. Only the new-folder button is checked because all
        ' four folder buttons are created together.
        If _btnRibbonNewFolder Is Nothing Then Return
        Dim folderTag As String = ""
        If _treeFolders IsNot Nothing AndAlso _treeFolders.SelectedNode IsNot Nothing Then
            ' If() turns a Nothing Tag into "", so the comparisons below never see Nothing.
            folderTag = If(CStr(_treeFolders.SelectedNode.Tag), "")
        End If
        ' The special tree nodes all, favorites, trash and uncategorized, and nodes with an empty
        ' tag, do not count as folders. Selecting trash disables rename, delete and move, while
        ' New folder stays enabled for a single selection.
        Dim isFolder As Boolean = folderTag <> "" AndAlso
            folderTag <> "all" AndAlso folderTag <> "favorites" AndAlso
            folderTag <> "trash" AndAlso folderTag <> "uncategorized"
        ' With two folders selected, New folder and Rename are disabled. Delete and Move stay
        ' enabled as long as the focused node is a real folder, so they act on the whole
        ' selection.
        Dim isMulti As Boolean = _treeSelectedTags.Count > 1
        _btnRibbonNewFolder.Enabled = Not isMulti
        _btnRibbonRename.Enabled = isFolder AndAlso Not isMulti
        _btnRibbonDelete.Enabled = isFolder
        _btnRibbonMove.Enabled = isFolder
    End Sub

    ''' <summary>Clears ShortcutKeys on all existing menu items so they
    ''' don't interfere with ribbon buttons (Ctrl+P etc.).</summary>
    Private Sub ClearShortcutKeys(items As ToolStripItemCollection)
        ' Non-menu entries such as separators are skipped. Items that have drop-downs are handled
        ' through recursion, so shortcuts at every depth are cleared.
        For Each entry As ToolStripItem In items
            Dim item As ToolStripMenuItem = TryCast(entry, ToolStripMenuItem)
            If item IsNot Nothing Then
                item.ShortcutKeys = Keys.None
                If item.HasDropDownItems Then ClearShortcutKeys(item.DropDownItems)
            End If
        Next
    End Sub

    ''' <summary>Applies the current theme to the theme menu and the
    ''' ribbon.</summary>
    Private Sub ApplyRibbonTheme()
        ' Theme context menus.
        If _themeCtx IsNot Nothing Then
            ' _themeCtx is skipped if it has not been created, but _ribbon is used without a null
            ' check, so this must run after the ribbon exists.
            _themeCtx.Renderer = New ThemeMenuRenderer(ThemeManager.GetColors())
            ThemeManager.RefreshContextIcons(_themeCtx)
        End If
        _ribbon.RefreshTheme()
    End Sub

    ''' <summary>Sets ImageScaling to None on the items of a MenuStrip /
    ''' ContextMenuStrip and their drop-down items that carry an image, so
    ''' the glyph icons are drawn at their own size.</summary>
    Private Sub SetMenuImagesNative(ts As ToolStrip)
        If ts Is Nothing Then Return
        ' Only the top-level items and their direct drop-down children are scanned. An image
        ' nested one level deeper keeps its default scaling.
        For Each item As ToolStripItem In ts.Items
            If item.Image IsNot Nothing Then item.ImageScaling = ToolStripItemImageScaling.None
            If TypeOf item Is ToolStripMenuItem Then
                For Each subItem As ToolStripItem In DirectCast(item, ToolStripMenuItem).DropDownItems
                    If subItem.Image IsNot Nothing Then subItem.ImageScaling = ToolStripItemImageScaling.None
                Next
            End If
        Next
    End Sub

    Private Sub SetupClipboardTimer()
        _clipboardTimer = New System.Windows.Forms.Timer()
        ' 30000 ms gives a 30-second delay. The timer is only created and wired here; it does not
        ' run until something calls Start.
        _clipboardTimer.Interval = 30000
        AddHandler _clipboardTimer.Tick, AddressOf ClipboardTimer_Tick
    End Sub

    Private Sub SetupBalloonClick()
        ' Both tray-icon events are wired in this one setup method.
        AddHandler _notifyIcon.BalloonTipClicked, AddressOf OnBalloonPasswordClick
        AddHandler _notifyIcon.DoubleClick, AddressOf OnTrayDoubleClick
    End Sub

    Private Sub SetupHidePasswordsTimer()
        ' No Interval is set here, so the timer keeps the Windows Forms default of 100 ms until a
        ' value is assigned.
        _hidePasswordsTimer = New System.Windows.Forms.Timer()
        AddHandler _hidePasswordsTimer.Tick, AddressOf HidePasswordsTimer_Tick
    End Sub

    Private Sub SetupStatusTimer()
        _statusTimer = New System.Windows.Forms.Timer()
        ' 7000 ms means a status message disappears 7 seconds after the timer is started.
        _statusTimer.Interval = 7000
        AddHandler _statusTimer.Tick, AddressOf StatusTimer_Tick
    End Sub

    Private Sub StatusTimer_Tick(sender As Object, e As EventArgs)
        ' Stopping first makes each Start a single delay rather than a repeating clear.
        _statusTimer.Stop()
        _lblStatus.Text = ""
    End Sub

    Private Sub HidePasswordsTimer_Tick(sender As Object, e As EventArgs)
        ' The timer stops on its first tick. If passwords were already hidden by hand, the tick
        ' only stops the timer and changes nothing else.
        _hidePasswordsTimer.Stop()
        If _showPasswords Then
            _showPasswords = False
            ' The menu item's Checked state, the ribbon button, the grid and the status text are
            ' all reset together, so the next show-passwords click starts from the hidden state.
            If _mnuShowPasswords IsNot Nothing Then _mnuShowPasswords.Checked = False
            UpdateShowPassButton()
            RefreshGrid()
            SetStatus("Οι κωδικοί αποκρύφθηκαν αυτόματα.")
            ' The automatic hide is recorded as activity in _lastActivity.
            _lastActivity = DateTime.Now
        End If
    End Sub

    ''' <summary>Creates the timer that clears a copied user name from
    ''' the clipboard.</summary>
    Private Sub SetupUsernameClearTimer()
        _usernameClearTimer = New System.Windows.Forms.Timer()
        _usernameClearTimer.Interval = 15000 ' 15 seconds
        AddHandler _usernameClearTimer.Tick, AddressOf UsernameClearTimer_Tick
    End Sub

    Private Sub UsernameClearTimer_Tick(sender As Object, e As EventArgs)
        ' The timer stops on its first tick, so each copy gives one clear attempt.
        _usernameClearTimer.Stop()
        Try
            ' Only clear if the clipboard hasn't been overwritten.
            If Clipboard.GetText() = _pendingUsernameForClear Then
                Clipboard.Clear()
            End If
        Catch
        End Try
        ' Resetting the value in every case stops a later tick from comparing against a user name
        ' copied earlier.
        _pendingUsernameForClear = ""
    End Sub

    Private Sub SetupSingleClickTimer()
        _singleClickTimer = New System.Windows.Forms.Timer()
        ' SingleClickTimer_Tick runs 300 ms after the timer is started, unless something stops the
        ' timer first.
        _singleClickTimer.Interval = 300
        AddHandler _singleClickTimer.Tick, AddressOf SingleClickTimer_Tick
    End Sub
#End Region

End Class
