Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me._grid = New System.Windows.Forms.DataGridView()
        Me.searchPanel = New System.Windows.Forms.Panel()
        Me._lblCount = New System.Windows.Forms.Label()
        Me._txtSearch = New System.Windows.Forms.TextBox()
        Me.lblSearch = New System.Windows.Forms.Label()
        Me.statusStrip = New System.Windows.Forms.StatusStrip()
        Me._lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.springLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me._lblCountdown = New System.Windows.Forms.ToolStripStatusLabel()
        Me._mainMenu = New System.Windows.Forms.MenuStrip()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTrash = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.sepFile1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuChangePassword = New System.Windows.Forms.ToolStripMenuItem()
        Me.sepFile2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuLock = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTools = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExport = New System.Windows.Forms.ToolStripMenuItem()
        Me.sepTools1 = New System.Windows.Forms.ToolStripSeparator()
        Me._mnuShowPasswords = New System.Windows.Forms.ToolStripMenuItem()
        Me.sepTools2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuShortcuts = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTimeSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.sepTools3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuBackups = New System.Windows.Forms.ToolStripMenuItem()
        Me.sepTools4 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuTheme = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuThemeWhite = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuThemeDarkGrey = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuThemeSystem = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuThemeColorful = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuThemeColorfulGreen = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuThemeColorfulBlue = New System.Windows.Forms.ToolStripMenuItem()
        Me.sepTheme1 = New System.Windows.Forms.ToolStripSeparator()
        Me._mnuThemeCustom = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEntry = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.sepEntry1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuGenerate = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCopyUser = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCopyPass = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuManual = New System.Windows.Forms.ToolStripMenuItem()
        Me.sepHelp1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuUpdateSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCheckUpdateNow = New System.Windows.Forms.ToolStripMenuItem()
        Me.sepHelp2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me._ribbon = New RibbonControl()
        CType(Me._grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.searchPanel.SuspendLayout()
        Me.statusStrip.SuspendLayout()
        Me._mainMenu.SuspendLayout()
        CType(Me._ribbon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_grid
        '
        Me._grid.AllowUserToAddRows = False
        Me._grid.AllowUserToDeleteRows = False
        Me._grid.AllowUserToResizeRows = False
        Me._grid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me._grid.BackgroundColor = System.Drawing.Color.White
        Me._grid.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me._grid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me._grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._grid.Location = New System.Drawing.Point(0, 184)
        Me._grid.Name = "_grid"
        Me._grid.ReadOnly = True
        Me._grid.RowHeadersVisible = False
        Me._grid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me._grid.Size = New System.Drawing.Size(940, 354)
        Me._grid.TabIndex = 0
        '
        'searchPanel
        '
        Me.searchPanel.Controls.Add(Me._lblCount)
        Me.searchPanel.Controls.Add(Me._txtSearch)
        Me.searchPanel.Controls.Add(Me.lblSearch)
        Me.searchPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.searchPanel.Location = New System.Drawing.Point(0, 142)
        Me.searchPanel.Name = "searchPanel"
        Me.searchPanel.Padding = New System.Windows.Forms.Padding(12, 8, 12, 4)
        Me.searchPanel.Size = New System.Drawing.Size(940, 42)
        Me.searchPanel.TabIndex = 1
        '
        '_lblCount
        '
        Me._lblCount.Dock = System.Windows.Forms.DockStyle.Right
        Me._lblCount.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me._lblCount.ForeColor = System.Drawing.Color.FromArgb(CType(CType(90, Byte), Integer), CType(CType(90, Byte), Integer), CType(CType(90, Byte), Integer))
        Me._lblCount.Location = New System.Drawing.Point(660, 8)
        Me._lblCount.Name = "_lblCount"
        Me._lblCount.Padding = New System.Windows.Forms.Padding(0, 0, 12, 0)
        Me._lblCount.Size = New System.Drawing.Size(268, 30)
        Me._lblCount.TabIndex = 2
        Me._lblCount.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_txtSearch
        '
        Me._txtSearch.Location = New System.Drawing.Point(90, 11)
        Me._txtSearch.Name = "_txtSearch"
        Me._txtSearch.Size = New System.Drawing.Size(300, 23)
        Me._txtSearch.TabIndex = 1
        '
        'lblSearch
        '
        Me.lblSearch.AutoSize = True
        Me.lblSearch.Location = New System.Drawing.Point(12, 15)
        Me.lblSearch.Name = "lblSearch"
        Me.lblSearch.Size = New System.Drawing.Size(70, 15)
        Me.lblSearch.TabIndex = 0
        Me.lblSearch.Text = "Αναζήτηση:"
        '
        'statusStrip
        '
        Me.statusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._lblStatus, Me.springLabel, Me._lblCountdown})
        Me.statusStrip.Location = New System.Drawing.Point(0, 538)
        Me.statusStrip.Name = "statusStrip"
        Me.statusStrip.Size = New System.Drawing.Size(940, 22)
        Me.statusStrip.TabIndex = 2
        '
        '_lblStatus
        '
        Me._lblStatus.Name = "_lblStatus"
        Me._lblStatus.Size = New System.Drawing.Size(0, 17)
        '
        'springLabel
        '
        Me.springLabel.Name = "springLabel"
        Me.springLabel.Size = New System.Drawing.Size(925, 17)
        Me.springLabel.Spring = True
        '
        '_lblCountdown
        '
        Me._lblCountdown.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me._lblCountdown.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(120, Byte), Integer), CType(CType(212, Byte), Integer))
        Me._lblCountdown.Name = "_lblCountdown"
        Me._lblCountdown.Size = New System.Drawing.Size(0, 17)
        '
        '_mainMenu
        '
        Me._mainMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuTools, Me.mnuEntry, Me.mnuCopy, Me.mnuHelp})
        Me._mainMenu.Location = New System.Drawing.Point(0, 0)
        Me._mainMenu.Name = "_mainMenu"
        Me._mainMenu.Size = New System.Drawing.Size(940, 24)
        Me._mainMenu.TabIndex = 3
        Me._mainMenu.Text = "menuStrip"
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNew, Me.mnuTrash, Me.mnuPrint, Me.sepFile1, Me.mnuChangePassword, Me.sepFile2, Me.mnuLock, Me.mnuExit})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(55, 20)
        Me.mnuFile.Text = "Αρχείο"
        '
        'mnuNew
        '
        Me.mnuNew.Name = "mnuNew"
        Me.mnuNew.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.mnuNew.Size = New System.Drawing.Size(213, 22)
        Me.mnuNew.Text = "Νέος κωδικός…"
        '
        'mnuTrash
        '
        Me.mnuTrash.Name = "mnuTrash"
        Me.mnuTrash.Size = New System.Drawing.Size(213, 22)
        Me.mnuTrash.Text = "Κάδος ανακύκλωσης…"
        '
        'mnuPrint
        '
        Me.mnuPrint.Name = "mnuPrint"
        Me.mnuPrint.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.mnuPrint.Size = New System.Drawing.Size(213, 22)
        Me.mnuPrint.Text = "Εκτύπωση"
        '
        'sepFile1
        '
        Me.sepFile1.Name = "sepFile1"
        Me.sepFile1.Size = New System.Drawing.Size(210, 6)
        '
        'mnuChangePassword
        '
        Me.mnuChangePassword.Name = "mnuChangePassword"
        Me.mnuChangePassword.Size = New System.Drawing.Size(213, 22)
        Me.mnuChangePassword.Text = "Αλλαγή κύριου κωδικού…"
        '
        'sepFile2
        '
        Me.sepFile2.Name = "sepFile2"
        Me.sepFile2.Size = New System.Drawing.Size(210, 6)
        '
        'mnuLock
        '
        Me.mnuLock.Name = "mnuLock"
        Me.mnuLock.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.L), System.Windows.Forms.Keys)
        Me.mnuLock.Size = New System.Drawing.Size(213, 22)
        Me.mnuLock.Text = "Κλείδωμα"
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(213, 22)
        Me.mnuExit.Text = "Έξοδος"
        '
        'mnuTools
        '
        Me.mnuTools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuImport, Me.mnuExport, Me.sepTools1, Me._mnuShowPasswords, Me.sepTools2, Me.mnuShortcuts, Me.mnuTimeSettings, Me.sepTools3, Me.mnuBackups, Me.sepTools4, Me.mnuTheme})
        Me.mnuTools.Name = "mnuTools"
        Me.mnuTools.Size = New System.Drawing.Size(66, 20)
        Me.mnuTools.Text = "Εργαλεία"
        '
        'mnuImport
        '
        Me.mnuImport.Name = "mnuImport"
        Me.mnuImport.Size = New System.Drawing.Size(239, 22)
        Me.mnuImport.Text = "Εισαγωγή από Chrome (CSV)…"
        '
        'mnuExport
        '
        Me.mnuExport.Name = "mnuExport"
        Me.mnuExport.Size = New System.Drawing.Size(239, 22)
        Me.mnuExport.Text = "Εξαγωγή…"
        '
        'sepTools1
        '
        Me.sepTools1.Name = "sepTools1"
        Me.sepTools1.Size = New System.Drawing.Size(236, 6)
        '
        '_mnuShowPasswords
        '
        Me._mnuShowPasswords.CheckOnClick = True
        Me._mnuShowPasswords.Name = "_mnuShowPasswords"
        Me._mnuShowPasswords.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D), System.Windows.Forms.Keys)
        Me._mnuShowPasswords.Size = New System.Drawing.Size(239, 22)
        Me._mnuShowPasswords.Text = "Εμφάνιση κωδικών"
        '
        'sepTools2
        '
        Me.sepTools2.Name = "sepTools2"
        Me.sepTools2.Size = New System.Drawing.Size(236, 6)
        '
        'mnuShortcuts
        '
        Me.mnuShortcuts.Name = "mnuShortcuts"
        Me.mnuShortcuts.Size = New System.Drawing.Size(239, 22)
        Me.mnuShortcuts.Text = "Συντομεύσεις…"
        '
        'mnuTimeSettings
        '
        Me.mnuTimeSettings.Name = "mnuTimeSettings"
        Me.mnuTimeSettings.Size = New System.Drawing.Size(239, 22)
        Me.mnuTimeSettings.Text = "Ρύθμιση χρόνου…"
        '
        'sepTools3
        '
        Me.sepTools3.Name = "sepTools3"
        Me.sepTools3.Size = New System.Drawing.Size(236, 6)
        '
        'mnuBackups
        '
        Me.mnuBackups.Name = "mnuBackups"
        Me.mnuBackups.Size = New System.Drawing.Size(239, 22)
        Me.mnuBackups.Text = "Αντίγραφα ασφαλείας…"
        '
        'sepTools4
        '
        Me.sepTools4.Name = "sepTools4"
        Me.sepTools4.Size = New System.Drawing.Size(236, 6)
        '
        'mnuTheme
        '
        Me.mnuTheme.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuThemeWhite, Me._mnuThemeDarkGrey, Me._mnuThemeSystem, Me._mnuThemeColorful, Me._mnuThemeColorfulGreen, Me._mnuThemeColorfulBlue, Me.sepTheme1, Me._mnuThemeCustom})
        Me.mnuTheme.Name = "mnuTheme"
        Me.mnuTheme.Size = New System.Drawing.Size(239, 22)
        Me.mnuTheme.Text = "Θέμα"
        '
        '_mnuThemeWhite
        '
        Me._mnuThemeWhite.CheckOnClick = True
        Me._mnuThemeWhite.Name = "_mnuThemeWhite"
        Me._mnuThemeWhite.Size = New System.Drawing.Size(233, 22)
        Me._mnuThemeWhite.Text = "Λευκό"
        '
        '_mnuThemeDarkGrey
        '
        Me._mnuThemeDarkGrey.CheckOnClick = True
        Me._mnuThemeDarkGrey.Name = "_mnuThemeDarkGrey"
        Me._mnuThemeDarkGrey.Size = New System.Drawing.Size(233, 22)
        Me._mnuThemeDarkGrey.Text = "Σκούρο γκρι"
        '
        '_mnuThemeSystem
        '
        Me._mnuThemeSystem.CheckOnClick = True
        Me._mnuThemeSystem.Name = "_mnuThemeSystem"
        Me._mnuThemeSystem.Size = New System.Drawing.Size(233, 22)
        Me._mnuThemeSystem.Text = "Χρήση ρύθμισης συστήματος"
        '
        '_mnuThemeColorful
        '
        Me._mnuThemeColorful.CheckOnClick = True
        Me._mnuThemeColorful.Name = "_mnuThemeColorful"
        Me._mnuThemeColorful.Size = New System.Drawing.Size(233, 22)
        Me._mnuThemeColorful.Text = "Πολύχρωμο (μωβ)"
        '
        '_mnuThemeColorfulGreen
        '
        Me._mnuThemeColorfulGreen.CheckOnClick = True
        Me._mnuThemeColorfulGreen.Name = "_mnuThemeColorfulGreen"
        Me._mnuThemeColorfulGreen.Size = New System.Drawing.Size(233, 22)
        Me._mnuThemeColorfulGreen.Text = "Πολύχρωμο (πράσινο)"
        '
        '_mnuThemeColorfulBlue
        '
        Me._mnuThemeColorfulBlue.CheckOnClick = True
        Me._mnuThemeColorfulBlue.Name = "_mnuThemeColorfulBlue"
        Me._mnuThemeColorfulBlue.Size = New System.Drawing.Size(233, 22)
        Me._mnuThemeColorfulBlue.Text = "Πολύχρωμο (μπλε)"
        '
        'sepTheme1
        '
        Me.sepTheme1.Name = "sepTheme1"
        Me.sepTheme1.Size = New System.Drawing.Size(230, 6)
        '
        '_mnuThemeCustom
        '
        Me._mnuThemeCustom.CheckOnClick = True
        Me._mnuThemeCustom.Name = "_mnuThemeCustom"
        Me._mnuThemeCustom.Size = New System.Drawing.Size(233, 22)
        Me._mnuThemeCustom.Text = "Προσαρμοσμένο…"
        '
        'mnuEntry
        '
        Me.mnuEntry.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEdit, Me.mnuDelete, Me.sepEntry1, Me.mnuGenerate})
        Me.mnuEntry.Name = "mnuEntry"
        Me.mnuEntry.Size = New System.Drawing.Size(67, 20)
        Me.mnuEntry.Text = "Εγγραφή"
        '
        'mnuEdit
        '
        Me.mnuEdit.Name = "mnuEdit"
        Me.mnuEdit.ShortcutKeys = System.Windows.Forms.Keys.F2
        Me.mnuEdit.Size = New System.Drawing.Size(350, 22)
        Me.mnuEdit.Text = "Επεξεργασία…"
        '
        'mnuDelete
        '
        Me.mnuDelete.Name = "mnuDelete"
        Me.mnuDelete.ShortcutKeys = System.Windows.Forms.Keys.Delete
        Me.mnuDelete.Size = New System.Drawing.Size(350, 22)
        Me.mnuDelete.Text = "Διαγραφή"
        '
        'sepEntry1
        '
        Me.sepEntry1.Name = "sepEntry1"
        Me.sepEntry1.Size = New System.Drawing.Size(347, 6)
        '
        'mnuGenerate
        '
        Me.mnuGenerate.Name = "mnuGenerate"
        Me.mnuGenerate.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.G), System.Windows.Forms.Keys)
        Me.mnuGenerate.Size = New System.Drawing.Size(350, 22)
        Me.mnuGenerate.Text = "Δημιουργία ισχυρού κωδικού πρόσβασης…"
        '
        'mnuCopy
        '
        Me.mnuCopy.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCopyUser, Me.mnuCopyPass})
        Me.mnuCopy.Name = "mnuCopy"
        Me.mnuCopy.Size = New System.Drawing.Size(78, 20)
        Me.mnuCopy.Text = "Αντιγραφή"
        '
        'mnuCopyUser
        '
        Me.mnuCopyUser.Name = "mnuCopyUser"
        Me.mnuCopyUser.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.U), System.Windows.Forms.Keys)
        Me.mnuCopyUser.Size = New System.Drawing.Size(228, 22)
        Me.mnuCopyUser.Text = "Όνομα χρήστη"
        '
        'mnuCopyPass
        '
        Me.mnuCopyPass.Name = "mnuCopyPass"
        Me.mnuCopyPass.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.K), System.Windows.Forms.Keys)
        Me.mnuCopyPass.Size = New System.Drawing.Size(228, 22)
        Me.mnuCopyPass.Text = "Κωδικός πρόσβασης"
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuManual, Me.sepHelp1, Me.mnuUpdateSettings, Me.mnuCheckUpdateNow, Me.sepHelp2, Me.mnuAbout})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(62, 20)
        Me.mnuHelp.Text = "Βοήθεια"
        '
        'mnuManual
        '
        Me.mnuManual.Name = "mnuManual"
        Me.mnuManual.Size = New System.Drawing.Size(238, 22)
        Me.mnuManual.Text = "Εγχειρίδιο χρήσης (PDF)"
        '
        'sepHelp1
        '
        Me.sepHelp1.Name = "sepHelp1"
        Me.sepHelp1.Size = New System.Drawing.Size(235, 6)
        '
        'mnuUpdateSettings
        '
        Me.mnuUpdateSettings.Name = "mnuUpdateSettings"
        Me.mnuUpdateSettings.Size = New System.Drawing.Size(238, 22)
        Me.mnuUpdateSettings.Text = "Ρυθμίσεις αναβάθμισης…"
        '
        'mnuCheckUpdateNow
        '
        Me.mnuCheckUpdateNow.Name = "mnuCheckUpdateNow"
        Me.mnuCheckUpdateNow.Size = New System.Drawing.Size(238, 22)
        Me.mnuCheckUpdateNow.Text = "Έλεγχος για αναβάθμιση τώρα"
        '
        'sepHelp2
        '
        Me.sepHelp2.Name = "sepHelp2"
        Me.sepHelp2.Size = New System.Drawing.Size(235, 6)
        '
        'mnuAbout
        '
        Me.mnuAbout.Name = "mnuAbout"
        Me.mnuAbout.Size = New System.Drawing.Size(238, 22)
        Me.mnuAbout.Text = "Σχετικά…"
        '
        '_ribbon
        '
        Me._ribbon.Name = "_ribbon"
        Me._ribbon.QATLocation = Krypton.Ribbon.QATLocation.Hidden
        Me._ribbon.SelectedTab = Nothing
        Me._ribbon.Size = New System.Drawing.Size(940, 142)
        Me._ribbon.TabIndex = 4
        '
        'MainForm
        '
        Me.ClientSize = New System.Drawing.Size(940, 560)
        Me.Controls.Add(Me._grid)
        Me.Controls.Add(Me.searchPanel)
        Me.Controls.Add(Me.statusStrip)
        Me.Controls.Add(Me._ribbon)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(700, 420)
        Me.Name = "MainForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "fenriZa"
        CType(Me._grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.searchPanel.ResumeLayout(False)
        Me.searchPanel.PerformLayout()
        Me.statusStrip.ResumeLayout(False)
        Me.statusStrip.PerformLayout()
        Me._mainMenu.ResumeLayout(False)
        Me._mainMenu.PerformLayout()
        CType(Me._ribbon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents _grid As System.Windows.Forms.DataGridView
    Friend WithEvents searchPanel As System.Windows.Forms.Panel
    Friend WithEvents lblSearch As System.Windows.Forms.Label
    Friend WithEvents _txtSearch As System.Windows.Forms.TextBox
    Friend WithEvents _lblCount As System.Windows.Forms.Label
    Friend WithEvents statusStrip As System.Windows.Forms.StatusStrip
End Class
