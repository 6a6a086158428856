<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class TrashForm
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
        components = New ComponentModel.Container()
        _ribbon = New RibbonControl()
        _topPanel = New Panel()
        _lblSearch = New Label()
        _txtSearch = New TextBox()
        _lblStatus = New Label()
        _pnlSplitHost = New Panel()
        _grid = New DataGridView()
        _splitBar = New Panel()
        _pnlFolders = New Panel()
        _treeTrash = New TreeView()
        _topPanel.SuspendLayout()
        _pnlSplitHost.SuspendLayout()
        _pnlFolders.SuspendLayout()
        CType(_grid, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' _ribbon
        ' 
        _ribbon.Dock = DockStyle.Top
        _ribbon.Location = New Point(0, 0)
        _ribbon.Name = "_ribbon"
        _ribbon.Size = New Size(1000, 126)
        _ribbon.TabIndex = 0
        ' 
        ' _topPanel
        ' 
        _topPanel.Controls.Add(_lblStatus)
        _topPanel.Controls.Add(_txtSearch)
        _topPanel.Controls.Add(_lblSearch)
        _topPanel.Dock = DockStyle.Top
        _topPanel.Location = New Point(0, 126)
        _topPanel.Name = "_topPanel"
        _topPanel.Padding = New Padding(12, 8, 12, 8)
        _topPanel.Size = New Size(1000, 42)
        _topPanel.TabIndex = 1
        ' 
        ' _lblSearch
        ' 
        _lblSearch.AutoSize = True
        _lblSearch.Location = New Point(12, 14)
        _lblSearch.Name = "_lblSearch"
        _lblSearch.Size = New Size(63, 15)
        _lblSearch.TabIndex = 0
        _lblSearch.Text = "Αναζήτηση:"
        ' 
        ' _txtSearch
        ' 
        _txtSearch.Location = New Point(82, 10)
        _txtSearch.Name = "_txtSearch"
        _txtSearch.Size = New Size(240, 23)
        _txtSearch.TabIndex = 1
        ' 
        ' _lblStatus
        ' 
        _lblStatus.Dock = DockStyle.Right
        _lblStatus.Font = New Font("Segoe UI", 9F, FontStyle.Bold)
        _lblStatus.ForeColor = Color.FromArgb(CByte(90), CByte(90), CByte(90))
        _lblStatus.Location = New Point(480, 8)
        _lblStatus.Name = "_lblStatus"
        _lblStatus.Padding = New Padding(0, 0, 12, 0)
        _lblStatus.Size = New Size(508, 26)
        _lblStatus.TabIndex = 2
        _lblStatus.TextAlign = ContentAlignment.MiddleRight
        ' 
        ' _pnlSplitHost
        ' 
        _pnlSplitHost.Controls.Add(_grid)
        _pnlSplitHost.Controls.Add(_splitBar)
        _pnlSplitHost.Controls.Add(_pnlFolders)
        _pnlSplitHost.Dock = DockStyle.Fill
        _pnlSplitHost.Location = New Point(0, 168)
        _pnlSplitHost.Name = "_pnlSplitHost"
        _pnlSplitHost.Size = New Size(1000, 432)
        _pnlSplitHost.TabIndex = 2
        ' 
        ' _grid
        ' 
        _grid.AllowUserToAddRows = False
        _grid.AllowUserToDeleteRows = False
        _grid.AllowUserToResizeRows = False
        _grid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        _grid.BackgroundColor = Color.White
        _grid.BorderStyle = BorderStyle.None
        _grid.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        _grid.Dock = DockStyle.Fill
        _grid.Location = New Point(0, 0)
        _grid.MultiSelect = True
        _grid.Name = "_grid"
        _grid.ReadOnly = True
        _grid.RowHeadersVisible = False
        _grid.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        _grid.Size = New Size(1000, 432)
        _grid.TabIndex = 0
        ' 
        ' _splitBar
        ' 
        _splitBar.Dock = DockStyle.Left
        _splitBar.Location = New Point(0, 0)
        _splitBar.Name = "_splitBar"
        _splitBar.Size = New Size(6, 432)
        _splitBar.Cursor = Cursors.VSplit
        _splitBar.TabIndex = 1
        ' 
        ' _pnlFolders
        ' 
        _pnlFolders.Controls.Add(_treeTrash)
        _pnlFolders.Dock = DockStyle.Left
        _pnlFolders.Location = New Point(6, 0)
        _pnlFolders.Name = "_pnlFolders"
        _pnlFolders.Size = New Size(240, 432)
        _pnlFolders.TabIndex = 2
        ' 
        ' _treeTrash
        ' 
        _treeTrash.Dock = DockStyle.Fill
        _treeTrash.BorderStyle = BorderStyle.None
        _treeTrash.DrawMode = TreeViewDrawMode.OwnerDrawText
        _treeTrash.Indent = 16
        _treeTrash.Location = New Point(0, 0)
        _treeTrash.Name = "_treeTrash"
        _treeTrash.Size = New Size(240, 432)
        _treeTrash.TabIndex = 0
        ' 
        ' TrashForm
        ' 
        CancelButton = Nothing
        ClientSize = New Size(1000, 600)
        Controls.Add(_pnlSplitHost)
        Controls.Add(_topPanel)
        Controls.Add(_ribbon)
        MaximizeBox = True
        MinimizeBox = False
        MinimumSize = New Size(720, 380)
        Name = "TrashForm"
        StartPosition = FormStartPosition.CenterScreen
        Text = "Κάδος ανακύκλωσης"
        _topPanel.ResumeLayout(False)
        _topPanel.PerformLayout()
        _pnlSplitHost.ResumeLayout(False)
        _pnlFolders.ResumeLayout(False)
        CType(_grid, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
    End Sub

    Friend WithEvents _ribbon As RibbonControl
    Friend WithEvents _topPanel As Panel
    Friend WithEvents _lblSearch As Label
    Friend WithEvents _txtSearch As TextBox
    Friend WithEvents _lblStatus As Label
    Friend WithEvents _pnlSplitHost As Panel
    Friend WithEvents _grid As DataGridView
    Friend WithEvents _splitBar As Panel
    Friend WithEvents _pnlFolders As Panel
    Friend WithEvents _treeTrash As TreeView
End Class
