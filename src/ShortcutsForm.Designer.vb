<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ShortcutsForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Απαιτείται από τον σχεδιαστή.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Καθαρισμός όλων των χρησιμοποιούμενων πόρων.
    ''' </summary>
    ''' <param name="disposing">True αν ο καθαρισμός του διαχειριζόμενου πόρου πρέπει να εκτελεστεί, αλλιώς False.</param>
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

    'Απαιτείται από τον Σχεδιαστή Windows Forms
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        grpCreate = New GroupBox()
        btnCreateMenuCurrent = New Button()
        btnCreateMenuAll = New Button()
        btnCreateStartupCurrent = New Button()
        btnCreateStartupAll = New Button()
        grpDelete = New GroupBox()
        btnDeleteMenuCurrent = New Button()
        btnDeleteMenuAll = New Button()
        btnDeleteStartupCurrent = New Button()
        btnDeleteStartupAll = New Button()
        btnClose = New Button()
        grpCreate.SuspendLayout()
        grpDelete.SuspendLayout()
        SuspendLayout()
        ' 
        ' grpCreate
        ' 
        grpCreate.Controls.Add(btnCreateMenuCurrent)
        grpCreate.Controls.Add(btnCreateMenuAll)
        grpCreate.Controls.Add(btnCreateStartupCurrent)
        grpCreate.Controls.Add(btnCreateStartupAll)
        grpCreate.ForeColor = Color.FromArgb(CByte(0), CByte(128), CByte(0))
        grpCreate.Location = New Point(12, 8)
        grpCreate.Name = "grpCreate"
        grpCreate.Size = New Size(396, 150)
        grpCreate.TabIndex = 0
        grpCreate.TabStop = False
        grpCreate.Text = "Δημιουργία συντόμευσης"
        ' 
        ' btnCreateMenuCurrent
        ' 
        btnCreateMenuCurrent.Location = New Point(14, 22)
        btnCreateMenuCurrent.Name = "btnCreateMenuCurrent"
        btnCreateMenuCurrent.Size = New Size(368, 26)
        btnCreateMenuCurrent.TabIndex = 0
        btnCreateMenuCurrent.Text = "Στο μενού έναρξης για τον τρέχοντα χρήστη"
        btnCreateMenuCurrent.UseVisualStyleBackColor = True
        ' 
        ' btnCreateMenuAll
        ' 
        btnCreateMenuAll.Location = New Point(14, 54)
        btnCreateMenuAll.Name = "btnCreateMenuAll"
        btnCreateMenuAll.Size = New Size(368, 26)
        btnCreateMenuAll.TabIndex = 1
        btnCreateMenuAll.Text = "Στο μενού έναρξης για όλους τους χρήστες"
        btnCreateMenuAll.UseVisualStyleBackColor = True
        ' 
        ' btnCreateStartupCurrent
        ' 
        btnCreateStartupCurrent.Location = New Point(14, 86)
        btnCreateStartupCurrent.Name = "btnCreateStartupCurrent"
        btnCreateStartupCurrent.Size = New Size(368, 26)
        btnCreateStartupCurrent.TabIndex = 2
        btnCreateStartupCurrent.Text = "Για αυτόματη εκκίνηση με τα Windows για τον τρέχοντα χρήστη"
        btnCreateStartupCurrent.UseVisualStyleBackColor = True
        ' 
        ' btnCreateStartupAll
        ' 
        btnCreateStartupAll.Location = New Point(14, 118)
        btnCreateStartupAll.Name = "btnCreateStartupAll"
        btnCreateStartupAll.Size = New Size(368, 26)
        btnCreateStartupAll.TabIndex = 3
        btnCreateStartupAll.Text = "Για αυτόματη εκκίνηση με τα Windows για όλους τους χρήστες"
        btnCreateStartupAll.UseVisualStyleBackColor = True
        ' 
        ' grpDelete
        ' 
        grpDelete.Controls.Add(btnDeleteMenuCurrent)
        grpDelete.Controls.Add(btnDeleteMenuAll)
        grpDelete.Controls.Add(btnDeleteStartupCurrent)
        grpDelete.Controls.Add(btnDeleteStartupAll)
        grpDelete.ForeColor = Color.FromArgb(CByte(192), CByte(0), CByte(0))
        grpDelete.Location = New Point(12, 176)
        grpDelete.Name = "grpDelete"
        grpDelete.Size = New Size(396, 150)
        grpDelete.TabIndex = 1
        grpDelete.TabStop = False
        grpDelete.Text = "Διαγραφή συντόμευσης"
        ' 
        ' btnDeleteMenuCurrent
        ' 
        btnDeleteMenuCurrent.Location = New Point(14, 22)
        btnDeleteMenuCurrent.Name = "btnDeleteMenuCurrent"
        btnDeleteMenuCurrent.Size = New Size(368, 26)
        btnDeleteMenuCurrent.TabIndex = 0
        btnDeleteMenuCurrent.Text = "Από το μενού έναρξης για τον τρέχοντα χρήστη"
        btnDeleteMenuCurrent.UseVisualStyleBackColor = True
        ' 
        ' btnDeleteMenuAll
        ' 
        btnDeleteMenuAll.Location = New Point(14, 54)
        btnDeleteMenuAll.Name = "btnDeleteMenuAll"
        btnDeleteMenuAll.Size = New Size(368, 26)
        btnDeleteMenuAll.TabIndex = 1
        btnDeleteMenuAll.Text = "Από το μενού έναρξης για όλους τους χρήστες"
        btnDeleteMenuAll.UseVisualStyleBackColor = True
        ' 
        ' btnDeleteStartupCurrent
        ' 
        btnDeleteStartupCurrent.Location = New Point(14, 86)
        btnDeleteStartupCurrent.Name = "btnDeleteStartupCurrent"
        btnDeleteStartupCurrent.Size = New Size(368, 26)
        btnDeleteStartupCurrent.TabIndex = 2
        btnDeleteStartupCurrent.Text = "Της αυτόματης εκκίνησης με τα Windows για τον τρέχοντα χρήστη"
        btnDeleteStartupCurrent.UseVisualStyleBackColor = True
        ' 
        ' btnDeleteStartupAll
        ' 
        btnDeleteStartupAll.Location = New Point(14, 118)
        btnDeleteStartupAll.Name = "btnDeleteStartupAll"
        btnDeleteStartupAll.Size = New Size(368, 26)
        btnDeleteStartupAll.TabIndex = 3
        btnDeleteStartupAll.Text = "Της αυτόματης εκκίνησης με τα Windows για όλους τους χρήστες"
        btnDeleteStartupAll.UseVisualStyleBackColor = True
        ' 
        ' btnClose
        ' 
        btnClose.DialogResult = DialogResult.Cancel
        btnClose.Location = New Point(155, 336)
        btnClose.Name = "btnClose"
        btnClose.Size = New Size(110, 32)
        btnClose.TabIndex = 2
        btnClose.Text = "Κλείσιμο"
        btnClose.UseVisualStyleBackColor = True
        ' 
        ' ShortcutsForm
        ' 
        CancelButton = btnClose
        ClientSize = New Size(420, 384)
        Controls.Add(btnClose)
        Controls.Add(grpDelete)
        Controls.Add(grpCreate)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        Name = "ShortcutsForm"
        StartPosition = FormStartPosition.CenterParent
        Text = "Συντομεύσεις"
        grpCreate.ResumeLayout(False)
        grpDelete.ResumeLayout(False)
        ResumeLayout(False)
    End Sub

    Friend WithEvents grpCreate As GroupBox
    Friend WithEvents btnCreateMenuCurrent As Button
    Friend WithEvents btnCreateMenuAll As Button
    Friend WithEvents btnCreateStartupCurrent As Button
    Friend WithEvents btnCreateStartupAll As Button
    Friend WithEvents grpDelete As GroupBox
    Friend WithEvents btnDeleteMenuCurrent As Button
    Friend WithEvents btnDeleteMenuAll As Button
    Friend WithEvents btnDeleteStartupCurrent As Button
    Friend WithEvents btnDeleteStartupAll As Button
    Friend WithEvents btnClose As Button

End Class
