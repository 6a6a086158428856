<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ThemeCustomForm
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
        Me.lblThemeTitle = New System.Windows.Forms.Label()
        Me.lblFormBack = New System.Windows.Forms.Label()
        Me._btnFormBack = New System.Windows.Forms.Button()
        Me.lblControlBack = New System.Windows.Forms.Label()
        Me._btnControlBack = New System.Windows.Forms.Button()
        Me.lblControlFore = New System.Windows.Forms.Label()
        Me._btnControlFore = New System.Windows.Forms.Button()
        Me.lblAccent = New System.Windows.Forms.Label()
        Me._btnAccent = New System.Windows.Forms.Button()
        Me.lblGridBack = New System.Windows.Forms.Label()
        Me._btnGridBack = New System.Windows.Forms.Button()
        Me.lblGridFore = New System.Windows.Forms.Label()
        Me._btnGridFore = New System.Windows.Forms.Button()
        Me.lblMenuBack = New System.Windows.Forms.Label()
        Me._btnMenuBack = New System.Windows.Forms.Button()
        Me.lblMenuFore = New System.Windows.Forms.Label()
        Me._btnMenuFore = New System.Windows.Forms.Button()
        Me.lblMenuIconColor = New System.Windows.Forms.Label()
        Me._btnMenuIconColor = New System.Windows.Forms.Button()
        Me.lblResetTitle = New System.Windows.Forms.Label()
        Me.btnResetWhite = New System.Windows.Forms.Button()
        Me.btnResetDark = New System.Windows.Forms.Button()
        Me.btnResetColorful = New System.Windows.Forms.Button()
        Me.btnResetColorfulGreen = New System.Windows.Forms.Button()
        Me.btnResetColorfulBlue = New System.Windows.Forms.Button()
        Me.lblPreviewCaption = New System.Windows.Forms.Label()
        Me._pnlPreview = New System.Windows.Forms.Panel()
        Me._lblPreviewTitle = New System.Windows.Forms.Label()
        Me._lblPreviewBody = New System.Windows.Forms.Label()
        Me._btnPreviewAccent = New System.Windows.Forms.Button()
        Me._pnlPreviewGrid = New System.Windows.Forms.Panel()
        Me.pnlHeader = New System.Windows.Forms.Panel()
        Me.lblHeader = New System.Windows.Forms.Label()
        Me.lblRow = New System.Windows.Forms.Label()
        Me.lblRow2 = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me._pnlPreview.SuspendLayout()
        Me._pnlPreviewGrid.SuspendLayout()
        Me.pnlHeader.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblThemeTitle
        '
        Me.lblThemeTitle.AutoSize = True
        Me.lblThemeTitle.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblThemeTitle.Location = New System.Drawing.Point(16, 16)
        Me.lblThemeTitle.Name = "lblThemeTitle"
        Me.lblThemeTitle.Size = New System.Drawing.Size(30, 15)
        Me.lblThemeTitle.TabIndex = 0
        Me.lblThemeTitle.Text = "Χρώματα θέματος:"
        '
        'lblFormBack
        '
        Me.lblFormBack.AutoSize = True
        Me.lblFormBack.Location = New System.Drawing.Point(52, 50)
        Me.lblFormBack.Name = "lblFormBack"
        Me.lblFormBack.Size = New System.Drawing.Size(30, 15)
        Me.lblFormBack.TabIndex = 1
        Me.lblFormBack.Text = "Φόντο φόρμας"
        '
        '_btnFormBack
        '
        Me._btnFormBack.FlatAppearance.BorderSize = 1
        Me._btnFormBack.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._btnFormBack.Location = New System.Drawing.Point(16, 44)
        Me._btnFormBack.Name = "_btnFormBack"
        Me._btnFormBack.Size = New System.Drawing.Size(30, 30)
        Me._btnFormBack.TabIndex = 2
        Me._btnFormBack.UseVisualStyleBackColor = True
        '
        'lblControlBack
        '
        Me.lblControlBack.AutoSize = True
        Me.lblControlBack.Location = New System.Drawing.Point(52, 86)
        Me.lblControlBack.Name = "lblControlBack"
        Me.lblControlBack.Size = New System.Drawing.Size(30, 15)
        Me.lblControlBack.TabIndex = 3
        Me.lblControlBack.Text = "Φόντο ελέγχων"
        '
        '_btnControlBack
        '
        Me._btnControlBack.FlatAppearance.BorderSize = 1
        Me._btnControlBack.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._btnControlBack.Location = New System.Drawing.Point(16, 80)
        Me._btnControlBack.Name = "_btnControlBack"
        Me._btnControlBack.Size = New System.Drawing.Size(30, 30)
        Me._btnControlBack.TabIndex = 4
        Me._btnControlBack.UseVisualStyleBackColor = True
        '
        'lblControlFore
        '
        Me.lblControlFore.AutoSize = True
        Me.lblControlFore.Location = New System.Drawing.Point(52, 122)
        Me.lblControlFore.Name = "lblControlFore"
        Me.lblControlFore.Size = New System.Drawing.Size(30, 15)
        Me.lblControlFore.TabIndex = 5
        Me.lblControlFore.Text = "Χρώμα κειμένου"
        '
        '_btnControlFore
        '
        Me._btnControlFore.FlatAppearance.BorderSize = 1
        Me._btnControlFore.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._btnControlFore.Location = New System.Drawing.Point(16, 116)
        Me._btnControlFore.Name = "_btnControlFore"
        Me._btnControlFore.Size = New System.Drawing.Size(30, 30)
        Me._btnControlFore.TabIndex = 6
        Me._btnControlFore.UseVisualStyleBackColor = True
        '
        'lblAccent
        '
        Me.lblAccent.AutoSize = True
        Me.lblAccent.Location = New System.Drawing.Point(52, 158)
        Me.lblAccent.Name = "lblAccent"
        Me.lblAccent.Size = New System.Drawing.Size(30, 15)
        Me.lblAccent.TabIndex = 7
        Me.lblAccent.Text = "Έμφαση (accent)"
        '
        '_btnAccent
        '
        Me._btnAccent.FlatAppearance.BorderSize = 1
        Me._btnAccent.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._btnAccent.Location = New System.Drawing.Point(16, 152)
        Me._btnAccent.Name = "_btnAccent"
        Me._btnAccent.Size = New System.Drawing.Size(30, 30)
        Me._btnAccent.TabIndex = 8
        Me._btnAccent.UseVisualStyleBackColor = True
        '
        'lblGridBack
        '
        Me.lblGridBack.AutoSize = True
        Me.lblGridBack.Location = New System.Drawing.Point(52, 194)
        Me.lblGridBack.Name = "lblGridBack"
        Me.lblGridBack.Size = New System.Drawing.Size(30, 15)
        Me.lblGridBack.TabIndex = 9
        Me.lblGridBack.Text = "Φόντο πίνακα"
        '
        '_btnGridBack
        '
        Me._btnGridBack.FlatAppearance.BorderSize = 1
        Me._btnGridBack.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._btnGridBack.Location = New System.Drawing.Point(16, 188)
        Me._btnGridBack.Name = "_btnGridBack"
        Me._btnGridBack.Size = New System.Drawing.Size(30, 30)
        Me._btnGridBack.TabIndex = 10
        Me._btnGridBack.UseVisualStyleBackColor = True
        '
        'lblGridFore
        '
        Me.lblGridFore.AutoSize = True
        Me.lblGridFore.Location = New System.Drawing.Point(52, 230)
        Me.lblGridFore.Name = "lblGridFore"
        Me.lblGridFore.Size = New System.Drawing.Size(30, 15)
        Me.lblGridFore.TabIndex = 11
        Me.lblGridFore.Text = "Κείμενο πίνακα"
        '
        '_btnGridFore
        '
        Me._btnGridFore.FlatAppearance.BorderSize = 1
        Me._btnGridFore.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._btnGridFore.Location = New System.Drawing.Point(16, 224)
        Me._btnGridFore.Name = "_btnGridFore"
        Me._btnGridFore.Size = New System.Drawing.Size(30, 30)
        Me._btnGridFore.TabIndex = 12
        Me._btnGridFore.UseVisualStyleBackColor = True
        '
        'lblMenuBack
        '
        Me.lblMenuBack.AutoSize = True
        Me.lblMenuBack.Location = New System.Drawing.Point(52, 266)
        Me.lblMenuBack.Name = "lblMenuBack"
        Me.lblMenuBack.Size = New System.Drawing.Size(30, 15)
        Me.lblMenuBack.TabIndex = 13
        Me.lblMenuBack.Text = "Φόντο μενού"
        '
        '_btnMenuBack
        '
        Me._btnMenuBack.FlatAppearance.BorderSize = 1
        Me._btnMenuBack.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._btnMenuBack.Location = New System.Drawing.Point(16, 260)
        Me._btnMenuBack.Name = "_btnMenuBack"
        Me._btnMenuBack.Size = New System.Drawing.Size(30, 30)
        Me._btnMenuBack.TabIndex = 14
        Me._btnMenuBack.UseVisualStyleBackColor = True
        '
        'lblMenuFore
        '
        Me.lblMenuFore.AutoSize = True
        Me.lblMenuFore.Location = New System.Drawing.Point(52, 302)
        Me.lblMenuFore.Name = "lblMenuFore"
        Me.lblMenuFore.Size = New System.Drawing.Size(30, 15)
        Me.lblMenuFore.TabIndex = 15
        Me.lblMenuFore.Text = "Κείμενο μενού"
        '
        '_btnMenuFore
        '
        Me._btnMenuFore.FlatAppearance.BorderSize = 1
        Me._btnMenuFore.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._btnMenuFore.Location = New System.Drawing.Point(16, 296)
        Me._btnMenuFore.Name = "_btnMenuFore"
        Me._btnMenuFore.Size = New System.Drawing.Size(30, 30)
        Me._btnMenuFore.TabIndex = 16
        Me._btnMenuFore.UseVisualStyleBackColor = True
        '
        'lblMenuIconColor
        '
        Me.lblMenuIconColor.AutoSize = True
        Me.lblMenuIconColor.Location = New System.Drawing.Point(52, 338)
        Me.lblMenuIconColor.Name = "lblMenuIconColor"
        Me.lblMenuIconColor.Size = New System.Drawing.Size(30, 15)
        Me.lblMenuIconColor.TabIndex = 17
        Me.lblMenuIconColor.Text = "Χρώμα εικονιδίων"
        '
        '_btnMenuIconColor
        '
        Me._btnMenuIconColor.FlatAppearance.BorderSize = 1
        Me._btnMenuIconColor.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._btnMenuIconColor.Location = New System.Drawing.Point(16, 332)
        Me._btnMenuIconColor.Name = "_btnMenuIconColor"
        Me._btnMenuIconColor.Size = New System.Drawing.Size(30, 30)
        Me._btnMenuIconColor.TabIndex = 18
        Me._btnMenuIconColor.UseVisualStyleBackColor = True
        '
        'lblResetTitle
        '
        Me.lblResetTitle.AutoSize = True
        Me.lblResetTitle.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblResetTitle.Location = New System.Drawing.Point(16, 380)
        Me.lblResetTitle.Name = "lblResetTitle"
        Me.lblResetTitle.Size = New System.Drawing.Size(30, 15)
        Me.lblResetTitle.TabIndex = 19
        Me.lblResetTitle.Text = "Επαναφορά σε βασικό θέμα:"
        '
        'btnResetWhite
        '
        Me.btnResetWhite.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnResetWhite.Location = New System.Drawing.Point(16, 406)
        Me.btnResetWhite.Name = "btnResetWhite"
        Me.btnResetWhite.Size = New System.Drawing.Size(88, 28)
        Me.btnResetWhite.TabIndex = 20
        Me.btnResetWhite.Text = "Λευκό"
        Me.btnResetWhite.UseVisualStyleBackColor = True
        '
        'btnResetDark
        '
        Me.btnResetDark.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnResetDark.Location = New System.Drawing.Point(110, 406)
        Me.btnResetDark.Name = "btnResetDark"
        Me.btnResetDark.Size = New System.Drawing.Size(90, 28)
        Me.btnResetDark.TabIndex = 21
        Me.btnResetDark.Text = "Σκούρο γκρι"
        Me.btnResetDark.UseVisualStyleBackColor = True
        '
        'btnResetColorful
        '
        Me.btnResetColorful.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnResetColorful.Location = New System.Drawing.Point(206, 406)
        Me.btnResetColorful.Name = "btnResetColorful"
        Me.btnResetColorful.Size = New System.Drawing.Size(120, 28)
        Me.btnResetColorful.TabIndex = 22
        Me.btnResetColorful.Text = "Πολύχρωμο (μωβ)"
        Me.btnResetColorful.UseVisualStyleBackColor = True
        '
        'btnResetColorfulGreen
        '
        Me.btnResetColorfulGreen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnResetColorfulGreen.Location = New System.Drawing.Point(332, 406)
        Me.btnResetColorfulGreen.Name = "btnResetColorfulGreen"
        Me.btnResetColorfulGreen.Size = New System.Drawing.Size(132, 28)
        Me.btnResetColorfulGreen.TabIndex = 23
        Me.btnResetColorfulGreen.Text = "Πολύχρωμο (πορτοκαλί)"
        Me.btnResetColorfulGreen.UseVisualStyleBackColor = True
        '
        'btnResetColorfulBlue
        '
        Me.btnResetColorfulBlue.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnResetColorfulBlue.Location = New System.Drawing.Point(470, 406)
        Me.btnResetColorfulBlue.Name = "btnResetColorfulBlue"
        Me.btnResetColorfulBlue.Size = New System.Drawing.Size(130, 28)
        Me.btnResetColorfulBlue.TabIndex = 24
        Me.btnResetColorfulBlue.Text = "Πολύχρωμο (μπλε)"
        Me.btnResetColorfulBlue.UseVisualStyleBackColor = True
        '
        'lblPreviewCaption
        '
        Me.lblPreviewCaption.AutoSize = True
        Me.lblPreviewCaption.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblPreviewCaption.Location = New System.Drawing.Point(380, 16)
        Me.lblPreviewCaption.Name = "lblPreviewCaption"
        Me.lblPreviewCaption.Size = New System.Drawing.Size(30, 15)
        Me.lblPreviewCaption.TabIndex = 25
        Me.lblPreviewCaption.Text = "Προεπισκόπηση:"
        '
        '_pnlPreview
        '
        Me._pnlPreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._pnlPreview.Controls.Add(Me._lblPreviewTitle)
        Me._pnlPreview.Controls.Add(Me._lblPreviewBody)
        Me._pnlPreview.Controls.Add(Me._btnPreviewAccent)
        Me._pnlPreview.Controls.Add(Me._pnlPreviewGrid)
        Me._pnlPreview.Location = New System.Drawing.Point(380, 42)
        Me._pnlPreview.Name = "_pnlPreview"
        Me._pnlPreview.Size = New System.Drawing.Size(224, 200)
        Me._pnlPreview.TabIndex = 26
        '
        '_lblPreviewTitle
        '
        Me._lblPreviewTitle.AutoSize = True
        Me._lblPreviewTitle.Font = New System.Drawing.Font("Segoe UI", 11.0!, System.Drawing.FontStyle.Bold)
        Me._lblPreviewTitle.Location = New System.Drawing.Point(8, 8)
        Me._lblPreviewTitle.Name = "_lblPreviewTitle"
        Me._lblPreviewTitle.Size = New System.Drawing.Size(30, 20)
        Me._lblPreviewTitle.TabIndex = 0
        Me._lblPreviewTitle.Text = "fenriZa"
        '
        '_lblPreviewBody
        '
        Me._lblPreviewBody.AutoSize = True
        Me._lblPreviewBody.Location = New System.Drawing.Point(8, 30)
        Me._lblPreviewBody.Name = "_lblPreviewBody"
        Me._lblPreviewBody.Size = New System.Drawing.Size(30, 15)
        Me._lblPreviewBody.TabIndex = 1
        Me._lblPreviewBody.Text = "Κείμενο επισκόπησης"
        '
        '_btnPreviewAccent
        '
        Me._btnPreviewAccent.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._btnPreviewAccent.Location = New System.Drawing.Point(8, 56)
        Me._btnPreviewAccent.Name = "_btnPreviewAccent"
        Me._btnPreviewAccent.Size = New System.Drawing.Size(80, 26)
        Me._btnPreviewAccent.TabIndex = 2
        Me._btnPreviewAccent.Text = "Κουμπί"
        Me._btnPreviewAccent.UseVisualStyleBackColor = True
        '
        '_pnlPreviewGrid
        '
        Me._pnlPreviewGrid.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._pnlPreviewGrid.Controls.Add(Me.lblRow2)
        Me._pnlPreviewGrid.Controls.Add(Me.lblRow)
        Me._pnlPreviewGrid.Controls.Add(Me.pnlHeader)
        Me._pnlPreviewGrid.Location = New System.Drawing.Point(8, 92)
        Me._pnlPreviewGrid.Name = "_pnlPreviewGrid"
        Me._pnlPreviewGrid.Size = New System.Drawing.Size(208, 80)
        Me._pnlPreviewGrid.TabIndex = 3
        '
        'pnlHeader
        '
        Me.pnlHeader.Controls.Add(Me.lblHeader)
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeader.Location = New System.Drawing.Point(0, 0)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.Size = New System.Drawing.Size(206, 24)
        Me.pnlHeader.TabIndex = 0
        '
        'lblHeader
        '
        Me.lblHeader.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblHeader.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Bold)
        Me.lblHeader.Location = New System.Drawing.Point(0, 0)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(206, 24)
        Me.lblHeader.TabIndex = 0
        Me.lblHeader.Text = "  Όνομα        Ιστοσελίδα"
        Me.lblHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblRow
        '
        Me.lblRow.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblRow.Font = New System.Drawing.Font("Segoe UI", 8.0!)
        Me.lblRow.Location = New System.Drawing.Point(0, 0)
        Me.lblRow.Name = "lblRow"
        Me.lblRow.Size = New System.Drawing.Size(206, 22)
        Me.lblRow.TabIndex = 1
        Me.lblRow.Text = "  example.com   user@email.com"
        Me.lblRow.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblRow2
        '
        Me.lblRow2.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblRow2.Font = New System.Drawing.Font("Segoe UI", 8.0!)
        Me.lblRow2.Location = New System.Drawing.Point(0, 0)
        Me.lblRow2.Name = "lblRow2"
        Me.lblRow2.Size = New System.Drawing.Size(206, 22)
        Me.lblRow2.TabIndex = 2
        Me.lblRow2.Text = "  test.org      user2@mail.com"
        Me.lblRow2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(420, 440)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(90, 28)
        Me.btnOK.TabIndex = 27
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(518, 440)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(90, 28)
        Me.btnCancel.TabIndex = 28
        Me.btnCancel.Text = "Ακύρωση"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'ThemeCustomForm
        '
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(620, 480)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me._pnlPreview)
        Me.Controls.Add(Me.lblPreviewCaption)
        Me.Controls.Add(Me.btnResetColorfulBlue)
        Me.Controls.Add(Me.btnResetColorfulGreen)
        Me.Controls.Add(Me.btnResetColorful)
        Me.Controls.Add(Me.btnResetDark)
        Me.Controls.Add(Me.btnResetWhite)
        Me.Controls.Add(Me.lblResetTitle)
        Me.Controls.Add(Me._btnMenuIconColor)
        Me.Controls.Add(Me.lblMenuIconColor)
        Me.Controls.Add(Me._btnMenuFore)
        Me.Controls.Add(Me.lblMenuFore)
        Me.Controls.Add(Me._btnMenuBack)
        Me.Controls.Add(Me.lblMenuBack)
        Me.Controls.Add(Me._btnGridFore)
        Me.Controls.Add(Me.lblGridFore)
        Me.Controls.Add(Me._btnGridBack)
        Me.Controls.Add(Me.lblGridBack)
        Me.Controls.Add(Me._btnAccent)
        Me.Controls.Add(Me.lblAccent)
        Me.Controls.Add(Me._btnControlFore)
        Me.Controls.Add(Me.lblControlFore)
        Me.Controls.Add(Me._btnControlBack)
        Me.Controls.Add(Me.lblControlBack)
        Me.Controls.Add(Me._btnFormBack)
        Me.Controls.Add(Me.lblFormBack)
        Me.Controls.Add(Me.lblThemeTitle)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ThemeCustomForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Προσαρμογή θέματος"
        Me._pnlPreview.ResumeLayout(False)
        Me._pnlPreview.PerformLayout()
        Me._pnlPreviewGrid.ResumeLayout(False)
        Me.pnlHeader.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblThemeTitle As Label
    Friend WithEvents lblFormBack As Label
    Friend WithEvents _btnFormBack As Button
    Friend WithEvents lblControlBack As Label
    Friend WithEvents _btnControlBack As Button
    Friend WithEvents lblControlFore As Label
    Friend WithEvents _btnControlFore As Button
    Friend WithEvents lblAccent As Label
    Friend WithEvents _btnAccent As Button
    Friend WithEvents lblGridBack As Label
    Friend WithEvents _btnGridBack As Button
    Friend WithEvents lblGridFore As Label
    Friend WithEvents _btnGridFore As Button
    Friend WithEvents lblMenuBack As Label
    Friend WithEvents _btnMenuBack As Button
    Friend WithEvents lblMenuFore As Label
    Friend WithEvents _btnMenuFore As Button
    Friend WithEvents lblMenuIconColor As Label
    Friend WithEvents _btnMenuIconColor As Button
    Friend WithEvents lblResetTitle As Label
    Friend WithEvents btnResetWhite As Button
    Friend WithEvents btnResetDark As Button
    Friend WithEvents btnResetColorful As Button
    Friend WithEvents btnResetColorfulGreen As Button
    Friend WithEvents btnResetColorfulBlue As Button
    Friend WithEvents lblPreviewCaption As Label
    Friend WithEvents _pnlPreview As Panel
    Friend WithEvents _lblPreviewTitle As Label
    Friend WithEvents _lblPreviewBody As Label
    Friend WithEvents _btnPreviewAccent As Button
    Friend WithEvents _pnlPreviewGrid As Panel
    Friend WithEvents pnlHeader As Panel
    Friend WithEvents lblHeader As Label
    Friend WithEvents lblRow As Label
    Friend WithEvents lblRow2 As Label
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button
End Class
