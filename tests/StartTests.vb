''' <summary>
''' Drives first and later starts of MainForm through queued login answers, then checks the window
''' icon stream. Login only queues a LoginForm answer, so it must be called before whatever opens
''' that dialog. The first test keeps one vault across two MainForm instances because Ui.Run cleans
''' the vault only before and after the whole body.
''' </summary>
Public Class StartTests
    Friend Shared Sub Login(password As String, Optional confirm As String = Nothing)
        Ui.Answer(Of LoginForm)(Sub(f)
                                    Ui.Find(Of TextBox)(f, "_txtPassword").Text = password
                                    If confirm IsNot Nothing Then Ui.Find(Of TextBox)(f, "_txtConfirm").Text = confirm
                                    Ui.Find(Of Button)(f, "btnOK").PerformClick()
                                End Sub)
    End Sub

    <Fact>
    Public Sub FirstStartCreatesTheVaultAndLaterStartsUnlockIt()
        Ui.Run(Sub()
                   Using form As New MainForm()
                       ' Three logins with a box answered after each of the first two; the test
                       ' expects exactly two boxes, then a vault once the matching pair unlocks.
                       Login("abc", "abc")
                       Ui.AnswerBox(DialogResult.OK)
                       Login("abcd", "abce")
                       Ui.AnswerBox(DialogResult.OK)
                       Login("abcd", "abcd")
                       Ui.Invoke(form, "Unlock", True, True)
                       Assert.True(VaultService.VaultExists())
                       Assert.Equal(2, Ui.Seen.Count)
                   End Using
                   Using form As New MainForm()
                       ' The vault from the first form is still there: a wrong password gets a
                       ' box, then the right one unlocks and is kept in _masterPassword.
                       Login("wrong")
                       Ui.AnswerBox(DialogResult.OK)
                       Login("abcd")
                       Ui.Invoke(form, "Unlock", True, True)
                       Assert.Contains("Λάθος", Ui.Seen.Last())
                       Assert.Equal("abcd", Ui.GetField(form, "_masterPassword"))
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub WindowIconStreamHoldsTheThreeSizesAndMonoLoadsEach()
        For Each size In {16, 32, 48}
            ' Bytes 4 to 5 of an ICO header hold the image count, so 3 means all three sizes are
            ' present; rewinding lets Icon read the whole stream.
            Using ms = IconHelper.CreateMultiIcon(ChrW(&HE72E), {16, 32, 48}, Drawing.Color.FromArgb(0, 120, 212), 0.6F)
                Dim header = New Byte(5) {}
                ms.Read(header, 0, 6)
                Assert.Equal(3, BitConverter.ToInt16(header, 4))
                ms.Position = 0
                Using icon As New Drawing.Icon(ms, size, size)
                    Assert.Equal(size, icon.Width)
                End Using
            End Using
        Next
    End Sub
End Class
