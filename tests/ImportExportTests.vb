' Tests each import parser on inputs shaped like the files of common password managers, then
' writes the sample entries in every ExportFormat and reads each file back with the matching
' parser or library. The sample password a,"b holds both a comma and a quote to test CSV quoting,
' and the folder Οικονομικά/Τράπεζες tests nested paths. Bookmarks go through BuildNetscapeHtml
' and ParseNetscapeHtml and must come back with their folders.
Imports System.Xml.Linq
Imports NPOI.SS.UserModel

Public Class ImportExportTests
    Private Shared Function Sample() As List(Of VaultEntry)
        ' The second entry has no folder, so exporters must handle an empty folder.
        Return New List(Of VaultEntry) From {
            New VaultEntry With {.Name = "Τράπεζα", .Website = "https://bank.gr", .Username = "giorgos", .Password = "a,""b", .Notes = "σημ", .Folder = "Οικονομικά/Τράπεζες"},
            New VaultEntry With {.Name = "Mail", .Website = "https://mail.gr", .Username = "g@mail.gr", .Password = "p2"}}
    End Function

    <Fact>
    Public Sub EachImportFormatGivesItsEntries()
        ' The text starts with a byte order mark (U+FEFF), which must not spoil the first header.
        ' The quoted field "a,""b" holds a comma and a doubled quote and reads as a,"b.
        Dim chrome = ImportExport.ParseChromeCsv(ChrW(&HFEFF) & "name,url,username,password,note" & vbCrLf & "Τράπεζα,https://bank.gr,giorgos,""a,""""b"",σημ" & vbCrLf)
        Assert.Equal("Τράπεζα", chrome.Single().Name)
        Assert.Equal("a,""b", chrome.Single().Password)

        Dim firefox = ImportExport.ParseGenericCsv("url,username,password,httpRealm,formSubmitURL,guid,timeCreated" & vbLf & "https://mail.gr,g@mail.gr,p2,,,{1},1" & vbLf)
        Assert.Equal("https://mail.gr", firefox.Single().Name)
        Assert.Equal("g@mail.gr", firefox.Single().Username)

        Dim lastPass = ImportExport.ParseGenericCsv("url,username,password,totp,extra,name,grouping,fav" & vbLf & "https://a.gr,u,p,,σημ,Α,Δουλειά\Mail,0" & vbLf)
        Assert.Equal("Α", lastPass.Single().Name)
        Assert.Equal("σημ", lastPass.Single().Notes)
        Assert.Equal("Δουλειά/Mail", lastPass.Single().Folder)

        ' Every header and field is quoted, and the Group column becomes the folder.
        Dim keePass = ImportExport.ParseGenericCsv("""Group"",""Title"",""Username"",""Password"",""URL"",""Notes""" & vbLf & """Web"",""Β"",""u"",""p"",""https://b.gr"",""""" & vbLf)
        Assert.Equal("Web", keePass.Single().Folder)
        Assert.Equal("https://b.gr", keePass.Single().Website)

        ' Unknown headers are still matched by meaning. The row with an empty login and password
        ' (only a comment) is dropped, so Single finds just bob.
        Dim other = ImportExport.ParseGenericCsv("login,pwd,comment" & vbLf & "bob,secret,x" & vbLf & ",,μόνο σημείωση" & vbLf)
        Assert.Equal("bob", other.Single().Name)
        Assert.Equal("secret", other.Single().Password)

        ' The item's folderId is looked up in the folders list, and its first URI becomes the
        ' website.
        Dim bitwarden = ImportExport.ParseBitwardenJson("{""folders"":[{""id"":""f1"",""name"":""Κοινωνικά""}],""items"":[{""name"":""Γ"",""folderId"":""f1"",""login"":{""username"":""u"",""password"":""p"",""uris"":[{""uri"":""https://g.gr""}]}}]}")
        Assert.Equal("Κοινωνικά", bitwarden.Single().Folder)
        Assert.Equal("https://g.gr", bitwarden.Single().Website)
    End Sub

    <Fact>
    Public Sub EachExportFormatReadsBack()
        ' A new GUID folder for each run keeps runs from reading each other's files.
        Dim dir = Path.Combine(Path.GetTempPath(), "fenriZa-tests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Dim entries = Sample()
        ' Writes the sample entries in format f to a file named after the format and returns its
        ' path.
        Dim fileOf = Function(f As ExportFormat) As String
                         Dim p = Path.Combine(dir, f.ToString())
                         ImportExport.ExportToFile(entries, p, f)
                         Return p
                     End Function

        Dim chrome = ImportExport.ParseChromeCsv(File.ReadAllText(fileOf(ExportFormat.Csv)))
        Assert.Equal("a,""b", chrome(0).Password)
        Assert.Equal("Mail", chrome(1).Name)
        Dim firefox = ImportExport.ParseGenericCsv(File.ReadAllText(fileOf(ExportFormat.Firefox)))
        Assert.Equal("https://bank.gr", firefox(0).Website)
        Assert.Equal("σημ", firefox(0).Notes)
        Dim lastPass = ImportExport.ParseGenericCsv(File.ReadAllText(fileOf(ExportFormat.LastPass)))
        Assert.Equal("giorgos", lastPass(0).Username)
        Assert.Equal("σημ", lastPass(0).Notes)
        Assert.Equal({"Τράπεζα", "Οικονομικά/Τράπεζες"}, {lastPass(0).Name, lastPass(0).Folder})
        Dim keePass = ImportExport.ParseGenericCsv(File.ReadAllText(fileOf(ExportFormat.KeePass)))
        Assert.Equal("Οικονομικά/Τράπεζες", keePass(0).Folder)
        ' The Mail entry has no folder and comes back from the KeePass export as "Default".
        Assert.Equal("Default", keePass(1).Folder)
        Dim bitwarden = ImportExport.ParseBitwardenJson(File.ReadAllText(fileOf(ExportFormat.Bitwarden)))
        Assert.Equal("https://mail.gr", bitwarden(1).Website)
        Assert.Equal("a,""b", bitwarden(0).Password)
        Assert.Equal("Οικονομικά/Τράπεζες", bitwarden(0).Folder)

        Dim xml = XDocument.Load(fileOf(ExportFormat.Xml))
        Assert.Equal(New String() {"Τράπεζα", "Mail"}, xml.Root.Elements("entry").Select(Function(e) e.Element("name").Value).ToArray())
        Assert.StartsWith("Name,Website,Username,Password,Notes", File.ReadAllText(fileOf(ExportFormat.Txt)))

        For Each f In {ExportFormat.Xlsx, ExportFormat.Xls}
            Using s = File.OpenRead(fileOf(f))
                Dim book = WorkbookFactory.Create(s)
                Dim sheet = book.GetSheetAt(0)
                ' Row 0 holds the headers, so row 1 is the first entry. Each of its cells is read
                ' as text.
                Dim cells = Enumerable.Range(0, sheet.GetRow(1).LastCellNum).Select(Function(i) sheet.GetRow(1).GetCell(i).ToString()).ToList()
                Assert.Contains("Τράπεζα", cells)
                Assert.Contains("a,""b", cells)
                ' LastRowNum is zero-based, so 2 means the header row plus the two entries.
                Assert.Equal(2, sheet.LastRowNum)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub BookmarksRoundTripKeepsNestedFolders()
        Dim html = BookmarkImportExport.BuildNetscapeHtml(Sample())
        Dim back = BookmarkImportExport.ParseNetscapeHtml(html)
        Assert.Equal(2, back.Count)
        Dim bank = back.Single(Function(e) e.Website = "https://bank.gr")
        Assert.Equal("Τράπεζα", bank.Name)
        Assert.Equal("Οικονομικά/Τράπεζες", bank.Folder)
        ' An entry with no folder is written outside any folder and comes back with an empty or
        ' null folder.
        Assert.True(String.IsNullOrEmpty(back.Single(Function(e) e.Name = "Mail").Folder))
    End Sub
End Class
