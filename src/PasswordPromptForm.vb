''' <summary>
''' Modal password prompt. The constructor fills in the prompt label and the window title. On Load,
''' the form measures the prompt text as it wraps at 440 wide, then moves the textbox and buttons
''' below it and grows the window to fit. Enter and Esc map to OK and Cancel through AcceptButton
''' and CancelButton.
''' </summary>
Public Class PasswordPromptForm

#Region "Properties"

    Public ReadOnly Property Password As String
        Get
            ' Reads the textbox at call time, so the typed text comes back whether the dialog
            ' closed with OK or Cancel.
            Return _txtPassword.Text
        End Get
    End Property

#End Region

#Region "Constructors"

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(prompt As String, title As String)
        InitializeComponent()
        lblPrompt.Text = prompt
        Text = title
    End Sub

#End Region

#Region "Window"

    Private Sub PasswordPromptForm_Load(sender As Object, e As EventArgs) _
        Handles MyBase.Load
        Icon = CType(MainForm.AppIcon.Clone(), Icon)
        ThemeManager.Apply(Me)
        ControlHoverHelper.ApplyHover(Me)

        Const margin As Integer = 12
        Const labelWidth As Integer = 440

        ' Προσαρμογή ύψους label στο περιεχόμενο
        Dim textSize = TextRenderer.MeasureText(
            lblPrompt.Text,
            lblPrompt.Font,
            New Size(labelWidth, 10000),
            TextFormatFlags.WordBreak Or TextFormatFlags.TextBoxControl)
        ' The height is measured with an effectively unbounded box, so the label grows to any line
        ' count. For example, three lines of 15 give 45, which puts the textbox at 12 + 45 + 8 =
        ' 65.
        lblPrompt.Height = textSize.Height

        ' TextBox ακριβώς κάτω από το prompt
        Dim top = margin + textSize.Height + 8
        _txtPassword.Location = New Point(margin, top)

        ' Κουμπιά ακριβώς κάτω από το TextBox
        Dim btnTop = top + _txtPassword.Height + 10
        btnOK.Location = New Point(254, btnTop)
        btnCancel.Location = New Point(358, btnTop)

        ' Ζήτα ClientSize ώστε το password textbox να φτάνει στο δεξί άκρο
        ClientSize = New Size(labelWidth + margin * 2, btnTop + 40)

        _txtPassword.Focus()
    End Sub

#End Region

End Class
