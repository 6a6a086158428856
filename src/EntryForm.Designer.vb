<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EntryForm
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
        lblName = New Label()
        _txtName = New TextBox()
        lblWebsite = New Label()
        _txtWebsite = New TextBox()
        lblUsername = New Label()
        _txtUsername = New TextBox()
        lblPassword = New Label()
        _txtPassword = New TextBox()
        _btnGenerate = New Button()
        _chkShow = New CheckBox()
        _lblStrength = New Label()
        _pnlStrength = New Panel()
        lblNotes = New Label()
        _txtNotes = New TextBox()
        _btnOk = New Button()
        btnCancel = New Button()
        lblFolder = New Label()
        _txtFolder = New TextBox()
        _btnFolder = New Button()
        _chkFavorite = New CheckBox()
        SuspendLayout()
        ' 
        ' lblName
        ' 
        lblName.AutoSize = True
        lblName.Location = New Point(12, 12)
        lblName.Name = "lblName"
        lblName.Size = New Size(30, 15)
        lblName.TabIndex = 0
        lblName.Text = "Όνομα (name):"
        ' 
        ' _txtName
        ' 
        _txtName.Location = New Point(12, 30)
        _txtName.Name = "_txtName"
        _txtName.Size = New Size(420, 23)
        _txtName.TabIndex = 1
        ' 
        ' lblWebsite
        ' 
        lblWebsite.AutoSize = True
        lblWebsite.Location = New Point(12, 62)
        lblWebsite.Name = "lblWebsite"
        lblWebsite.Size = New Size(30, 15)
        lblWebsite.TabIndex = 2
        lblWebsite.Text = "Ιστοσελίδα (π.χ. https://example.com):"
        ' 
        ' _txtWebsite
        ' 
        _txtWebsite.Location = New Point(12, 80)
        _txtWebsite.Name = "_txtWebsite"
        _txtWebsite.Size = New Size(420, 23)
        _txtWebsite.TabIndex = 3
        ' 
        ' lblUsername
        ' 
        lblUsername.AutoSize = True
        lblUsername.Location = New Point(12, 112)
        lblUsername.Name = "lblUsername"
        lblUsername.Size = New Size(30, 15)
        lblUsername.TabIndex = 4
        lblUsername.Text = "Όνομα χρήστη / Email:"
        ' 
        ' _txtUsername
        ' 
        _txtUsername.Location = New Point(12, 130)
        _txtUsername.Name = "_txtUsername"
        _txtUsername.Size = New Size(420, 23)
        _txtUsername.TabIndex = 5
        ' 
        ' lblPassword
        ' 
        lblPassword.AutoSize = True
        lblPassword.Location = New Point(12, 162)
        lblPassword.Name = "lblPassword"
        lblPassword.Size = New Size(30, 15)
        lblPassword.TabIndex = 6
        lblPassword.Text = "Κωδικός πρόσβασης:"
        ' 
        ' _txtPassword
        ' 
        _txtPassword.Location = New Point(12, 180)
        _txtPassword.Name = "_txtPassword"
        _txtPassword.Size = New Size(300, 23)
        _txtPassword.TabIndex = 7
        _txtPassword.UseSystemPasswordChar = True
        ' 
        ' _btnGenerate
        ' 
        _btnGenerate.Location = New Point(320, 178)
        _btnGenerate.Name = "_btnGenerate"
        _btnGenerate.Size = New Size(112, 28)
        _btnGenerate.TabIndex = 8
        _btnGenerate.Text = "Δημιουργία"
        _btnGenerate.UseVisualStyleBackColor = True
        ' 
        ' _chkShow
        ' 
        _chkShow.AutoSize = True
        _chkShow.Location = New Point(12, 210)
        _chkShow.Name = "_chkShow"
        _chkShow.Size = New Size(30, 19)
        _chkShow.TabIndex = 9
        _chkShow.Text = "Εμφάνιση κωδικού"
        _chkShow.UseVisualStyleBackColor = True
        ' 
        ' _lblStrength
        ' 
        _lblStrength.AutoSize = True
        _lblStrength.Location = New Point(12, 238)
        _lblStrength.Name = "_lblStrength"
        _lblStrength.Size = New Size(10, 15)
        _lblStrength.TabIndex = 10
        _lblStrength.Text = ""
        ' 
        ' _pnlStrength
        ' 
        _pnlStrength.Location = New Point(12, 256)
        _pnlStrength.Name = "_pnlStrength"
        _pnlStrength.Size = New Size(420, 6)
        _pnlStrength.TabIndex = 11
        ' 
        ' lblNotes
        ' 
        lblNotes.AutoSize = True
        lblNotes.Location = New Point(12, 272)
        lblNotes.Name = "lblNotes"
        lblNotes.Size = New Size(30, 15)
        lblNotes.TabIndex = 12
        lblNotes.Text = "Σημειώσεις:"
        ' 
        ' _txtNotes
        ' 
        _txtNotes.AcceptsReturn = True
        _txtNotes.Location = New Point(12, 290)
        _txtNotes.Multiline = True
        _txtNotes.Name = "_txtNotes"
        _txtNotes.ScrollBars = ScrollBars.Vertical
        _txtNotes.Size = New Size(420, 80)
        _txtNotes.TabIndex = 13
        ' 
        ' _btnOk
        ' 
        _btnOk.Location = New Point(12, 452)
        _btnOk.Name = "_btnOk"
        _btnOk.Size = New Size(90, 28)
        _btnOk.TabIndex = 18
        _btnOk.Text = "OK"
        _btnOk.UseVisualStyleBackColor = True
        ' 
        ' btnCancel
        ' 
        btnCancel.DialogResult = DialogResult.Cancel
        btnCancel.Location = New Point(318, 452)
        btnCancel.Name = "btnCancel"
        btnCancel.Size = New Size(114, 28)
        btnCancel.TabIndex = 19
        btnCancel.Text = "Ακύρωση"
        btnCancel.UseVisualStyleBackColor = True
        ' 
        ' lblFolder
        ' 
        lblFolder.AutoSize = True
        lblFolder.Location = New Point(12, 378)
        lblFolder.Name = "lblFolder"
        lblFolder.Size = New Size(30, 15)
        lblFolder.TabIndex = 14
        lblFolder.Text = "Φάκελος:"
        ' 
        ' _txtFolder
        ' 
        _txtFolder.Location = New Point(12, 396)
        _txtFolder.Name = "_txtFolder"
        _txtFolder.ReadOnly = True
        _txtFolder.Size = New Size(300, 23)
        _txtFolder.TabIndex = 15
        ' 
        ' _btnFolder
        ' 
        _btnFolder.Location = New Point(320, 394)
        _btnFolder.Name = "_btnFolder"
        _btnFolder.Size = New Size(108, 26)
        _btnFolder.TabIndex = 16
        _btnFolder.Text = "Επιλογή…"
        _btnFolder.UseVisualStyleBackColor = True
        ' 
        ' _chkFavorite
        ' 
        _chkFavorite.AutoSize = True
        _chkFavorite.Location = New Point(12, 424)
        _chkFavorite.Name = "_chkFavorite"
        _chkFavorite.Size = New Size(30, 19)
        _chkFavorite.TabIndex = 17
        _chkFavorite.Text = "Αγαπημένο"
        _chkFavorite.UseVisualStyleBackColor = True
        ' 
        ' EntryForm
        ' 
        AcceptButton = _btnOk
        CancelButton = btnCancel
        ClientSize = New Size(444, 490)
        Controls.Add(btnCancel)
        Controls.Add(_btnOk)
        Controls.Add(_chkFavorite)
        Controls.Add(_btnFolder)
        Controls.Add(_txtFolder)
        Controls.Add(lblFolder)
        Controls.Add(_txtNotes)
        Controls.Add(lblNotes)
        Controls.Add(_pnlStrength)
        Controls.Add(_lblStrength)
        Controls.Add(_chkShow)
        Controls.Add(_btnGenerate)
        Controls.Add(_txtPassword)
        Controls.Add(lblPassword)
        Controls.Add(_txtUsername)
        Controls.Add(lblUsername)
        Controls.Add(_txtWebsite)
        Controls.Add(lblWebsite)
        Controls.Add(_txtName)
        Controls.Add(lblName)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        Name = "EntryForm"
        StartPosition = FormStartPosition.CenterParent
        Text = "Νέα εγγραφή"
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents lblName As Label
    Friend WithEvents _txtName As TextBox
    Friend WithEvents lblWebsite As Label
    Friend WithEvents _txtWebsite As TextBox
    Friend WithEvents lblUsername As Label
    Friend WithEvents _txtUsername As TextBox
    Friend WithEvents lblPassword As Label
    Friend WithEvents _txtPassword As TextBox
    Friend WithEvents _btnGenerate As Button
    Friend WithEvents _chkShow As CheckBox
    Friend WithEvents _lblStrength As Label
    Friend WithEvents _pnlStrength As Panel
    Friend WithEvents lblNotes As Label
    Friend WithEvents _txtNotes As TextBox
    Friend WithEvents _btnOk As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents lblFolder As Label
    Friend WithEvents _txtFolder As TextBox
    Friend WithEvents _btnFolder As Button
    Friend WithEvents _chkFavorite As CheckBox
End Class
