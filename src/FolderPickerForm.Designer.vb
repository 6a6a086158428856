<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FolderPickerForm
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
        Me.btnExpand = New System.Windows.Forms.Button()
        Me.btnCollapse = New System.Windows.Forms.Button()
        Me.tree = New System.Windows.Forms.TreeView()
        Me.btnNew = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnExpand
        '
        Me.btnExpand.Location = New System.Drawing.Point(12, 10)
        Me.btnExpand.Name = "btnExpand"
        Me.btnExpand.Size = New System.Drawing.Size(100, 28)
        Me.btnExpand.TabIndex = 0
        Me.btnExpand.Text = "Ανάπτυξη"
        Me.btnExpand.UseVisualStyleBackColor = True
        '
        'btnCollapse
        '
        Me.btnCollapse.Location = New System.Drawing.Point(118, 10)
        Me.btnCollapse.Name = "btnCollapse"
        Me.btnCollapse.Size = New System.Drawing.Size(100, 28)
        Me.btnCollapse.TabIndex = 1
        Me.btnCollapse.Text = "Σύμπτυξη"
        Me.btnCollapse.UseVisualStyleBackColor = True
        '
        'tree
        '
        Me.tree.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tree.HideSelection = False
        Me.tree.Location = New System.Drawing.Point(12, 44)
        Me.tree.Name = "tree"
        Me.tree.Size = New System.Drawing.Size(396, 334)
        Me.tree.TabIndex = 2
        '
        'btnNew
        '
        Me.btnNew.Location = New System.Drawing.Point(12, 384)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(120, 28)
        Me.btnNew.TabIndex = 3
        Me.btnNew.Text = "Νέος φάκελος…"
        Me.btnNew.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOk.Location = New System.Drawing.Point(243, 384)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(80, 28)
        Me.btnOk.TabIndex = 4
        Me.btnOk.Text = "OK"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(328, 384)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 28)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Ακύρωση"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'FolderPickerForm
        '
        Me.AcceptButton = Me.btnOk
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(420, 420)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnNew)
        Me.Controls.Add(Me.tree)
        Me.Controls.Add(Me.btnCollapse)
        Me.Controls.Add(Me.btnExpand)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FolderPickerForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Επιλογή φακέλου"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnExpand As Button
    Friend WithEvents btnCollapse As Button
    Friend WithEvents tree As TreeView
    Friend WithEvents btnNew As Button
    Friend WithEvents btnOk As Button
    Friend WithEvents btnCancel As Button
End Class
