<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ChangePasswordForm
    Inherits System.Windows.Forms.Form

    'Dispose overrides dispose to clean up the component list.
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
        lblCurrent = New Label()
        _txtCurrent = New TextBox()
        lblNew = New Label()
        _txtNew = New TextBox()
        lblConfirm = New Label()
        _txtConfirm = New TextBox()
        btnOK = New Button()
        btnCancel = New Button()
        SuspendLayout()
        ' 
        ' lblPrompt
        ' 
        lblPrompt.Location = New Point(12, 12)
        lblPrompt.Name = "lblPrompt"
        lblPrompt.Size = New Size(396, 30)
        lblPrompt.TabIndex = 0
        lblPrompt.Text = "Εισάγετε τον τρέχοντα κωδικό και τον νέο κωδικό."
        lblPrompt.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' lblCurrent
        ' 
        lblCurrent.AutoSize = True
        lblCurrent.Location = New Point(12, 52)
        lblCurrent.Name = "lblCurrent"
        lblCurrent.Size = New Size(30, 15)
        lblCurrent.TabIndex = 1
        lblCurrent.Text = "Τρέχων κωδικός:"
        ' 
        ' _txtCurrent
        ' 
        _txtCurrent.Location = New Point(12, 70)
        _txtCurrent.Name = "_txtCurrent"
        _txtCurrent.Size = New Size(396, 23)
        _txtCurrent.TabIndex = 2
        _txtCurrent.UseSystemPasswordChar = True
        ' 
        ' lblNew
        ' 
        lblNew.AutoSize = True
        lblNew.Location = New Point(12, 98)
        lblNew.Name = "lblNew"
        lblNew.Size = New Size(30, 15)
        lblNew.TabIndex = 3
        lblNew.Text = "Νέος κωδικός:"
        ' 
        ' _txtNew
        ' 
        _txtNew.Location = New Point(12, 116)
        _txtNew.Name = "_txtNew"
        _txtNew.Size = New Size(396, 23)
        _txtNew.TabIndex = 4
        _txtNew.UseSystemPasswordChar = True
        ' 
        ' lblConfirm
        ' 
        lblConfirm.AutoSize = True
        lblConfirm.Location = New Point(12, 144)
        lblConfirm.Name = "lblConfirm"
        lblConfirm.Size = New Size(30, 15)
        lblConfirm.TabIndex = 5
        lblConfirm.Text = "Επιβεβαίωση νέου κωδικού:"
        ' 
        ' _txtConfirm
        ' 
        _txtConfirm.Location = New Point(12, 162)
        _txtConfirm.Name = "_txtConfirm"
        _txtConfirm.Size = New Size(396, 23)
        _txtConfirm.TabIndex = 6
        _txtConfirm.UseSystemPasswordChar = True
        ' 
        ' btnOK
        ' 
        btnOK.Location = New Point(220, 198)
        btnOK.Name = "btnOK"
        btnOK.Size = New Size(90, 28)
        btnOK.TabIndex = 7
        btnOK.Text = "OK"
        btnOK.UseVisualStyleBackColor = True
        ' 
        ' btnCancel
        ' 
        btnCancel.DialogResult = DialogResult.Cancel
        btnCancel.Location = New Point(318, 198)
        btnCancel.Name = "btnCancel"
        btnCancel.Size = New Size(90, 28)
        btnCancel.TabIndex = 8
        btnCancel.Text = "Ακύρωση"
        btnCancel.UseVisualStyleBackColor = True
        ' 
        ' ChangePasswordForm
        ' 
        AcceptButton = btnOK
        AutoScaleMode = AutoScaleMode.Font
        CancelButton = btnCancel
        ClientSize = New Size(420, 238)
        Controls.Add(btnCancel)
        Controls.Add(btnOK)
        Controls.Add(_txtConfirm)
        Controls.Add(lblConfirm)
        Controls.Add(_txtNew)
        Controls.Add(lblNew)
        Controls.Add(_txtCurrent)
        Controls.Add(lblCurrent)
        Controls.Add(lblPrompt)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        Name = "ChangePasswordForm"
        StartPosition = FormStartPosition.CenterParent
        Text = "Αλλαγή κύριου κωδικού"
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents lblPrompt As Label
    Friend WithEvents lblCurrent As Label
    Friend WithEvents _txtCurrent As TextBox
    Friend WithEvents lblNew As Label
    Friend WithEvents _txtNew As TextBox
    Friend WithEvents lblConfirm As Label
    Friend WithEvents _txtConfirm As TextBox
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button
End Class
