Imports System.Text.RegularExpressions

''' <summary>
''' The dialog edits a VaultEntry in place. Its fields are written back only by the OK handler, and
''' only after the website check passes.
''' </summary>
Public Class EntryForm
    Private ReadOnly _entry As VaultEntry
    ''' <summary>
    ''' When the caller passes a list, this is that same list object. Folders that are newly chosen
    ''' in the picker are appended to it, so the caller's list grows too.
    ''' </summary>
    Private ReadOnly _folders As List(Of String)
    ' colour of the password-strength bar
    Private _strengthColor As Color = Color.Transparent

    Public Sub New()
        InitializeComponent()
        _entry = New VaultEntry()
        _folders = New List(Of String)()
    End Sub

    Public Sub New(entry As VaultEntry, Optional folders As List(Of String) = Nothing)
        InitializeComponent()
        _entry = entry
        ' If no folder list is passed, an empty one is used, so the picker and the duplicate check
        ' never see Nothing.
        _folders = If(folders, New List(Of String)())
    End Sub

    Private Sub EntryForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Clone gives this form its own Icon object rather than sharing the application's
        ' instance.
        Icon = CType(MainForm.AppIcon.Clone(), Icon)

        ThemeManager.Apply(Me)
        ControlHoverHelper.ApplyHover(Me, "_pnlStrength", "_lblStrength")
        'new or existing entry?
        Text = If(String.IsNullOrEmpty(_entry.Website),
                  "Νέα εγγραφή",
                  "Επεξεργασία εγγραφής")

        'populate the UI
        _txtName.Text = _entry.Name
        _txtWebsite.Text = _entry.Website
        _txtUsername.Text = _entry.Username
        _txtPassword.Text = _entry.Password
        _txtNotes.Text = _entry.Notes
        _txtFolder.Text = _entry.Folder
        _chkFavorite.Checked = _entry.IsFavorite

        ' Setting the password text raises TextChanged only when the value changes, so this
        ' explicit call also covers an empty password.
        UpdateStrengthBar()
    End Sub

#Region "Controls"

    Private Sub _chkShow_CheckedChanged(sender As Object, e As EventArgs) Handles _chkShow.CheckedChanged
        _txtPassword.UseSystemPasswordChar = Not _chkShow.Checked
    End Sub

    Private Sub _btnGenerate_Click(sender As Object, e As EventArgs) Handles _btnGenerate.Click
        Using g As New GeneratorForm()
            If g.ShowDialog(Me) = DialogResult.OK Then
                _txtPassword.Text = g.GeneratedPassword
                ' The generated password is masked or shown to match the checkbox, as in the
                ' CheckedChanged handler.
                _txtPassword.UseSystemPasswordChar = Not _chkShow.Checked
            End If
        End Using
    End Sub

    Private Sub _btnFolder_Click(sender As Object, e As EventArgs) Handles _btnFolder.Click
        Using fp As New FolderPickerForm(_folders, _txtFolder.Text)
            If fp.ShowDialog(Me) = DialogResult.OK Then
                _txtFolder.Text = fp.SelectedFolder
                ' The duplicate check ignores case, so "Work" is not added when "work" already
                ' exists. An empty selection is never added.
                If fp.SelectedFolder <> "" AndAlso
                       Not _folders.Any(Function(f)
                                            Return String.Equals(f, fp.SelectedFolder, StringComparison.OrdinalIgnoreCase)
                                        End Function) Then
                    _folders.Add(fp.SelectedFolder)
                End If
            End If
        End Using
    End Sub

    ''' <summary>
    ''' The handler sets DialogResult to OK, closing the dialog, only once the entry passes the check.
    ''' </summary>
    Private Sub _btnOk_Click(sender As Object, e As EventArgs) Handles _btnOk.Click
        'validate
        If _txtWebsite.Text.Trim() = "" Then
            MessageBox.Show("Πρέπει να συμπληρώσετε την ιστοσελίδα.", "Ειδοποίηση",
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' No result is set, so the dialog stays open for the user to enter the website.
            DialogResult = DialogResult.None
            _txtWebsite.Focus()
            Return
        End If

        'copy data back into the entry object
        _entry.Name = _txtName.Text.Trim()
        _entry.Website = _txtWebsite.Text.Trim()
        _entry.Username = _txtUsername.Text.Trim()
        ' The password and notes are stored untrimmed, so leading and trailing spaces in them are
        ' kept.
        _entry.Password = _txtPassword.Text
        _entry.Notes = _txtNotes.Text
        _entry.Folder = _txtFolder.Text.Trim()
        _entry.IsFavorite = _chkFavorite.Checked
        _entry.DateModified = DateTime.Now
        DialogResult = DialogResult.OK
    End Sub

#End Region

#Region "Password-strength bar"

    Private Sub _txtPassword_TextChanged(sender As Object, e As EventArgs) Handles _txtPassword.TextChanged
        UpdateStrengthBar()
    End Sub

    ''' <summary>
    ''' The score runs from 0 to 8: up to 4 points for length and 1 for each character class. For
    ''' example, "abc12345" gets 2 (length 8) + 1 (lower) + 1 (digit) = 4, which is orange.
    ''' </summary>
    Private Sub UpdateStrengthBar()
        Dim pw = _txtPassword.Text

        'very simple metric: length + character variety
        Dim score As Integer = 0
        If pw.Length >= 6 Then score += 1
        If pw.Length >= 8 Then score += 1
        If pw.Length >= 12 Then score += 1
        If pw.Length >= 16 Then score += 1
        If Regex.IsMatch(pw, "[a-z]") Then score += 1
        If Regex.IsMatch(pw, "[A-Z]") Then score += 1
        If Regex.IsMatch(pw, "\d") Then score += 1
        ' Any character outside ASCII letters and digits counts here, including Greek letters.
        If Regex.IsMatch(pw, "[^a-zA-Z0-9]") Then score += 1

        'select colour
        Dim txt As String
        ' An empty password is tested before the score, otherwise its score of 0 would show red.
        If pw.Length = 0 Then
            _strengthColor = Color.Transparent
            txt = ""
        ElseIf score <= 2 Then
            _strengthColor = Color.FromArgb(220, 53, 69)      'red
            txt = "Αδύνατος"
        ElseIf score <= 4 Then
            _strengthColor = Color.FromArgb(255, 152, 0)      'orange
            txt = "Μέτριος"
        ElseIf score <= 6 Then
            _strengthColor = Color.FromArgb(255, 193, 7)      'yellow
            txt = "Ισχυρός"
        Else
            _strengthColor = Color.FromArgb(40, 167, 69)      'green
            txt = "Πολύ ισχυρός"
        End If

        _lblStrength.Text = If(txt = "", "", "Ισχύς: " & txt)
        _lblStrength.ForeColor = _strengthColor
        ' Invalidate makes the panel repaint, and the Paint handler reads the colour stored above.
        _pnlStrength.Invalidate()
    End Sub

    ' paint
    Private Sub _pnlStrength_Paint(sender As Object, e As PaintEventArgs) _
        Handles _pnlStrength.Paint

        ' The bar fills the whole panel in the chosen colour. Its width does not depend on the
        ' score, and with Transparent only the background is drawn.
        e.Graphics.Clear(_pnlStrength.BackColor)
        If _strengthColor <> Color.Transparent Then
            Using br As New SolidBrush(_strengthColor)
                e.Graphics.FillRectangle(br, 0, 0, _pnlStrength.Width, _pnlStrength.Height)
            End Using
        End If
    End Sub

#End Region

End Class
