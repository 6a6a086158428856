Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' Progress window for work run on the UI thread: the caller calls UpdateProgress inside its loop
''' and polls Cancelled to decide when to stop.
''' </summary>
Public Class ProgressForm : Inherits Form
    Private _prg As ProgressBar
    Private _lbl As Label
    Private _lblCount As Label
    Private _btnCancel As Button
    ''' <summary>
    ''' Set only by the Cancel button and never reset.
    ''' </summary>
    Private _cancelled As Boolean = False

    Public ReadOnly Property Cancelled As Boolean
        Get
            Return Me._cancelled
        End Get
    End Property

    Public Sub New(title As String)
        Me.Text = title
        Me.ClientSize = New Size(380, 130)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ControlBox = False

        Me._prg = New ProgressBar() With {.Location = New Point(12, 12), .Size = New Size(356, 24), .Style = ProgressBarStyle.Continuous, .Minimum = 0, .Maximum = 100}
        Me._lbl = New Label() With {.Location = New Point(12, 44), .Size = New Size(356, 20), .AutoEllipsis = True, .Text = ""}
        Me._lblCount = New Label() With {.Location = New Point(12, 66), .Size = New Size(356, 20), .AutoEllipsis = True, .Text = ""}
        Me._btnCancel = New Button() With {.Location = New Point(268, 92), .Size = New Size(100, 28), .Text = "Ακύρωση"}

        Me.Controls.Add(Me._prg)
        Me.Controls.Add(Me._lbl)
        Me.Controls.Add(Me._lblCount)
        Me.Controls.Add(Me._btnCancel)

        ' Cancel only raises the flag; closing the form is left to the caller.
        AddHandler Me._btnCancel.Click, Sub(a, b) Me._cancelled = True

        ControlHoverHelper.ApplyHover(Me)
    End Sub

    Public Sub UpdateProgress(percent As Integer, status As String, current As Integer, total As Integer)
        ' Clamped because ProgressBar.Value throws outside 0..100, so 120 shows as 100 and -5 as
        ' 0.
        Me._prg.Value = Math.Max(0, Math.Min(100, percent))
        ' A null or empty status keeps the previous message, while the count line is rewritten on
        ' every call.
        If Not String.IsNullOrEmpty(status) Then Me._lbl.Text = status
        Me._lblCount.Text = "Σελιδοδείκτες: " & current & " / " & total
        ' Pumps pending messages so the form repaints and a Cancel click is handled while the
        ' caller's loop holds the UI thread.
        Application.DoEvents()
    End Sub
End Class
