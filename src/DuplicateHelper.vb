''' <summary>
''' Duplicate handling for vault entries. Dedup key = website+username.
''' </summary>
Public Module DuplicateHelper

    Public Function NormalizeKey(website As String, username As String) As String
        Return NormalizeWebsite(website) & "|" & (If(username, "").Trim().ToLowerInvariant())
    End Function

    Private Function NormalizeWebsite(w As String) As String
        w = (If(w, "")).Trim().ToLowerInvariant()
        If w.StartsWith("https://") Then w = w.Substring(8)
        If w.StartsWith("http://") Then w = w.Substring(7)
        If w.StartsWith("www.") Then w = w.Substring(4)
        Return w.TrimEnd("/"c)
    End Function

    ''' <summary>
    ''' Returns the first key match in target, or Nothing. Exclude skips the entry with the same Id,
    ''' so an entry being edited does not match itself.
    ''' </summary>
    Public Function FindDuplicate(target As List(Of VaultEntry), website As String, username As String,
                                  exclude As VaultEntry) As VaultEntry
        Dim k = NormalizeKey(website, username)
        Return target.FirstOrDefault(Function(x) (exclude Is Nothing OrElse x.Id <> exclude.Id) AndAlso
                                                 NormalizeKey(x.Website, x.Username) = k)
    End Function

    ''' <summary>
    ''' Ordinal, case-sensitive comparison in which Nothing and an empty string are equal.
    ''' </summary>
    Private Function StrEq(a As String, b As String) As Boolean
        Return String.Equals(If(a, ""), If(b, ""), StringComparison.Ordinal)
    End Function

    ''' <summary>
    ''' Folder, IsFavorite and DateModified are not compared, so entries differing only there are
    ''' treated as identical and skipped.
    ''' </summary>
    Private Function FieldsEqual(a As VaultEntry, b As VaultEntry) As Boolean
        Return StrEq(a.Name, b.Name) AndAlso StrEq(a.Website, b.Website) AndAlso
               StrEq(a.Username, b.Username) AndAlso StrEq(a.Password, b.Password) AndAlso
               StrEq(a.Notes, b.Notes) AndAlso a.DateAdded = b.DateAdded
    End Function

    ''' <summary>
    ''' Overwrites dst in place; dst keeps its Id and DateAdded.
    ''' </summary>
    Public Sub CopyFields(src As VaultEntry, dst As VaultEntry)
        dst.Name = src.Name : dst.Website = src.Website : dst.Username = src.Username
        dst.Password = src.Password : dst.Notes = src.Notes
        dst.Folder = src.Folder : dst.IsFavorite = src.IsFavorite
        dst.DateModified = src.DateModified
    End Sub

    ''' <summary>
    ''' Only UseNew and Merge write into existing; any other action leaves it unchanged.
    ''' </summary>
    Private Sub ApplyAction(action As DupAction, merged As VaultEntry,
                            existing As VaultEntry, candidate As VaultEntry)
        Select Case action
            Case DupAction.UseNew : CopyFields(candidate, existing)
            Case DupAction.Merge : CopyFields(merged, existing)
        End Select
    End Sub

    ''' <summary>
    ''' The first pass adds, skips or queues each incoming entry, and the second resolves the queued
    ''' conflicts. Additions go into target at once, so a later incoming entry with the same key
    ''' finds them as existing.
    ''' </summary>
    Public Function MergeEntries(incoming As List(Of VaultEntry), target As List(Of VaultEntry),
                                 owner As System.Windows.Forms.Form) As MergeResult
        Dim res As New MergeResult
        Dim conflicts As New List(Of Tuple(Of VaultEntry, VaultEntry))
        For Each n In incoming
            Dim ex = FindDuplicate(target, n.Website, n.Username, Nothing)
            If ex Is Nothing Then
                ' A new VaultEntry is built, so target does not share the incoming object.
                target.Add(New VaultEntry() With {.Name = n.Name, .Website = n.Website,
                           .Username = n.Username, .Password = n.Password, .Notes = n.Notes,
                           .DateAdded = n.DateAdded, .DateModified = n.DateModified,
                           .Folder = n.Folder, .IsFavorite = n.IsFavorite})
                res.Added += 1
                res.AppliedIncoming.Add(n)
            ElseIf FieldsEqual(ex, n) Then
                res.Skipped += 1
                res.AppliedIncoming.Add(n)
            Else
                conflicts.Add(Tuple.Create(ex, n))
            End If
        Next
        If conflicts.Count > 0 Then
            ' Once apply-to-all is ticked, later conflicts reuse the choice without a dialog.
            ' Merge needs a per-entry merged result, so it is never stored.
            Dim applyAllAction As DupAction? = Nothing
            For i = 0 To conflicts.Count - 1
                Dim ex = conflicts(i).Item1, n = conflicts(i).Item2
                Dim action As DupAction
                If applyAllAction.HasValue Then
                    action = applyAllAction.Value
                Else
                    Using dlg As New DuplicateResolveForm(ex, n, conflicts.Count > 1, ex)
                        ' A non-OK close stops resolution. Earlier resolutions and additions stay
                        ' in target.
                        If dlg.ShowDialog(owner) <> System.Windows.Forms.DialogResult.OK Then
                            res.Cancelled = True : Exit For
                        End If
                        action = dlg.Result
                        If dlg.ApplyToAll AndAlso action <> DupAction.Merge Then applyAllAction = action
                        ApplyAction(action, dlg.MergedEntry, ex, n)
                    End Using
                End If
                ' A remembered choice is never Merge, so no merged entry is passed.
                If applyAllAction.HasValue AndAlso action = applyAllAction.Value Then
                    ApplyAction(action, Nothing, ex, n)
                End If
                res.AppliedIncoming.Add(n)
            Next
            ' Counts every conflict, whatever action was chosen, and stays zero after a cancel.
            If Not res.Cancelled Then res.Merged = conflicts.Count
        End If
        Return res
    End Function

    ''' <summary>
    ''' Joins only the non-zero counters with commas; if all are zero, a fixed no-changes message is
    ''' returned.
    ''' </summary>
    Public Function ReportText(res As MergeResult) As String
        Dim parts As New List(Of String)
        If res.Added > 0 Then parts.Add($"προστέθηκαν {res.Added} νέες εγγραφές")
        If res.Merged > 0 Then parts.Add($"συγχωνεύτηκαν {res.Merged} υπάρχουσες")
        If res.Skipped > 0 Then parts.Add($"παραλείφθηκαν {res.Skipped} πανομοιότυπα (δεν έγιναν αλλαγές)")
        If parts.Count = 0 Then Return "Δεν έγιναν αλλαγές."
        Return $"Ολοκληρώθηκε: {String.Join(", ", parts)}."
    End Function

End Module
