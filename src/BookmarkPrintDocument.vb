Imports System.Drawing.Printing
''' <summary> Εκτυπώνει εγγραφές οργανωμένες σε φακέλους, σαν πραγματικοί σελιδοδείκτες. </summary>
Public Class BookmarkPrintDocument
    Inherits PrintDocument

    Private ReadOnly _entries As List(Of VaultEntry)
    ''' <summary>
    ''' A flat sequence of folder headers, each followed by its entries. It is built once in the
    ''' constructor, and printing walks this list rather than _entries.
    ''' </summary>
    Private ReadOnly _items As New List(Of PrintItem)
    ''' <summary>
    ''' Position in _items of the next item to draw. It persists across pages and is reset by
    ''' BeginPrint.
    ''' </summary>
    Private _index As Integer = 0
    Private _pageNumber As Integer = 0

    Public Sub New(entries As List(Of VaultEntry))
        _entries = entries
        BuildItems()

        AddHandler PrintPage, AddressOf PrintPage_Handler
        AddHandler BeginPrint, Sub()
                                   _index = 0
                                   _pageNumber = 0
                               End Sub
        DocumentName = "fenriZa — Σελιδοδείκτες"
        DefaultPageSettings.Landscape = True
    End Sub

#Region "Build"

    Private Sub BuildItems()
        ' Ομαδοποιεί εγγραφές ανά φάκελο (case-insensitive), φάκελοι αλφαβητικά.
        ' Ταξινόμηση εγγραφών κατά όνομα.
        Const rootKey = "___root___"
        ' Null, empty or whitespace folders share one group. Grouping ignores case, so "Work" and
        ' "work" merge under the spelling met first.
        Dim groups = _entries.GroupBy(Function(e) If(String.IsNullOrWhiteSpace(e.Folder), rootKey, e.Folder),
                                      StringComparer.OrdinalIgnoreCase)

        ' Folders are ordered by key, so the folderless group sorts by its internal key rather
        ' than by its displayed label.
        For Each group In groups.OrderBy(Function(g) g.Key, StringComparer.OrdinalIgnoreCase)
            Dim folderName = If(group.Key = rootKey, "Χωρίς φάκελο", group.Key)
            _items.Add(New PrintItem(folderName))
            ' Within a folder, entries are sorted by name, ignoring case.
            For Each entry In group.OrderBy(Function(x) x.Name, StringComparer.OrdinalIgnoreCase)
                _items.Add(New PrintItem(entry))
            Next
        Next
    End Sub

    Private Enum ItemKind
        Folder
        Entry
    End Enum

    ''' <summary>
    ''' One output row. Kind decides whether FolderName or Entry is the field that was set.
    ''' </summary>
    Private Class PrintItem
        Public Kind As ItemKind
        Public FolderName As String
        Public Entry As VaultEntry

        Public Sub New(folderName As String)
            Kind = ItemKind.Folder
            Me.FolderName = folderName
        End Sub

        Public Sub New(entry As VaultEntry)
            Kind = ItemKind.Entry
            Me.Entry = entry
        End Sub
    End Class

#End Region

#Region "Render"

    Private Sub PrintPage_Handler(sender As Object, e As PrintPageEventArgs)
        Dim g = e.Graphics
        With e.MarginBounds
            Dim left = .Left
            Dim y = .Top
            Dim width = .Width
            Dim bottom = .Bottom

            ' Βασικές γραμματοσειρές
            Dim fntTitle = New Font("Segoe UI", 16, FontStyle.Bold)
            Dim fntSub = New Font("Segoe UI", 9)
            Dim fntFolder = New Font("Segoe UI", 11, FontStyle.Bold)
            Dim fntName = New Font("Segoe UI", 9.5, FontStyle.Bold)
            Dim fntDetail = New Font("Segoe UI", 8.5)

            ' Αριθμός σελίδας στο κάτω μέρος
            _pageNumber += 1
            g.DrawString($"Σελίδα {_pageNumber}", New Font("Segoe UI", 8.5),
                         Brushes.Gray, left, e.PageBounds.Bottom - 28)

            ' ── Κεφαλίδα αναφοράς ────────────────────────────────────────────
            y = .Top
            g.DrawString("fenriZa — Σελιδοδείκτες", fntTitle, Brushes.Black, left, y)
            y += 26
            g.DrawString($"Ημερομηνία εκτύπωσης: {Date.Now:dd/MM/yyyy HH:mm} · Σύνολο εγγραφών: {_entries.Count}",
                         fntSub, Brushes.Gray, left, y)
            y += 18

            Dim detailLineH As Single = fntDetail.GetHeight(g) + 2
            ' The height of the header band: font height plus 8, with the shaded rectangle 2 units
            ' shorter.
            Dim folderH As Single = fntFolder.GetHeight(g) + 8

            Dim pen = New Pen(Color.FromArgb(200, 200, 200))

            ' ── Σελιδοδείκτες ────────────────────────────────────────────────
            While _index < _items.Count
                Dim item = _items(_index)

                If item.Kind = ItemKind.Folder Then
                    ' Adds a 10-unit gap above every folder except the first item. On a new page y
                    ' starts again from the top.
                    If _index > 0 Then y += 10
                    ' Αν μετά τον φάκελο δεν χωράνε ούτε ο φάκελος μαζί με ΕΝΑ ζευγάρι γραμμών εγγραφής,
                    ' μεταφέρουμε τον φάκελο στην επόμενη σελίδα.
                    Dim reserve = folderH
                    ' Keeps a header with its first entry by reserving room for two detail lines
                    ' after it. For example, folderH 28 and detailLineH 16 need 60 units free.
                    If _index + 1 < _items.Count AndAlso _items(_index + 1).Kind = ItemKind.Entry Then
                        reserve += detailLineH * 2
                    End If
                    ' Returns without advancing _index, so the header is drawn on the next page
                    ' instead of alone at the bottom.
                    If y + reserve > bottom Then
                        e.HasMorePages = True
                        Return
                    End If

                    ' Φόντο για τον φάκελο
                    Using folderBrush As New SolidBrush(Color.FromArgb(235, 240, 248))
                        g.FillRectangle(folderBrush, left, y, width, folderH - 2)
                    End Using
                    g.DrawString(item.FolderName, fntFolder, Brushes.Black,
                                 left + 6, y + 2)
                    y += folderH
                    _index += 1
                    Continue While
                End If

                ' Εγγραφή: όνομα + ιστοσελίδα/όνομα χρήστη
                Dim entry = item.Entry
                ' A null name prints a placeholder. Name lines are indented 6 on each side.
                Dim nameLines = EntryPrintDocument.WrapLines(g, If(entry.Name, "(χωρίς όνομα)"), fntName, width - 12)
                ' The separator appears only when both parts are present. For example, "a.com" and
                ' "bob" give "a.com   ·   bob", while a missing part leaves only the other.
                Dim detailText As String = entry.Website & If(String.IsNullOrEmpty(entry.Website) OrElse String.IsNullOrEmpty(entry.Username), "", "   ·   ") & entry.Username
                Dim detailLines = EntryPrintDocument.WrapLines(g, detailText, fntDetail, width - 12)
                ' Both blocks step by detailLineH, so entryH is the total line count times that
                ' step.
                Dim nameH As Single = nameLines.Length * detailLineH
                Dim detailH As Single = detailLines.Length * detailLineH
                Dim entryH = nameH + detailH

                ' An entry is kept whole and moves to the next page with _index unchanged.
                If y + entryH > bottom Then
                    e.HasMorePages = True
                    Return
                End If

                ' Όνομα (έντονο)
                Dim xIndent As Integer = left + 6
                Dim ly As Integer = y
                For Each line In nameLines
                    g.DrawString(line, fntName, Brushes.Black, xIndent, ly)
                    ly += detailLineH
                Next
                ' Ιστοσελίδα + Όνομα χρήστης (μικρά)
                For Each line In detailLines
                    g.DrawString(line, fntDetail, Brushes.Gray, xIndent, ly)
                    ly += detailLineH
                Next
                g.DrawLine(pen, left, y + entryH - 1, left + width, y + entryH - 1)
                ' Leaves 8 units of space after each entry's separator line.
                y += entryH + 8
                _index += 1
            End While

            e.HasMorePages = False
        End With
    End Sub

#End Region

End Class
