Imports System.Text.RegularExpressions

Public Module BookmarkImportExport
#Region "Parse HTML"
    Public Function ParseNetscapeHtml(ByVal text As String) As List(Of VaultEntry)
        Dim entries As New List(Of VaultEntry)
        If String.IsNullOrEmpty(text) Then Return entries
        Dim folderStack As New List(Of String)
        Dim i = 0
        Dim n = text.Length
        Do While i < n
            Dim tagStart = text.IndexOf("<"c, i)
            If tagStart < 0 Then Exit Do
            If text.IndexOf("<!--", tagStart) = tagStart Then
                Dim cend = text.IndexOf("-->", tagStart + 4, StringComparison.Ordinal)
                i = If(cend >= 0, cend + 3, tagStart + 4)
                Continue Do
            End If
            Dim tagEnd = FindTagEnd(text, tagStart)
            If tagEnd < 0 Then Exit Do
            Dim tag = text.Substring(tagStart, tagEnd - tagStart + 1)   ' περιλ. < >
            If IsOpeningTag(tag, "a") Then
                Dim href = ExtractAttr(tag, "href")
                If Not String.IsNullOrEmpty(href) Then
                    Dim txt = ExtractTagText(text, tagEnd, "a")
                    Dim e As New VaultEntry()
                    e.Website = System.Net.WebUtility.HtmlDecode(href.Trim())
                    e.Name = System.Net.WebUtility.HtmlDecode(txt.Trim())
                    If folderStack.Count > 0 Then e.Folder = String.Join("/", folderStack)
                    entries.Add(e)
                End If
            ElseIf IsOpeningTag(tag, "h3") Then
                Dim folderName = ExtractTagText(text, tagEnd, "h3")
                If Not String.IsNullOrEmpty(folderName) Then
                    folderStack.Add(System.Net.WebUtility.HtmlDecode(folderName.Trim()))
                End If
            ElseIf IsClosingTag(tag, "dl") Then
                If folderStack.Count > 0 Then folderStack.RemoveAt(folderStack.Count - 1)
            End If
            i = tagEnd + 1
        Loop
        Return entries
    End Function

    Private Function FindTagEnd(ByVal text As String, ByVal startIdx As Integer) As Integer
        Dim inQuote As Char = ChrW(0)
        For i = startIdx + 1 To text.Length - 1
            Dim c = text(i)
            If inQuote <> ChrW(0) Then
                If c = inQuote Then inQuote = ChrW(0)
            ElseIf c = """"c OrElse c = "'"c Then
                inQuote = c
            ElseIf c = ">"c Then
                Return i
            End If
        Next
        Return -1
    End Function

    Private Function IsOpeningTag(ByVal tag As String, ByVal name As String) As Boolean
        If Not tag.StartsWith("<"c) Then Return False
        Dim body = tag.Substring(1)
        If body.StartsWith("/"c) Then Return False
        If Not body.StartsWith(name, StringComparison.OrdinalIgnoreCase) Then Return False
        If body.Length = name.Length Then Return True
        Dim next_ = body(name.Length)
        Return next_ = " "c OrElse next_ = ">"c OrElse next_ = "/"c OrElse
               next_ = vbTab OrElse next_ = vbCr OrElse next_ = vbLf
    End Function

    Private Function IsClosingTag(ByVal tag As String, ByVal name As String) As Boolean
        If Not tag.StartsWith("<"c) Then Return False
        Dim body = tag.Substring(1)
        If Not body.StartsWith("/"c) Then Return False
        body = body.Substring(1)
        If Not body.StartsWith(name, StringComparison.OrdinalIgnoreCase) Then Return False
        If body.Length = name.Length Then Return True
        Dim next_ = body(name.Length)
        Return next_ = ">"c OrElse next_ = " "c OrElse next_ = vbTab OrElse
               next_ = vbCr OrElse next_ = vbLf
    End Function

    Private Function ExtractAttr(ByVal tag As String, ByVal name As String) As String
        Dim m = Regex.Match(tag, name & "\s*=\s*""([^""]*)""",
                            RegexOptions.IgnoreCase)
        If m.Success Then Return m.Groups(1).Value
        m = Regex.Match(tag, name & "\s*=\s*'([^']*)'",
                        RegexOptions.IgnoreCase)
        If m.Success Then Return m.Groups(1).Value
        Return ""
    End Function

    Private Function ExtractTagText(ByVal text As String, ByVal openTagEnd As Integer,
                                    ByVal name As String) As String
        Dim closeStart = text.IndexOf("</" & name, openTagEnd + 1,
                                      StringComparison.OrdinalIgnoreCase)
        If closeStart < 0 Then Return ""
        Dim closeEnd = text.IndexOf(">"c, closeStart)
        If closeEnd < 0 Then Return ""
        Return text.Substring(openTagEnd + 1, closeStart - openTagEnd - 1)
    End Function
#End Region

#Region "Build HTML"
    Public Function BuildNetscapeHtml(ByVal entries As List(Of VaultEntry)) As String
        Dim root As New FolderNode() With {.Name = ""}
        For Each e In entries
            Dim folder = If(String.IsNullOrWhiteSpace(e.Folder), "", e.Folder.Trim())
            If folder = "" Then
                root.Bookmarks.Add(e) : Continue For
            End If
            Dim cur = root
            For Each seg In folder.Split("/"c)
                ' Αναζήτηση με case-insensitive αν υπάρχει ήδη
                Dim existing = cur.Children.FirstOrDefault(
                    Function(c) String.Equals(c.Name, seg, StringComparison.OrdinalIgnoreCase))
                If existing Is Nothing Then
                    existing = New FolderNode() With {.Name = seg}
                    cur.Children.Add(existing)
                End If
                cur = existing
            Next
            cur.Bookmarks.Add(e)
        Next

        Dim sb As New System.Text.StringBuilder()
        sb.AppendLine("<!DOCTYPE NETSCAPE-Bookmark-file-1>")
        sb.AppendLine("<!-- This is an automatically generated file." & vbCrLf &
                      "     It will be read and overwritten." & vbCrLf &
                      "     DO NOT EDIT! -->")
        sb.AppendLine("<META HTTP-EQUIV=""Content-Type"" CONTENT=""text/html; charset=UTF-8"">")
        sb.AppendLine("<TITLE>Bookmarks</TITLE>")
        sb.AppendLine("<H1>Bookmarks</H1>")
        sb.AppendLine("<DL><p>")
        EmitFolder(root, sb, 1)
        sb.AppendLine("</DL><p>")
        Return sb.ToString()
    End Function

    Private Function UnixTime(ByVal d As Date) As Long
        Return CLng((d.ToUniversalTime() - New Date(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc)).TotalSeconds)
    End Function

    Private Sub EmitFolder(ByVal node As FolderNode, ByVal sb As System.Text.StringBuilder, ByVal depth As Integer)
        Dim pad = New String(" "c, depth * 4)
        For Each b In node.Bookmarks.OrderBy(Function(x) If(x.Name, ""), StringComparer.OrdinalIgnoreCase)
            Dim href = System.Net.WebUtility.HtmlEncode(If(b.Website, ""))
            Dim title = System.Net.WebUtility.HtmlEncode(If(b.Name, ""))
            If title = "" Then title = href
            sb.AppendLine(pad & "<DT><A HREF=""" & href & """ ADD_DATE=""" & UnixTime(b.DateAdded) & """>" & title & "</A>")
        Next
        For Each c In node.Children.OrderBy(Function(f) f.Name, StringComparer.OrdinalIgnoreCase)
            sb.AppendLine(pad & "<DT><H3 ADD_DATE=""0"" LAST_MODIFIED=""0"">" & System.Net.WebUtility.HtmlEncode(c.Name) & "</H3>")
            sb.AppendLine(pad & "<DL><p>")
            EmitFolder(c, sb, depth + 1)
            sb.AppendLine(pad & "</DL><p>")
        Next
    End Sub

    Private Class FolderNode
        Public Name As String
        Public Children As New List(Of FolderNode)
        Public Bookmarks As New List(Of VaultEntry)
    End Class
#End Region
End Module
