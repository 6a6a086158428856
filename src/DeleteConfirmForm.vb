Public Class DeleteConfirmForm
    ''' <summary>
    ''' The parameterless constructor leaves this list empty, so Load adds no rows.
    ''' </summary>
    Private _entries As List(Of VaultEntry)

    Public Sub New()
        InitializeComponent()
        _entries = New List(Of VaultEntry)
    End Sub

    Public Sub New(entries As List(Of VaultEntry),
                   Optional title As String = "Επιβεβαίωση διαγραφής",
                   Optional messagePrefix As String = "Πρόκειται να μεταφερθούν στον κάδο ανακύκλωσης ",
                   Optional confirmText As String = "Μεταφορά στον κάδο")
        InitializeComponent()
        _entries = entries
        Me.Text = title
        ' The count follows the prefix directly, so three entries give the prefix followed by "3
        ' εγγραφές:".
        lblMessage.Text = messagePrefix & entries.Count & " εγγραφές:"
        btnDelete.Text = confirmText
    End Sub

    Private Sub DeleteConfirmForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The form gets its own clone of the shared application icon.
        Me.Icon = CType(MainForm.AppIcon.Clone(), Drawing.Icon)
        ThemeManager.Apply(Me)
        ApplyHover(Me)
        For Each entry In _entries
            ' A blank name becomes empty text, and a blank username drops its separator too. Name
            ' "A", website "B" and no username give "A  ·  B".
            Dim nm = If(String.IsNullOrWhiteSpace(entry.Name), "", entry.Name)
            Dim un = If(String.IsNullOrWhiteSpace(entry.Username), "", "  ·  " & entry.Username)
            lstEntries.Items.Add(nm & "  ·  " & entry.Website & un)
        Next
    End Sub
End Class
