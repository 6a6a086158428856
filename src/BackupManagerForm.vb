Imports System.Security.Cryptography

Public Class BackupManagerForm

    ''' <summary>
    ''' Holds full backup paths in the same order as the list box items. SelectedPath depends on
    ''' this index match, so RefreshList always rebuilds both together.
    ''' </summary>
    Private _backups As List(Of String)

    Private Sub BackupManagerForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Gives this form its own copy of the shared application icon rather than the shared
        ' instance itself.
        Me.Icon = CType(MainForm.AppIcon.Clone(), Icon)
        ThemeManager.Apply(Me)
        ControlHoverHelper.ApplyHover(Me)
        RefreshList()
    End Sub

    Private Sub RefreshList()
        _backups = BackupService.ListBackups()
        _lstBackups.Items.Clear()
        For Each path In _backups
            _lstBackups.Items.Add(BackupService.BackupDisplayName(path))
        Next
        ' Preselects the first backup so View and Restore work without a click. With no backups,
        ' the index stays -1 and SelectedPath returns Nothing.
        If _backups.Count > 0 Then _lstBackups.SelectedIndex = 0
        _lblStatus.Text = "Παραμένουν " & _backups.Count & " αντίγραφα ασφαλείας."
    End Sub

    Private Function SelectedPath() As String
        ' Guards against an empty list or an index that no longer matches _backups.
        If _lstBackups.SelectedIndex < 0 OrElse _lstBackups.SelectedIndex >= _backups.Count Then Return Nothing
        Return _backups(_lstBackups.SelectedIndex)
    End Function

    ''' <summary>
    ''' Προτρέπει για τον κύριο κωδικό και επικυρώνει ότι ανοίγει το αντίγραφο.
    ''' Επιστρέφει τον κωδικό αν ΕΠΙΤΥΧΕ το άνοιγμα, αλλιώς Nothing. Δίνει
    ''' έως 3 προσπάθειες πριν αποτύχει.
    ''' </summary>
    Private Function PromptBackupPassword(path As String) As String
        ' Cancelling the prompt ends the loop at once with Nothing. A CryptographicException
        ' counts as a wrong password, while any other exception also ends at once. With three
        ' wrong passwords, the user sees "try again" after attempts 1 and 2, and then only the
        ' final message after attempt 3.
        For attempt = 1 To 3
            Using dlg As New PasswordPromptForm("Πληκτρολογήστε τον κύριο κωδικό του θόλου που θα προβληθεί/επαναφερθεί:", "Κύριος κωδικός αντιγράφου")
                If dlg.ShowDialog(Me) <> DialogResult.OK Then Return Nothing
                Try
                    ' The loaded vault is thrown away; the call only proves that this password
                    ' opens this backup.
                    VaultService.LoadVault(dlg.Password, path)
                    Return dlg.Password
                Catch ex As CryptographicException
                    If attempt < 3 Then MessageBox.Show("Λάθος κύριος κωδικός. Δοκιμάστε ξανά.", "Κύριος κωδικός", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Catch ex As Exception
                    MessageBox.Show("Σφάλμα ελέγχου αντιγράφου: " & ex.Message, "Σφάλμα", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return Nothing
                End Try
            End Using
        Next
        MessageBox.Show("Δεν δόθηκε σωστός κύριος κωδικός.", "Κύριος κωδικός", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Return Nothing
    End Function

    Private Sub _btnCreate_Click(sender As Object, e As EventArgs) Handles _btnCreate.Click
        Dim created = BackupService.CreateBackup()
        If created Is Nothing Then
            MessageBox.Show("Δεν ήταν δυνατή η δημιουργία αντιγράφου ασφαλείας.", "Αντίγραφα ασφαλείας", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If
        RefreshList()
        MessageBox.Show("Δημιουργήθηκε αντίγραφο ασφαλείας:" & vbCrLf & created, "Αντίγραφα ασφαλείας", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub _btnView_Click(sender As Object, e As EventArgs) Handles _btnView.Click
        Dim path = SelectedPath()
        If path Is Nothing Then
            MessageBox.Show("Επιλέξτε πρώτα ένα αντίγραφο.", "Προβολή θόλου", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        Dim pw = PromptBackupPassword(path)
        If pw Is Nothing Then Return
        Try
            ' The vault is loaded a second time here, since PromptBackupPassword only validates
            ' and does not return it.
            Dim vault = VaultService.LoadVault(pw, path)
            Using viewer As New VaultViewerForm(vault, path, pw)
                ' Passes the owner's callbacks through unchanged, so the viewer can copy entries
                ' into the current vault and see its folders. They are Nothing if the owner never
                ' set them.
                viewer.CopyToVault = CopyToVault
                viewer.CurrentFolders = CurrentFolders
                ' A restore runs only if the viewer closed with OK and flagged RestoreRequested.
                ' It then reuses the already verified password, with no second prompt.
                If viewer.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK AndAlso viewer.RestoreRequested Then
                    DoRestore(path, pw)
                End If
            End Using
        Catch ex As Exception
            MessageBox.Show("Δεν ήταν δυνατή η προβολή του θόλου: " & ex.Message, "Προβολή θόλου", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub _btnRestore_Click(sender As Object, e As EventArgs) Handles _btnRestore.Click
        Dim path = SelectedPath()
        If path Is Nothing Then
            MessageBox.Show("Επιλέξτε πρώτα ένα αντίγραφο.", "Επαναφορά", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        ' The confirmation comes before the password prompt, so declining uses none of the three
        ' attempts.
        If MessageBox.Show("Η επαναφορά θα αντικαταστήσει τον τρέχοντα θόλο με το αντίγραφο της " & BackupService.BackupDisplayName(path) & ". Συνέχεια;", "Επαναφορά", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) <> DialogResult.Yes Then Return
        Dim pw = PromptBackupPassword(path)
        If pw Is Nothing Then Return
        DoRestore(path, pw)
    End Sub

    Private Sub DoRestore(path As String, pw As String)
        ' RestoreBackup receives only the path. The password is not used for the restore itself
        ' and is only handed back through RestorePassword.
        If Not BackupService.RestoreBackup(path) Then
            MessageBox.Show("Η επαναφορά απέτυχε.", "Επαναφορά", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If
        ' These results are set only after a successful restore and just before closing with OK,
        ' so the caller should read them only when ShowDialog returns OK.
        Me.SelectedBackupPath = path
        Me.RestorePassword = pw
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Hidden serialization keeps the designer from writing these runtime-only values into
    ''' InitializeComponent.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property SelectedBackupPath As String
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property RestorePassword As String
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property CopyToVault As Func(Of List(Of VaultEntry), MergeResult)
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property CurrentFolders As Func(Of List(Of String))
End Class
