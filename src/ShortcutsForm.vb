''' <summary>
''' Holds no shortcut logic itself: each button only runs the matching action handed in by the
''' caller, and the dialog stays open afterwards so several actions can be run in one visit.
''' </summary>
Public Class ShortcutsForm

    ''' <summary>
    ''' All eight actions are set only by the parameterised constructor and may be Nothing.
    ''' </summary>
    Private ReadOnly _onCreateMenuCurrent As Action
    Private ReadOnly _onCreateMenuAll As Action
    Private ReadOnly _onCreateStartupCurrent As Action
    Private ReadOnly _onCreateStartupAll As Action
    Private ReadOnly _onDeleteMenuCurrent As Action
    Private ReadOnly _onDeleteMenuAll As Action
    Private ReadOnly _onDeleteStartupCurrent As Action
    Private ReadOnly _onDeleteStartupAll As Action

    ''' <summary>
    ''' With this constructor every action stays Nothing, so only the Close button has any effect.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Arguments are all of type Action and are matched by position, so swapping two silently wires
    ''' a button to the wrong operation.
    ''' </summary>
    Public Sub New(ByVal onCreateMenuCurrent As Action, ByVal onCreateMenuAll As Action, ByVal onCreateStartupCurrent As Action,
                   ByVal onCreateStartupAll As Action, ByVal onDeleteMenuCurrent As Action, ByVal onDeleteMenuAll As Action,
                   ByVal onDeleteStartupCurrent As Action, ByVal onDeleteStartupAll As Action)
        InitializeComponent()
        _onCreateMenuCurrent = onCreateMenuCurrent
        _onCreateMenuAll = onCreateMenuAll
        _onCreateStartupCurrent = onCreateStartupCurrent
        _onCreateStartupAll = onCreateStartupAll
        _onDeleteMenuCurrent = onDeleteMenuCurrent
        _onDeleteMenuAll = onDeleteMenuAll
        _onDeleteStartupCurrent = onDeleteStartupCurrent
        _onDeleteStartupAll = onDeleteStartupAll
    End Sub

    ''' <summary>
    ''' The form's icon is set from a clone of the main window's icon, and the theme is applied to
    ''' the whole form before hover handling.
    ''' </summary>
    Private Sub ShortcutsForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Icon = CType(MainForm.AppIcon.Clone(), Icon)
        ThemeManager.Apply(Me)
        Call ControlHoverHelper.ApplyHover(Me)
    End Sub

    Private Sub btnCreateMenuCurrent_Click(sender As Object, e As EventArgs) Handles btnCreateMenuCurrent.Click
        ' The null-conditional call makes a missing action a no-op, and any exception the action
        ' throws surfaces in this click handler.
        _onCreateMenuCurrent?.Invoke()
    End Sub

    Private Sub btnCreateMenuAll_Click(sender As Object, e As EventArgs) Handles btnCreateMenuAll.Click
        _onCreateMenuAll?.Invoke()
    End Sub

    Private Sub btnCreateStartupCurrent_Click(sender As Object, e As EventArgs) Handles btnCreateStartupCurrent.Click
        _onCreateStartupCurrent?.Invoke()
    End Sub

    Private Sub btnCreateStartupAll_Click(sender As Object, e As EventArgs) Handles btnCreateStartupAll.Click
        _onCreateStartupAll?.Invoke()
    End Sub

    Private Sub btnDeleteMenuCurrent_Click(sender As Object, e As EventArgs) Handles btnDeleteMenuCurrent.Click
        _onDeleteMenuCurrent?.Invoke()
    End Sub

    Private Sub btnDeleteMenuAll_Click(sender As Object, e As EventArgs) Handles btnDeleteMenuAll.Click
        _onDeleteMenuAll?.Invoke()
    End Sub

    Private Sub btnDeleteStartupCurrent_Click(sender As Object, e As EventArgs) Handles btnDeleteStartupCurrent.Click
        _onDeleteStartupCurrent?.Invoke()
    End Sub

    Private Sub btnDeleteStartupAll_Click(sender As Object, e As EventArgs) Handles btnDeleteStartupAll.Click
        ' Same pattern as the other seven handlers.
        _onDeleteStartupAll?.Invoke()
    End Sub

End Class
