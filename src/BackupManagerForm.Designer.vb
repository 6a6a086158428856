<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class BackupManagerForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        lblInfo = New Label()
        _lstBackups = New ListBox()
        _lblStatus = New Label()
        _btnCreate = New Button()
        _btnView = New Button()
        _btnRestore = New Button()
        _btnClose = New Button()
        SuspendLayout()
        ' 
        ' lblInfo
        ' 
        lblInfo.AutoSize = True
        lblInfo.Font = New Font("Segoe UI", 9F, FontStyle.Bold)
        lblInfo.Location = New Point(12, 12)
        lblInfo.Name = "lblInfo"
        lblInfo.Size = New Size(30, 15)
        lblInfo.TabIndex = 0
        lblInfo.Text = "Επιλέξτε ένα αντίγραφο ασφαλείας:"
        ' 
        ' _lstBackups
        ' 
        _lstBackups.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        _lstBackups.Font = New Font("Consolas", 10F)
        _lstBackups.FormattingEnabled = True
        _lstBackups.ItemHeight = 16
        _lstBackups.Location = New Point(12, 38)
        _lstBackups.Name = "_lstBackups"
        _lstBackups.Size = New Size(536, 270)
        _lstBackups.TabIndex = 1
        ' 
        ' _lblStatus
        ' 
        _lblStatus.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        _lblStatus.AutoSize = True
        _lblStatus.ForeColor = Color.FromArgb(CByte(90), CByte(90), CByte(90))
        _lblStatus.Location = New Point(12, 318)
        _lblStatus.Name = "_lblStatus"
        _lblStatus.Size = New Size(10, 15)
        _lblStatus.TabIndex = 2
        _lblStatus.Text = ""
        ' 
        ' _btnCreate
        ' 
        _btnCreate.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        _btnCreate.Location = New Point(12, 350)
        _btnCreate.Name = "_btnCreate"
        _btnCreate.Size = New Size(150, 30)
        _btnCreate.TabIndex = 3
        _btnCreate.Text = "Δημιουργία αντιγράφου"
        _btnCreate.UseVisualStyleBackColor = True
        ' 
        ' _btnView
        ' 
        _btnView.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        _btnView.Location = New Point(168, 350)
        _btnView.Name = "_btnView"
        _btnView.Size = New Size(130, 30)
        _btnView.TabIndex = 4
        _btnView.Text = "Προβολή θόλου"
        _btnView.UseVisualStyleBackColor = True
        ' 
        ' _btnRestore
        ' 
        _btnRestore.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        _btnRestore.Location = New Point(304, 350)
        _btnRestore.Name = "_btnRestore"
        _btnRestore.Size = New Size(110, 30)
        _btnRestore.TabIndex = 5
        _btnRestore.Text = "Επαναφορά"
        _btnRestore.UseVisualStyleBackColor = True
        ' 
        ' _btnClose
        ' 
        _btnClose.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        _btnClose.DialogResult = DialogResult.Cancel
        _btnClose.Location = New Point(420, 350)
        _btnClose.Name = "_btnClose"
        _btnClose.Size = New Size(110, 30)
        _btnClose.TabIndex = 6
        _btnClose.Text = "Κλείσιμο"
        _btnClose.UseVisualStyleBackColor = True
        ' 
        ' BackupManagerForm
        ' 
        CancelButton = _btnClose
        ClientSize = New Size(560, 392)
        Controls.Add(_btnClose)
        Controls.Add(_btnRestore)
        Controls.Add(_btnView)
        Controls.Add(_btnCreate)
        Controls.Add(_lblStatus)
        Controls.Add(_lstBackups)
        Controls.Add(lblInfo)
        MaximizeBox = False
        MinimizeBox = False
        MinimumSize = New Size(420, 300)
        Name = "BackupManagerForm"
        StartPosition = FormStartPosition.CenterParent
        Text = "Αντίγραφα ασφαλείας"
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents lblInfo As Label
    Friend WithEvents _lstBackups As ListBox
    Friend WithEvents _lblStatus As Label
    Friend WithEvents _btnCreate As Button
    Friend WithEvents _btnView As Button
    Friend WithEvents _btnRestore As Button
    Friend WithEvents _btnClose As Button
End Class
