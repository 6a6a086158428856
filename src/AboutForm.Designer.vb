<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AboutForm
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
        lblTitle = New Label()
        lblDesc = New Label()
        lblCopyright = New Label()
        lnkEmail = New LinkLabel()
        btnOK = New Button()
        SuspendLayout()
        ' 
        ' lblTitle
        ' 
        lblTitle.AutoSize = False
        lblTitle.Font = New Font("Segoe UI", 9F, FontStyle.Bold)
        lblTitle.Location = New Point(0, 24)
        lblTitle.Name = "lblTitle"
        lblTitle.Size = New Size(440, 24)
        lblTitle.TabIndex = 0
        lblTitle.Text = "fenriZa, Έκδοση"
        lblTitle.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' lblDesc
        ' 
        lblDesc.AutoSize = False
        lblDesc.Location = New Point(0, 64)
        lblDesc.Name = "lblDesc"
        lblDesc.Size = New Size(440, 24)
        lblDesc.TabIndex = 1
        lblDesc.Text = "Προσωπικός βοηθός για browsing."
        lblDesc.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' lblCopyright
        ' 
        lblCopyright.AutoSize = False
        lblCopyright.Location = New Point(0, 104)
        lblCopyright.Name = "lblCopyright"
        lblCopyright.Size = New Size(440, 24)
        lblCopyright.TabIndex = 2
        lblCopyright.Text = "Copyright (c) 2026 Lansanor Minero"
        lblCopyright.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' lnkEmail
        ' 
        lnkEmail.AutoSize = False
        lnkEmail.Location = New Point(0, 140)
        lnkEmail.Name = "lnkEmail"
        lnkEmail.Size = New Size(440, 24)
        lnkEmail.TabIndex = 3
        lnkEmail.Text = "ralvelia@hotmail.com"
        lnkEmail.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' btnOK
        ' 
        btnOK.DialogResult = DialogResult.OK
        btnOK.Location = New Point(178, 172)
        btnOK.Name = "btnOK"
        btnOK.Size = New Size(84, 28)
        btnOK.TabIndex = 4
        btnOK.Text = "OK"
        btnOK.UseVisualStyleBackColor = True
        ' 
        ' AboutForm
        ' 
        AcceptButton = btnOK
        CancelButton = btnOK
        ClientSize = New Size(440, 210)
        Controls.Add(btnOK)
        Controls.Add(lnkEmail)
        Controls.Add(lblCopyright)
        Controls.Add(lblDesc)
        Controls.Add(lblTitle)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        Name = "AboutForm"
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        Text = "Σχετικά με το fenriZa"
        ResumeLayout(False)
    End Sub

    Friend WithEvents lblTitle As Label
    Friend WithEvents lblDesc As Label
    Friend WithEvents lblCopyright As Label
    Friend WithEvents lnkEmail As LinkLabel
    Friend WithEvents btnOK As Button
End Class
