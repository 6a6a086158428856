''' <summary>
''' TimeSettingsForm
''' ==========================
''' Modal dialog for timed-security settings:
'''   - Automatic application lock after N minutes of idle
'''   - 30-second warning balloon before the lock
'''   - Automatic hiding of revealed passwords after N minutes
'''
''' Returns OK/Cancel via DialogResult and exposes the chosen values as
''' read-only properties.
''' </summary>
Public Class TimeSettingsForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Used only to prefill the controls on load. Nothing in this form writes back to it, so the
    ''' caller must copy the output properties into its settings object itself.
    ''' </summary>
    Private ReadOnly _source As AppSettings

    ' ── Public output properties (read after ShowDialog) ─────────────────
    Public ReadOnly Property AutoLockEnabled As Boolean
        Get
            ' Each output property reads the live control state, so it also returns the user's
            ' edits after Cancel; callers should check DialogResult first.
            Return _chkAutoLock.Checked
        End Get
    End Property

    Public ReadOnly Property WarnBeforeLock As Boolean
        Get
            Return _chkWarn.Checked
        End Get
    End Property

    Public ReadOnly Property AutoLockMinutes As Integer
        Get
            Return CInt(_numMinutes.Value)
        End Get
    End Property

    Public ReadOnly Property HidePasswordsEnabled As Boolean
        Get
            Return _chkHidePasswords.Checked
        End Get
    End Property

    Public ReadOnly Property HidePasswordsMinutes As Integer
        Get
            Return CInt(_numHidePasswords.Value)
        End Get
    End Property

    Public Sub New()
        InitializeComponent()
        ' With no settings supplied, the controls are prefilled from the values of a new
        ' AppSettings instance.
        _source = New AppSettings()
    End Sub

    ''' <summary>
    ''' Uses the supplied AppSettings instance to prefill the controls on load.
    ''' </summary>
    Public Sub New(settings As AppSettings)
        InitializeComponent()
        _source = settings
    End Sub

    Private Sub TimeSettingsForm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Me.Icon = CType(MainForm.AppIcon.Clone(), Global.System.Drawing.Icon)
        ThemeManager.Apply(Me)
        ControlHoverHelper.ApplyHover(Me)
        ' Push settings → controls
        _chkAutoLock.Checked = _source.AutoLockEnabled
        ' The clamp keeps the value inside the control's 1–99 range, because NumericUpDown.Value
        ' throws for values outside Minimum and Maximum. A stored 0 becomes 1 and a stored 150
        ' becomes 99.
        _numMinutes.Value = Math.Min(99, Math.Max(1, _source.AutoLockMinutes))
        _chkWarn.Checked = _source.WarnBeforeLock
        _chkHidePasswords.Checked = _source.HidePasswordsEnabled
        ' Enabled is set directly because CheckedChanged fires only when Checked actually changes.
        ' When the stored value is False, it matches the designer default, so the handler would
        ' not run and the field would stay enabled.
        _numHidePasswords.Enabled = _chkHidePasswords.Checked
        _numHidePasswords.Value = Math.Min(99, Math.Max(1, _source.HidePasswordsMinutes))
    End Sub

    ' Enable the minutes field only when the hide-passwords option is checked.
    Private Sub _chkHidePasswords_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles _chkHidePasswords.CheckedChanged
        _numHidePasswords.Enabled = _chkHidePasswords.Checked
    End Sub

End Class
