<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FieldMergeForm
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.lblBase = New System.Windows.Forms.Label()
        Me.lblOther = New System.Windows.Forms.Label()
        Me.lblNameLeft = New System.Windows.Forms.Label()
        Me.lblNameRight = New System.Windows.Forms.Label()
        Me._curName = New System.Windows.Forms.TextBox()
        Me._othName = New System.Windows.Forms.TextBox()
        Me.lblWebLeft = New System.Windows.Forms.Label()
        Me.lblWebRight = New System.Windows.Forms.Label()
        Me._curWebsite = New System.Windows.Forms.TextBox()
        Me._othWebsite = New System.Windows.Forms.TextBox()
        Me.lblUserLeft = New System.Windows.Forms.Label()
        Me.lblUserRight = New System.Windows.Forms.Label()
        Me._curUsername = New System.Windows.Forms.TextBox()
        Me._othUsername = New System.Windows.Forms.TextBox()
        Me.lblPassLeft = New System.Windows.Forms.Label()
        Me.lblPassRight = New System.Windows.Forms.Label()
        Me._curPassword = New System.Windows.Forms.TextBox()
        Me._othPassword = New System.Windows.Forms.TextBox()
        Me.lblNotesLeft = New System.Windows.Forms.Label()
        Me.lblNotesRight = New System.Windows.Forms.Label()
        Me._curNotes = New System.Windows.Forms.TextBox()
        Me._othNotes = New System.Windows.Forms.TextBox()
        Me.lblFinal = New System.Windows.Forms.Label()
        Me.lblFName = New System.Windows.Forms.Label()
        Me._txtName = New System.Windows.Forms.TextBox()
        Me.lblFWebsite = New System.Windows.Forms.Label()
        Me._txtWebsite = New System.Windows.Forms.TextBox()
        Me.lblFUsername = New System.Windows.Forms.Label()
        Me._txtUsername = New System.Windows.Forms.TextBox()
        Me.lblFPassword = New System.Windows.Forms.Label()
        Me._txtPassword = New System.Windows.Forms.TextBox()
        Me._chkShow = New System.Windows.Forms.CheckBox()
        Me.lblFNotes = New System.Windows.Forms.Label()
        Me._txtNotes = New System.Windows.Forms.TextBox()
        Me.btnCopy = New System.Windows.Forms.Button()
        Me.btnMergeNotes = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblBase
        '
        Me.lblBase.AutoSize = True
        Me.lblBase.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblBase.Location = New System.Drawing.Point(12, 12)
        Me.lblBase.Name = "lblBase"
        Me.lblBase.Size = New System.Drawing.Size(30, 15)
        Me.lblBase.TabIndex = 0
        Me.lblBase.Text = "Βάση (τρέχουσα)"
        '
        'lblOther
        '
        Me.lblOther.AutoSize = True
        Me.lblOther.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblOther.Location = New System.Drawing.Point(300, 12)
        Me.lblOther.Name = "lblOther"
        Me.lblOther.Size = New System.Drawing.Size(30, 15)
        Me.lblOther.TabIndex = 1
        Me.lblOther.Text = "Άλλη τιμή"
        '
        'lblNameLeft
        '
        Me.lblNameLeft.AutoSize = True
        Me.lblNameLeft.Location = New System.Drawing.Point(12, 34)
        Me.lblNameLeft.Name = "lblNameLeft"
        Me.lblNameLeft.Size = New System.Drawing.Size(30, 15)
        Me.lblNameLeft.TabIndex = 2
        Me.lblNameLeft.Text = "Όνομα"
        '
        'lblNameRight
        '
        Me.lblNameRight.AutoSize = True
        Me.lblNameRight.Location = New System.Drawing.Point(300, 34)
        Me.lblNameRight.Name = "lblNameRight"
        Me.lblNameRight.Size = New System.Drawing.Size(30, 15)
        Me.lblNameRight.TabIndex = 3
        Me.lblNameRight.Text = "Όνομα"
        '
        '_curName
        '
        Me._curName.BackColor = System.Drawing.SystemColors.Control
        Me._curName.Location = New System.Drawing.Point(12, 50)
        Me._curName.Name = "_curName"
        Me._curName.ReadOnly = True
        Me._curName.Size = New System.Drawing.Size(276, 23)
        Me._curName.TabIndex = 4
        Me._curName.TabStop = False
        '
        '_othName
        '
        Me._othName.BackColor = System.Drawing.SystemColors.Control
        Me._othName.Location = New System.Drawing.Point(300, 50)
        Me._othName.Name = "_othName"
        Me._othName.ReadOnly = True
        Me._othName.Size = New System.Drawing.Size(276, 23)
        Me._othName.TabIndex = 5
        Me._othName.TabStop = False
        '
        'lblWebLeft
        '
        Me.lblWebLeft.AutoSize = True
        Me.lblWebLeft.Location = New System.Drawing.Point(12, 78)
        Me.lblWebLeft.Name = "lblWebLeft"
        Me.lblWebLeft.Size = New System.Drawing.Size(30, 15)
        Me.lblWebLeft.TabIndex = 6
        Me.lblWebLeft.Text = "Ιστοσελίδα"
        '
        'lblWebRight
        '
        Me.lblWebRight.AutoSize = True
        Me.lblWebRight.Location = New System.Drawing.Point(300, 78)
        Me.lblWebRight.Name = "lblWebRight"
        Me.lblWebRight.Size = New System.Drawing.Size(30, 15)
        Me.lblWebRight.TabIndex = 7
        Me.lblWebRight.Text = "Ιστοσελίδα"
        '
        '_curWebsite
        '
        Me._curWebsite.BackColor = System.Drawing.SystemColors.Control
        Me._curWebsite.Location = New System.Drawing.Point(12, 94)
        Me._curWebsite.Name = "_curWebsite"
        Me._curWebsite.ReadOnly = True
        Me._curWebsite.Size = New System.Drawing.Size(276, 23)
        Me._curWebsite.TabIndex = 8
        Me._curWebsite.TabStop = False
        '
        '_othWebsite
        '
        Me._othWebsite.BackColor = System.Drawing.SystemColors.Control
        Me._othWebsite.Location = New System.Drawing.Point(300, 94)
        Me._othWebsite.Name = "_othWebsite"
        Me._othWebsite.ReadOnly = True
        Me._othWebsite.Size = New System.Drawing.Size(276, 23)
        Me._othWebsite.TabIndex = 9
        Me._othWebsite.TabStop = False
        '
        'lblUserLeft
        '
        Me.lblUserLeft.AutoSize = True
        Me.lblUserLeft.Location = New System.Drawing.Point(12, 122)
        Me.lblUserLeft.Name = "lblUserLeft"
        Me.lblUserLeft.Size = New System.Drawing.Size(30, 15)
        Me.lblUserLeft.TabIndex = 10
        Me.lblUserLeft.Text = "Όνομα χρήστη"
        '
        'lblUserRight
        '
        Me.lblUserRight.AutoSize = True
        Me.lblUserRight.Location = New System.Drawing.Point(300, 122)
        Me.lblUserRight.Name = "lblUserRight"
        Me.lblUserRight.Size = New System.Drawing.Size(30, 15)
        Me.lblUserRight.TabIndex = 11
        Me.lblUserRight.Text = "Όνομα χρήστη"
        '
        '_curUsername
        '
        Me._curUsername.BackColor = System.Drawing.SystemColors.Control
        Me._curUsername.Location = New System.Drawing.Point(12, 138)
        Me._curUsername.Name = "_curUsername"
        Me._curUsername.ReadOnly = True
        Me._curUsername.Size = New System.Drawing.Size(276, 23)
        Me._curUsername.TabIndex = 12
        Me._curUsername.TabStop = False
        '
        '_othUsername
        '
        Me._othUsername.BackColor = System.Drawing.SystemColors.Control
        Me._othUsername.Location = New System.Drawing.Point(300, 138)
        Me._othUsername.Name = "_othUsername"
        Me._othUsername.ReadOnly = True
        Me._othUsername.Size = New System.Drawing.Size(276, 23)
        Me._othUsername.TabIndex = 13
        Me._othUsername.TabStop = False
        '
        'lblPassLeft
        '
        Me.lblPassLeft.AutoSize = True
        Me.lblPassLeft.Location = New System.Drawing.Point(12, 166)
        Me.lblPassLeft.Name = "lblPassLeft"
        Me.lblPassLeft.Size = New System.Drawing.Size(30, 15)
        Me.lblPassLeft.TabIndex = 14
        Me.lblPassLeft.Text = "Κωδικός"
        '
        'lblPassRight
        '
        Me.lblPassRight.AutoSize = True
        Me.lblPassRight.Location = New System.Drawing.Point(300, 166)
        Me.lblPassRight.Name = "lblPassRight"
        Me.lblPassRight.Size = New System.Drawing.Size(30, 15)
        Me.lblPassRight.TabIndex = 15
        Me.lblPassRight.Text = "Κωδικός"
        '
        '_curPassword
        '
        Me._curPassword.BackColor = System.Drawing.SystemColors.Control
        Me._curPassword.Location = New System.Drawing.Point(12, 182)
        Me._curPassword.Name = "_curPassword"
        Me._curPassword.ReadOnly = True
        Me._curPassword.Size = New System.Drawing.Size(276, 23)
        Me._curPassword.TabIndex = 16
        Me._curPassword.TabStop = False
        '
        '_othPassword
        '
        Me._othPassword.BackColor = System.Drawing.SystemColors.Control
        Me._othPassword.Location = New System.Drawing.Point(300, 182)
        Me._othPassword.Name = "_othPassword"
        Me._othPassword.ReadOnly = True
        Me._othPassword.Size = New System.Drawing.Size(276, 23)
        Me._othPassword.TabIndex = 17
        Me._othPassword.TabStop = False
        '
        'lblNotesLeft
        '
        Me.lblNotesLeft.AutoSize = True
        Me.lblNotesLeft.Location = New System.Drawing.Point(12, 210)
        Me.lblNotesLeft.Name = "lblNotesLeft"
        Me.lblNotesLeft.Size = New System.Drawing.Size(30, 15)
        Me.lblNotesLeft.TabIndex = 18
        Me.lblNotesLeft.Text = "Σημειώσεις"
        '
        'lblNotesRight
        '
        Me.lblNotesRight.AutoSize = True
        Me.lblNotesRight.Location = New System.Drawing.Point(300, 210)
        Me.lblNotesRight.Name = "lblNotesRight"
        Me.lblNotesRight.Size = New System.Drawing.Size(30, 15)
        Me.lblNotesRight.TabIndex = 19
        Me.lblNotesRight.Text = "Σημειώσεις"
        '
        '_curNotes
        '
        Me._curNotes.BackColor = System.Drawing.SystemColors.Control
        Me._curNotes.Location = New System.Drawing.Point(12, 226)
        Me._curNotes.Multiline = True
        Me._curNotes.Name = "_curNotes"
        Me._curNotes.ReadOnly = True
        Me._curNotes.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me._curNotes.Size = New System.Drawing.Size(276, 64)
        Me._curNotes.TabIndex = 20
        Me._curNotes.TabStop = False
        '
        '_othNotes
        '
        Me._othNotes.BackColor = System.Drawing.SystemColors.Control
        Me._othNotes.Location = New System.Drawing.Point(300, 226)
        Me._othNotes.Multiline = True
        Me._othNotes.Name = "_othNotes"
        Me._othNotes.ReadOnly = True
        Me._othNotes.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me._othNotes.Size = New System.Drawing.Size(276, 64)
        Me._othNotes.TabIndex = 21
        Me._othNotes.TabStop = False
        '
        'lblFinal
        '
        Me.lblFinal.AutoSize = True
        Me.lblFinal.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblFinal.Location = New System.Drawing.Point(12, 300)
        Me.lblFinal.Name = "lblFinal"
        Me.lblFinal.Size = New System.Drawing.Size(30, 15)
        Me.lblFinal.TabIndex = 22
        Me.lblFinal.Text = "Τελικό αποτέλεσμα (επεξεργάσιμο)"
        '
        'lblFName
        '
        Me.lblFName.AutoSize = True
        Me.lblFName.Location = New System.Drawing.Point(12, 324)
        Me.lblFName.Name = "lblFName"
        Me.lblFName.Size = New System.Drawing.Size(30, 15)
        Me.lblFName.TabIndex = 23
        Me.lblFName.Text = "Όνομα"
        '
        '_txtName
        '
        Me._txtName.Location = New System.Drawing.Point(12, 340)
        Me._txtName.Name = "_txtName"
        Me._txtName.Size = New System.Drawing.Size(576, 23)
        Me._txtName.TabIndex = 24
        '
        'lblFWebsite
        '
        Me.lblFWebsite.AutoSize = True
        Me.lblFWebsite.Location = New System.Drawing.Point(12, 368)
        Me.lblFWebsite.Name = "lblFWebsite"
        Me.lblFWebsite.Size = New System.Drawing.Size(30, 15)
        Me.lblFWebsite.TabIndex = 25
        Me.lblFWebsite.Text = "Ιστοσελίδα"
        '
        '_txtWebsite
        '
        Me._txtWebsite.Location = New System.Drawing.Point(12, 384)
        Me._txtWebsite.Name = "_txtWebsite"
        Me._txtWebsite.Size = New System.Drawing.Size(576, 23)
        Me._txtWebsite.TabIndex = 26
        '
        'lblFUsername
        '
        Me.lblFUsername.AutoSize = True
        Me.lblFUsername.Location = New System.Drawing.Point(12, 412)
        Me.lblFUsername.Name = "lblFUsername"
        Me.lblFUsername.Size = New System.Drawing.Size(30, 15)
        Me.lblFUsername.TabIndex = 27
        Me.lblFUsername.Text = "Όνομα χρήστη"
        '
        '_txtUsername
        '
        Me._txtUsername.Location = New System.Drawing.Point(12, 428)
        Me._txtUsername.Name = "_txtUsername"
        Me._txtUsername.Size = New System.Drawing.Size(576, 23)
        Me._txtUsername.TabIndex = 28
        '
        'lblFPassword
        '
        Me.lblFPassword.AutoSize = True
        Me.lblFPassword.Location = New System.Drawing.Point(12, 456)
        Me.lblFPassword.Name = "lblFPassword"
        Me.lblFPassword.Size = New System.Drawing.Size(30, 15)
        Me.lblFPassword.TabIndex = 29
        Me.lblFPassword.Text = "Κωδικός"
        '
        '_txtPassword
        '
        Me._txtPassword.Location = New System.Drawing.Point(12, 472)
        Me._txtPassword.Name = "_txtPassword"
        Me._txtPassword.Size = New System.Drawing.Size(460, 23)
        Me._txtPassword.TabIndex = 30
        Me._txtPassword.UseSystemPasswordChar = True
        '
        '_chkShow
        '
        Me._chkShow.AutoSize = True
        Me._chkShow.Location = New System.Drawing.Point(480, 475)
        Me._chkShow.Name = "_chkShow"
        Me._chkShow.Size = New System.Drawing.Size(30, 19)
        Me._chkShow.TabIndex = 31
        Me._chkShow.Text = "Εμφάνιση"
        Me._chkShow.UseVisualStyleBackColor = True
        '
        'lblFNotes
        '
        Me.lblFNotes.AutoSize = True
        Me.lblFNotes.Location = New System.Drawing.Point(12, 500)
        Me.lblFNotes.Name = "lblFNotes"
        Me.lblFNotes.Size = New System.Drawing.Size(30, 15)
        Me.lblFNotes.TabIndex = 32
        Me.lblFNotes.Text = "Σημειώσεις"
        '
        '_txtNotes
        '
        Me._txtNotes.AcceptsReturn = True
        Me._txtNotes.Location = New System.Drawing.Point(12, 516)
        Me._txtNotes.Multiline = True
        Me._txtNotes.Name = "_txtNotes"
        Me._txtNotes.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me._txtNotes.Size = New System.Drawing.Size(576, 64)
        Me._txtNotes.TabIndex = 33
        '
        'btnCopy
        '
        Me.btnCopy.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCopy.Location = New System.Drawing.Point(12, 596)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Size = New System.Drawing.Size(220, 28)
        Me.btnCopy.TabIndex = 34
        Me.btnCopy.Text = "Αντιγραφή από την άλλη (όλα)"
        Me.btnCopy.UseVisualStyleBackColor = True
        '
        'btnMergeNotes
        '
        Me.btnMergeNotes.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnMergeNotes.Location = New System.Drawing.Point(240, 596)
        Me.btnMergeNotes.Name = "btnMergeNotes"
        Me.btnMergeNotes.Size = New System.Drawing.Size(180, 28)
        Me.btnMergeNotes.TabIndex = 35
        Me.btnMergeNotes.Text = "Ένωση σημειώσεων"
        Me.btnMergeNotes.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(430, 596)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(80, 28)
        Me.btnOK.TabIndex = 36
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(516, 596)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 28)
        Me.btnCancel.TabIndex = 37
        Me.btnCancel.Text = "Ακύρωση"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'FieldMergeForm
        '
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(600, 640)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnMergeNotes)
        Me.Controls.Add(Me.btnCopy)
        Me.Controls.Add(Me._txtNotes)
        Me.Controls.Add(Me.lblFNotes)
        Me.Controls.Add(Me._chkShow)
        Me.Controls.Add(Me._txtPassword)
        Me.Controls.Add(Me.lblFPassword)
        Me.Controls.Add(Me._txtUsername)
        Me.Controls.Add(Me.lblFUsername)
        Me.Controls.Add(Me._txtWebsite)
        Me.Controls.Add(Me.lblFWebsite)
        Me.Controls.Add(Me._txtName)
        Me.Controls.Add(Me.lblFName)
        Me.Controls.Add(Me.lblFinal)
        Me.Controls.Add(Me._othNotes)
        Me.Controls.Add(Me._curNotes)
        Me.Controls.Add(Me.lblNotesRight)
        Me.Controls.Add(Me.lblNotesLeft)
        Me.Controls.Add(Me._othPassword)
        Me.Controls.Add(Me._curPassword)
        Me.Controls.Add(Me.lblPassRight)
        Me.Controls.Add(Me.lblPassLeft)
        Me.Controls.Add(Me._othUsername)
        Me.Controls.Add(Me._curUsername)
        Me.Controls.Add(Me.lblUserRight)
        Me.Controls.Add(Me.lblUserLeft)
        Me.Controls.Add(Me._othWebsite)
        Me.Controls.Add(Me._curWebsite)
        Me.Controls.Add(Me.lblWebRight)
        Me.Controls.Add(Me.lblWebLeft)
        Me.Controls.Add(Me._othName)
        Me.Controls.Add(Me._curName)
        Me.Controls.Add(Me.lblNameRight)
        Me.Controls.Add(Me.lblNameLeft)
        Me.Controls.Add(Me.lblOther)
        Me.Controls.Add(Me.lblBase)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FieldMergeForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Συγχώνευση πεδίων"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents lblBase As Label
    Friend WithEvents lblOther As Label
    Friend WithEvents lblNameLeft As Label
    Friend WithEvents lblNameRight As Label
    Friend WithEvents _curName As TextBox
    Friend WithEvents _othName As TextBox
    Friend WithEvents lblWebLeft As Label
    Friend WithEvents lblWebRight As Label
    Friend WithEvents _curWebsite As TextBox
    Friend WithEvents _othWebsite As TextBox
    Friend WithEvents lblUserLeft As Label
    Friend WithEvents lblUserRight As Label
    Friend WithEvents _curUsername As TextBox
    Friend WithEvents _othUsername As TextBox
    Friend WithEvents lblPassLeft As Label
    Friend WithEvents lblPassRight As Label
    Friend WithEvents _curPassword As TextBox
    Friend WithEvents _othPassword As TextBox
    Friend WithEvents lblNotesLeft As Label
    Friend WithEvents lblNotesRight As Label
    Friend WithEvents _curNotes As TextBox
    Friend WithEvents _othNotes As TextBox
    Friend WithEvents lblFinal As Label
    Friend WithEvents lblFName As Label
    Friend WithEvents _txtName As TextBox
    Friend WithEvents lblFWebsite As Label
    Friend WithEvents _txtWebsite As TextBox
    Friend WithEvents lblFUsername As Label
    Friend WithEvents _txtUsername As TextBox
    Friend WithEvents lblFPassword As Label
    Friend WithEvents _txtPassword As TextBox
    Friend WithEvents _chkShow As CheckBox
    Friend WithEvents lblFNotes As Label
    Friend WithEvents _txtNotes As TextBox
    Friend WithEvents btnCopy As Button
    Friend WithEvents btnMergeNotes As Button
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button
End Class
