<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DuplicateResolveForm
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
        lblInfo = New System.Windows.Forms.Label()
        lblCurrent = New System.Windows.Forms.Label()
        lblNew = New System.Windows.Forms.Label()
        lblWebLeft = New System.Windows.Forms.Label()
        lblWebRight = New System.Windows.Forms.Label()
        curWeb = New System.Windows.Forms.TextBox()
        othWeb = New System.Windows.Forms.TextBox()
        lblUserLeft = New System.Windows.Forms.Label()
        lblUserRight = New System.Windows.Forms.Label()
        curUser = New System.Windows.Forms.TextBox()
        othUser = New System.Windows.Forms.TextBox()
        lblNameLeft = New System.Windows.Forms.Label()
        lblNameRight = New System.Windows.Forms.Label()
        curName = New System.Windows.Forms.TextBox()
        othName = New System.Windows.Forms.TextBox()
        btnKeep = New System.Windows.Forms.Button()
        btnUseNew = New System.Windows.Forms.Button()
        btnMerge = New System.Windows.Forms.Button()
        chkApplyAll = New System.Windows.Forms.CheckBox()
        btnCancel = New System.Windows.Forms.Button()
        SuspendLayout()
        ' 
        ' lblInfo
        ' 
        lblInfo.AutoSize = True
        lblInfo.Location = New System.Drawing.Point(12, 12)
        lblInfo.MaximumSize = New System.Drawing.Size(536, 40)
        lblInfo.Name = "lblInfo"
        lblInfo.Size = New System.Drawing.Size(30, 15)
        lblInfo.TabIndex = 0
        lblInfo.Text = "Υπάρχει ήδη εγγραφή με την ίδια ιστοσελίδα και το ίδιο όνομα χρήστη."
        ' 
        ' lblCurrent
        ' 
        lblCurrent.AutoSize = True
        lblCurrent.Font = New System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Bold)
        lblCurrent.Location = New System.Drawing.Point(12, 56)
        lblCurrent.Name = "lblCurrent"
        lblCurrent.Size = New System.Drawing.Size(30, 15)
        lblCurrent.TabIndex = 1
        lblCurrent.Text = "Τρέχουσα (στον θόλο)"
        ' 
        ' lblNew
        ' 
        lblNew.AutoSize = True
        lblNew.Font = New System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Bold)
        lblNew.Location = New System.Drawing.Point(284, 56)
        lblNew.Name = "lblNew"
        lblNew.Size = New System.Drawing.Size(30, 15)
        lblNew.TabIndex = 2
        lblNew.Text = "Νέα / εισερχόμενη"
        ' 
        ' lblWebLeft
        ' 
        lblWebLeft.AutoSize = True
        lblWebLeft.Location = New System.Drawing.Point(12, 78)
        lblWebLeft.Name = "lblWebLeft"
        lblWebLeft.Size = New System.Drawing.Size(30, 15)
        lblWebLeft.TabIndex = 3
        lblWebLeft.Text = "Ιστοσελίδα"
        ' 
        ' lblWebRight
        ' 
        lblWebRight.AutoSize = True
        lblWebRight.Location = New System.Drawing.Point(284, 78)
        lblWebRight.Name = "lblWebRight"
        lblWebRight.Size = New System.Drawing.Size(30, 15)
        lblWebRight.TabIndex = 4
        lblWebRight.Text = "Ιστοσελίδα"
        ' 
        ' curWeb
        ' 
        curWeb.BackColor = System.Drawing.SystemColors.Control
        curWeb.Location = New System.Drawing.Point(12, 94)
        curWeb.Name = "curWeb"
        curWeb.ReadOnly = True
        curWeb.Size = New System.Drawing.Size(264, 23)
        curWeb.TabIndex = 5
        curWeb.TabStop = False
        ' 
        ' othWeb
        ' 
        othWeb.BackColor = System.Drawing.SystemColors.Control
        othWeb.Location = New System.Drawing.Point(284, 94)
        othWeb.Name = "othWeb"
        othWeb.ReadOnly = True
        othWeb.Size = New System.Drawing.Size(264, 23)
        othWeb.TabIndex = 6
        othWeb.TabStop = False
        ' 
        ' lblUserLeft
        ' 
        lblUserLeft.AutoSize = True
        lblUserLeft.Location = New System.Drawing.Point(12, 122)
        lblUserLeft.Name = "lblUserLeft"
        lblUserLeft.Size = New System.Drawing.Size(30, 15)
        lblUserLeft.TabIndex = 7
        lblUserLeft.Text = "Όνομα χρήστη"
        ' 
        ' lblUserRight
        ' 
        lblUserRight.AutoSize = True
        lblUserRight.Location = New System.Drawing.Point(284, 122)
        lblUserRight.Name = "lblUserRight"
        lblUserRight.Size = New System.Drawing.Size(30, 15)
        lblUserRight.TabIndex = 8
        lblUserRight.Text = "Όνομα χρήστη"
        ' 
        ' curUser
        ' 
        curUser.BackColor = System.Drawing.SystemColors.Control
        curUser.Location = New System.Drawing.Point(12, 138)
        curUser.Name = "curUser"
        curUser.ReadOnly = True
        curUser.Size = New System.Drawing.Size(264, 23)
        curUser.TabIndex = 9
        curUser.TabStop = False
        ' 
        ' othUser
        ' 
        othUser.BackColor = System.Drawing.SystemColors.Control
        othUser.Location = New System.Drawing.Point(284, 138)
        othUser.Name = "othUser"
        othUser.ReadOnly = True
        othUser.Size = New System.Drawing.Size(264, 23)
        othUser.TabIndex = 10
        othUser.TabStop = False
        ' 
        ' lblNameLeft
        ' 
        lblNameLeft.AutoSize = True
        lblNameLeft.Location = New System.Drawing.Point(12, 166)
        lblNameLeft.Name = "lblNameLeft"
        lblNameLeft.Size = New System.Drawing.Size(30, 15)
        lblNameLeft.TabIndex = 11
        lblNameLeft.Text = "Όνομα"
        ' 
        ' lblNameRight
        ' 
        lblNameRight.AutoSize = True
        lblNameRight.Location = New System.Drawing.Point(284, 166)
        lblNameRight.Name = "lblNameRight"
        lblNameRight.Size = New System.Drawing.Size(30, 15)
        lblNameRight.TabIndex = 12
        lblNameRight.Text = "Όνομα"
        ' 
        ' curName
        ' 
        curName.BackColor = System.Drawing.SystemColors.Control
        curName.Location = New System.Drawing.Point(12, 182)
        curName.Name = "curName"
        curName.ReadOnly = True
        curName.Size = New System.Drawing.Size(264, 23)
        curName.TabIndex = 13
        curName.TabStop = False
        ' 
        ' othName
        ' 
        othName.BackColor = System.Drawing.SystemColors.Control
        othName.Location = New System.Drawing.Point(284, 182)
        othName.Name = "othName"
        othName.ReadOnly = True
        othName.Size = New System.Drawing.Size(264, 23)
        othName.TabIndex = 14
        othName.TabStop = False
        ' 
        ' btnKeep
        ' 
        btnKeep.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        btnKeep.Location = New System.Drawing.Point(12, 220)
        btnKeep.Name = "btnKeep"
        btnKeep.Size = New System.Drawing.Size(170, 30)
        btnKeep.TabIndex = 15
        btnKeep.Text = "Κρατώ την τρέχουσα"
        btnKeep.UseVisualStyleBackColor = True
        ' 
        ' btnUseNew
        ' 
        btnUseNew.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        btnUseNew.Location = New System.Drawing.Point(196, 220)
        btnUseNew.Name = "btnUseNew"
        btnUseNew.Size = New System.Drawing.Size(170, 30)
        btnUseNew.TabIndex = 16
        btnUseNew.Text = "Χρησιμοποιώ τη νέα"
        btnUseNew.UseVisualStyleBackColor = True
        ' 
        ' btnMerge
        ' 
        btnMerge.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        btnMerge.Location = New System.Drawing.Point(380, 220)
        btnMerge.Name = "btnMerge"
        btnMerge.Size = New System.Drawing.Size(168, 30)
        btnMerge.TabIndex = 17
        btnMerge.Text = "Συγχώνευση πεδίων…"
        btnMerge.UseVisualStyleBackColor = True
        ' 
        ' chkApplyAll
        ' 
        chkApplyAll.AutoSize = True
        chkApplyAll.Location = New System.Drawing.Point(12, 260)
        chkApplyAll.Name = "chkApplyAll"
        chkApplyAll.Size = New System.Drawing.Size(30, 19)
        chkApplyAll.TabIndex = 18
        chkApplyAll.Text = "Εφαρμογή σε όλες τις συγκρούσεις"
        chkApplyAll.UseVisualStyleBackColor = True
        ' 
        ' btnCancel
        ' 
        btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        btnCancel.Location = New System.Drawing.Point(370, 300)
        btnCancel.Name = "btnCancel"
        btnCancel.Size = New System.Drawing.Size(178, 30)
        btnCancel.TabIndex = 19
        btnCancel.Text = "Ακύρωση"
        btnCancel.UseVisualStyleBackColor = True
        ' 
        ' DuplicateResolveForm
        ' 
        CancelButton = btnCancel
        ClientSize = New System.Drawing.Size(560, 360)
        Controls.Add(btnCancel)
        Controls.Add(chkApplyAll)
        Controls.Add(btnMerge)
        Controls.Add(btnUseNew)
        Controls.Add(btnKeep)
        Controls.Add(othName)
        Controls.Add(curName)
        Controls.Add(lblNameRight)
        Controls.Add(lblNameLeft)
        Controls.Add(othUser)
        Controls.Add(curUser)
        Controls.Add(lblUserRight)
        Controls.Add(lblUserLeft)
        Controls.Add(othWeb)
        Controls.Add(curWeb)
        Controls.Add(lblWebRight)
        Controls.Add(lblWebLeft)
        Controls.Add(lblNew)
        Controls.Add(lblCurrent)
        Controls.Add(lblInfo)
        FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        Name = "DuplicateResolveForm"
        StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Text = "Βρέθηκε διπλότυπο"
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents lblInfo As Windows.Forms.Label
    Friend WithEvents lblCurrent As Windows.Forms.Label
    Friend WithEvents lblNew As Windows.Forms.Label
    Friend WithEvents lblWebLeft As Windows.Forms.Label
    Friend WithEvents lblWebRight As Windows.Forms.Label
    Friend WithEvents curWeb As Windows.Forms.TextBox
    Friend WithEvents othWeb As Windows.Forms.TextBox
    Friend WithEvents lblUserLeft As Windows.Forms.Label
    Friend WithEvents lblUserRight As Windows.Forms.Label
    Friend WithEvents curUser As Windows.Forms.TextBox
    Friend WithEvents othUser As Windows.Forms.TextBox
    Friend WithEvents lblNameLeft As Windows.Forms.Label
    Friend WithEvents lblNameRight As Windows.Forms.Label
    Friend WithEvents curName As Windows.Forms.TextBox
    Friend WithEvents othName As Windows.Forms.TextBox
    Friend WithEvents btnKeep As Windows.Forms.Button
    Friend WithEvents btnUseNew As Windows.Forms.Button
    Friend WithEvents btnMerge As Windows.Forms.Button
    Friend WithEvents chkApplyAll As Windows.Forms.CheckBox
    Friend WithEvents btnCancel As Windows.Forms.Button
End Class
