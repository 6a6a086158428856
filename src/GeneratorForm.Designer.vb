<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class GeneratorForm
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
        lblLength = New Label()
        _numLength = New NumericUpDown()
        _chkUpper = New CheckBox()
        _chkLower = New CheckBox()
        _chkDigits = New CheckBox()
        _chkSymbols = New CheckBox()
        _txtResult = New TextBox()
        btnGenerate = New Button()
        btnOK = New Button()
        btnCancel = New Button()
        CType(_numLength, System.ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' lblLength
        ' 
        lblLength.AutoSize = True
        lblLength.Location = New Point(12, 16)
        lblLength.Name = "lblLength"
        lblLength.TabIndex = 0
        lblLength.Text = "Μήκος:"
        ' 
        ' _numLength
        ' 
        _numLength.Location = New Point(90, 12)
        _numLength.Maximum = 128
        _numLength.Minimum = 4
        _numLength.Name = "_numLength"
        _numLength.Size = New Size(70, 23)
        _numLength.TabIndex = 1
        _numLength.Value = 16
        ' 
        ' _chkUpper
        ' 
        _chkUpper.AutoSize = True
        _chkUpper.Checked = True
        _chkUpper.Location = New Point(12, 46)
        _chkUpper.Name = "_chkUpper"
        _chkUpper.TabIndex = 2
        _chkUpper.Text = "Κεφαλαία (A-Z)"
        ' 
        ' _chkLower
        ' 
        _chkLower.AutoSize = True
        _chkLower.Checked = True
        _chkLower.Location = New Point(12, 72)
        _chkLower.Name = "_chkLower"
        _chkLower.TabIndex = 3
        _chkLower.Text = "Πεζά (a-z)"
        ' 
        ' _chkDigits
        ' 
        _chkDigits.AutoSize = True
        _chkDigits.Checked = True
        _chkDigits.Location = New Point(210, 46)
        _chkDigits.Name = "_chkDigits"
        _chkDigits.TabIndex = 4
        _chkDigits.Text = "Ψηφία (0-9)"
        ' 
        ' _chkSymbols
        ' 
        _chkSymbols.AutoSize = True
        _chkSymbols.Checked = True
        _chkSymbols.Location = New Point(210, 72)
        _chkSymbols.Name = "_chkSymbols"
        _chkSymbols.TabIndex = 5
        _chkSymbols.Text = "Σύμβολα (!@#$...)"
        ' 
        ' _txtResult
        ' 
        _txtResult.Font = New Font("Consolas", 10F)
        _txtResult.Location = New Point(12, 108)
        _txtResult.Name = "_txtResult"
        _txtResult.ReadOnly = True
        _txtResult.Size = New Size(298, 23)
        _txtResult.TabIndex = 6
        ' 
        ' btnGenerate
        ' 
        btnGenerate.Location = New Point(318, 106)
        btnGenerate.Name = "btnGenerate"
        btnGenerate.Size = New Size(90, 28)
        btnGenerate.TabIndex = 7
        btnGenerate.Text = "Δημιουργία"
        btnGenerate.UseVisualStyleBackColor = True
        ' 
        ' btnOK
        ' 
        btnOK.Location = New Point(220, 150)
        btnOK.Name = "btnOK"
        btnOK.Size = New Size(90, 28)
        btnOK.TabIndex = 8
        btnOK.Text = "OK"
        btnOK.UseVisualStyleBackColor = True
        ' 
        ' btnCancel
        ' 
        btnCancel.DialogResult = DialogResult.Cancel
        btnCancel.Location = New Point(318, 150)
        btnCancel.Name = "btnCancel"
        btnCancel.Size = New Size(90, 28)
        btnCancel.TabIndex = 9
        btnCancel.Text = "Ακύρωση"
        btnCancel.UseVisualStyleBackColor = True
        ' 
        ' GeneratorForm
        ' 
        AcceptButton = btnOK
        AutoScaleMode = AutoScaleMode.Font
        CancelButton = btnCancel
        ClientSize = New Size(420, 190)
        Controls.Add(btnCancel)
        Controls.Add(btnOK)
        Controls.Add(btnGenerate)
        Controls.Add(_txtResult)
        Controls.Add(_chkSymbols)
        Controls.Add(_chkDigits)
        Controls.Add(_chkLower)
        Controls.Add(_chkUpper)
        Controls.Add(_numLength)
        Controls.Add(lblLength)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        Name = "GeneratorForm"
        StartPosition = FormStartPosition.CenterParent
        Text = "Δημιουργία κωδικού"
        CType(_numLength, System.ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents lblLength As Label
    Friend WithEvents _numLength As NumericUpDown
    Friend WithEvents _chkUpper As CheckBox
    Friend WithEvents _chkLower As CheckBox
    Friend WithEvents _chkDigits As CheckBox
    Friend WithEvents _chkSymbols As CheckBox
    Friend WithEvents _txtResult As TextBox
    Friend WithEvents btnGenerate As Button
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button
End Class
