' Drives MainForm's folder tree through its private members, reached by reflection, and answers
' each dialog before the action that opens it. The helpers find a node by its tag, send a click
' with Ctrl or the right button, and drag a grid or tree payload over a node; each test then
' checks entry folders, grid rows, the tree or the saved vault. Tags are folder paths joined by
' "/", or the special nodes "all", "favorites", "uncategorized" and "trash". Arguments after the
' WithVault callback, such as "Work/Empty", are folders that hold no entry.
Imports System.Drawing
Imports System.Reflection
Imports fenriZa.Tests.EntryTests

''' <summary>Folders and the tree's filters through MainForm's tree, grid and dialogs, then the folder rules they rest on.</summary>
Public Class FolderTests
    Private Shared Function Tree(form As MainForm) As TreeView
        ' Reads the tree from MainForm's private field, so the tests see the same nodes and
        ' selection that the handlers use.
        Return DirectCast(Ui.GetField(form, "_treeFolders"), TreeView)
    End Function

    Private Shared Function Node(form As MainForm, tag As String) As TreeNode
        ' Uses MainForm's own FindNode over the root nodes, so nested paths such as
        ' "Σπίτι/Τράπεζα" resolve the same way they do for the form.
        Return DirectCast(Ui.Invoke(form, "FindNode", Tree(form).Nodes, tag), TreeNode)
    End Function

    ''' <summary>A click on a tree node: the tree selects it, then reports the click.</summary>
    Private Shared Sub ClickNode(form As MainForm, tag As String, Optional ctrl As Boolean = False, Optional right As Boolean = False)
        ' Mono reads Ctrl from its X11 keyboard table, so a held key is set there.
        Dim kb = GetType(Form).Assembly.GetType("System.Windows.Forms.XplatUIX11").GetField("Keyboard", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        ' Each byte of this table is a key's state, indexed by virtual key code.
        Dim keys = DirectCast(kb.GetType().GetField("key_state_table", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(kb), Byte())
        ' &H11 is the virtual key code for Ctrl, and a set high bit (&H80) marks a key as held
        ' down.
        keys(&H11) = If(ctrl, CByte(&H80), CByte(0))
        Try
            Dim n = Node(form, tag)
            ' The node is selected before the click is reported, because the handler reads the
            ' selection as it stands at the moment of the click.
            Tree(form).SelectedNode = n
            ' One click at (0, 0). The left or right button is passed so the handler can tell a
            ' plain click from a context-menu click.
            Ui.Invoke(form, "Tree_NodeMouseClick", Tree(form), New TreeNodeMouseClickEventArgs(n, If(right, MouseButtons.Right, MouseButtons.Left), 1, 0, 0))
        Finally
            ' Clears Ctrl even if the handler throws. Otherwise a later plain click would act as a
            ' Ctrl-click.
            keys(&H11) = 0
        End Try
    End Sub

    ''' <summary>Answers the next InputBox (a plain Form under Mono).</summary>
    Private Shared Sub InputBoxAnswer(text As String)
        Ui.Answer(Of Form)(Sub(f)
                               ' Single makes the test fail if the dialog has no text box or more
                               ' than one.
                               f.Controls.OfType(Of TextBox)().Single().Text = text
                               f.AcceptButton.PerformClick()
                           End Sub)
    End Sub

    ''' <summary>
    ''' Queues an answer for the next FolderPickerForm. It selects the node with this tag in the
    ''' picker's tree, then confirms with OK.
    ''' </summary>
    Friend Shared Sub PickFolder(tag As String)
        Ui.Answer(Of FolderPickerForm)(Sub(f)
                                           Dim t = Ui.Find(Of TreeView)(f, "tree")
                                           t.SelectedNode = DirectCast(Ui.Invoke(f, "FindNode", t.Nodes, tag), TreeNode)
                                           Ui.Find(Of Button)(f, "btnOk").PerformClick()
                                       End Sub)
    End Sub

    ''' <summary>A drag of payload over the tree at the node's place, or at its top edge when tag is Nothing.</summary>
    Private Shared Function Drag(form As MainForm, payload As String, tag As String, Optional drop As Boolean = False) As DragDropEffects
        ' With no tag, the 10×4 rectangle at the origin targets the tree's top edge; with a tag,
        ' it targets the node's bounds.
        Dim r = If(tag Is Nothing, New Rectangle(0, 0, 10, 4), Node(form, tag).Bounds)
        ' Aims 5 pixels in from the left, halfway down the row; for the top edge that is (5, 2).
        ' The point is converted to screen coordinates because DragEventArgs carries screen
        ' coordinates.
        Dim p = Tree(form).PointToScreen(New Point(r.X + 5, r.Y + r.Height \ 2))
        ' Move is the only allowed effect and the starting effect is None, so the returned value
        ' is whatever the handler chose.
        Dim e As New DragEventArgs(New DataObject(DataFormats.Text, payload), 0, p.X, p.Y, DragDropEffects.Move, DragDropEffects.None)
        Ui.Invoke(form, If(drop, "TreeFolders_DragDrop", "TreeFolders_DragOver"), Tree(form), e)
        Return e.Effect
    End Function

    Private Shared Function Folder(form As MainForm, name As String) As String
        ' Throws unless exactly one live entry has this name.
        Return Live(form).Single(Function(x) x.Name = name).Folder
    End Function

    <Fact>
    Public Sub FoldersAreMadeRenamedMovedGoneToAndDeleted()
        ' Α and Β share the Εργασία branch, Γ is in Σπίτι, and Δ has no folder.
        WithVault({E("Α", "Εργασία"), E("Β", "Εργασία/Mail"), E("Γ", "Σπίτι"), E("Δ")},
                  Sub(form)
                      ClickNode(form, "all")
                      ' "all" is selected, so the new folder Αρχείο is created at the top level.
                      InputBoxAnswer("Αρχείο")
                      Act(form, "MnuTreeNewFolder_Click")
                      ClickNode(form, "Εργασία")
                      InputBoxAnswer("Δουλειά")
                      Act(form, "MnuTreeRename_Click")
                      ' The rename carries down to the child path: Εργασία/Mail becomes
                      ' Δουλειά/Mail.
                      Assert.Equal({"Δουλειά", "Δουλειά/Mail"}, {Folder(form, "Α"), Folder(form, "Β")})
                      ClickNode(form, "Σπίτι")
                      PickFolder("Δουλειά")
                      Act(form, "MnuTreeMoveToFolder_Click")
                      Assert.Equal("Δουλειά/Σπίτι", Folder(form, "Γ"))
                      ' Δ dragged from the grid past the tree's top edge onto Αρχείο.
                      Dim payload = "grid:" & Live(form).Single(Function(x) x.Name = "Δ").Id
                      ' The result of this first drag is ignored. It only passes over the top edge
                      ' before the drag reaches Αρχείο.
                      Drag(form, payload, Nothing)
                      Assert.Equal(DragDropEffects.Move, Drag(form, payload, "Αρχείο"))
                      Drag(form, payload, "Αρχείο", True)
                      Assert.Equal("Αρχείο", Folder(form, "Δ"))
                      Pick(form, "Α")
                      Act(form, "MnuCtxGotoFolder_Click")
                      Assert.Equal("Δουλειά", CStr(Tree(form).SelectedNode.Tag))
                      ' Only Α is shown, although Β and Γ sit in subfolders of Δουλειά, so a
                      ' folder node lists only the entries directly in it.
                      Assert.Equal({"Α"}, Rows(form))
                      ClickNode(form, "Αρχείο")
                      Ui.AnswerBox(DialogResult.Yes)
                      Ui.Invoke(form, "DeleteFoldersOnly")
                      ClickNode(form, "Δουλειά")
                      ' The full choice in FolderDeleteForm, once confirmed with Yes, also moves
                      ' the entries of Δουλειά and its subfolders (Α, Β and Γ) to Deleted.
                      Click(Of FolderDeleteForm)("btnFull")
                      Ui.AnswerBox(DialogResult.Yes)
                      Act(form, "MnuTreeDelete_Click")
                      Dim v = Saved()
                      Assert.Equal("", v.Entries.Single().Folder)
                      Assert.Equal({"Α", "Β", "Γ"}, Names(v.Deleted))
                      Assert.Equal({"Αρχείο", "Δουλειά"}, v.DeletedFolders.Select(Function(d) d.Path))
                      Assert.Empty(v.Folders)
                      ' With both folders gone, only the four special nodes are left at the root.
                      Assert.Equal({"all", "favorites", "uncategorized", "trash"}, Tree(form).Nodes.Cast(Of TreeNode)().Select(Function(n) CStr(n.Tag)))
                  End Sub)
    End Sub

    <Fact>
    Public Sub TreeNodesSearchAndCountFilterTheGrid()
        Dim bank = E("Δ", "Σπίτι/Τράπεζα")
        bank.Website = "bank.gr"
        ' Α is the only favorite (the third argument of E), and Γ is the only entry with no
        ' folder.
        WithVault({E("Α", "Εργασία", True), E("Β", "Εργασία"), E("Γ"), E("Ε", "Σπίτι"), bank},
                  Sub(form)
                      ClickNode(form, "favorites")
                      Assert.Equal({"Α"}, Rows(form))
                      ClickNode(form, "uncategorized")
                      Assert.Equal({"Γ"}, Rows(form))
                      ClickNode(form, "Εργασία")
                      Assert.Equal({"Α", "Β"}, Rows(form))
                      ' The label gives all 5 entries and the 2 that the Εργασία filter shows.
                      Assert.Equal("Εγγραφές: 5 · Εμφανίζονται: 2", Ui.Find(Of Label)(form, "_lblCount").Text)
                      ' Ctrl adds sibling folders to the selection, not a folder of another parent,
                      ' and leaves the grid as it was.
                      ClickNode(form, "Σπίτι", True)
                      ClickNode(form, "Σπίτι/Τράπεζα", True)
                      ' Σπίτι is a sibling of Εργασία and joins the selection; Σπίτι/Τράπεζα has
                      ' another parent and is left out.
                      Assert.Equal({"Εργασία", "Σπίτι"}, DirectCast(Ui.GetField(form, "_treeSelectedTags"), HashSet(Of String)).OrderBy(Function(t) t))
                      Assert.Equal({"Α", "Β"}, Rows(form))
                      ClickNode(form, "all")
                      Assert.Equal(5, Rows(form).Length)
                      ' "BANK" finds Δ only through its website "bank.gr", so the search ignores
                      ' case and includes the website field.
                      Ui.Find(Of TextBox)(form, "_txtSearch").Text = "BANK"
                      Assert.Equal({"Δ"}, Rows(form))
                      Assert.Equal("Εγγραφές: 5 · Εμφανίζονται: 1", Ui.Find(Of Label)(form, "_lblCount").Text)
                  End Sub)
    End Sub

    <Fact>
    Public Sub RenameCascadesBelowTheFolderOnlyAndTakenOrSlashedNamesAreRefused()
        ' Workshop shares the prefix "Work" without being under it, which tests that the cascade
        ' matches whole path segments.
        WithVault({E("Α", "Work"), E("Β", "Work/Mail"), E("Γ", "Workshop")},
                  Sub(form)
                      ClickNode(form, "Work")
                      ' "workshop" differs from the existing Workshop only in case and is refused,
                      ' "a/b" holds a slash and is refused, and "Job" is accepted.
                      For Each name In {"workshop", "a/b", "Job"}
                          InputBoxAnswer(name)
                          ' Each refused name is followed by a message box, so an OK is queued for
                          ' it; "Job" gets none.
                          If name <> "Job" Then Ui.AnswerBox(DialogResult.OK)
                          Act(form, "MnuTreeRename_Click")
                      Next
                      Assert.Equal({"Job", "Job/Mail", "Workshop"}, {"Α", "Β", "Γ"}.Select(Function(n) Folder(form, n)))
                      ' The empty folder Work/Empty was renamed along with its parent.
                      Assert.Equal({"Job/Empty"}, Saved().Folders)
                      ' A new folder goes under the renamed, selected one; a taken name is refused.
                      InputBoxAnswer("MAIL") : Ui.AnswerBox(DialogResult.OK)
                      Act(form, "MnuTreeNewFolder_Click")
                      InputBoxAnswer("Νέος")
                      Act(form, "MnuTreeNewFolder_Click")
                      Assert.Equal({"Job/Empty", "Job/Νέος"}, Saved().Folders)
                      ' Three messages in all: the two refused renames and the refused MAIL.
                      Assert.Equal(3, Ui.Seen.Count)
                  End Sub, "Work/Empty")
    End Sub

    <Fact>
    Public Sub FolderDeleteTakesTheFolderAndBelowButNotLookAlikesAndNoKeepsAll()
        ' Workshop is a look-alike of Work that must survive the delete.
        WithVault({E("Α", "Work"), E("Β", "Work/Mail"), E("Γ", "Workshop")},
                  Sub(form)
                      ' The menu acts on the folder reached by the arrow keys or right-clicked, not on one clicked before.
                      ClickNode(form, "Workshop")
                      Tree(form).SelectedNode = Node(form, "Work")
                      Ui.AnswerBox(DialogResult.No)
                      Ui.Invoke(form, "DeleteFoldersWithRecords")
                      ClickNode(form, "Workshop")
                      ClickNode(form, "Work", right:=True)
                      Ui.AnswerBox(DialogResult.No) : Ui.AnswerBox(DialogResult.Yes)
                      ' All three entries are still live after this call, so the No answer kept
                      ' everything.
                      Ui.Invoke(form, "DeleteFoldersWithRecords")
                      Assert.Equal(3, Live(form).Count)
                      Ui.Invoke(form, "DeleteFoldersWithRecords")
                      Assert.Contains("2 εγγραφές", Ui.Seen(0))
                      Dim v = Saved()
                      Assert.Equal("Γ", v.Entries.Single().Name)
                      Assert.Equal({"Α", "Β"}, Names(v.Deleted))
                      Dim d = v.DeletedFolders.Single()
                      ' The deleted-folder record keeps its path, its empty parent path (top
                      ' level) and the empty subfolder Work/Empty.
                      Assert.Equal({"Work", "", "Work/Empty"}, {d.Path, d.ParentPath, d.SubFolders.Single()})
                      Assert.Empty(v.Folders)
                  End Sub, "Work/Empty")
    End Sub

    <Fact>
    Public Sub BothMovePickersOfferFoldersThatHoldNoEntryYet()
        ' "Κενός" and "Άδειος" are passed in as folders that hold no entry, and both pickers must
        ' still list them.
        WithVault({E("Α", "Work"), E("Β")},
                  Sub(form)
                      Pick(form, "Β")
                      PickFolder("Κενός")
                      Act(form, "MnuCtxMoveToFolder_Click")
                      ClickNode(form, "Work")
                      PickFolder("Άδειος")
                      Act(form, "MnuTreeMoveToFolder_Click")
                      ' Moving Work under Άδειος carries Α along to Άδειος/Work.
                      Assert.Equal({"Άδειος/Work", "Κενός"}, {Folder(form, "Α"), Folder(form, "Β")})
                  End Sub, "Κενός", "Άδειος")
    End Sub

    <Fact>
    Public Sub FolderMovesIntoItselfItsChildItsParentOrASpecialNodeAreRefused()
        WithVault({E("Α", "Work"), E("Β", "Work/Mail")},
                  Sub(form)
                      ClickNode(form, "Work/Mail")
                      PickFolder("Work")
                      Ui.AnswerBox(DialogResult.OK)
                      ' Work is already the parent of Work/Mail, so the move is refused with a
                      ' message (OK is queued for it).
                      Act(form, "MnuTreeMoveToFolder_Click")
                      Assert.Contains("Δεν μπορείτε", Ui.Seen.Single())
                      For Each target In {"Work", "Work/Mail", "favorites"}
                          ' A dragged tree folder can't land on itself, on its own child or on a
                          ' special node, so each drag reports None.
                          Assert.Equal(DragDropEffects.None, Drag(form, "tree:Work", target))
                      Next
                      ' Even a forced drop onto the child changes no folder.
                      Drag(form, "tree:Work", "Work/Mail", True)
                      Assert.Equal({"Work", "Work/Mail"}, {Folder(form, "Α"), Folder(form, "Β")})
                  End Sub)
    End Sub
End Class
