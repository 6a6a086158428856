''' <summary>
''' The constructor stores the folder paths and the current path. Load turns each slash-separated
''' path into nested nodes, and every node's Tag holds its full path. When OK closes the form,
''' OnFormClosing copies the selected node's Tag into SelectedFolder.
''' </summary>
Public Class FolderPickerForm

    ''' <summary>
    ''' The root node, a cancelled dialog and an OK with no selection all give "". The caller needs
    ''' the dialog result to tell them apart.
    ''' </summary>
    Private _selectedFolder As String = ""
    Private _folders As List(Of String)
    Private _current As String

    ''' <summary>
    ''' Επιστρέφει το tag του επιλεγμένου κόμβου ("" σημαίνει χωρίς φάκελο).
    ''' </summary>
    Public ReadOnly Property SelectedFolder As String
        Get
            Return _selectedFolder
        End Get
    End Property

    Public Sub New(folders As List(Of String), current As String)
        InitializeComponent()
        _folders = folders
        _current = current
    End Sub

    Private Sub FolderPickerForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Icon = DirectCast(MainForm.AppIcon.Clone(), Icon)
        ThemeManager.Apply(Me)
        ControlHoverHelper.ApplyHover(Me)

        Dim rootItem = tree.Nodes.Add("Χωρίς φάκελο")
        rootItem.Tag = ""

        ' Paths are sorted case-insensitively before they are added. Parent nodes are created on
        ' demand, so sibling order follows the order in which they are first reached.
        For Each f In _folders.OrderBy(Function(x) x, StringComparer.OrdinalIgnoreCase)
            AddFolderPath(tree.Nodes, f)
        Next

        tree.ExpandAll()

        ' If the current path matches no node's Tag, the selection falls back to the root item.
        Dim targetNode = If(String.IsNullOrEmpty(_current), rootItem, FindNode(tree.Nodes, _current))
        If targetNode Is Nothing Then targetNode = rootItem
        tree.SelectedNode = targetNode
    End Sub

    Private Sub BtnExpand_Click(sender As Object, e As EventArgs) Handles btnExpand.Click
        tree.ExpandAll()
    End Sub

    Private Sub BtnCollapse_Click(sender As Object, e As EventArgs) Handles btnCollapse.Click
        For Each n As TreeNode In tree.Nodes
            CollapseRecursive(n)
        Next
    End Sub

    Private Sub BtnNew_Click(sender As Object, e As EventArgs) Handles btnNew.Click
        Dim folderName = InputBox("Όνομα νέου φακέλου:", "Νέος φάκελος").Trim()
        If folderName = "" Then Exit Sub
        If folderName.Contains("/") Then
            MessageBox.Show("Το όνομα φακέλου δεν μπορεί να περιέχει «/».",
                            "Νέος φάκελος", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        ' The new folder goes only at the top level of the tree, with its name as its Tag. It is
        ' not added to _folders. It is selected so that OK returns it.
        Dim node = tree.Nodes.Add(folderName)
        node.Tag = folderName
        tree.SelectedNode = node
    End Sub

    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        ' This runs only for OK. For a nested node the Tag is the full path, for example "A/B",
        ' not the node's text.
        If Me.DialogResult = DialogResult.OK Then
            _selectedFolder = If(tree.SelectedNode IsNot Nothing,
                                 CStr(tree.SelectedNode.Tag), "")
        End If
        MyBase.OnFormClosing(e)
    End Sub

    Private Sub CollapseRecursive(node As TreeNode)
        node.Collapse()
        For Each child As TreeNode In node.Nodes
            CollapseRecursive(child)
        Next
    End Sub

    Private Sub AddFolderPath(nodes As TreeNodeCollection, path As String)
        ' Each part is trimmed and empty parts are skipped. So " A//B " gives "A" and "B", and the
        ' tags built are "A" and then "A/B".
        Dim parts = path.Split("/"c)
        Dim collection = nodes
        Dim accumulated = ""
        For i = 0 To parts.Length - 1
            Dim part = parts(i).Trim()
            If part = "" Then Continue For
            accumulated = If(accumulated = "", part, accumulated & "/" & part)
            ' FindNode searches this collection's whole subtree by full path. Shared prefixes such
            ' as "A/B" and "A/C" therefore reuse one "A" node.
            Dim existing = FindNode(collection, accumulated)
            If existing Is Nothing Then
                existing = collection.Add(part)
                existing.Tag = accumulated
            End If
            collection = existing.Nodes
        Next
    End Sub

    Private Function FindNode(nodes As TreeNodeCollection, tag As String) As TreeNode
        For Each node As TreeNode In nodes
            ' The search is depth-first and returns the first node whose Tag equals the given
            ' path.
            If CStr(node.Tag) = tag Then Return node
            Dim child = FindNode(node.Nodes, tag)
            If child IsNot Nothing Then Return child
        Next
        Return Nothing
    End Function

End Class
