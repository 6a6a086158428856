Imports System.Threading

Friend Module Program

    ''' <summary>
    ''' Kept for the process lifetime. It is created already owned, so only the first process gets
    ''' createdNew.
    ''' </summary>
    Private _singleInstanceMutex As Mutex
    Private Const MutexName As String = "fenriZa_SingleInstance"
    Private Const ShowEventName As String = "fenriZa_ShowWindow"
    ''' <summary>
    ''' Off Windows (Mono) named mutexes and events do not reach other processes, so this port on
    ''' 127.0.0.1 claims the single-instance slot there and carries the wake-up instead.
    ''' </summary>
    Private Const InstancePort As Integer = 47630

    ''' <summary>Αποδέσμευση του mutex.</summary>
    Friend Sub ReleaseSingleInstance()
        Try
            _singleInstanceMutex?.ReleaseMutex()
        Catch
        End Try
    End Sub

    <STAThread>
    Public Sub Main()
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)

        ' Αν η γραμμή εντολών περιέχει --shortcut-* εκτελείται μόνο η ενέργεια,
        ' χωρίς νέο instance.
        Dim args = Environment.GetCommandLineArgs()
        ' Shortcut arguments run their action and return before the mutex is touched, so they work
        ' while a main window is open and never claim the single-instance slot.
        If args.Any(Function(a) a.StartsWith("--shortcut-", StringComparison.OrdinalIgnoreCase)) Then
            MainForm.RunShortcutFromArgs(args)
            Return
        End If

        Dim createdNew As Boolean
        Dim listener As Net.Sockets.TcpListener = Nothing
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then
            _singleInstanceMutex = New Mutex(True, MutexName, createdNew)
        Else
            listener = New Net.Sockets.TcpListener(Net.IPAddress.Loopback, InstancePort)
            Try : listener.Start() : createdNew = True : Catch : End Try
        End If

        If Not createdNew Then
            ' Υπάρχει ήδη instance — σήκωσε το παράθυρο του και φύγε
            Try
                If listener IsNot Nothing Then
                    Using New Net.Sockets.TcpClient("127.0.0.1", InstancePort)
                    End Using
                    Return
                End If
                ' Wakes the first instance's listener. If its event does not exist yet, the
                ' exception is swallowed and this process just exits.
                Using handle = EventWaitHandle.OpenExisting(ShowEventName)
                    handle.[Set]()
                End Using
            Catch
            End Try
            Return
        End If

        Dim startMinimized = Environment.GetCommandLineArgs().Any(
            Function(a) a.Equals("--startup", StringComparison.OrdinalIgnoreCase))
        Dim mainWindow = New MainForm(startMinimized)

        ' Νήμα που ακούει για αίτημα εμφάνισης από δεύτερο instance
        Dim waitHandle = New EventWaitHandle(False, EventResetMode.AutoReset, ShowEventName)
        Try
            ' Waits with a 1-second timeout in a loop. The event is AutoReset, so each Set
            ' produces one ShowWindow call, marshalled to the UI thread with BeginInvoke. The loop
            ' ends when BeginInvoke throws on a closed window; before the window's handle exists
            ' that one wake is lost and the loop goes on.
            Dim listenThread = New Thread(
                Sub()
                    While True
                        If WaitForWake(waitHandle, listener) Then
                            Try
                                mainWindow.BeginInvoke(Sub() mainWindow.ShowWindow())
                            Catch
                                If mainWindow.IsDisposed Then Exit While
                            End Try
                        End If
                    End While
                End Sub)
            ' As a background thread it never keeps the process alive after the main window
            ' closes.
            listenThread.IsBackground = True
            listenThread.Start()

            Application.Run(mainWindow)
        Finally
            ' Disposed only after Application.Run returns.
            waitHandle.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Waits for a second start: up to a second on the event, or (listener given) until a connection
    ''' comes; that one is read until the caller closes it, so the port is free again at once.
    ''' </summary>
    Private Function WaitForWake(handle As EventWaitHandle, listener As Net.Sockets.TcpListener) As Boolean
        If listener Is Nothing Then Return handle.WaitOne(1000)
        Using client = listener.AcceptTcpClient()
            client.GetStream().ReadByte()
        End Using
        Return True
    End Function

End Module
