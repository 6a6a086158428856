' Drives MainForm's import and export drop-downs, its bookmark items and the backup manager as a
' user would, then checks the saved vault, the grid and the written files. Every dialog, message
' box and sub-form is answered ahead of time through Ui, queued before the click that shows it and
' in the order the boxes appear. Ui.Seen keeps the text of every box shown, questions included, in
' order, across every form opened within one Ui.Run. The vault comes from EntryTests.WithVault,
' which opens a form over a fresh vault whose password is "abcd". Input and output files live in a
' folder of their own for each test.
Imports System.Xml.Linq
Imports NPOI.SS.UserModel

''' <summary>Import, export, bookmarks and backups through MainForm's ribbon items and the dialogs they open, then the rules they rest on.</summary>
Public Class DataTests
    ''' <summary>
    ''' The GUID is new for each instance, and xUnit creates one instance per test, so tests never
    ''' share files.
    ''' </summary>
    Private ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "fenriZa-tests", Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(Dir)
    End Sub

    Private Function P(name As String) As String
        Return Path.Combine(Dir, name)
    End Function

    Private Function Put(name As String, text As String) As String
        File.WriteAllText(P(name), text)
        Return P(name)
    End Function

    ''' <summary>Clicks item i of one of the ribbon's drop-downs.</summary>
    Private Shared Sub Menu(form As MainForm, ctx As String, i As Integer)
        ' Reads the private drop-down field by name. Index i follows the menu's item order: for
        ' import that is Chrome, Firefox, LastPass, Bitwarden, KeePass, other CSV; export adds
        ' xlsx, xls, xml and txt after these, so reordering the menu breaks these tests.
        DirectCast(Ui.GetField(form, ctx), ContextMenuStrip).Items(i).PerformClick()
    End Sub

    Private Shared Sub Login(Of T As Form)()
        ' Queues the answer for the next form of type T: the test vaults' password "abcd", then
        ' OK.
        Ui.Answer(Of T)(Sub(f)
                            Ui.Find(Of TextBox)(f, "_txtPassword").Text = "abcd"
                            Ui.Find(Of Button)(f, "btnOK").PerformClick()
                        End Sub)
    End Sub

    <Fact>
    Public Sub ImportsFromEachSourceOfTheRibbonSkippingWhatTheVaultHas()
        Dim files = {
            Put("chrome.csv", "name,url,username,password,note" & vbLf & "Χρ,https://chrome.gr,c,p,σ" & vbLf & "Ίδιο,https://www.Α.gr/,U,x," & vbLf),
            Put("firefox.csv", "url,username,password,httpRealm,formSubmitURL,guid,timeCreated" & vbLf & "https://fox.gr,f,p,,,{1},1" & vbLf),
            Put("lastpass.csv", "url,username,password,totp,extra,name,grouping,fav" & vbLf & "https://lp.gr,l,p,,σ,ΛΠ,Δουλειά,0" & vbLf),
            Put("bitwarden.json", "{""items"":[{""name"":""Β"",""login"":{""username"":""b"",""password"":""p"",""uris"":[{""uri"":""https://bw.gr""}]}}]}"),
            Put("keepass.csv", """Group"",""Title"",""Username"",""Password"",""URL""" & vbLf & """Web"",""Κ"",""k"",""p"",""https://kp.gr""" & vbLf),
            Put("other.csv", "login,pwd" & vbLf & "bob,p" & vbLf)}
        EntryTests.WithVault({EntryTests.E("Α")},
            Sub(form)
                ' File i goes with menu item i, so this array must stay in the import drop-down's
                ' order.
                For i = 0 To files.Length - 1
                    Ui.AnswerFile(files(i))
                    Ui.AnswerBox(DialogResult.OK)
                    Menu(form, "_importCtx", i)
                Next
                ' The original Α plus one entry from each of the six files. The Firefox row, which
                ' has no name column, is named by its URL, and the unknown layout's row by its
                ' login.
                Assert.Equal({"bob", "https://fox.gr", "Α", "Β", "Κ", "ΛΠ", "Χρ"}, EntryTests.Names(EntryTests.Saved().Entries))
                Assert.Equal("Εισήχθησαν 1 εγγραφές. Παραλείφθηκαν 1 διπλότυπες.", Ui.Seen(0))
                ' The grid shows all seven entries, so each import refreshes the view as well as
                ' saving.
                Assert.Equal(7, EntryTests.Rows(form).Length)
            End Sub)
    End Sub

    <Fact>
    Public Sub ImportSkipsRepeatsInTheFileAndInTheVaultAndReportsUselessFiles()
        EntryTests.WithVault({EntryTests.E("Α")},
            Sub(form)
                For Each f In {Put("a.csv", "name,url,username" & vbLf & "Ν,https://www.n.gr/,Bob" & vbLf & "Ν2,n.gr,bob" & vbLf & "Ίδιο,http://α.gr,u" & vbLf),
                               Put("b.csv", "name,url,username" & vbLf & "Ν3,N.gr,BOB" & vbLf),
                               Put("c.csv", "name,url,username" & vbLf)}
                    Ui.AnswerFile(f)
                    Ui.AnswerBox(DialogResult.OK)
                    Menu(form, "_importCtx", 5)
                Next
                Ui.AnswerFile(Put("d.json", "{not json"))
                Ui.AnswerBox(DialogResult.OK)
                ' Item 3 is the Bitwarden JSON import, so the broken JSON gives the parse-error
                ' box.
                Menu(form, "_importCtx", 3)
                Assert.Equal("Εισήχθησαν 1 εγγραφές. Παραλείφθηκαν 2 διπλότυπες.", Ui.Seen(0))
                Assert.Contains("υπάρχουν ήδη (παραλείφθηκαν 1", Ui.Seen(1))
                Assert.Contains("Δεν βρέθηκαν εγγραφές", Ui.Seen(2))
                Assert.StartsWith("Σφάλμα ανάλυσης", Ui.Seen(3))
                ' Of all four files, only Ν was added to the vault.
                Assert.Equal({"Α", "Ν"}, EntryTests.Names(EntryTests.Saved().Entries))
            End Sub)
    End Sub

    <Fact>
    Public Sub ExportsEachRibbonFormatAndTheFilesReadBack()
        ' The password holds a comma and a double quote, so CSV quoting must survive the round
        ' trip.
        EntryTests.WithVault({New VaultEntry With {.Name = "Τράπεζα", .Website = "https://bank.gr", .Username = "giorgos", .Password = "π,""1", .Folder = "Οικ"}},
            Sub(form)
                ' Typed without an extension: each item's dialog and EnsureExtension add its own.
                Dim typed = {"chrome", "firefox", "lastpass", "bitwarden", "keepass", "new", "old", "data", "list"}
                For i = 0 To typed.Length - 1
                    Ui.AnswerFile(P(typed(i)))
                    ' Yes answers the export's question; the empty-vault test shows that No writes
                    ' nothing.
                    Ui.AnswerBox(DialogResult.Yes)
                    Menu(form, "_exportCtx", i)
                Next
                Assert.Equal("π,""1", ImportExport.ParseChromeCsv(File.ReadAllText(P("chrome.csv"))).Single().Password)
                For Each f In {"firefox.csv", "lastpass.csv", "keepass.csv"}
                    ' These three formats are read back with the generic parser, which finds the
                    ' username by its column header.
                    Assert.Equal("giorgos", ImportExport.ParseGenericCsv(File.ReadAllText(P(f))).Single().Username)
                Next
                Assert.Equal("Οικ", ImportExport.ParseGenericCsv(File.ReadAllText(P("keepass.csv"))).Single().Folder)
                Assert.Equal("https://bank.gr", ImportExport.ParseBitwardenJson(File.ReadAllText(P("bitwarden.json"))).Single().Website)
                For Each f In {"new.xlsx", "old.xls"}
                    Using s = File.OpenRead(P(f))
                        ' Row 0 is the header, so row 1 holds the entry. WorkbookFactory opens
                        ' both the xlsx and the xls file.
                        Assert.Contains("Τράπεζα", WorkbookFactory.Create(s).GetSheetAt(0).GetRow(1).Cells.Select(Function(c) c.ToString()))
                    End Using
                Next
                ' The XML has one entry element per vault entry, each with a name child.
                Assert.Equal("Τράπεζα", XDocument.Load(P("data.xml")).Root.Element("entry").Element("name").Value)
                Assert.Contains("giorgos", File.ReadAllText(P("list.txt")))
            End Sub)
    End Sub

    <Fact>
    Public Sub ExportWritesNothingWhenRefusedOrWhenTheVaultIsEmpty()
        EntryTests.WithVault({},
            Sub(form)
                ' Only a box is answered here: with no entries, export stops at its notice before
                ' any file is asked for.
                Ui.AnswerBox(DialogResult.OK)
                Menu(form, "_exportCtx", 0)
                Assert.Contains("Δεν υπάρχουν εγγραφές", Ui.Seen(0))
                ' The entry is added to the live list without saving, and export still sees it.
                EntryTests.Live(form).Add(EntryTests.E("Α"))
                Ui.AnswerFile(P("no.csv"))
                ' No at the question means no file is written.
                Ui.AnswerBox(DialogResult.No)
                Menu(form, "_exportCtx", 0)
                Assert.Contains("απλό κείμενο", Ui.Seen(1))
                Assert.False(File.Exists(P("no.csv")))
            End Sub)
    End Sub

    <Fact>
    Public Sub ImportsBookmarksIntoFoldersSkippingKnownSitesAndExportsTheEntries()
        Dim html = "<!DOCTYPE NETSCAPE-Bookmark-file-1>" & vbLf & "<DL><p>" & vbLf &
                   "<DT><H3>Εργασία</H3>" & vbLf & "<DL><p>" & vbLf & "<DT><A HREF=""https://mail.gr"">Mail</A>" & vbLf &
                   "<DT><H3>Τράπεζες</H3>" & vbLf & "<DL><p><DT><A HREF=""https://bank.gr/"">Τράπεζα</A></DL><p>" & vbLf & "</DL><p>" & vbLf &
                   "<DT><A HREF=""https://a.gr"">Α ξανά</A>" & vbLf & "<DT><A HREF=""http://www.mail.gr/"">Mail ξανά</A>" & vbLf & "</DL><p>"
        Dim input = Put("bookmarks.html", html)
        EntryTests.WithVault({New VaultEntry With {.Name = "Α", .Website = "a.gr"}},
            Sub(form)
                Ui.AnswerFile(input)
                Ui.AnswerBox(DialogResult.OK)
                ' The private click handler is called by name with a null sender, as the menu item
                ' would call it.
                Ui.Invoke(form, "MnuImportBookmarks_Click", Nothing, EventArgs.Empty)
                Assert.Equal("Εισήχθησαν 2 σελιδοδείκτες. Παραλείφθηκαν 2 διπλότυποι.", Ui.Seen(0))
                Dim saved = EntryTests.Saved()
                Assert.Equal("Εργασία/Τράπεζες", saved.Entries.Single(Function(x) x.Name = "Τράπεζα").Folder)
                ' Both folder levels are added to the vault's folder list; the ordinal sort makes
                ' the comparison independent of list order.
                Assert.Equal({"Εργασία", "Εργασία/Τράπεζες"}, saved.Folders.OrderBy(Function(x) x, StringComparer.Ordinal).ToArray())
                ' The import must leave no progress window open.
                Assert.False(Application.OpenForms.OfType(Of ProgressForm)().Any())

                ' Typed without an extension; the export writes out.html.
                Ui.AnswerFile(P("out"))
                Ui.Invoke(form, "MnuExportBookmarks_Click", Nothing, EventArgs.Empty)
                Dim back = BookmarkImportExport.ParseNetscapeHtml(File.ReadAllText(P("out.html")))
                ' Every vault entry is exported, Α included although it did not come from the
                ' bookmarks. Read back, Mail keeps its folder.
                Assert.Equal({"Mail", "Α", "Τράπεζα"}, EntryTests.Names(back))
                Assert.Equal("Εργασία", back.Single(Function(x) x.Name = "Mail").Folder)
            End Sub)
    End Sub

    <Fact>
    Public Sub BackupsAreTakenBeforeSavesListedViewedCopiedFromAndRestored()
        ' Both are set inside the answer callback and checked only after MnuBackups_Click returns.
        Dim count = 0, copied As String() = Nothing
        EntryTests.WithVault({EntryTests.E("Α", "Φ"), EntryTests.E("Γ", "Φ/Υ"), EntryTests.E("Β")},
            Sub(form)
                ' Opening the vault has left exactly one backup.
                Assert.Single(BackupService.ListBackups())
                ' Backup names carry the time to the second, as vault-yyyyMMdd-HHmmss, so waiting
                ' over a second keeps the next backup from taking the same name.
                Threading.Thread.Sleep(1100)
                EntryTests.Live(form).Clear()
                ' Saving the emptied list makes the second backup, which still holds the three
                ' entries.
                Ui.Invoke(form, "SaveAndRefresh")
                Threading.Thread.Sleep(1100)
                ' Queued first: MnuBackups_Click opens the manager and this callback then runs
                ' inside it.
                Ui.Answer(Of BackupManagerForm)(
                    Sub(m)
                        Dim list = Ui.Find(Of ListBox)(m, "_lstBackups")
                        Ui.AnswerBox(DialogResult.OK)
                        ' The third backup, holding the emptied vault; OK closes its notice, and
                        ' count reads 3.
                        Ui.Find(Of Button)(m, "_btnCreate").PerformClick()
                        count = list.Items.Count
                        ' The middle one was taken before the last save: it holds the three entries.
                        list.SelectedIndex = 1
                        ' Viewing a backup asks for that backup's password.
                        Login(Of PasswordPromptForm)()
                        Ui.Answer(Of VaultViewerForm)(
                            Sub(v)
                                EntryTests.Pick(v, "Β")
                                ' Yes and OK answer the copy's question and result, putting Β back
                                ' into the live vault with no folder.
                                Ui.AnswerBox(DialogResult.Yes) : Ui.AnswerBox(DialogResult.OK)
                                Ui.Invoke(v, "BtnCopy_Click", Nothing, EventArgs.Empty)
                                Dim tree = Ui.Find(Of TreeView)(v, "_treeFolders")
                                tree.SelectedNode = tree.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "Φ")
                                ' Copies folder Φ and its subfolder under Αρχείο, a folder
                                ' WithVault created from its last argument. This gives Α:Αρχείο
                                ' and Γ:Αρχείο/Υ.
                                FolderTests.PickFolder("Αρχείο")
                                Ui.AnswerBox(DialogResult.Yes) : Ui.AnswerBox(DialogResult.OK)
                                Ui.Invoke(v, "RestoreFolder_Other", Nothing, EventArgs.Empty)
                                ' Again to the root: the subfolder comes back as Υ, not /Υ.
                                FolderTests.PickFolder("")
                                Ui.AnswerBox(DialogResult.Yes) : Ui.AnswerBox(DialogResult.OK)
                                ' This second copy adds no entries, since Α and Γ differ from the
                                ' first copies only by folder and so count as identical, but its
                                ' notice still names folder Υ.
                                Ui.Invoke(v, "RestoreFolder_Other", Nothing, EventArgs.Empty)
                                v.Close()
                            End Sub)
                        Ui.Find(Of Button)(m, "_btnView").PerformClick()
                        ' Read after the viewer closes, from the saved file, so it holds what the
                        ' copies saved.
                        copied = EntryTests.Saved().Entries.Select(Function(x) x.Name & ":" & x.Folder).OrderBy(Function(x) x, StringComparer.Ordinal).ToArray()
                        ' The newest, made by the button, holds the emptied vault.
                        list.SelectedIndex = 0
                        ' Yes confirms the restore, then the password prompt is answered before
                        ' the button is pressed.
                        Ui.AnswerBox(DialogResult.Yes)
                        Login(Of PasswordPromptForm)()
                        Ui.Find(Of Button)(m, "_btnRestore").PerformClick()
                        Ui.AnswerBox(DialogResult.OK)
                    End Sub)
                Ui.Invoke(form, "MnuBackups_Click", Nothing, EventArgs.Empty)
                Assert.Equal(3, count)
                Assert.Equal({"Α:Αρχείο", "Β:", "Γ:Αρχείο/Υ"}, copied)
                ' Seen numbers every box: 0 is the create notice, 1–2 the entry copy, 3–4 and 5–6
                ' the two folder copies.
                Assert.EndsWith("φάκελοι: Αρχείο/Υ", Ui.Seen(4))
                Assert.EndsWith("φάκελοι: Υ", Ui.Seen(6))
                Assert.Equal("Η επαναφορά ολοκληρώθηκε.", Ui.Seen.Last())
                ' Restoring the emptied backup replaces both the live list and the saved vault, so
                ' the copies made from the viewer are gone as well.
                Assert.Empty(EntryTests.Live(form))
                Assert.Empty(EntryTests.Saved().Entries)
            End Sub, "Αρχείο")
    End Sub

    <Fact>
    Public Sub UnlockOffersTheLatestBackupForADamagedOrMissingVault()
        Ui.Run(Sub()
                   ' The vault is saved with the password Login types, and one backup is taken
                   ' before the file is damaged.
                   VaultService.SaveVault("abcd", New List(Of VaultEntry) From {EntryTests.E("Α")}, New List(Of VaultEntry))
                   BackupService.CreateBackup()
                   File.WriteAllText(VaultService.GetVaultPath(), "damaged")
                   Using form As New MainForm()
                       ' Queued in order: a password, an OK, a Yes for the offered backup and a
                       ' password for it. Seen(1) is the offer, whose text says the vault could
                       ' not be read.
                       Login(Of LoginForm)()
                       Ui.AnswerBox(DialogResult.OK)
                       Ui.AnswerBox(DialogResult.Yes)
                       Login(Of LoginForm)()
                       Ui.Invoke(form, "Unlock", True, True)
                       Assert.Contains("δεν μπόρεσε να διαβαστεί", Ui.Seen(1))
                       Assert.Equal({"Α"}, EntryTests.Names(EntryTests.Live(form)))
                   End Using
                   File.Delete(VaultService.GetVaultPath())
                   Using form As New MainForm()
                       ' With no vault file, the backup is offered at once, so no first password
                       ' is asked. Seen keeps counting from the first form, so this offer is
                       ' Seen(2).
                       Ui.AnswerBox(DialogResult.Yes)
                       Login(Of LoginForm)()
                       Ui.Invoke(form, "Unlock", True, True)
                       Assert.Contains("Δεν βρέθηκε το vault.bin", Ui.Seen(2))
                       Assert.Equal({"Α"}, EntryTests.Names(EntryTests.Live(form)))
                   End Using
               End Sub)
    End Sub
End Class
