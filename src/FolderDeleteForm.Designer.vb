<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FolderDeleteForm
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
        Me._lbl = New System.Windows.Forms.Label()
        Me.btnFull = New System.Windows.Forms.Button()
        Me.btnFolderOnly = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        '_lbl
        '
        Me._lbl.AutoSize = True
        Me._lbl.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me._lbl.Location = New System.Drawing.Point(14, 14)
        Me._lbl.Name = "_lbl"
        Me._lbl.Size = New System.Drawing.Size(194, 17)
        Me._lbl.TabIndex = 0
        Me._lbl.Text = "Επιλέξτε τον τρόπο μεταφοράς στον κάδο:"
        '
        'btnFull
        '
        Me.btnFull.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.btnFull.Location = New System.Drawing.Point(14, 44)
        Me.btnFull.Name = "btnFull"
        Me.btnFull.Size = New System.Drawing.Size(392, 42)
        Me.btnFull.TabIndex = 1
        Me.btnFull.Text = "Μεταφορά φακέλου και εγγραφών στον κάδο"
        Me.btnFull.UseVisualStyleBackColor = True
        '
        'btnFolderOnly
        '
        Me.btnFolderOnly.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.btnFolderOnly.Location = New System.Drawing.Point(14, 92)
        Me.btnFolderOnly.Name = "btnFolderOnly"
        Me.btnFolderOnly.Size = New System.Drawing.Size(392, 42)
        Me.btnFolderOnly.TabIndex = 2
        Me.btnFolderOnly.Text = "Μεταφορά μόνο του φακέλου στον κάδο (οι εγγραφές παραμένουν)"
        Me.btnFolderOnly.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(14, 155)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(392, 30)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Ακύρωση"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'FolderDeleteForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(420, 197)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnFolderOnly)
        Me.Controls.Add(Me.btnFull)
        Me.Controls.Add(Me._lbl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FolderDeleteForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Μεταφορά φακέλου στον κάδο"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents _lbl As Label
    Friend WithEvents btnFull As Button
    Friend WithEvents btnFolderOnly As Button
    Friend WithEvents btnCancel As Button
End Class
