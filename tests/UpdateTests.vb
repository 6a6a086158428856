' Runs a small HTTP server on loopback and tests the update check against it. Any request whose
' first bytes contain /manifest.json gets a JSON manifest, and every other request gets the file
' bytes. The first test drives MainForm through the settings dialog and the check-now menu,
' answers both message boxes, then exits and checks that the new file replaced the copy. The
' second test calls UpdateService directly to check hash refusal and version comparison. Each
' Serve must be disposed before the next one, because all of them bind the same fixed port.
Imports System.Net
Imports System.Security.Cryptography
Imports System.Text
Imports System.Threading
Imports System.Threading.Tasks

''' <summary>The update check against an update server on 127.0.0.1 (Ui.LocalUpdateUrl), then the rules the check rests on.</summary>
Public Class UpdateTests
    ''' <summary>
    ''' Serves a manifest for version with one file, fenriZa.exe, until the returned socket is
    ''' disposed (a bare TcpListener: Mono's HttpListener can crash the test host as it unloads).
    ''' </summary>
    Private Shared Function Serve(version As String, file As Byte(), Optional sha As String = Nothing) As Sockets.Socket
        ' If only replaces Nothing, so a passed "" stays empty. The default is the SHA-256 of the
        ' file: BitConverter gives "AB-CD-…", and stripping the dashes leaves 64 uppercase hex
        ' digits.
        sha = If(sha, BitConverter.ToString(SHA256.Create().ComputeHash(file)).Replace("-", ""))
        ' Doubled braces become literal JSON braces. The url points back to this same port, so the
        ' download reaches this listener too.
        Dim f = $"{{""name"":""fenriZa.exe"",""url"":""http://127.0.0.1:47631/fenriZa.exe"",""sha256"":""{sha}"",""size"":{file.Length}}}"
        ' The same entry sits in both withnet and withoutnet, so whichever list the updater reads,
        ' it gets the same file.
        Dim manifest = Encoding.UTF8.GetBytes($"{{""version"":""{version}"",""released"":""2030-01-01"",""notes"":[""Διορθώσεις""],""files"":{{""withnet"":[{f}],""withoutnet"":[{f}]}}}}")
        Dim listener As New Sockets.TcpListener(IPAddress.Loopback, 47631)
        ' ReuseAddress lets a later Serve bind port 47631 right after an earlier listener on it
        ' has closed.
        listener.Server.SetSocketOption(Sockets.SocketOptionLevel.Socket, Sockets.SocketOptionName.ReuseAddress, True)
        listener.Start()
        ' Each loop handles one connection with one request. The bare Catch ends the thread when
        ' disposing the socket makes AcceptTcpClient throw.
        Dim t As New Thread(Sub()
                                Try
                                    While True
                                        Using c = listener.AcceptTcpClient(), s = c.GetStream()
                                            Dim request(4095) As Byte
                                            ' Only this first read of up to 4096 bytes is looked
                                            ' at to pick the reply.
                                            Dim n = s.Read(request, 0, request.Length)
                                            Dim body = If(Encoding.ASCII.GetString(request, 0, n).Contains("/manifest.json"), manifest, file)
                                            ' Content-Length together with Connection: close lets
                                            ' the client read the body without chunking.
                                            Dim head = Encoding.ASCII.GetBytes($"HTTP/1.1 200 OK{vbCrLf}Content-Length: {body.Length}{vbCrLf}Connection: close{vbCrLf}{vbCrLf}")
                                            s.Write(head, 0, head.Length)
                                            s.Write(body, 0, body.Length)
                                        End Using
                                    End While
                                Catch
                                End Try
                            End Sub) With {.IsBackground = True}
        t.Start()
        ' Disposing this socket stops the listener, which ends the accept loop, so Using
        ' Serve(...) bounds the server's lifetime.
        Return listener.Server
    End Function

    <Fact>
    Public Sub CheckNowDownloadsTheNewVersionAndClosingPutsItInPlace()
        ' A copy of the program in a temporary folder stands for the folder beside the exe.
        Dim dir = Path.Combine(Path.GetTempPath(), "fenriZa_update_test")
        ' A folder left by an earlier run is removed first, because File.Copy without overwrite
        ' throws when the target exists.
        If Directory.Exists(dir) Then Directory.Delete(dir, True)
        Directory.CreateDirectory(dir)
        File.Copy(Path.Combine(AppContext.BaseDirectory, "fenriZa.exe"), Path.Combine(dir, "fenriZa.exe"))
        ' These bytes are not a runnable program. The test only compares them byte for byte after
        ' the swap.
        Dim newExe = Encoding.UTF8.GetBytes("fenriZa 99")
        Using Serve("99.0.0", newExe)
            Ui.Run(Sub()
                       ' This setting makes AppContext.BaseDirectory return the temporary folder,
                       ' so the code under test treats the copy as its own exe. Finally resets it.
                       AppDomain.CurrentDomain.SetData("APP_CONTEXT_BASE_DIRECTORY", dir & Path.DirectorySeparatorChar)
                       Try
                           Dim form As New MainForm(True)
                           ' Mono's WindowsFormsSynchronizationContext posts through one shared control made on
                           ' the process's first UI thread (an earlier test's, gone by now), so the check's
                           ' continuations would never run: a control of this thread takes its place.
                           Dim invoker As New Control()
                           ' CreateControl gives the control its handle on this thread, so posted
                           ' continuations run here.
                           invoker.CreateControl()
                           ' The ?. means nothing is set on a runtime without that private field.
                           GetType(WindowsFormsSynchronizationContext).GetField("invoke_control", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)?.SetValue(Nothing, invoker)
                           form.Show()
                           ' The answer is set up before the click below, because the dialog opens
                           ' during that call.
                           Ui.Answer(Of UpdateSettingsForm)(Sub(f)
                                                                Ui.Find(Of RadioButton)(f, "_radManual").Checked = True
                                                                Ui.Find(Of Button)(f, "btnOK").PerformClick()
                                                            End Sub)
                           Ui.Invoke(form, "MnuUpdateSettings_Click", Nothing, EventArgs.Empty)
                           ' Choosing manual saves the mode and stops the automatic update timer.
                           Assert.Equal("Manual", SettingsService.Load().UpdateMode)
                           Assert.False(DirectCast(Ui.GetField(form, "_updateTimer"), System.Windows.Forms.Timer).Enabled)

                           ' The answers are used in order: Yes to the offer that names 99.0.0,
                           ' then OK to the notice after the download.
                           Ui.AnswerBox(DialogResult.Yes)
                           Ui.AnswerBox(DialogResult.OK)
                           Ui.Invoke(form, "MnuCheckUpdateNow_Click", Nothing, EventArgs.Empty)
                           ' This polls up to 200 times at 50 ms, about ten seconds, and pumps
                           ' messages so the check's async steps can finish.
                           For i = 1 To 200
                               If Ui.Seen.Count = 2 Then Exit For
                               Ui.Pump(50)
                           Next
                           Assert.Contains("99.0.0", Ui.Seen(0))
                           Assert.Contains("λήφθηκε", Ui.Seen(1))

                           ' Exiting is what puts the downloaded file in place, clears the pending
                           ' marker and records the new version.
                           Ui.Invoke(form, "MnuExit_Click", Nothing, EventArgs.Empty)
                           Assert.Equal(newExe, File.ReadAllBytes(Path.Combine(dir, "fenriZa.exe")))
                           Assert.False(File.Exists(UpdateService.GetPendingMarkerPath()))
                           Assert.Equal("99.0.0", UpdateService.ReadUpdatedVersion())
                           ' The next start tells it once and clears the marker.
                           Using again As New MainForm(True)
                               again.Show()
                               Assert.Null(UpdateService.ReadUpdatedVersion())
                           End Using
                       Finally
                           AppDomain.CurrentDomain.SetData("APP_CONTEXT_BASE_DIRECTORY", Nothing)
                       End Try
                   End Sub)
        End Using
        Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Async Function WrongShaIsRefusedAndAnOlderOrEqualVersionIsNoUpdate() As Task
        Dim bytes = Encoding.UTF8.GetBytes("fenriZa 99")
        Dim staging = Path.Combine(Path.GetTempPath(), "fenriZa_update_sha_test")
        ' A manifest without a hash is refused like one with a wrong hash.
        For Each sha In {New String("0"c, 64), ""}
            Using Serve("99.0.0", bytes, sha)
                ' The check still returns info because 99.0.0 is newer. The hash only matters at
                ' download.
                Dim info = Await UpdateService.CheckForUpdateAsync(Ui.LocalUpdateUrl)
                Assert.False(Await UpdateService.DownloadAsync(info, staging))
                Assert.False(File.Exists(Path.Combine(staging, "fenriZa.exe")))
            End Using
            ' The staging folder is emptied so the next case starts without leftovers.
            UpdateService.CleanStaging(staging)
        Next
        ' Both a version equal to the current one and a lower one give Nothing.
        For Each version In {UpdateService.CurrentVersion(), "0.9"}
            Using Serve(version, bytes)
                Assert.Null(Await UpdateService.CheckForUpdateAsync(Ui.LocalUpdateUrl))
            End Using
        Next
    End Function
End Class
