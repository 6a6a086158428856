<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VaultViewerForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        _ribbon = New RibbonControl()
        _searchPanel = New Panel()
        _lblSearch = New Label()
        _txtSearch = New TextBox()
        _pnlSplitHost = New Panel()
        _grid = New DataGridView()
        _splitBar = New Panel()
        _pnlFolders = New Panel()
        _treeFolders = New TreeView()
        _searchPanel.SuspendLayout()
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
        ' _searchPanel
        ' 
        _searchPanel.Controls.Add(_txtSearch)
        _searchPanel.Controls.Add(_lblSearch)
        _searchPanel.Dock = DockStyle.Top
        _searchPanel.Location = New Point(0, 126)
        _searchPanel.Name = "_searchPanel"
        _searchPanel.Padding = New Padding(10, 6, 10, 6)
        _searchPanel.Size = New Size(1000, 38)
        _searchPanel.TabIndex = 1
        ' 
        ' _lblSearch
        ' 
        _lblSearch.Anchor = AnchorStyles.Left
        _lblSearch.AutoSize = True
        _lblSearch.Location = New Point(12, 11)
        _lblSearch.Name = "_lblSearch"
        _lblSearch.Size = New Size(63, 15)
        _lblSearch.TabIndex = 1
        _lblSearch.Text = "Αναζήτηση:"
        ' 
        ' _txtSearch
        ' 
        _txtSearch.Anchor = AnchorStyles.Left
        _txtSearch.Location = New Point(82, 8)
        _txtSearch.Name = "_txtSearch"
        _txtSearch.Size = New Size(220, 23)
        _txtSearch.TabIndex = 0
        ' 
        ' _pnlSplitHost
        ' 
        _pnlSplitHost.Controls.Add(_grid)
        _pnlSplitHost.Controls.Add(_splitBar)
        _pnlSplitHost.Controls.Add(_pnlFolders)
        _pnlSplitHost.Dock = DockStyle.Fill
        _pnlSplitHost.Location = New Point(0, 164)
        _pnlSplitHost.Name = "_pnlSplitHost"
        _pnlSplitHost.Size = New Size(1000, 436)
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
        _grid.Size = New Size(1000, 436)
        _grid.TabIndex = 0
        ' 
        ' _splitBar
        ' 
        _splitBar.Dock = DockStyle.Left
        _splitBar.Location = New Point(0, 0)
        _splitBar.Name = "_splitBar"
        _splitBar.Size = New Size(6, 436)
        _splitBar.Cursor = Cursors.VSplit
        _splitBar.TabIndex = 1
        ' 
        ' _pnlFolders
        ' 
        _pnlFolders.Controls.Add(_treeFolders)
        _pnlFolders.Dock = DockStyle.Left
        _pnlFolders.Location = New Point(6, 0)
        _pnlFolders.Name = "_pnlFolders"
        _pnlFolders.Size = New Size(220, 436)
        _pnlFolders.TabIndex = 2
        ' 
        ' _treeFolders
        ' 
        _treeFolders.Dock = DockStyle.Fill
        _treeFolders.BorderStyle = BorderStyle.None
        _treeFolders.DrawMode = TreeViewDrawMode.OwnerDrawText
        _treeFolders.Indent = 16
        _treeFolders.Location = New Point(0, 0)
        _treeFolders.Name = "_treeFolders"
        _treeFolders.Size = New Size(220, 436)
        _treeFolders.TabIndex = 0
        ' 
        ' VaultViewerForm
        ' 
        CancelButton = Nothing
        ClientSize = New Size(1000, 600)
        Controls.Add(_pnlSplitHost)
        Controls.Add(_searchPanel)
        Controls.Add(_ribbon)
        MaximizeBox = True
        MinimizeBox = False
        MinimumSize = New Size(720, 380)
        Name = "VaultViewerForm"
        StartPosition = FormStartPosition.CenterParent
        Text = "Προβολή θόλου (αντίγραφο ασφαλείας)"
        _searchPanel.ResumeLayout(False)
        _searchPanel.PerformLayout()
        _pnlSplitHost.ResumeLayout(False)
        _pnlFolders.ResumeLayout(False)
        CType(_grid, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
    End Sub

    Friend WithEvents _ribbon As RibbonControl
    Friend WithEvents _searchPanel As Panel
    Friend WithEvents _lblSearch As Label
    Friend WithEvents _txtSearch As TextBox
    Friend WithEvents _pnlSplitHost As Panel
    Friend WithEvents _grid As DataGridView
    Friend WithEvents _splitBar As Panel
    Friend WithEvents _pnlFolders As Panel
    Friend WithEvents _treeFolders As TreeView
End Class
