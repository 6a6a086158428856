<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class PasswordPopupForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ctxMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuOpenNewTab = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOpenIncognito = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCopyUser = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCopyPass = New System.Windows.Forms.ToolStripMenuItem()
        Me.borderPanel = New System.Windows.Forms.Panel()
        Me.searchPanel = New System.Windows.Forms.Panel()
        Me._txtSearch = New System.Windows.Forms.TextBox()
        Me._lstResults = New System.Windows.Forms.ListBox()
        Me._lblFeedback = New System.Windows.Forms.Label()
        Me.ctxMenu.SuspendLayout()
        Me.borderPanel.SuspendLayout()
        Me.searchPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ctxMenu
        '
        Me.ctxMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOpenNewTab, Me.mnuOpenIncognito, New System.Windows.Forms.ToolStripSeparator(), Me.mnuCopyUser, Me.mnuCopyPass})
        Me.ctxMenu.Name = "ctxMenu"
        Me.ctxMenu.Size = New System.Drawing.Size(30, 48)
        '
        'mnuOpenNewTab
        '
        Me.mnuOpenNewTab.Name = "mnuOpenNewTab"
        Me.mnuOpenNewTab.Size = New System.Drawing.Size(29, 22)
        Me.mnuOpenNewTab.Text = "Άνοιγμα σε νέα καρτέλα"
        '
        'mnuOpenIncognito
        '
        Me.mnuOpenIncognito.Name = "mnuOpenIncognito"
        Me.mnuOpenIncognito.Size = New System.Drawing.Size(29, 22)
        Me.mnuOpenIncognito.Text = "Άνοιγμα σε ανώνυμη περιήγηση"
        '
        'mnuCopyUser
        '
        Me.mnuCopyUser.Name = "mnuCopyUser"
        Me.mnuCopyUser.Size = New System.Drawing.Size(29, 22)
        Me.mnuCopyUser.Text = "Αντιγραφή ονόματος χρήστη"
        '
        'mnuCopyPass
        '
        Me.mnuCopyPass.Name = "mnuCopyPass"
        Me.mnuCopyPass.Size = New System.Drawing.Size(29, 22)
        Me.mnuCopyPass.Text = "Αντιγραφή κωδικού"
        '
        'borderPanel
        '
        Me.borderPanel.Controls.Add(Me._lstResults)
        Me.borderPanel.Controls.Add(Me._lblFeedback)
        Me.borderPanel.Controls.Add(Me.searchPanel)
        Me.borderPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.borderPanel.Location = New System.Drawing.Point(0, 0)
        Me.borderPanel.Name = "borderPanel"
        Me.borderPanel.Padding = New System.Windows.Forms.Padding(1, 0, 1, 1)
        Me.borderPanel.Size = New System.Drawing.Size(380, 460)
        Me.borderPanel.TabIndex = 0
        '
        'searchPanel
        '
        Me.searchPanel.Controls.Add(Me._txtSearch)
        Me.searchPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.searchPanel.Location = New System.Drawing.Point(1, 0)
        Me.searchPanel.Name = "searchPanel"
        Me.searchPanel.Padding = New System.Windows.Forms.Padding(10, 8, 10, 8)
        Me.searchPanel.Size = New System.Drawing.Size(378, 44)
        Me.searchPanel.TabIndex = 0
        '
        '_txtSearch
        '
        Me._txtSearch.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me._txtSearch.Dock = System.Windows.Forms.DockStyle.Fill
        Me._txtSearch.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me._txtSearch.Location = New System.Drawing.Point(10, 8)
        Me._txtSearch.Name = "_txtSearch"
        Me._txtSearch.Size = New System.Drawing.Size(358, 18)
        Me._txtSearch.TabIndex = 0
        '
        '_lstResults
        '
        Me._lstResults.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me._lstResults.ContextMenuStrip = Me.ctxMenu
        Me._lstResults.Dock = System.Windows.Forms.DockStyle.Fill
        Me._lstResults.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me._lstResults.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me._lstResults.FormattingEnabled = True
        Me._lstResults.HorizontalScrollbar = False
        Me._lstResults.IntegralHeight = False
        Me._lstResults.ItemHeight = 20
        Me._lstResults.Location = New System.Drawing.Point(1, 44)
        Me._lstResults.Name = "_lstResults"
        Me._lstResults.Size = New System.Drawing.Size(378, 415)
        Me._lstResults.TabIndex = 1
        '
        '_lblFeedback
        '
        Me._lblFeedback.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._lblFeedback.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me._lblFeedback.Location = New System.Drawing.Point(1, 459)
        Me._lblFeedback.Name = "_lblFeedback"
        Me._lblFeedback.Size = New System.Drawing.Size(378, 0)
        Me._lblFeedback.TabIndex = 2
        Me._lblFeedback.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._lblFeedback.Visible = False
        '
        'PasswordPopupForm
        '
        Me.ClientSize = New System.Drawing.Size(380, 460)
        Me.Controls.Add(Me.borderPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Name = "PasswordPopupForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.TopMost = True
        Me.ctxMenu.ResumeLayout(False)
        Me.borderPanel.ResumeLayout(False)
        Me.searchPanel.ResumeLayout(False)
        Me.searchPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ctxMenu As ContextMenuStrip
    Friend WithEvents mnuOpenNewTab As ToolStripMenuItem
    Friend WithEvents mnuOpenIncognito As ToolStripMenuItem
    Friend WithEvents mnuCopyUser As ToolStripMenuItem
    Friend WithEvents mnuCopyPass As ToolStripMenuItem
    Friend WithEvents borderPanel As Panel
    Friend WithEvents searchPanel As Panel
    Friend WithEvents _txtSearch As TextBox
    Friend WithEvents _lstResults As ListBox
    Friend WithEvents _lblFeedback As Label
End Class
