Imports System.ComponentModel

''' <summary>
''' Modal dialog shown when a duplicate (website + username) is found.
''' The user keeps the current entry, uses the new one or merges fields, with an
''' "apply to all" option so a large duplicate import need not be answered row by row.
''' </summary>
Public Class DuplicateResolveForm
    Private ReadOnly _existing As VaultEntry
    Private ReadOnly _candidate As VaultEntry
    Private ReadOnly _baseEntry As VaultEntry
    ''' <summary>
    ''' _baseEntry is the entry the field merge starts from; btnMerge_Click compares it by reference
    ''' with _existing to pick the other side.
    ''' </summary>
    Private ReadOnly _allowApplyAll As Boolean

    ''' <summary>
    ''' Stays Cancel unless a button handler below sets it, so closing through the cancel button or
    ''' the window frame reports Cancel.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Result As DupAction = DupAction.Cancel

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property MergedEntry As VaultEntry

    ''' <summary>
    ''' Only the keep and use-new paths set this; a merge leaves it False.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property ApplyToAll As Boolean = False

    ' Parameterless constructor kept for the designer.
    Public Sub New()
        InitializeComponent()
        _existing = New VaultEntry()
        _candidate = New VaultEntry()
        ' Same reference as _existing, so a merge started from this form pairs it with the empty
        ' candidate.
        _baseEntry = _existing
        _allowApplyAll = True
    End Sub

    Public Sub New(existing As VaultEntry, candidate As VaultEntry,
                   allowApplyAll As Boolean, baseEntry As VaultEntry)
        InitializeComponent()
        _existing = existing
        _candidate = candidate
        _baseEntry = baseEntry
        _allowApplyAll = allowApplyAll
    End Sub

    Private Sub DuplicateResolveForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Icon = CType(MainForm.AppIcon.Clone(), Icon)
        ThemeManager.Apply(Me)
        ControlHoverHelper.ApplyHover(Me)

        curWeb.Text = _existing.Website
        othWeb.Text = _candidate.Website
        curUser.Text = _existing.Username
        othUser.Text = _candidate.Username
        curName.Text = _existing.Name
        othName.Text = _candidate.Name

        ' When hidden, the box keeps its unchecked default, so ApplyToAll comes back False.
        chkApplyAll.Visible = _allowApplyAll
    End Sub

    Private Sub btnKeep_Click(sender As Object, e As EventArgs) Handles btnKeep.Click
        Result = DupAction.KeepExisting
        ApplyToAll = chkApplyAll.Checked
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub btnUseNew_Click(sender As Object, e As EventArgs) Handles btnUseNew.Click
        Result = DupAction.UseNew
        ApplyToAll = chkApplyAll.Checked
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub btnMerge_Click(sender As Object, e As EventArgs) Handles btnMerge.Click
        ' Chosen by reference, not by content: if _baseEntry is _existing the other side is
        ' _candidate; any other base, such as the candidate itself, pairs with _existing.
        Dim other As VaultEntry = If(_baseEntry Is _existing, _candidate, _existing)

        Using form As New FieldMergeForm(_baseEntry, other)
            ' If the merge dialog is not confirmed, this form stays open with Result and
            ' MergedEntry unchanged.
            If form.ShowDialog(Me) = DialogResult.OK Then
                MergedEntry = form.ResultEntry
                Result = DupAction.Merge
                DialogResult = DialogResult.OK
                Close()
            End If
        End Using
    End Sub
End Class
