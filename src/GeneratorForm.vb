Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Password generator dialog: length and character classes, a generate button and the result.
''' GeneratedPassword returns the shown result; OK closes with DialogResult.OK only when there is
''' one. The characters come from a cryptographic random source.
''' </summary>
Public Class GeneratorForm

    Private Const UpperChars As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
    Private Const LowerChars As String = "abcdefghijklmnopqrstuvwxyz"
    Private Const DigitChars As String = "0123456789"
    Private Const SymbolChars As String = "!@#$%^&*()-_=+[]{};:,.?/"

    Public ReadOnly Property GeneratedPassword As String
        Get
            Return _txtResult.Text
        End Get
    End Property

    Private Sub GeneratorForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Icon = CType(MainForm.AppIcon.Clone(), Icon)
        ThemeManager.Apply(Me)
        ControlHoverHelper.ApplyHover(Me)
        btnGenerate_Click(Nothing, EventArgs.Empty)
    End Sub

    Private Sub btnGenerate_Click(sender As Object, e As EventArgs) Handles btnGenerate.Click
        _txtResult.Text = NewPassword(CInt(_numLength.Value), _chkUpper.Checked, _chkLower.Checked,
                                      _chkDigits.Checked, _chkSymbols.Checked)
        If _txtResult.Text = "" Then
            MessageBox.Show("Επιλέξτε τουλάχιστον μία κατηγορία χαρακτήρων.", "Ειδοποίηση",
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' Χωρίς κωδικό το παράθυρο μένει ανοιχτό
        If _txtResult.Text <> "" Then DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' Returns length characters drawn only from the chosen classes, with at least one of each
    ''' chosen class (drawn again until it holds), or "" when no class is chosen. The length must be
    ''' at least the number of chosen classes; the dialog allows 4 to 128.
    ''' </summary>
    Public Shared Function NewPassword(length As Integer, upper As Boolean, lower As Boolean,
                                       digits As Boolean, symbols As Boolean) As String
        Dim classes As New List(Of String)
        If upper Then classes.Add(UpperChars)
        If lower Then classes.Add(LowerChars)
        If digits Then classes.Add(DigitChars)
        If symbols Then classes.Add(SymbolChars)
        If classes.Count = 0 Then Return ""

        Dim all = String.Concat(classes)
        Dim result As String
        Using rng = RandomNumberGenerator.Create()
            Do
                Dim sb As New StringBuilder(length)
                For i = 1 To length
                    sb.Append(all(RandomIndex(rng, all.Length)))
                Next
                result = sb.ToString()
            Loop Until classes.All(Function(c) result.IndexOfAny(c.ToCharArray()) >= 0)
        End Using
        Return result
    End Function

    ''' <summary>
    ''' Uniform index below n: values from the uneven top of the UInt32 range are drawn again.
    ''' </summary>
    Private Shared Function RandomIndex(rng As RandomNumberGenerator, n As Integer) As Integer
        Dim b(3) As Byte
        Dim limit As UInteger = UInteger.MaxValue - (UInteger.MaxValue Mod CUInt(n))
        Dim v As UInteger
        Do
            rng.GetBytes(b)
            v = BitConverter.ToUInt32(b, 0)
        Loop While v >= limit
        Return CInt(v Mod CUInt(n))
    End Function

End Class
