Option Strict On
Option Explicit On

Imports System.IO
Imports System.Text
Imports System.Text.Json
Imports System.Text.Encodings.Web
Imports System.Xml
Imports NPOI.SS.UserModel
Imports NPOI.HSSF.UserModel
Imports NPOI.XSSF.UserModel

''' <summary>
''' Moves VaultEntry lists between the program and files. Import takes raw text, strips a leading
''' byte-order mark, and tokenizes it with ParseCsvRecords into records of fields. It then maps
''' header cells to columns, either by fixed Chrome names or through the CsvFieldAliases table, and
''' builds one entry per row with Website/Name fallbacks, dropping rows that carry no usable data;
''' Bitwarden JSON is read through JsonDocument with a folder-id lookup. Export runs through
''' ExportToFile, which either writes the string from a Build* method as UTF-8 or calls a Write*
''' method that creates the file itself. ExportFileFilter and FormatFromFilterIndex must list
''' formats in the same order, and the only shared state is the read-only alias table.
''' </summary>
Public Module ImportExport

    ' -- Known CSV header aliases (all lower-case, trimmed) → canonical VaultEntry field.
    Private ReadOnly CsvFieldAliases As Dictionary(Of String, String) =
        New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
            {"name",              "Name"},
            {"title",             "Name"},
            {"account",           "Name"},
            {"url",               "Website"},
            {"website",           "Website"},
            {"web site",          "Website"},
            {"uri",               "Website"},
            {"login_uri",         "Website"},
            {"address",           "Website"},
            {"link",              "Website"},
            {"url-address",       "Website"},
            {"username",          "Username"},
            {"user",              "Username"},
            {"user name",         "Username"},
            {"login",             "Username"},
            {"login name",        "Username"},
            {"login_name",        "Username"},
            {"email",             "Username"},
            {"userid",            "Username"},
            {"password",          "Password"},
            {"pass",              "Password"},
            {"pwd",               "Password"},
            {"login_password",    "Password"},
            {"note",              "Notes"},
            {"notes",             "Notes"},
            {"comment",           "Notes"},
            {"comments",          "Notes"},
            {"extra",             "Notes"},
            {"group",             "Folder"},
            {"grouping",          "Folder"},
            {"folder",            "Folder"},
            {"category",          "Folder"}
        }

    ' ==============================
    '   READ – Chrome CSV format
    ' ==============================

    ''' <summary>Parses a Google Chrome exported password CSV (name,url,username,password,note).</summary>
    Public Function ParseChromeCsv(text As String) As List(Of VaultEntry)
        ' Starts empty so every early exit below returns an empty list rather than Nothing.
        Dim result As New List(Of VaultEntry)

        ' Null, empty or whitespace-only input yields no entries instead of an exception.
        If String.IsNullOrWhiteSpace(text) Then Return result
        ' Removes a leading U+FEFF so the first header cell compares as "name" rather than with
        ' the mark glued to it.
        If text.StartsWith(ChrW(&HFEFF), StringComparison.Ordinal) Then text = text.Substring(1)

        ' Quoted fields may contain line breaks, so records come from the quote-aware tokenizer
        ' rather than from splitting on newlines.
        Dim records = ParseCsvRecords(text)
        If records.Count = 0 Then Return result

        ' The first record MUST be the header.
        Dim header = records(0)
        ' -1 marks a column as absent; ValueAt returns "" for a negative index, so name, url and
        ' note may all be missing without special cases.
        Dim cName As Integer = -1, cUrl As Integer = -1, cUser As Integer = -1, cPass As Integer = -1, cNote As Integer = -1
        For i As Integer = 0 To header.Count - 1
            ' Matching is exact after trimming and lower-casing, so aliases such as "title" or
            ' "login" are not accepted here as they are in ParseGenericCsv; a repeated header name
            ' leaves the last position.
            Select Case header(i).Trim().ToLowerInvariant()
                Case "name"     : cName = i
                Case "url"      : cUrl  = i
                Case "username" : cUser = i
                Case "password" : cPass = i
                Case "note"     : cNote = i
            End Select
        Next

        ' Minimum viable import: username + password columns are required.
        If cUser < 0 OrElse cPass < 0 Then
            ' Only missing username or password columns are fatal; the Greek message reports the
            ' file as not being a Chrome CSV.
            Throw New InvalidDataException("Το αρχείο δεν είναι σε μορφή CSV του Google Chrome (λείπουν οι στήλες username/password).")
        End If

        ' Index 0 is the header, so data starts at record 1.
        For r As Integer = 1 To records.Count - 1
            Dim f = records(r)
            If f.Count = 0 Then Continue For

            Dim url  = ValueAt(f, cUrl)
            Dim name = ValueAt(f, cName)
            ' Website prefers url and uses name only when url is blank.
            Dim site = url
            If String.IsNullOrWhiteSpace(site) Then site = name   ' fall back to name for android:// entries

            ' Rows with neither url nor name are skipped, which also removes blank lines (they
            ' arrive as one empty field); e.g. ",,bob,pw," is dropped despite having credentials.
            If String.IsNullOrWhiteSpace(site) Then Continue For

            ' Every field except Password is trimmed, so leading or trailing spaces in a password
            ' are kept as typed.
            result.Add(New VaultEntry With {
                .Name     = name.Trim(),
                .Website  = site.Trim(),
                .Username = ValueAt(f, cUser).Trim(),
                .Password = ValueAt(f, cPass),
                .Notes    = ValueAt(f, cNote).Trim()
            })
        Next

        Return result
    End Function

    ' ==============================
    '   WRITE – Chrome CSV format
    ' ==============================

    ''' <summary>Builds a Chrome-compatible password CSV string (UTF-8).</summary>
    Public Function BuildChromeCsv(entries As List(Of VaultEntry)) As String
        Dim sb As New StringBuilder()
        ' This header holds exactly the names ParseChromeCsv looks for, so a file written here
        ' reads back with that parser.
        sb.AppendLine("name,url,username,password,note")
        For Each e In entries
            Dim displayName = e.Name
            ' Mirrors the import fallback: an entry without a name is labelled by its website.
            If String.IsNullOrWhiteSpace(displayName) Then displayName = e.Website
            ' Each value goes through CsvField, so commas, quotes and line breaks survive;
            ' AppendLine ends rows with Environment.NewLine, and the tokenizer accepts CR, LF or
            ' CRLF.
            sb.AppendLine(String.Join(",",
                CsvField(displayName),
                CsvField(e.Website),
                CsvField(e.Username),
                CsvField(e.Password),
                CsvField(e.Notes)
            ))
        Next
        Return sb.ToString()
    End Function

    Public Function BuildFirefoxCsv(entries As List(Of VaultEntry)) As String
        Dim sb As New StringBuilder()
        ' The vault has no data for httpRealm, formSubmitURL or timeLastUsed, so those columns are
        ' written empty and timesUsed is always "0".
        sb.AppendLine("url,username,password,httpRealm,formSubmitURL,comment,timeCreated,timeLastUsed,timesUsed")
        For Each e In entries
            ' Column order in the values must match the nine header cells exactly; the parser
            ' pairs values to headers by position.
            sb.AppendLine(String.Join(",",
                CsvField(If(e.Website, "")),
                CsvField(If(e.Username, "")),
                CsvField(If(e.Password, "")),
                "",  ' httpRealm
                "",  ' formSubmitURL
                CsvField(If(e.Notes, "")),
                CStr(e.DateAdded.ToFileTimeUtc()),  ' timeCreated
                "",  ' timeLastUsed
                "0"  ' timesUsed
            ))
        Next
        Return sb.ToString()
    End Function

    Public Function BuildLastPassCsv(entries As List(Of VaultEntry)) As String
        Dim sb As New StringBuilder()
        ' The header has seven cells, the last two being "name" and "grouping", and each row
        ' supplies seven values with totp left empty, then the entry's name and its folder.
        sb.AppendLine("url,username,password,extra,totp,name,grouping")
        For Each e In entries
            Dim name = If(e.Folder, "")
            ' Nested folders are stored with "/" but written with "\", e.g. "Work/Mail" becomes
            ' "Work\Mail"; ParseGenericCsv turns "\" back into "/" when reading.
            name = name.Replace("/", "\")  ' LastPass uses backslash for nested groupings
            sb.AppendLine(String.Join(",",
                CsvField(If(e.Website, "")),
                CsvField(If(e.Username, "")),
                CsvField(If(e.Password, "")),
                CsvField(If(e.Notes, "")),
                "",
                CsvField(If(e.Name, "")),
                CsvField(name)
            ))
        Next
        Return sb.ToString()
    End Function

    Public Function BuildKeePassCsv(entries As List(Of VaultEntry)) As String
        Dim sb As New StringBuilder()
        ' KeePass CSV: Group,Title,URL,UserName,Password,Notes (minimal header)
        sb.AppendLine("Group,Title,URL,UserName,Password,Notes")
        For Each e In entries
            ' The "Default" group replaces only a Nothing folder; an empty-string folder is
            ' written as an empty group.
            Dim group = If(e.Folder, "Default")
            sb.AppendLine(String.Join(",",
                CsvField(group),
                CsvField(If(e.Name, "")),
                CsvField(If(e.Website, "")),
                CsvField(If(e.Username, "")),
                CsvField(If(e.Password, "")),
                CsvField(If(e.Notes, ""))
            ))
        Next
        Return sb.ToString()
    End Function

    Public Sub WriteBitwardenJson(entries As List(Of VaultEntry), filePath As String)
        Dim opts = New JsonWriterOptions() With {.Indented = True, .Encoder = JavaScriptEncoder.UnsafeRelaxedJsonEscaping}
        ' FileMode.Create overwrites any existing file at filePath.
        Using stream = New System.IO.FileStream(filePath, System.IO.FileMode.Create, System.IO.FileAccess.Write)
            Using w = New Utf8JsonWriter(stream, opts)
                w.WriteStartObject()
                w.WriteStartArray("items")
                For Each e In entries
                    w.WriteStartObject()
                    w.WriteString("name", If(e.Name, ""))
                    ' Notes and folder are omitted when empty, while name, username and password
                    ' are always present, written as "" when Nothing.
                    If Not String.IsNullOrEmpty(e.Notes) Then w.WriteString("notes", e.Notes)
                    If Not String.IsNullOrEmpty(e.Folder) Then w.WriteString("folder", e.Folder)
                    w.WriteStartObject("login")
                    w.WriteString("username", If(e.Username, ""))
                    w.WriteString("password", If(e.Password, ""))
                    ' A uris array with a single object is written only when there is a website;
                    ' ParseBitwardenJson takes the first non-blank uri, so this reads back as the
                    ' same Website.
                    If Not String.IsNullOrEmpty(e.Website) Then
                        w.WriteStartArray("uris")
                        w.WriteStartObject()
                        w.WriteString("uri", e.Website)
                        w.WriteEndObject()
                        w.WriteEndArray()
                    End If
                    ' The two end calls close "login" and then the item; the end calls must mirror
                    ' the start calls, or Utf8JsonWriter's structure validation throws.
                    w.WriteEndObject()
                    w.WriteEndObject()
                Next
                w.WriteEndArray()
                ' The writer is disposed before the stream, which flushes its buffered JSON into
                ' the file.
                w.WriteEndObject()
            End Using
        End Using
    End Sub

    Public Function BuildPlainText(entries As List(Of VaultEntry)) As String
        Dim sb As New StringBuilder()
        ' Unlike the CSV builders, values are joined raw without CsvField quoting, and Nothing
        ' becomes an empty value.
        sb.AppendLine("Name,Website,Username,Password,Notes")
        For Each e In entries
            sb.AppendLine(String.Join(",",
                If(e.Name, ""),
                If(e.Website, ""),
                If(e.Username, ""),
                If(e.Password, ""),
                If(e.Notes, "")
            ))
        Next
        Return sb.ToString()
    End Function

    Public Sub WriteXml(entries As List(Of VaultEntry), filePath As String)
        Dim settings = New XmlWriterSettings() With {
            .Indent = True,
            .Encoding = New System.Text.UTF8Encoding(True)
        }
        Using stream = New System.IO.FileStream(filePath, System.IO.FileMode.Create, System.IO.FileAccess.Write)
            Using writer = XmlWriter.Create(stream, settings)
                writer.WriteStartDocument()
                writer.WriteStartElement("passwords")
                For Each e In entries
                    writer.WriteStartElement("entry")
                    ' WriteElementString escapes characters like "<" and "&", so values need no
                    ' manual encoding; Folder is not written to XML.
                    writer.WriteElementString("name",     If(e.Name, ""))
                    writer.WriteElementString("website",  If(e.Website, ""))
                    writer.WriteElementString("username", If(e.Username, ""))
                    writer.WriteElementString("password", If(e.Password, ""))
                    writer.WriteElementString("notes",    If(e.Notes, ""))
                    ' There is no time-zone part, and ":" in a custom format is the current
                    ' culture's time separator.
                    writer.WriteElementString("dateAdded", e.DateAdded.ToString("yyyy-MM-ddTHH:mm:ss"))
                    writer.WriteEndElement()
                Next
                writer.WriteEndElement()
                writer.WriteEndDocument()
            End Using
        End Using
    End Sub

    Public Sub WriteExcel(entries As List(Of VaultEntry), filePath As String, format As ExportFormat)
        Dim workbook As IWorkbook
        ' Only Xlsx selects the .xlsx workbook; every other format passed in produces an .xls
        ' (HSSF) workbook.
        If format = ExportFormat.Xlsx Then
            workbook = New XSSFWorkbook()
        Else
            workbook = New HSSFWorkbook()
        End If

        Dim sheet = workbook.CreateSheet("Passwords")
        ' The six Greek headers fix the column order used for each data row below.
        Dim headers = {"Όνομα", "Ιστοσελίδα", "Όνομα χρήστη", "Κωδικός", "Σημειώσεις", "Ημερομηνία"}
        Dim headerRow = sheet.CreateRow(0)
        For I = 0 To headers.Length - 1
            headerRow.CreateCell(I).SetCellValue(headers(I))
        Next

        ' Row 0 holds the headers, so entries start at row 1.
        Dim rowIndex As Integer = 1
        For Each e In entries
            Dim dataRow = sheet.CreateRow(rowIndex)
            dataRow.CreateCell(0).SetCellValue(If(e.Name, ""))
            dataRow.CreateCell(1).SetCellValue(If(e.Website, ""))
            dataRow.CreateCell(2).SetCellValue(If(e.Username, ""))
            dataRow.CreateCell(3).SetCellValue(If(e.Password, ""))
            dataRow.CreateCell(4).SetCellValue(If(e.Notes, ""))
            ' The date is stored as yyyy-MM-dd text, not as a numeric date cell.
            dataRow.CreateCell(5).SetCellValue(e.DateAdded.ToString("yyyy-MM-dd"))
            rowIndex += 1
        Next

        ' Auto-sizing is best effort: any failure is swallowed so column widths never stop the
        ' file from being written.
        For I = 0 To headers.Length - 1
            Try
                sheet.AutoSizeColumn(I)
            Catch
            End Try
        Next

        ' The file is created (or overwritten) only after the whole sheet is built in memory.
        Using stream = New System.IO.FileStream(filePath, System.IO.FileMode.Create, System.IO.FileAccess.Write)
            workbook.Write(stream, False)
        End Using
    End Sub

    ''' <summary>Writes entries to a file in the specified format.</summary>
    Public Sub ExportToFile(entries As List(Of VaultEntry), filePath As String, format As ExportFormat)
        ' There is no Case Else, so a format not listed here returns without writing a file or
        ' raising an error.
        Select Case format
            Case ExportFormat.Csv
                ' Encoding.UTF8 makes WriteAllText emit a byte-order mark, which both CSV parsers
                ' strip on reading.
                System.IO.File.WriteAllText(filePath, BuildChromeCsv(entries), Encoding.UTF8)
            Case ExportFormat.Firefox
                System.IO.File.WriteAllText(filePath, BuildFirefoxCsv(entries), Encoding.UTF8)
            Case ExportFormat.LastPass
                System.IO.File.WriteAllText(filePath, BuildLastPassCsv(entries), Encoding.UTF8)
            Case ExportFormat.KeePass
                System.IO.File.WriteAllText(filePath, BuildKeePassCsv(entries), Encoding.UTF8)
            Case ExportFormat.Bitwarden
                WriteBitwardenJson(entries, filePath)
            Case ExportFormat.Xlsx, ExportFormat.Xls
                WriteExcel(entries, filePath, format)
            Case ExportFormat.Xml
                WriteXml(entries, filePath)
            Case ExportFormat.Txt
                System.IO.File.WriteAllText(filePath, BuildPlainText(entries), Encoding.UTF8)
        End Select
    End Sub

    ''' <summary>File filter for export save dialog.</summary>
    Public Function ExportFileFilter() As String
        ' The five filter pairs are, in order, CSV, xlsx, xls, XML and text; FormatFromFilterIndex
        ' depends on this order, and the Firefox, LastPass, KeePass and Bitwarden formats are not
        ' offered here.
        Return "CSV (Chrome)|*.csv|Excel 2007+ (.xlsx)|*.xlsx|Excel 97-2003 (.xls)|*.xls|XML|*.xml|Κείμενο με κόμματα (.txt)|*.txt"
    End Function

    ''' <summary>Picks the export format based on the selected filter index.</summary>
    Public Function FormatFromFilterIndex(index As Integer) As ExportFormat
        ' The index is 1-based like a save dialog's FilterIndex; 1 and any unmatched value, such
        ' as 0 or 6, give Csv.
        Select Case index
            Case 2 : Return ExportFormat.Xlsx
            Case 3 : Return ExportFormat.Xls
            Case 4 : Return ExportFormat.Xml
            Case 5 : Return ExportFormat.Txt
            Case Else : Return ExportFormat.Csv
        End Select
    End Function

    ' ==============================
    '   CSV helpers
    ' ==============================

    Private Function ValueAt(fields As List(Of String), index As Integer) As String
        ' A negative index (absent column) or a row shorter than the header both read as "".
        If index < 0 OrElse index >= fields.Count Then Return ""
        ' The result is never Nothing, so callers can call Trim on it directly.
        Return If(fields(index), "")
    End Function

    ''' <summary>
    ''' Quotes a value only when needed, doubling inner quotes; e.g. say "hi", ok becomes "say
    ''' ""hi"", ok", while plain text passes through unchanged.
    ''' </summary>
    Private Function CsvField(value As String) As String
        value = If(value, "")
        If value.Contains(",") OrElse value.Contains("""") OrElse value.Contains(ControlChars.Cr) OrElse value.Contains(ControlChars.Lf) Then
            Return """" & value.Replace("""", """""") & """"
        End If
        Return value
    End Function

    Private Function ParseCsvRecords(text As String) As List(Of List(Of String))
        Dim records As New List(Of List(Of String))
        Dim fields As New List(Of String)
        Dim current As New StringBuilder()
        ' While inQuotes is set, commas and line breaks are copied into the field instead of
        ' splitting it.
        Dim inQuotes As Boolean = False

        Dim i As Integer = 0
        While i < text.Length
            Dim ch = text(i)
            If inQuotes Then
                If ch = """"c Then
                    ' A doubled quote inside quotes is an escaped quote: one is appended and i
                    ' skips the second.
                    If i + 1 < text.Length AndAlso text(i + 1) = """"c Then
                        current.Append(""""c)
                        i += 1
                    Else
                        ' A closing quote only leaves quoted mode; text after it up to the next
                        ' comma joins the same field, so "ab"c gives abc.
                        inQuotes = False
                    End If
                Else
                    current.Append(ch)
                End If
            ElseIf ch = """"c Then
                ' A quote opens quoted mode anywhere in a field, not only at its start, and the
                ' quote itself is not kept.
                inQuotes = True
            ElseIf ch = ","c Then
                fields.Add(current.ToString())
                current.Clear()
            ElseIf ch = ControlChars.Cr OrElse ch = ControlChars.Lf Then
                ' CR, LF or CRLF ends both the field and the record; a blank line therefore yields
                ' a record holding one empty field.
                fields.Add(current.ToString())
                current.Clear()
                records.Add(fields)
                fields = New List(Of String)()
                ' Swallows the LF after a CR so CRLF counts as one line end rather than adding an
                ' empty record.
                If ch = ControlChars.Cr AndAlso i + 1 < text.Length AndAlso text(i + 1) = ControlChars.Lf Then
                    i += 1
                End If
            Else
                current.Append(ch)
            End If
            i += 1
        End While

        ' Flushes a last line that has no trailing newline; when the text ends with a newline both
        ' buffers are empty and no extra record is added.
        If current.Length > 0 OrElse fields.Count > 0 Then
            fields.Add(current.ToString())
            records.Add(fields)
        End If

        ' An unclosed quote never errors: the rest of the text, newlines included, ends up in that
        ' final field.
        Return records
    End Function

    ' ==============================
    '   READ – Generic comma-delimited format (simplified Excel CSV)
    ' ==============================

    ''' <summary>
    ''' Parses a comma-delimited file with any set of known column names.
    ''' Handles Chrome export, Bitwarden CSV, LastPass, KeePass, 1Password,
    ''' Firefox, Safari, and the app's own entry properties without requiring
    ''' the file to conform to Excel's CSV format exactly.
    ''' </summary>
    Public Function ParseGenericCsv(text As String) As List(Of VaultEntry)
        Dim result As New List(Of VaultEntry)

        If String.IsNullOrWhiteSpace(text) Then Return result
        If text.StartsWith(ChrW(&HFEFF), StringComparison.Ordinal) Then text = text.Substring(1)

        ' The header is the first record whatever its column names; unknown columns are simply
        ' ignored.
        Dim records = ParseCsvRecords(text)
        If records.Count = 0 Then Return result

        ' Map each header column → canonical VaultEntry property name.
        Dim colMapping(records(0).Count - 1) As String
        ' The array has one slot per header cell; slots for unrecognised headers stay Nothing.
        For i = 0 To records(0).Count - 1
            Dim key = records(0)(i).Trim().ToLowerInvariant()
            ' The alias table already ignores case, so e.g. "Login_URI" maps to Website.
            If CsvFieldAliases.ContainsKey(key) Then colMapping(i) = CsvFieldAliases(key)
        Next

        For r = 1 To records.Count - 1
            Dim f = records(r)
            If f.Count = 0 Then Continue For
            Dim entry As New VaultEntry()
            ' Math.Min bounds the loop by both the row and the header, so extra cells past the
            ' header are ignored and short rows fill fewer fields.
            For i = 0 To Math.Min(f.Count - 1, colMapping.Length - 1)
                Dim prop = colMapping(i)
                ' In Visual Basic a Nothing string equals "", so unmapped columns are skipped
                ' here.
                If prop = "" Then Continue For
                ' Unlike ParseChromeCsv, this parser trims passwords as well.
                Dim val = f(i).Trim()
                Select Case prop
                    ' Each property keeps the first non-empty value; with header "url,login_uri"
                    ' and row "a.com,b.com" Website is a.com, and comparing with "" also matches
                    ' Nothing.
                    Case "Name"     : If entry.Name     = "" Then entry.Name     = val
                    Case "Website"  : If entry.Website  = "" Then entry.Website  = val
                    Case "Username" : If entry.Username = "" Then entry.Username = val
                    Case "Password" : If entry.Password = "" Then entry.Password = val
                    Case "Notes"    : If entry.Notes    = "" Then entry.Notes    = val
                    ' Backslash-separated groups become slash-separated, e.g. "Work\Mail" becomes
                    ' "Work/Mail".
                    Case "Folder"   : If entry.Folder   = "" Then entry.Folder   = val.Replace("\", "/")
                End Select
            Next
            ' Fall back: ensure Website and Name are populated when possible.
            If String.IsNullOrWhiteSpace(entry.Website) Then entry.Website = entry.Name
            ' Website is filled first, so Name falls back to Website and then Username; a row with
            ' only "bob" and a password gets Name "bob" and an empty Website.
            If String.IsNullOrWhiteSpace(entry.Name)    Then entry.Name    = If(Not String.IsNullOrWhiteSpace(entry.Website), entry.Website, entry.Username)
            ' A row with only a name and notes is kept, because Website has copied the name; a row
            ' holding only notes is dropped.
            If Not String.IsNullOrWhiteSpace(entry.Website) OrElse
               Not String.IsNullOrWhiteSpace(entry.Username) OrElse
               Not String.IsNullOrWhiteSpace(entry.Password) Then
                result.Add(entry)
            End If
        Next

        Return result
    End Function

    ' ==============================
    '   READ – Bitwarden JSON format
    ' ==============================

    ''' <summary>Parses a Bitwarden/Vaultwarden unencrypted JSON export.</summary>
    Public Function ParseBitwardenJson(text As String) As List(Of VaultEntry)
        ' Input that is not valid JSON makes JsonDocument.Parse throw, and nothing is returned.
        Dim result As New List(Of VaultEntry)
        If String.IsNullOrWhiteSpace(text) Then Return result

        ' Using releases the document's pooled memory, so no JsonElement may be kept after this
        ' block.
        Using doc = JsonDocument.Parse(text)
            Dim root = doc.RootElement

            ' Build folder ID → name map.
            Dim folderMap As New Dictionary(Of String, String)
            Dim foldersEl As JsonElement
            ' "folders" is optional; when present it must be an array, as EnumerateArray throws
            ' for any other kind.
            If root.TryGetProperty("folders", foldersEl) Then
                For Each folder In foldersEl.EnumerateArray()
                    Dim id As String = Nothing
                    Dim name As String = ""
                    Dim el As JsonElement
                    If folder.TryGetProperty("id", el) Then id = el.GetString()
                    If folder.TryGetProperty("name", el) Then name = If(el.GetString(), "")
                    ' Folders without an id are ignored; a repeated id keeps the last name seen.
                    If id IsNot Nothing Then folderMap(id) = name
                Next
            End If

            Dim itemsEl As JsonElement
            If root.TryGetProperty("items", itemsEl) Then
                For Each item In itemsEl.EnumerateArray()
                    Dim entry As New VaultEntry()
                    Dim el As JsonElement

                    ' Name
                    If item.TryGetProperty("name", el) Then entry.Name = If(el.GetString(), "")

                    ' Notes
                    If item.TryGetProperty("notes", el) Then entry.Notes = If(el.GetString(), "")

                    ' Folder
                    If item.TryGetProperty("folderId", el) Then
                        Dim fid = el.GetString()
                        ' A null or unknown folderId leaves the entry's Folder untouched.
                        If fid IsNot Nothing AndAlso folderMap.ContainsKey(fid) Then entry.Folder = folderMap(fid)
                    End If
                    ' An item's own "folder" name, as WriteBitwardenJson writes it, serves when no
                    ' folderId gave one.
                    If String.IsNullOrEmpty(entry.Folder) AndAlso item.TryGetProperty("folder", el) Then entry.Folder = el.GetString()

                    ' Login object
                    Dim loginEl As JsonElement
                    If item.TryGetProperty("login", loginEl) Then
                        If loginEl.TryGetProperty("username", el) Then entry.Username = If(el.GetString(), "")
                        If loginEl.TryGetProperty("password", el) Then entry.Password = If(el.GetString(), "")
                        ' URIs: take the first URI that is present.
                        Dim urisEl As JsonElement
                        ' The ValueKind check lets a null or non-array uris value pass without
                        ' error.
                        If loginEl.TryGetProperty("uris", urisEl) AndAlso urisEl.ValueKind = JsonValueKind.Array Then
                            For Each uriObj In urisEl.EnumerateArray()
                                Dim uri As JsonElement
                                If uriObj.TryGetProperty("uri", uri) Then
                                    Dim u = uri.GetString()
                                    ' Both statements after Then belong to the single-line If, so
                                    ' the loop exits only once a non-blank uri has been taken.
                                    If Not String.IsNullOrWhiteSpace(u) Then entry.Website = u : Exit For
                                End If
                            Next
                        End If
                    End If

                    ' Website falls back to Name, but Name here falls back only to Website, never
                    ' to Username as in ParseGenericCsv.
                    If String.IsNullOrWhiteSpace(entry.Website) Then entry.Website = entry.Name
                    If String.IsNullOrWhiteSpace(entry.Name) Then entry.Name = entry.Website

                    ' Item type is not checked, so any item with a non-blank name is kept, because
                    ' its Website has been set from that name.
                    If Not String.IsNullOrWhiteSpace(entry.Website) OrElse
                       Not String.IsNullOrWhiteSpace(entry.Username) OrElse
                       Not String.IsNullOrWhiteSpace(entry.Password) Then
                        result.Add(entry)
                    End If
                Next
            End If
        End Using

        Return result
    End Function

End Module
