''' <summary>
''' Shown modally; the caller reads Password only after ShowDialog returns OK.
''' </summary>
Public Class LoginForm
    Private ReadOnly _setupMode As Boolean

    Public ReadOnly Property Password As String
        Get
            ' Returns the text exactly as typed, untrimmed.
            Return _txtPassword.Text
        End Get
    End Property

    Public Sub New()
        InitializeComponent()
        _setupMode = False
    End Sub

    Public Sub New(setupMode As Boolean)
        InitializeComponent()
        _setupMode = setupMode
    End Sub

    Private Sub LoginForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Icon = CType(MainForm.AppIcon.Clone(), Icon)
        ThemeManager.Apply(Me)
        ControlHoverHelper.ApplyHover(Me)

        If _setupMode Then
            Text = "Ρύθμιση κύριου κωδικού"
            lblPrompt.Text = "Ορίστε έναν κύριο κωδικό πρόσβασης. Θα χρησιμοποιείται για την κρυπτογράφηση όλων των δεδομένων σας και δεν μπορεί να ανακτηθεί αν τον ξεχάσετε."
        Else
            Text = "Ξεκλείδωμα θόλου"
            lblPrompt.Text = "Εισάγετε τον κύριο κωδικό πρόσβασης για να ξεκλειδώσετε τον θόλο:"
            ' Outside setup mode the confirmation field is hidden, and the check in btnOK_Click is
            ' gated on _setupMode too, so it never blocks unlocking.
            lblConfirm.Visible = False
            _txtConfirm.Visible = False
        End If
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' Length counts characters, so "abc" is rejected and "abcd" passes.
        If _txtPassword.Text.Length < 4 Then
            MessageBox.Show("Ο κύριος κωδικός πρέπει να έχει τουλάχιστον 4 χαρακτήρες.", "Ειδοποίηση", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' Only a passing check sets OK (Mono closes a dialog as soon as a button sets its
            ' result), so the dialog stays open for another try.
            DialogResult = DialogResult.None
            Return
        End If
        If _setupMode AndAlso _txtConfirm.Text <> _txtPassword.Text Then
            MessageBox.Show("Οι δύο κωδικοί δεν ταιριάζουν.", "Ειδοποίηση", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ' Same as above.
            DialogResult = DialogResult.None
            Return
        End If
        DialogResult = DialogResult.OK
    End Sub
End Class
