Imports System.Drawing
Imports System.Windows.Forms

Public Class RestoreForm
    ''' <summary>
    ''' Backup paths in the same order as the list box items, so item i shows entry i;
    ''' SelectedBackup relies on that alignment.
    ''' </summary>
    Private _backups As List(Of String)

    Public ReadOnly Property SelectedBackup As String
        Get
            ' No selection, including an empty list, yields Nothing.
            If Me._lstBackups.SelectedIndex < 0 Then Return Nothing
            Return Me._backups(Me._lstBackups.SelectedIndex)
        End Get
    End Property

    Public Sub New()
        Me.InitializeComponent()
        ' An empty list lets Load and SelectedBackup still work when no paths were given.
        Me._backups = New List(Of String)
    End Sub

    Public Sub New(backups As List(Of String))
        Me.InitializeComponent()
        Me._backups = backups
    End Sub

    Private Sub RestoreForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Icon = CType(MainForm.AppIcon.Clone(), Icon)
        ThemeManager.Apply(Me)
        ControlHoverHelper.ApplyHover(Me)

        For Each path In Me._backups
            Me._lstBackups.Items.Add(BackupService.BackupDisplayName(path))
        Next

        ' Preselects the first entry so that accepting straight away restores it.
        If Me._backups.Count > 0 Then
            Me._lstBackups.SelectedIndex = 0
        End If

        Me._lblStatus.Text = "Παραμένουν " & Me._backups.Count & " αντίγραφα ασφαλείας."
    End Sub
End Class
