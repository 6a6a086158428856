<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UpdateSettingsForm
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
        grpCheck = New GroupBox()
        _radAutomatic = New RadioButton()
        lblAuto = New Label()
        _radManual = New RadioButton()
        lblManual = New Label()
        btnOK = New Button()
        btnCancel = New Button()
        grpCheck.SuspendLayout()
        SuspendLayout()
        ' 
        ' grpCheck
        ' 
        grpCheck.Controls.Add(_radAutomatic)
        grpCheck.Controls.Add(lblAuto)
        grpCheck.Controls.Add(_radManual)
        grpCheck.Controls.Add(lblManual)
        grpCheck.Location = New Point(12, 12)
        grpCheck.Name = "grpCheck"
        grpCheck.Size = New Size(396, 128)
        grpCheck.TabIndex = 0
        grpCheck.TabStop = False
        grpCheck.Text = "Έλεγχος για αναβαθμίσεις"
        ' 
        ' _radAutomatic
        ' 
        _radAutomatic.AutoSize = True
        _radAutomatic.Font = New Font("Segoe UI", 9F, FontStyle.Bold)
        _radAutomatic.Location = New Point(16, 28)
        _radAutomatic.Name = "_radAutomatic"
        _radAutomatic.Size = New Size(30, 19)
        _radAutomatic.TabIndex = 0
        _radAutomatic.TabStop = True
        _radAutomatic.Text = "Αυτόματη αναβάθμιση"
        _radAutomatic.UseVisualStyleBackColor = True
        ' 
        ' lblAuto
        ' 
        lblAuto.AutoSize = True
        lblAuto.ForeColor = Color.FromArgb(CByte(90), CByte(90), CByte(90))
        lblAuto.Location = New Point(32, 50)
        lblAuto.Name = "lblAuto"
        lblAuto.Size = New Size(30, 15)
        lblAuto.TabIndex = 1
        lblAuto.Text = "Έλεγχος κατά την εκκίνηση και κάθε 2 ώρες."
        ' 
        ' _radManual
        ' 
        _radManual.AutoSize = True
        _radManual.Font = New Font("Segoe UI", 9F, FontStyle.Bold)
        _radManual.Location = New Point(16, 82)
        _radManual.Name = "_radManual"
        _radManual.Size = New Size(30, 19)
        _radManual.TabIndex = 2
        _radManual.Text = "Χειροκίνητη αναβάθμιση"
        _radManual.UseVisualStyleBackColor = True
        ' 
        ' lblManual
        ' 
        lblManual.AutoSize = True
        lblManual.ForeColor = Color.FromArgb(CByte(90), CByte(90), CByte(90))
        lblManual.Location = New Point(32, 104)
        lblManual.Name = "lblManual"
        lblManual.Size = New Size(30, 15)
        lblManual.TabIndex = 3
        lblManual.Text = "Μόνο χειροκίνητος έλεγχος."
        ' 
        ' btnOK
        ' 
        btnOK.DialogResult = DialogResult.OK
        btnOK.Location = New Point(206, 158)
        btnOK.Name = "btnOK"
        btnOK.Size = New Size(98, 28)
        btnOK.TabIndex = 1
        btnOK.Text = "OK"
        btnOK.UseVisualStyleBackColor = True
        ' 
        ' btnCancel
        ' 
        btnCancel.DialogResult = DialogResult.Cancel
        btnCancel.Location = New Point(310, 158)
        btnCancel.Name = "btnCancel"
        btnCancel.Size = New Size(98, 28)
        btnCancel.TabIndex = 2
        btnCancel.Text = "Ακύρωση"
        btnCancel.UseVisualStyleBackColor = True
        ' 
        ' UpdateSettingsForm
        ' 
        AcceptButton = btnOK
        CancelButton = btnCancel
        ClientSize = New Size(420, 200)
        Controls.Add(btnCancel)
        Controls.Add(btnOK)
        Controls.Add(grpCheck)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        Name = "UpdateSettingsForm"
        StartPosition = FormStartPosition.CenterParent
        Text = "Ρυθμίσεις αναβάθμισης"
        grpCheck.ResumeLayout(False)
        grpCheck.PerformLayout()
        ResumeLayout(False)
    End Sub

    Friend WithEvents grpCheck As GroupBox
    Friend WithEvents _radAutomatic As RadioButton
    Friend WithEvents lblAuto As Label
    Friend WithEvents _radManual As RadioButton
    Friend WithEvents lblManual As Label
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button
End Class
