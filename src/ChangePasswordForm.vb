''' <summary>
''' Dialog that collects the current and new master password and exposes them through read-only
''' properties; it checks only the shape of the input and never compares CurrentPassword against the
''' vault.
''' </summary>
Public NotInheritable Class ChangePasswordForm
    Public ReadOnly Property CurrentPassword As String
        Get
            Return _txtCurrent.Text
        End Get
    End Property

    Public ReadOnly Property NewPassword As String
        Get
            Return _txtNew.Text
        End Get
    End Property

    Private Sub ChangePasswordForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Icon = DirectCast(MainForm.AppIcon.Clone(), Icon)
        ThemeManager.Apply(Me)
        ControlHoverHelper.ApplyHover(Me)
    End Sub

    ''' <summary>
    ''' Only when every check passes does btnOK set DialogResult.OK and close the dialog; each failed
    ''' check keeps it open and moves focus to the offending box. Checks run
    ''' in order: current not empty, new at least 4 characters ("abc" fails, "abcd" passes),
    ''' confirmation equal to new.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        If _txtCurrent.Text = "" Then
            MessageBox.Show("Εισάγετε τον τρέχοντα κωδικό.", "Ειδοποίηση",
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
            DialogResult = DialogResult.None
            _txtCurrent.Focus()
            Return
        End If

        If _txtNew.Text.Length < 4 Then
            MessageBox.Show("Ο νέος κωδικός πρέπει να έχει τουλάχιστον 4 χαρακτήρες.", "Ειδοποίηση",
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
            DialogResult = DialogResult.None
            _txtNew.Focus()
            Return
        End If

        If _txtConfirm.Text <> _txtNew.Text Then
            MessageBox.Show("Η επιβεβαίωση δεν ταιριάζει με τον νέο κωδικό.", "Ειδοποίηση",
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            DialogResult = DialogResult.None
            _txtConfirm.Focus()
            Return
        End If
        DialogResult = DialogResult.OK
    End Sub
End Class
