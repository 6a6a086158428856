<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LoginForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        lblPrompt = New Label()
        lblPassword = New Label()
        _txtPassword = New TextBox()
        lblConfirm = New Label()
        _txtConfirm = New TextBox()
        btnOK = New Button()
        btnCancel = New Button()
        SuspendLayout()
        ' 
        ' lblPrompt
        ' 
        lblPrompt.Anchor = AnchorStyles.None
        lblPrompt.Location = New Point(12, 9)
        lblPrompt.MaximumSize = New Size(396, 57)
        lblPrompt.Name = "lblPrompt"
        lblPrompt.Size = New Size(396, 57)
        lblPrompt.TabIndex = 0
        lblPrompt.Text = "lblPrompt"
        lblPrompt.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' lblPassword
        ' 
        lblPassword.AutoSize = True
        lblPassword.Location = New Point(12, 74)
        lblPassword.Name = "lblPassword"
        lblPassword.Size = New Size(96, 15)
        lblPassword.TabIndex = 1
        lblPassword.Text = "Κύριος κωδικός:"
        ' 
        ' _txtPassword
        ' 
        _txtPassword.Location = New Point(12, 92)
        _txtPassword.Name = "_txtPassword"
        _txtPassword.Size = New Size(396, 23)
        _txtPassword.TabIndex = 2
        _txtPassword.UseSystemPasswordChar = True
        ' 
        ' lblConfirm
        ' 
        lblConfirm.AutoSize = True
        lblConfirm.Location = New Point(12, 120)
        lblConfirm.Name = "lblConfirm"
        lblConfirm.Size = New Size(131, 15)
        lblConfirm.TabIndex = 3
        lblConfirm.Text = "Επιβεβαίωση κωδικού:"
        ' 
        ' _txtConfirm
        ' 
        _txtConfirm.Location = New Point(12, 138)
        _txtConfirm.Name = "_txtConfirm"
        _txtConfirm.Size = New Size(396, 23)
        _txtConfirm.TabIndex = 4
        _txtConfirm.UseSystemPasswordChar = True
        ' 
        ' btnOK
        ' 
        btnOK.Location = New Point(220, 174)
        btnOK.Name = "btnOK"
        btnOK.Size = New Size(90, 28)
        btnOK.TabIndex = 5
        btnOK.Text = "OK"
        btnOK.UseVisualStyleBackColor = True
        ' 
        ' btnCancel
        ' 
        btnCancel.DialogResult = DialogResult.Cancel
        btnCancel.Location = New Point(318, 174)
        btnCancel.Name = "btnCancel"
        btnCancel.Size = New Size(90, 28)
        btnCancel.TabIndex = 6
        btnCancel.Text = "Ακύρωση"
        btnCancel.UseVisualStyleBackColor = True
        ' 
        ' LoginForm
        ' 
        AcceptButton = btnOK
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        CancelButton = btnCancel
        ClientSize = New Size(420, 217)
        Controls.Add(btnCancel)
        Controls.Add(btnOK)
        Controls.Add(_txtConfirm)
        Controls.Add(lblConfirm)
        Controls.Add(_txtPassword)
        Controls.Add(lblPassword)
        Controls.Add(lblPrompt)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        Name = "LoginForm"
        StartPosition = FormStartPosition.CenterParent
        Text = "Ξεκλείδωμα θόλου"
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents lblPrompt As Label
    Friend WithEvents lblPassword As Label
    Friend WithEvents _txtPassword As TextBox
    Friend WithEvents lblConfirm As Label
    Friend WithEvents _txtConfirm As TextBox
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button

End Class
