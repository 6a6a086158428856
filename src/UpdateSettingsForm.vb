Public Class UpdateSettingsForm
    ''' <summary>
    ''' Read only in Load to preselect a choice; the form never writes to it, so the user's pick is
    ''' exposed solely through UpdateMode.
    ''' </summary>
    Private ReadOnly _source As AppSettings

    Public ReadOnly Property UpdateMode As String
        Get
            Return If(_radAutomatic.Checked, "Automatic", "Manual")
        End Get
    End Property

    ''' <summary>
    ''' Without settings passed in, a fresh AppSettings supplies the preselection.
    ''' </summary>
    Public Sub New()
        Me.InitializeComponent()
        _source = New AppSettings()
    End Sub

    Public Sub New(settings As AppSettings)
        Me.InitializeComponent()
        _source = settings
    End Sub

    Private Sub UpdateSettingsForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Icon = CType(MainForm.AppIcon.Clone(), Icon)

        ThemeManager.Apply(Me)

        ControlHoverHelper.ApplyHover(Me)

        ' Only a case-insensitive "Manual" selects manual; any other value, including Nothing,
        ' falls back to Automatic.
        If String.Equals(_source.UpdateMode, "Manual", StringComparison.OrdinalIgnoreCase) Then
            _radManual.Checked = True
        Else
            _radAutomatic.Checked = True
        End If
    End Sub

End Class
