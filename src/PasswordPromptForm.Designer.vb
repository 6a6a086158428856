<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class PasswordPromptForm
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
        lblPrompt = New Label()
        _txtPassword = New TextBox()
        btnOK = New Button()
        btnCancel = New Button()
        SuspendLayout()
        ' 
        ' lblPrompt
        ' 
        lblPrompt.AutoSize = False
        lblPrompt.Font = New Font("Segoe UI", 9F, FontStyle.Bold)
        lblPrompt.Location = New Point(12, 12)
        lblPrompt.Name = "lblPrompt"
        lblPrompt.Size = New Size(440, 20)
        ' 
        ' _txtPassword
        ' 
        _txtPassword.Location = New Point(12, 40)
        _txtPassword.Name = "_txtPassword"
        _txtPassword.Size = New Size(440, 23)
        _txtPassword.TabIndex = 1
        _txtPassword.UseSystemPasswordChar = True
        ' 
        ' btnOK
        ' 
        btnOK.DialogResult = DialogResult.OK
        btnOK.Location = New Point(254, 78)
        btnOK.Name = "btnOK"
        btnOK.Size = New Size(98, 28)
        btnOK.TabIndex = 2
        btnOK.Text = "OK"
        btnOK.UseVisualStyleBackColor = True
        ' 
        ' btnCancel
        ' 
        btnCancel.DialogResult = DialogResult.Cancel
        btnCancel.Location = New Point(358, 78)
        btnCancel.Name = "btnCancel"
        btnCancel.Size = New Size(98, 28)
        btnCancel.TabIndex = 3
        btnCancel.Text = "Ακύρωση"
        btnCancel.UseVisualStyleBackColor = True
        ' 
        ' PasswordPromptForm
        ' 
        AcceptButton = btnOK
        CancelButton = btnCancel
        ClientSize = New Size(464, 130)
        Controls.Add(btnCancel)
        Controls.Add(btnOK)
        Controls.Add(_txtPassword)
        Controls.Add(lblPrompt)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        Name = "PasswordPromptForm"
        StartPosition = FormStartPosition.CenterParent
        Text = "Εισαγωγή κωδικού"
        ResumeLayout(False)
    End Sub

    Friend WithEvents lblPrompt As Label
    Friend WithEvents _txtPassword As TextBox
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button

End Class
