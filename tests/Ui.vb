Imports System.Reflection
Imports System.Threading

''' <summary>
''' Drives the program's windows as a user would: runs a test on an STA thread, answers the modal
''' dialogs it opens (polled from a WinForms timer inside the dialog's own loop) and reaches the
''' form's private handlers the way its menus and keys do.
''' </summary>
Public Module Ui
    Private ReadOnly Answers As New List(Of KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form)))
    Private _timer As System.Windows.Forms.Timer
    Public ReadOnly Seen As New List(Of String)

    ''' <summary>Runs body on an STA thread with a clean vault.bin, settings.json and backups\.</summary>
    Public Sub Run(body As Action)
        Dim failure As Exception = Nothing
        Dim t As New Thread(Sub()
                                Try
                                    Clean()
                                    body()
                                Catch ex As Exception
                                    failure = ex
                                Finally
                                    Answers.Clear()
                                    ' A timer still running belongs to this thread's loop: the next test
                                    ' could not start it again, so a new one is made there.
                                    _timer?.Dispose() : _timer = Nothing
                                    For Each f In Application.OpenForms.Cast(Of Form)().ToList()
                                        Try : f.Dispose() : Catch : End Try
                                    Next
                                    Clean()
                                End Try
                            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        ' A hung test must not keep the test host alive.
        t.IsBackground = True
        t.Start()
        If Not t.Join(TimeSpan.FromMinutes(2)) Then Throw New TimeoutException("UI test hung")
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    Public Sub Clean()
        Seen.Clear()
        If Directory.Exists(BackupService.BackupsDir()) Then Directory.Delete(BackupService.BackupsDir(), True)
        File.Delete(VaultService.GetVaultPath())
        File.Delete(SettingsService.GetSettingsPath())
        ' No test may reach the built-in update address: the update check points at this machine.
        SettingsService.Save(New AppSettings With {.UpdateUrl = LocalUpdateUrl})
    End Sub

    Public Const LocalUpdateUrl As String = "http://127.0.0.1:47631/manifest.json"

    ''' <summary>Answers the next open dialog of type T (in order of queueing).</summary>
    Public Sub Answer(Of T As Form)(act As Action(Of T))
        Answer(Function(f) TypeOf f Is T, Sub(f) act(DirectCast(f, T)))
    End Sub

    ''' <summary>Answers the next message box with the given result, noting its text in Seen.</summary>
    Public Sub AnswerBox(result As DialogResult)
        Answer(Function(f) f.GetType().Name = "MessageBoxForm",
               Sub(f)
                   Seen.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(f)))
                   f.DialogResult = result
               End Sub)
    End Sub

    ''' <summary>
    ''' Answers the next Open/Save file dialog with path. Mono shows it in an internal form: the
    ''' answer goes to path's folder (as the folder list does), types the name and presses Open/Save.
    ''' </summary>
    Public Sub AnswerFile(path As String)
        Answer(Function(f) f.GetType().Name = "DialogForm",
               Sub(f)
                   Dim dlg = f.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
                   Dim part = Function(name As String) GetType(FileDialog).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dlg)
                   Dim view = part("mwfFileView")
                   view.GetType().GetMethod("ChangeDirectory", {GetType(Object), GetType(String)}).Invoke(view, {Nothing, IO.Path.GetDirectoryName(path)})
                   DirectCast(part("fileNameComboBox"), ComboBox).Text = IO.Path.GetFileName(path)
                   DirectCast(part("openSaveButton"), Button).PerformClick()
               End Sub)
    End Sub

    ''' <summary>Answers the next print dialog (Mono's internal DialogForm) with result.</summary>
    Public Sub AnswerPrint(result As DialogResult)
        Answer(Function(f) f.GetType().Name = "DialogForm", Sub(f) f.DialogResult = result)
    End Sub

    Private Sub Answer(match As Func(Of Form, Boolean), act As Action(Of Form))
        Answers.Add(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(match, act))
        If _timer Is Nothing Then
            _timer = New System.Windows.Forms.Timer With {.Interval = 50}
            AddHandler _timer.Tick, AddressOf Tick
        End If
        _timer.Start()
    End Sub

    Private Sub Tick(sender As Object, e As EventArgs)
        If Answers.Count = 0 Then _timer.Stop() : Return
        Dim forms = Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible AndAlso f.Modal).ToList()
        Dim nextAnswer = Answers(0)
        Dim target = forms.LastOrDefault(nextAnswer.Key)
        If target Is Nothing Then Return
        Answers.RemoveAt(0)
        ' Posted rather than run here: Mono does not fire a timer again while its Tick runs, and the
        ' answer may open the next dialog.
        target.BeginInvoke(New Action(Sub() nextAnswer.Value.Invoke(target)))
    End Sub

    ''' <summary>Calls a member of the form (private ones too), as its menu, key or button does.</summary>
    Public Function Invoke(target As Object, name As String, ParamArray args As Object()) As Object
        Dim m = target.GetType().GetMethods(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static).
            First(Function(x) x.Name = name AndAlso x.GetParameters().Length = args.Length)
        Try
            Return m.Invoke(If(m.IsStatic, Nothing, target), args)
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Function

    Public Function GetField(target As Object, name As String) As Object
        Return target.GetType().GetField(name, BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static).GetValue(target)
    End Function

    Public Sub SetField(target As Object, name As String, value As Object)
        target.GetType().GetField(name, BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static).SetValue(target, value)
    End Sub

    ''' <summary>A control anywhere inside parent by its Name.</summary>
    Public Function Find(Of T As Control)(parent As Control, name As String) As T
        Return DirectCast(parent.Controls.Find(name, True).First(), T)
    End Function

    ''' <summary>Lets queued timers and messages run for ms milliseconds.</summary>
    Public Sub Pump(ms As Integer)
        Dim until = DateTime.Now.AddMilliseconds(ms)
        While DateTime.Now < until
            Application.DoEvents()
            Thread.Sleep(10)
        End While
    End Sub
End Module
