<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TimeSettingsForm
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
        Me.grpLock = New System.Windows.Forms.GroupBox()
        Me._chkAutoLock = New System.Windows.Forms.CheckBox()
        Me.lblMinutes = New System.Windows.Forms.Label()
        Me._numMinutes = New System.Windows.Forms.NumericUpDown()
        Me.lblMinutesHint = New System.Windows.Forms.Label()
        Me._chkWarn = New System.Windows.Forms.CheckBox()
        Me.grpHide = New System.Windows.Forms.GroupBox()
        Me._chkHidePasswords = New System.Windows.Forms.CheckBox()
        Me.lblHide = New System.Windows.Forms.Label()
        Me._numHidePasswords = New System.Windows.Forms.NumericUpDown()
        Me.lblHideHint = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.grpLock.SuspendLayout()
        CType(Me._numMinutes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpHide.SuspendLayout()
        CType(Me._numHidePasswords, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpLock
        '
        Me.grpLock.Controls.Add(Me._chkAutoLock)
        Me.grpLock.Controls.Add(Me.lblMinutes)
        Me.grpLock.Controls.Add(Me._numMinutes)
        Me.grpLock.Controls.Add(Me.lblMinutesHint)
        Me.grpLock.Controls.Add(Me._chkWarn)
        Me.grpLock.Location = New System.Drawing.Point(12, 12)
        Me.grpLock.Name = "grpLock"
        Me.grpLock.Size = New System.Drawing.Size(396, 112)
        Me.grpLock.TabIndex = 0
        Me.grpLock.TabStop = False
        Me.grpLock.Text = "Αυτόματο κλείδωμα"
        '
        '_chkAutoLock
        '
        Me._chkAutoLock.AutoSize = True
        Me._chkAutoLock.Location = New System.Drawing.Point(14, 24)
        Me._chkAutoLock.Name = "_chkAutoLock"
        Me._chkAutoLock.Size = New System.Drawing.Size(30, 19)
        Me._chkAutoLock.TabIndex = 0
        Me._chkAutoLock.Text = "Ενεργοποίηση αυτόματου κλειδώματος"
        Me._chkAutoLock.UseVisualStyleBackColor = True
        '
        'lblMinutes
        '
        Me.lblMinutes.AutoSize = True
        Me.lblMinutes.Location = New System.Drawing.Point(28, 52)
        Me.lblMinutes.Name = "lblMinutes"
        Me.lblMinutes.Size = New System.Drawing.Size(30, 15)
        Me.lblMinutes.TabIndex = 1
        Me.lblMinutes.Text = "Λεπτά αδράνειας:"
        '
        '_numMinutes
        '
        Me._numMinutes.Increment = New Decimal(New Integer() {1, 0, 0, 0})
        Me._numMinutes.Location = New System.Drawing.Point(128, 48)
        Me._numMinutes.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me._numMinutes.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me._numMinutes.Name = "_numMinutes"
        Me._numMinutes.Size = New System.Drawing.Size(60, 23)
        Me._numMinutes.TabIndex = 2
        Me._numMinutes.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'lblMinutesHint
        '
        Me.lblMinutesHint.AutoSize = True
        Me.lblMinutesHint.ForeColor = System.Drawing.Color.FromArgb(CType(CType(90, Byte), Integer), CType(CType(90, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.lblMinutesHint.Location = New System.Drawing.Point(196, 52)
        Me.lblMinutesHint.Name = "lblMinutesHint"
        Me.lblMinutesHint.Size = New System.Drawing.Size(30, 15)
        Me.lblMinutesHint.TabIndex = 3
        Me.lblMinutesHint.Text = "Λεπτά (1–99)"
        '
        '_chkWarn
        '
        Me._chkWarn.AutoSize = True
        Me._chkWarn.Location = New System.Drawing.Point(28, 78)
        Me._chkWarn.Name = "_chkWarn"
        Me._chkWarn.Size = New System.Drawing.Size(30, 19)
        Me._chkWarn.TabIndex = 4
        Me._chkWarn.Text = "Προειδοποίηση με μπαλονάκι 30"" πριν το κλείδωμα"
        Me._chkWarn.UseVisualStyleBackColor = True
        '
        'grpHide
        '
        Me.grpHide.Controls.Add(Me._chkHidePasswords)
        Me.grpHide.Controls.Add(Me.lblHide)
        Me.grpHide.Controls.Add(Me._numHidePasswords)
        Me.grpHide.Controls.Add(Me.lblHideHint)
        Me.grpHide.Location = New System.Drawing.Point(12, 132)
        Me.grpHide.Name = "grpHide"
        Me.grpHide.Size = New System.Drawing.Size(396, 104)
        Me.grpHide.TabIndex = 1
        Me.grpHide.TabStop = False
        Me.grpHide.Text = "Απόκρυψη κωδικών"
        '
        '_chkHidePasswords
        '
        Me._chkHidePasswords.AutoSize = True
        Me._chkHidePasswords.Location = New System.Drawing.Point(14, 22)
        Me._chkHidePasswords.Name = "_chkHidePasswords"
        Me._chkHidePasswords.Size = New System.Drawing.Size(30, 19)
        Me._chkHidePasswords.TabIndex = 0
        Me._chkHidePasswords.Text = "Ενεργοποίηση αυτόματης απόκρυψης κωδικών"
        Me._chkHidePasswords.UseVisualStyleBackColor = True
        '
        'lblHide
        '
        Me.lblHide.AutoSize = True
        Me.lblHide.Location = New System.Drawing.Point(28, 48)
        Me.lblHide.Name = "lblHide"
        Me.lblHide.Size = New System.Drawing.Size(30, 15)
        Me.lblHide.TabIndex = 1
        Me.lblHide.Text = "Λεπτά εμφάνισης κωδικών (Ctrl+D):"
        '
        '_numHidePasswords
        '
        Me._numHidePasswords.Increment = New Decimal(New Integer() {1, 0, 0, 0})
        Me._numHidePasswords.Location = New System.Drawing.Point(246, 44)
        Me._numHidePasswords.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me._numHidePasswords.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me._numHidePasswords.Name = "_numHidePasswords"
        Me._numHidePasswords.Size = New System.Drawing.Size(60, 23)
        Me._numHidePasswords.TabIndex = 2
        Me._numHidePasswords.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblHideHint
        '
        Me.lblHideHint.ForeColor = System.Drawing.Color.FromArgb(CType(CType(90, Byte), Integer), CType(CType(90, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.lblHideHint.Location = New System.Drawing.Point(14, 74)
        Me.lblHideHint.Name = "lblHideHint"
        Me.lblHideHint.Size = New System.Drawing.Size(368, 18)
        Me.lblHideHint.TabIndex = 3
        Me.lblHideHint.Text = "Οι κωδικοί κρύβονται ξανά αυτόματα μετά από αυτά τα λεπτά."
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(12, 258)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(110, 32)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "Αποθήκευση"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(298, 258)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(110, 32)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Ακύρωση"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'TimeSettingsForm
        '
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(420, 312)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.grpHide)
        Me.Controls.Add(Me.grpLock)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TimeSettingsForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Ρύθμιση χρόνου"
        Me.grpLock.ResumeLayout(False)
        Me.grpLock.PerformLayout()
        CType(Me._numMinutes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpHide.ResumeLayout(False)
        Me.grpHide.PerformLayout()
        CType(Me._numHidePasswords, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents grpLock As GroupBox
    Friend WithEvents _chkAutoLock As CheckBox
    Friend WithEvents lblMinutes As Label
    Friend WithEvents _numMinutes As NumericUpDown
    Friend WithEvents lblMinutesHint As Label
    Friend WithEvents _chkWarn As CheckBox
    Friend WithEvents grpHide As GroupBox
    Friend WithEvents _chkHidePasswords As CheckBox
    Friend WithEvents lblHide As Label
    Friend WithEvents _numHidePasswords As NumericUpDown
    Friend WithEvents lblHideHint As Label
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button
End Class
