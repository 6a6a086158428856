''' <summary>
''' Message filter that reports every keyboard and mouse message to MainForm.RegisterActivity, so
''' auto-lock counts from the last input. It never consumes a message.
''' </summary>
Public Class ActivityFilter
    Implements IMessageFilter

    Private ReadOnly _form As MainForm

    Public Sub New(form As MainForm)
        _form = form
    End Sub

    ''' <summary>
    ''' WM_KEYFIRST..WM_KEYLAST (&amp;H100..&amp;H109) and WM_MOUSEFIRST..WM_MOUSELAST
    ''' (&amp;H200..&amp;H20E) count as activity. Always returns False, so the message goes on.
    ''' </summary>
    Public Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
        Select Case m.Msg
            Case &H100 To &H109, &H200 To &H20E
                _form.RegisterActivity()
        End Select
        Return False
    End Function

End Class
