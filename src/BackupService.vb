Imports System.Globalization

''' <summary>
''' Διαχείριση αυτόματων εφεδρικών αντιγράφων του vault.dat στον υποφάκελο
''' backups\ δίπλα στο EXE. Εκτελείται αθόρυβα — η αποτυχία backup ΔΕΝ
''' πρέπει να εμποδίζει τη λειτουργία.
''' </summary>
Public Module BackupService
    ''' <summary>
    ''' ListBackups returns newest first, so PruneBackups deletes everything from index 20 on; with
    ''' 23 backups, the three oldest at indices 20 to 22 are removed.
    ''' </summary>
    Private Const MaxBackups As Integer = 20
    Private Const NamePrefix As String = "vault-"
    Private Const NameExtension As String = ".bin"

    Public Function BackupsDir() As String
        Return IO.Path.Combine(AppContext.BaseDirectory, "backups")
    End Function

    ''' <summary>
    ''' Δημιουργεί backup του τρέχοντος vault.dat. Επιστρέφει το backup path
    ''' ή Nothing αν αποτύχει / δεν υπάρχει vault. Καθαρίζει τα παλιά.
    ''' </summary>
    Public Function CreateBackup() As String
        Try
            Dim vpath = VaultService.GetVaultPath(Nothing)
            If Not IO.File.Exists(vpath) Then Return Nothing
            IO.Directory.CreateDirectory(BackupsDir())
            ' The fixed-width, zero-padded stamp makes name order match time order, which
            ' ListBackups relies on; two backups in the same second get the same name, File.Copy
            ' refuses to overwrite, and the Catch returns Nothing.
            Dim name = NamePrefix & Date.Now.ToString("yyyyMMdd-HHmmss") & NameExtension
            Dim bp = IO.Path.Combine(BackupsDir(), name)
            IO.File.Copy(vpath, bp)
            ' Pruning runs after the copy, so the new file counts toward the limit of 20.
            PruneBackups()
            Return bp
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>Υπάρχοντα backups, από νεότερο σε παλαιότερο.</summary>
    Public Function ListBackups() As List(Of String)
        Dim result As New List(Of String)
        Try
            If Not IO.Directory.Exists(BackupsDir()) Then Return result
            ' The literal pattern must stay in step with NamePrefix and NameExtension; sorting
            ' full paths in descending order equals newest first because every path shares the
            ' same folder and prefix.
            Dim files = IO.Directory.GetFiles(BackupsDir(), "vault-*.bin").
                       OrderByDescending(Function(f) f)
            result = files.ToList()
        Catch
        End Try
        Return result
    End Function

    ''' <summary>Το πρόσφατο backup ή Nothing.</summary>
    Public Function LatestBackup() As String
        Dim lst = ListBackups()
        Return If(lst.Count > 0, lst(0), Nothing)
    End Function

    ''' <summary>Μορφοποιημένο όνομα για UI.</summary>
    Public Function BackupDisplayName(ByVal backupPath As String) As String
        Try
            Dim fname = IO.Path.GetFileNameWithoutExtension(backupPath)
            ' Turns the yyyyMMdd-HHmmss stamp into dd/MM/yyyy HH:mm:ss; a name that does not parse
            ' falls through, and the full path is shown instead.
            If fname.StartsWith(NamePrefix, StringComparison.OrdinalIgnoreCase) Then fname = fname.Substring(NamePrefix.Length)
            Dim dt As Date
            If Date.TryParseExact(fname, "yyyyMMdd-HHmmss", Nothing, DateTimeStyles.None, dt) Then
                Return dt.ToString("dd/MM/yyyy HH:mm:ss")
            End If
        Catch
        End Try
        Return backupPath
    End Function

    ''' <summary>Διαγραφή παλαιότερων από MaxBackups, ασφαλής — αθόρυβα.</summary>
    Public Sub PruneBackups()
        Try
            Dim lst = ListBackups()
            For i = MaxBackups To lst.Count - 1
                ' Each delete has its own Try, so one locked file does not stop the rest from
                ' being removed.
                Try : IO.File.Delete(lst(i)) : Catch : End Try
            Next
        Catch
        End Try
    End Sub

    ''' <summary>Αντικατάσταση του vault.dat από backup file.</summary>
    Public Function RestoreBackup(ByVal backupPath As String) As Boolean
        Try
            If Not IO.File.Exists(backupPath) Then Return False
            ' Overwrites the vault file in place; any copy error, such as a locked file, yields
            ' False.
            IO.File.Copy(backupPath, VaultService.GetVaultPath(Nothing), True)
            Return True
        Catch
            Return False
        End Try
    End Function
End Module
