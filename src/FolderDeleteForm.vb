''' <summary>
''' The caller reads both the dialog result and DeleteMode. Yes goes with 1 and No goes with 2.
''' Cancel leaves DeleteMode at 0.
''' </summary>
Public Class FolderDeleteForm

    ''' <summary>
    ''' Τι διάλεξε ο χρήστης: 1 = φάκελος + εγγραφές, 2 = μόνο φάκελος.
    ''' Μηδέν σημαίνει ακυρώθηκε.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property DeleteMode As Integer = 0   ' 0=cancelled, 1=folder+entries, 2=folder only

    Private Sub FolderDeleteForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The form gets a clone of the shared application icon, not the shared instance itself.
        Me.Icon = DirectCast(MainForm.AppIcon.Clone(), Icon)
        ThemeManager.Apply(Me)
        ControlHoverHelper.ApplyHover(Me)
    End Sub

    Private Sub btnFull_Click(sender As Object, e As EventArgs) Handles btnFull.Click
        DeleteMode = 1
        Me.DialogResult = DialogResult.Yes
        Close()
    End Sub

    Private Sub btnFolderOnly_Click(sender As Object, e As EventArgs) Handles btnFolderOnly.Click
        DeleteMode = 2
        Me.DialogResult = DialogResult.No
        Close()
    End Sub

    ''' <summary>
    ''' DeleteMode is not touched here, so it stays 0. The same holds when the dialog is closed with
    ''' Esc through CancelButton or with the title bar.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Close()
    End Sub

End Class
