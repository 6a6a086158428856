Partial Public Class FieldMergeForm

    ''' <summary>Η εγγραφή βάσης (τρέχουσα τιμή στο vault).</summary>
    Private ReadOnly _base As VaultEntry

    ''' <summary>Η εισαχθείσα εγγραφή (άλλη τιμή).</summary>
    Private ReadOnly _other As VaultEntry

    ''' <summary>Το αποτέλεσμα της συγχώνευσης μετά το OK.</summary>
    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property ResultEntry As VaultEntry

    ''' <summary>Χρησιμοποιείται μόνο από τον Σχεδιαστή' do not use.</summary>
    Public Sub New()
        InitializeComponent()
        ' The parameterless constructor gives both fields empty entries so they are never Nothing,
        ' but it skips LoadValues, so every box starts blank.
        _base = New VaultEntry()
        _other = New VaultEntry()
    End Sub

    ''' <summary>Κανονικός κατασκευαστής.</summary>
    ''' <param name="baseEntry">Πραγματική εγγραφή στο vault.</param>
    ''' <param name="otherEntry">Η τιμή που έφερε το αρχείο εισαγωγής.</param>
    Public Sub New(baseEntry As VaultEntry, otherEntry As VaultEntry)
        InitializeComponent()
        _base = baseEntry
        _other = otherEntry
        ' LoadValues must run after InitializeComponent, because it writes into the text boxes
        ' that InitializeComponent creates.
        LoadValues()
    End Sub

    Private Sub FieldMergeForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Clone returns Object, so the result is cast back to Icon.
        Icon = CType(MainForm.AppIcon.Clone(), Icon)
        ThemeManager.Apply(Me)
        ControlHoverHelper.ApplyHover(Me)
    End Sub

    '----------------------------------------------------------------------
    ' Βοηθητικές μέθοδοι
    '----------------------------------------------------------------------
    Private Sub _chkShow_CheckedChanged(sender As Object, e As EventArgs) Handles _chkShow.CheckedChanged
        ' The flag is inverted: ticking the box turns masking off, and unticking it masks the
        ' password again.
        _txtPassword.UseSystemPasswordChar = Not _chkShow.Checked
    End Sub

    ''' <summary>Φόρτωση τιμών στα πάνω πεδία και αντιγραφή στο κάτω τελικό.</summary>
    Private Sub LoadValues()
        ' The top rows are read-only copies of both entries for side-by-side comparison, while the
        ' editable final boxes below start from the base entry.
        _curName.Text = _base.Name
        _othName.Text = _other.Name
        _curWebsite.Text = _base.Website
        _othWebsite.Text = _other.Website
        _curUsername.Text = _base.Username
        _othUsername.Text = _other.Username
        _curPassword.Text = _base.Password
        _othPassword.Text = _other.Password
        _curNotes.Text = _base.Notes
        _othNotes.Text = _other.Notes
        '
        _txtName.Text = _base.Name
        _txtWebsite.Text = _base.Website
        _txtUsername.Text = _base.Username
        _txtPassword.Text = _base.Password
        _txtNotes.Text = _base.Notes
    End Sub

    '--- Κουμπιά ---
    Private Sub btnCopy_Click(sender As Object, e As EventArgs) Handles btnCopy.Click
        ' Every final field, notes included, is replaced with the imported value, discarding any
        ' edits the user made.
        _txtName.Text = _other.Name
        _txtWebsite.Text = _other.Website
        _txtUsername.Text = _other.Username
        _txtPassword.Text = _other.Password
        _txtNotes.Text = _other.Notes
    End Sub

    Private Sub btnMergeNotes_Click(sender As Object, e As EventArgs) Handles btnMergeNotes.Click
        ' The current final notes, possibly edited, are joined with the imported notes; a second
        ' press adds nothing, because the joined text already contains the imported part.
        _txtNotes.Text = CombineNotes(_txtNotes.Text, _othNotes.Text)
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' Name, Website and Username are trimmed, but Password and Notes keep their spacing, and
        ' DateAdded comes from the base entry; ResultEntry is set only here.
        ResultEntry = New VaultEntry() With {
            .Name = _txtName.Text.Trim(),
            .Website = _txtWebsite.Text.Trim(),
            .Username = _txtUsername.Text.Trim(),
            .Password = _txtPassword.Text,
            .Notes = _txtNotes.Text,
            .DateAdded = _base.DateAdded,
            .Folder = _base.Folder,
            .IsFavorite = _base.IsFavorite
        }
    End Sub

    ''' <summary>Συνδυάζει δύο κομμάτια σημειώσεων ΧΩΡΙΣ διπλά εισάγματα.</summary>
    Private Shared Function CombineNotes(a As String, b As String) As String
        ' Nothing counts as empty, and both sides are trimmed before comparing.
        a = If(a, "").Trim()
        b = If(b, "").Trim()
        If a = "" Then Return b
        If b = "" Then Return a
        ' The test is a case-sensitive substring check: "PIN 1234" and "1234" give "PIN 1234".
        If a.Contains(b) Then Return a      ' Το ένα περιέχεται ήδη στο άλλο
        If b.Contains(a) Then Return b
        ' Otherwise the two are joined with a blank line, so "x" and "y" give x, CRLF, CRLF, y.
        Return $"{a}" & vbCrLf & vbCrLf & b     ' Διαφορετικά, ένωση και των δύο
    End Function

End Class
