Imports System.Drawing.Printing

''' <summary> Εκτυπώνει τις εγγραφές ως πίνακα σε Landscape. </summary>
Public Class EntryPrintDocument
    Inherits PrintDocument

    ''' <summary>
    ''' Held by reference and read on every page. Row numbers are positions in this list.
    ''' </summary>
    Private ReadOnly _entries As List(Of VaultEntry)
    ''' <summary>
    ''' Index of the next entry to draw. It persists across PrintPage calls so that each page
    ''' resumes where the previous one stopped.
    ''' </summary>
    Private _rowIndex As Integer = 0
    Private _pageNumber As Integer = 0

    Public Sub New(entries As List(Of VaultEntry))
        _entries = entries
        AddHandler PrintPage, AddressOf PrintPage_Handler
        ' Resets the page state at the start of each print job. Without it, printing the same
        ' document a second time (for example after a preview) would start past the last row.
        AddHandler BeginPrint, Sub()
                                   _rowIndex = 0
                                   _pageNumber = 0
                               End Sub
        DocumentName = "fenriZa — Εγγραφές"
        ' Landscape για περισσότερο χώρο στον πίνακα
        DefaultPageSettings.Landscape = True
    End Sub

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
            Dim fntHead = New Font("Segoe UI", 9, FontStyle.Bold)
            Dim fntCell = New Font("Segoe UI", 8.5)

            ' Αριθμός σελίδας στο κάτω μέρος
            _pageNumber += 1
            ' Counted once per PrintPage call and drawn 28 units above the physical page bottom,
            ' outside the margin area used by the table.
            g.DrawString($"Σελίδα {_pageNumber}", New Font("Segoe UI", 8.5),
                         Brushes.Gray, left, e.PageBounds.Bottom - 28)

            ' ── Κεφαλίδα αναφοράς ────────────────────────────────────────────
            y = .Top
            g.DrawString("fenriZa — Κωδικοί", fntTitle, Brushes.Black, left, y)
            y += 26
            ' The title and subtitle repeat on every page, and the count is always the whole list
            ' rather than the rows on this page.
            g.DrawString($"Ημερομηνία εκτύπωσης: {Date.Now:dd/MM/yyyy HH:mm} · Σύνολο εγγραφών: {_entries.Count}",
                         fntSub, Brushes.Gray, left, y)
            y += 18

            ' ── Ορισμός στηλών ───────────────────────────────────────────────
            ' Αναλογία πλάτους ανά στήλη (σύνολο = 1.0)
            Dim colRatios = {0.05, 0.11, 0.29, 0.14, 0.11, 0.22, 0.08}
            Dim headers = {"Α/Α", "Όνομα", "Ιστοσελίδα",
                           "Όνομα χρήστη", "Κωδικός", "Σημειώσεις", "Ημερομηνία"}

            ' Υπολογισμός absolute x-θέσεων
            Dim colX As New List(Of Single)
            Dim cx As Single = left
            For Each ratio In colRatios
                colX.Add(cx)
                cx += CSng(width * ratio)
            Next
            ' Start of the last column plus its width, which ends at about left+width. Used as the
            ' right end of every separator line.
            Dim tableRight = colX(colX.Count - 1) + CSng(width * colRatios(colRatios.Length - 1))

            ' ── Γραμμή επικεφαλίδων ──────────────────────────────────────────
            Dim pen = New Pen(Color.FromArgb(200, 200, 200))
            Dim headerH As Single = 22
            For i = 0 To headers.Length - 1
                g.DrawString(headers(i), fntHead, Brushes.Black, colX(i) + 4, y + 2)
            Next
            g.DrawLine(pen, left, y + headerH - 2, tableRight, y + headerH - 2)
            y += headerH

            ' Each wrapped line advances by the cell font height plus 3 units of spacing.
            Dim lineH As Single = fntCell.GetHeight(g) + 3

            ' ── Γραμμές δεδομένων ────────────────────────────────────────────
            While _rowIndex < _entries.Count
                Dim entry = _entries(_rowIndex)
                Dim cells = {
                    (_rowIndex + 1).ToString(),
                    entry.Name,
                    entry.Website,
                    entry.Username,
                    entry.Password,
                    ShortText(entry.Notes),
                    entry.DateAdded.ToShortDateString()
                }

                ' Υπολογισμός ύψους γραμμής (wrapping πολύγραμμου κειμένου)
                Dim maxLines As Integer = 1
                Dim cellLines(6) As Single
                For i = 0 To 6
                    Dim cw = CSng(width * colRatios(i))
                    Dim wrapped = WrapLines(g, cells(i), fntCell, cw)
                    cellLines(i) = wrapped.Length * lineH
                    If wrapped.Length > maxLines Then maxLines = wrapped.Length
                Next
                ' The row is as tall as its most-wrapped cell. For example, a website that wraps
                ' to 3 lines gives rowH = 3 × lineH, even when the other cells take one line.
                Dim rowH = maxLines * lineH

                ' Αν δεν χωρεί η γραμμή, αλλαγή σελίδας
                If y + rowH > bottom Then
                    e.HasMorePages = True
                    Return
                End If

                ' Ζωγραφίζει κάθε κελί
                For i = 0 To 6
                    Dim cw = CSng(width * colRatios(i))
                    ' Wrapping again with the same inputs yields the same lines that were measured
                    ' above, so the drawing matches rowH.
                    Dim wrapped = WrapLines(g, cells(i), fntCell, cw)
                    For lineIdx = 0 To wrapped.Length - 1
                        g.DrawString(wrapped(lineIdx), fntCell, Brushes.Black,
                                     colX(i) + 4, y + lineIdx * lineH + 1)
                    Next
                Next

                ' Οριζόντια γραμμή ανά εγγραφή
                g.DrawLine(pen, left, y + rowH - 1, tableRight, y + rowH - 1)
                y += rowH
                _rowIndex += 1
            End While

            ' Τέλεση εκτύπωσης (όλες οι εγγραφές)
            e.HasMorePages = False
        End With
    End Sub

    ''' <summary>Περικόπτει κείμενο μεγαλύτερο από 60 χαρακτήρες.</summary>
    Private Shared Function ShortText(text As String) As String
        If String.IsNullOrEmpty(text) Then Return ""
        ' Null or empty text gives "". For example, 75 characters become the first 60 plus "…", 61
        ' in all.
        Return If(text.Length <= 60, text, text.Substring(0, 60) & "…")
    End Function

    ''' <summary>
    ''' Κόβει κείμενο σε πολλαπλές γραμμές ώστε κάθε γραμμή να χωρά στο πλάτος.
    ''' Διαχειρίζεται λέξεις και σύμβολα χωρίς κενά.
    ''' </summary>
    Public Shared Function WrapLines(g As Graphics, text As String,
                                     font As Font, width As Single) As String()
        ' Always returns at least one line, so even an empty cell counts as one line of height.
        If String.IsNullOrEmpty(text) Then Return {""}
        Dim result As New List(Of String)
        Dim current As String = ""
        ' Splitting on single spaces and line breaks makes runs of them produce empty words, which
        ' are skipped. Multiple spaces and the lines of a note therefore collapse to one space.
        For Each word In text.Split(" "c, ControlChars.Cr, ControlChars.Lf)
            If word = "" Then Continue For
            ' Αν η λέξη δεν χωρά ούτε από μόνη της → χαρακτήρα ανά χαρακτήρα
            If g.MeasureString(word, font).Width > width Then
                If current <> "" Then result.Add(current) : current = ""
                Dim sub_ As String = ""
                For Each ch In word
                    Dim test = sub_ & ch
                    If g.MeasureString(test, font).Width > width Then
                        If sub_ <> "" Then result.Add(sub_)
                        sub_ = ch.ToString()
                    Else
                        sub_ = test
                    End If
                Next
                current = sub_ : Continue For
            End If

            ' Greedy fill: the next word joins the line while the combined width still fits;
            ' otherwise the line is emitted and the word starts a new one.
            Dim test_ = If(current = "", word, current & " " & word)
            If g.MeasureString(test_, font).Width <= width Then
                current = test_
            Else
                If current <> "" Then result.Add(current)
                current = word
            End If
        Next
        If current <> "" Then result.Add(current)
        ' Covers text made only of spaces, where every split word is skipped.
        If result.Count = 0 Then result.Add("")
        Return result.ToArray()
    End Function
End Class
