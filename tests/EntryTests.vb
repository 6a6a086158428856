''' <summary>Adding, editing, deleting and the recycle bin through MainForm and its dialogs, then the duplicate rules they rest on.</summary>
Public Class EntryTests
    ''' <summary>An unlocked, shown MainForm over a new vault holding these entries and folders.</summary>
    Friend Shared Function Open(entries As VaultEntry(), ParamArray folders As String()) As MainForm
        ' Answers are queued before Unlock runs, since only a queued answer closes the login
        ' dialog it shows.
        Dim form As New MainForm()
        StartTests.Login("abcd", "abcd")
        Ui.Invoke(form, "Unlock", True, True)
        ' The entries and folders go straight into the private lists. SaveAndRefresh then saves
        ' them and fills the grid, so both the file and the view match the arguments.
        Live(form).AddRange(entries)
        DirectCast(Ui.GetField(form, "_vaultFolders"), List(Of String)).AddRange(folders)
        Ui.Invoke(form, "SaveAndRefresh")
        Return form
    End Function

    ''' <summary>Runs body on the Open form inside Ui.Run.</summary>
    Friend Shared Sub WithVault(entries As VaultEntry(), body As Action(Of MainForm), ParamArray folders As String())
        ' The form is disposed as soon as the body ends, still inside Ui.Run.
        Ui.Run(Sub()
                   Using form = Open(entries, folders)
                       body(form)
                   End Using
               End Sub)
    End Sub

    Friend Shared Function E(name As String, Optional folder As String = "", Optional fav As Boolean = False) As VaultEntry
        ' The website is the name plus ".gr" and the user is always "u". Two such entries
        ' therefore share a duplicate key only when their names match ignoring case, as Α and α
        ' do.
        Return New VaultEntry With {.Name = name, .Website = name & ".gr", .Username = "u", .Password = "p", .Folder = folder, .IsFavorite = fav}
    End Function

    Friend Shared Function Live(form As Form) As List(Of VaultEntry)
        Return DirectCast(Ui.GetField(form, "_entries"), List(Of VaultEntry))
    End Function

    Friend Shared Function Saved() As VaultData
        ' Reads the vault file with the password every test vault uses.
        Return VaultService.LoadVault("abcd", Nothing)
    End Function

    Friend Shared Function Names(list As IEnumerable(Of VaultEntry)) As String()
        ' Sorted, so assertions compare sets of names rather than grid or list order.
        Return list.Select(Function(x) x.Name).OrderBy(Function(n) n).ToArray()
    End Function

    ''' <summary>Runs a click handler, as its ribbon button, key or menu item does.</summary>
    Friend Shared Sub Act(target As Form, handler As String)
        Ui.Invoke(target, handler, Nothing, EventArgs.Empty)
    End Sub

    ''' <summary>Names of the grid's rows, in order.</summary>
    Friend Shared Function Rows(form As Form) As String()
        ' Each row's Tag holds its VaultEntry, and rows are read in display order.
        Return Ui.Find(Of DataGridView)(form, "_grid").Rows.Cast(Of DataGridViewRow)().Select(Function(r) DirectCast(r.Tag, VaultEntry).Name).ToArray()
    End Function

    ''' <summary>Selects the named entries' rows, the first one current, as a click and Ctrl-clicks do.</summary>
    Friend Shared Sub Pick(form As Form, ParamArray names As String())
        Dim grid = Ui.Find(Of DataGridView)(form, "_grid")
        For Each n In names
            Dim row = grid.Rows.Cast(Of DataGridViewRow)().First(Function(r) DirectCast(r.Tag, VaultEntry).Name = n)
            ' The first name becomes the current row, which the edit handler acts on. Each row is
            ' found with First, so a missing name throws.
            If n = names(0) Then grid.CurrentCell = row.Cells(2)
            row.Selected = True
        Next
    End Sub

    Friend Shared Sub Click(Of T As Form)(button As String)
        ' Queues pressing the named button on the next T that opens.
        Ui.Answer(Of T)(Sub(f) Ui.Find(Of Button)(f, button).PerformClick())
    End Sub

    ''' <summary>Answers the next EntryForm: sets the boxes given as name/text pairs (ticks a box for non-empty text), then OK.</summary>
    Friend Shared Sub EntryDialog(ParamArray boxes As String())
        Ui.Answer(Of EntryForm)(Sub(f)
                                    For i = 0 To boxes.Length - 1 Step 2
                                        Dim c = Ui.Find(Of Control)(f, boxes(i))
                                        ' Any non-empty text ticks a CheckBox and "" clears it;
                                        ' boxes not named keep what the dialog filled in.
                                        If TypeOf c Is CheckBox Then DirectCast(c, CheckBox).Checked = boxes(i + 1) <> "" Else c.Text = boxes(i + 1)
                                    Next
                                    ' Names and texts come in pairs, so boxes must have an even
                                    ' length.
                                    Ui.Find(Of Button)(f, "_btnOk").PerformClick()
                                End Sub)
    End Sub

    <Fact>
    Public Sub AddsAnEntryAndMergesADuplicateKeepingItsFolder()
        WithVault({}, Sub(form)
                          EntryDialog("_txtName", "Τράπεζα", "_txtWebsite", "https://www.bank.gr/", "_txtUsername", "Γιάννης",
                                      "_txtPassword", "π1", "_txtNotes", "σημ", "_txtFolder", "Φ", "_chkFavorite", "1")
                          Act(form, "BtnAdd_Click")
                          EntryDialog("_txtName", "Νέα", "_txtWebsite", "bank.gr", "_txtUsername", "γιάννης", "_txtPassword", "π2")
                          Click(Of DuplicateResolveForm)("btnMerge")
                          Ui.Answer(Of FieldMergeForm)(Sub(f)
                                                           Ui.Find(Of Button)(f, "btnCopy").PerformClick()
                                                           Ui.Find(Of Button)(f, "btnOK").PerformClick()
                                                       End Sub)
                          Act(form, "BtnAdd_Click")
                          Dim s = Saved().Entries.Single()
                          ' Name, website, user and password come from the new entry, while the
                          ' folder Φ and the favourite flag stay from the existing one, which the
                          ' new entry left empty.
                          Assert.Equal({"Νέα", "bank.gr", "γιάννης", "π2", "Φ"}, {s.Name, s.Website, s.Username, s.Password, s.Folder})
                          Assert.True(s.IsFavorite)
                          Assert.Equal({"Νέα"}, Rows(form))
                      End Sub)
    End Sub

    <Fact>
    Public Sub EditsAndRollsBackAnEditThatMadeADuplicate()
        WithVault({E("Α"), E("Β", "Φ", True)},
                  Sub(form)
                      Pick(form, "Β")
                      EntryDialog("_txtPassword", "νέος")
                      Act(form, "BtnEdit_Click")
                      Assert.Equal("νέος", Saved().Entries.Single(Function(x) x.Name = "Β").Password)
                      EntryDialog("_txtWebsite", "http://Α.gr", "_txtFolder", "", "_chkFavorite", "")
                      Click(Of DuplicateResolveForm)("btnKeep")
                      ' Straight on, as F2 again: the edited row must still be the current one.
                      Act(form, "BtnEdit_Click")
                      Dim v = Saved()
                      ' Β's website is still Β.gr, so Α and Β remain separate entries.
                      Assert.Equal({"Α.gr", "Β.gr"}, v.Entries.Select(Function(x) x.Website).OrderBy(Function(w) w))
                      Dim b = v.Entries.Single(Function(x) x.Name = "Β")
                      Assert.Equal({"νέος", "Φ"}, {b.Password, b.Folder})
                      Assert.True(b.IsFavorite)
                  End Sub)
    End Sub

    <Fact>
    Public Sub MovesEntriesToTheBinAskingForTwoOrMore()
        WithVault({E("Α"), E("Β"), E("Γ")},
                  Sub(form)
                      Pick(form, "Α")
                      ' Two answers for two deletes of a single entry: No leaves Α in place, Yes
                      ' moves it to the bin. A single entry is asked about in a box, not in the
                      ' list dialog.
                      Ui.AnswerBox(DialogResult.No)
                      Ui.AnswerBox(DialogResult.Yes)
                      Act(form, "BtnDelete_Click")
                      Act(form, "BtnDelete_Click")
                      Pick(form, "Β", "Γ")
                      Dim listed = 0
                      ' Two or more entries open DeleteConfirmForm instead. The first delete is
                      ' cancelled and the second confirmed.
                      Click(Of DeleteConfirmForm)("btnCancel")
                      Ui.Answer(Of DeleteConfirmForm)(Sub(f)
                                                          listed = Ui.Find(Of ListBox)(f, "lstEntries").Items.Count
                                                          Ui.Find(Of Button)(f, "btnDelete").PerformClick()
                                                      End Sub)
                      Act(form, "BtnDelete_Click")
                      ' The cancelled delete left both rows in place.
                      Assert.Equal({"Β", "Γ"}, Rows(form))
                      Act(form, "BtnDelete_Click")
                      Assert.Equal(2, listed)
                      Assert.Empty(Saved().Entries)
                      Assert.Equal({"Α", "Β", "Γ"}, Names(Saved().Deleted))
                  End Sub)
    End Sub

    <Fact>
    Public Sub RecycleBinRestoresAndDeletesEntriesAndFoldersAndEmpties()
        WithVault({E("Α")},
                  Sub(form)
                      ' The bin gets Χ (in Παλιά), Υ, Ζ and Ω, plus the deleted folders Παλιά and
                      ' Άλλος.
                      DirectCast(Ui.GetField(form, "_deleted"), List(Of VaultEntry)).AddRange({E("Χ", "Παλιά"), E("Υ"), E("Ζ"), E("Ω")})
                      DirectCast(Ui.GetField(form, "_deletedFolders"), List(Of DeletedFolder)).AddRange(
                          {New DeletedFolder With {.Path = "Παλιά", .ParentPath = ""}, New DeletedFolder With {.Path = "Άλλος", .ParentPath = ""}})
                      Ui.Invoke(form, "SaveAndRefresh")
                      ' Υ is restored; Ζ is deleted for good; restoring Παλιά brings Χ back into
                      ' it; Άλλος is deleted; emptying the bin removes Ω.
                      Ui.Answer(Of TrashForm)(Sub(t)
                                                  Dim tree = Ui.Find(Of TreeView)(t, "_treeTrash")
                                                  Pick(t, "Υ") : Act(t, "RestoreEntry_Selected")
                                                  Pick(t, "Ζ") : Act(t, "DeleteEntry_Selected")
                                                  tree.SelectedNode = tree.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = "Παλιά")
                                                  Act(t, "RestoreFolder_Selected")
                                                  tree.SelectedNode = tree.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = "Άλλος")
                                                  Act(t, "DeleteFolder_Selected")
                                                  Act(t, "EmptyTrash_Click")
                                                  t.Close()
                                              End Sub)
                      ' One box answer for each of the five bin actions, queued in the order the
                      ' boxes appear.
                      For Each r In {DialogResult.OK, DialogResult.Yes, DialogResult.OK, DialogResult.Yes, DialogResult.Yes}
                          Ui.AnswerBox(r)
                      Next
                      ' The tree's Κάδος node opens the bin, as the ribbon button does.
                      Dim folders = DirectCast(Ui.GetField(form, "_treeFolders"), TreeView)
                      ' Selecting the node tagged "trash" opens the bin, which the queued
                      ' TrashForm answer works through.
                      folders.SelectedNode = folders.Nodes.Cast(Of TreeNode)().First(Function(n) CStr(n.Tag) = "trash")
                      Dim v = Saved()
                      Assert.Equal({"Α", "Υ", "Χ"}, Names(v.Entries))
                      ' Χ returns with the folder it had, and the folder is added back to the
                      ' vault's list.
                      Assert.Equal("Παλιά", v.Entries.Single(Function(x) x.Name = "Χ").Folder)
                      Assert.Contains("Παλιά", v.Folders)
                      Assert.Empty(v.Deleted)
                      Assert.Empty(v.DeletedFolders)
                      Assert.Equal({"Α", "Υ", "Χ"}, Rows(form))
                  End Sub)
    End Sub

    <Fact>
    Public Sub CancelAtTheDuplicateKeepsRestoredEntriesAndFolderEntriesInTheBin()
        WithVault({E("Α"), E("Β", "Παλιά"), E("Δ", "Παλιά")},
                  Sub(form)
                      ' Copies of the live Α, Β and Δ with another password, so each one clashes
                      ' on restore and is not taken as identical.
                      Dim bin = {E("Α"), E("Β", "Παλιά"), E("Δ", "Παλιά")}
                      For Each x In bin : x.Password = "άλλος" : Next
                      DirectCast(Ui.GetField(form, "_deleted"), List(Of VaultEntry)).AddRange(bin.Concat({E("Γ")}))
                      DirectCast(Ui.GetField(form, "_deletedFolders"), List(Of DeletedFolder)).Add(New DeletedFolder With {.Path = "Παλιά", .ParentPath = ""})
                      Ui.Invoke(form, "SaveAndRefresh")
                      Ui.Answer(Of TrashForm)(Sub(t)
                                                  Dim tree = Ui.Find(Of TreeView)(t, "_treeTrash")
                                                  ' Γ clashes with nothing and is restored. Α clashes,
                                                  ' and cancelling at its question keeps Α in the bin
                                                  ' while Γ stays restored.
                                                  Pick(t, "Γ", "Α") : Act(t, "RestoreEntry_Selected")
                                                  tree.SelectedNode = tree.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = "Παλιά")
                                                  Act(t, "RestoreFolder_Selected")
                                                  t.Close()
                                              End Sub)
                      ' A conflict resolved before the cancel is applied and leaves the bin.
                      Click(Of DuplicateResolveForm)("btnCancel") : Ui.AnswerBox(DialogResult.OK)
                      ' Restoring Παλιά clashes on Β and then Δ. Use new swaps in the bin's Β, and
                      ' the cancel at Δ leaves Δ in the bin.
                      Click(Of DuplicateResolveForm)("btnUseNew") : Click(Of DuplicateResolveForm)("btnCancel")
                      Ui.AnswerBox(DialogResult.OK)
                      Act(form, "MnuTrash_Click")
                      Dim v = Saved()
                      Assert.Equal({"Α", "Β", "Γ", "Δ"}, Names(v.Entries))
                      ' Only Β took the bin's password; Α and Δ keep their own.
                      Assert.Equal({"p", "άλλος", "p"}, {"Α", "Β", "Δ"}.Select(Function(n) v.Entries.Single(Function(x) x.Name = n).Password))
                      ' Β left the bin once applied; Γ left it before the cancel.
                      Assert.Equal({"Α", "Δ"}, Names(v.Deleted))
                  End Sub)
    End Sub

    <Fact>
    Public Sub DuplicateKeyIgnoresSchemeWwwCaseAndEndSlashButNotPathOrUser()
        ' The key trims spaces and ignores scheme, www, case and an end slash. A path or a
        ' different user gives another key.
        Dim k = DuplicateHelper.NormalizeKey("bank.gr", "ann")
        Assert.Equal(k, DuplicateHelper.NormalizeKey(" HTTPS://www.Bank.gr/ ", " Ann "))
        Assert.Equal(k, DuplicateHelper.NormalizeKey("http://bank.gr", "ann"))
        Assert.NotEqual(k, DuplicateHelper.NormalizeKey("bank.gr/login", "ann"))
        Assert.NotEqual(k, DuplicateHelper.NormalizeKey("bank.gr", "anna"))
        Dim a = E("a"), b = E("b")
        b.Website = "https://a.gr"
        Assert.Same(b, DuplicateHelper.FindDuplicate(New List(Of VaultEntry) From {a, b}, "a.gr", "U", a))
        ' The only candidate is the excluded entry, so nothing is found.
        Assert.Null(DuplicateHelper.FindDuplicate(New List(Of VaultEntry) From {b}, "a.gr", "u", b))
    End Sub

    <Fact>
    Public Sub MergeSkipsIdenticalEntriesAppliesAChoiceToAllAndStopsOnCancel()
        Ui.Run(Sub()
                   Dim a = E("a"), b = E("b"), c = E("c"), fresh = E("d")
                   Dim target As New List(Of VaultEntry) From {a, b, c}
                   ' Same fields in another folder: taken as identical, so skipped with no question.
                   Dim same = E("a", "Άλλος") : same.DateAdded = a.DateAdded
                   ' These clash with b and c but hold another password, so they need a decision.
                   Dim newB = E("b"), newC = E("c")
                   newB.Password = "νέος" : newC.Password = "νέος"
                   ' One answer is enough for two clashes: ticking apply-all makes Use new apply
                   ' to the next clash as well.
                   Ui.Answer(Of DuplicateResolveForm)(Sub(f)
                                                          Ui.Find(Of CheckBox)(f, "chkApplyAll").Checked = True
                                                          Ui.Find(Of Button)(f, "btnUseNew").PerformClick()
                                                      End Sub)
                   ' "same" is skipped; newB and newC are merged by the one choice; fresh is
                   ' added.
                   Dim res = DuplicateHelper.MergeEntries(New List(Of VaultEntry) From {same, newB, fresh, newC}, target, Nothing)
                   Assert.Equal({1, 1, 2}, {res.Added, res.Skipped, res.Merged})
                   Assert.Equal({"", "νέος", "νέος"}, {a.Folder, b.Password, c.Password})
                   ' The vault gets a copy of fresh, not the object that was passed in.
                   Assert.NotSame(fresh, target.Last())
                   Assert.Equal("Ολοκληρώθηκε: προστέθηκαν 1 νέες εγγραφές, συγχωνεύτηκαν 2 υπάρχουσες, παραλείφθηκαν 1 πανομοιότυπα (δεν έγιναν αλλαγές).", DuplicateHelper.ReportText(res))
                   Click(Of DuplicateResolveForm)("btnCancel")
                   ' Clashes with a with another password; the queued Cancel answers its question.
                   Dim other = E("a") : other.Password = "άλλος"
                   res = DuplicateHelper.MergeEntries(New List(Of VaultEntry) From {other, E("e")}, target, Nothing)
                   Assert.True(res.Cancelled)
                   ' Cancelled at a's question, so nothing is merged and a keeps its password. e,
                   ' which clashes with nothing, is still counted as added.
                   Assert.Equal({1, 0}, {res.Added, res.Merged})
                   Assert.Equal("p", a.Password)
               End Sub)
    End Sub

    <Fact>
    Public Sub EditNeedsASiteAndUseNewReplacesTheDuplicate()
        WithVault({E("Α", "Φ"), E("Β")},
                  Sub(form)
                      Pick(form, "Β")
                      Ui.Answer(Of EntryForm)(Sub(f)
                                                  ' A site of only spaces is refused with a box, after
                                                  ' which the edit dialog opens again and takes the
                                                  ' next queued answer.
                                                  Ui.Find(Of TextBox)(f, "_txtWebsite").Text = " "
                                                  Ui.Find(Of Button)(f, "_btnOk").PerformClick()
                                              End Sub)
                      Ui.AnswerBox(DialogResult.OK)
                      EntryDialog("_txtWebsite", "α.GR")
                      ' α.GR clashes with Α (Α.gr, u), and Use new replaces Α with the edited Β.
                      Click(Of DuplicateResolveForm)("btnUseNew")
                      Act(form, "BtnEdit_Click")
                      Assert.Contains("ιστοσελίδα", Ui.Seen.Single())
                      Dim s = Saved().Entries.Single()
                      ' Β does not take Α's folder Φ; only Β remains.
                      Assert.Equal({"Β", "α.GR", ""}, {s.Name, s.Website, s.Folder})
                  End Sub)
    End Sub
End Class
