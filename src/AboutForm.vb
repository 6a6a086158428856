''' <summary>
''' Builds the About dialog's title at load time from the product version, cut to three parts, and
''' the main executable's last write time. It then applies the shared hover styling and gives the OK
''' button focus. Clicking the contact link hands a mail URI to the shell.
''' </summary>
Public Class AboutForm

    Private Sub AboutForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim publishTime = GetPublishTime()
        lblTitle.Text = "fenriZa, Έκδοση " & CurrentVersion() & " — " & publishTime.ToString("dd/MM/yyyy HH:mm")

        ControlHoverHelper.ApplyHover(Me)
        Me.ActiveControl = btnOK
    End Sub

    ''' <summary>
    ''' Last write time of main executable, which reflects the most recent build/publish.
    ''' </summary>
    Private Shared Function GetPublishTime() As DateTime
        Try
            Return IO.File.GetLastWriteTime(Application.ExecutablePath)
        Catch
            ' If the executable's timestamp cannot be read, the current time is shown instead, so
            ' the title always carries a date.
            Return DateTime.Now
        End Try
    End Function

    ''' <summary>
    ''' Keeps only the first three dot-separated parts of the version string.
    ''' </summary>
    Private Function CurrentVersion() As String
        Dim full As String = Application.ProductVersion
        Dim parts = full.Split("."c)
        If parts.Length > 3 Then
            Return String.Join(".", parts.Take(3))
        End If
        Return full
    End Function

    Private Sub lnkEmail_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkEmail.LinkClicked
        Try
            ' UseShellExecute is needed so the URI goes to the registered mail handler. Any
            ' failure, such as no handler being installed, is ignored silently.
            Process.Start(New ProcessStartInfo("mailto:ralvelia@hotmail.com") With {.UseShellExecute = True})
        Catch
        End Try
    End Sub
End Class
