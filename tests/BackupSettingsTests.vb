''' <summary>
''' Checks backup creation, listing, restore and pruning, and the clamping and fallback rules of the
''' settings file, all against the real vault, backups and settings paths. The constructor calls
''' Dispose, and xUnit builds a new instance for each test and disposes it afterwards, so each test
''' starts and ends with the backups folder, vault file and settings file removed.
''' </summary>
Public Class BackupSettingsTests
    Implements IDisposable

    Public Sub New()
        Dispose()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(BackupService.BackupsDir()) Then Directory.Delete(BackupService.BackupsDir(), True)
        File.Delete(VaultService.GetVaultPath())
        File.Delete(SettingsService.GetSettingsPath())
    End Sub

    <Fact>
    Public Sub BackupIsListedAndRestoresTheVault()
        ' The constructor deleted the vault file, so there is nothing to back up and no path comes
        ' back.
        Assert.Null(BackupService.CreateBackup())
        VaultService.SaveVault("m", New List(Of VaultEntry) From {New VaultEntry With {.Name = "πρώτο"}}, New List(Of VaultEntry))
        Dim bp = BackupService.CreateBackup()
        Assert.Equal(bp, BackupService.LatestBackup())
        ' The shown name is a date and time: two digits for each part except a four-digit year.
        Assert.Matches("^\d\d/\d\d/\d{4} \d\d:\d\d:\d\d$", BackupService.BackupDisplayName(bp))
        VaultService.SaveVault("m", New List(Of VaultEntry), New List(Of VaultEntry))
        Assert.True(BackupService.RestoreBackup(bp))
        Assert.Equal("πρώτο", VaultService.LoadVault("m").Entries.Single().Name)
        ' A path that does not exist is reported as false rather than thrown.
        Assert.False(BackupService.RestoreBackup(bp & ".missing"))
    End Sub

    <Fact>
    Public Sub PruneKeepsTheNewestTwenty()
        Directory.CreateDirectory(BackupService.BackupsDir())
        ' Twenty-three backups dated 1 to 23 January 2000 at noon. After pruning, twenty remain,
        ' newest (the 23rd) first and the 4th last, so the 1st to 3rd are dropped.
        For i = 1 To 23
            File.WriteAllText(Path.Combine(BackupService.BackupsDir(), $"vault-200001{i:00}-120000.bin"), "x")
        Next
        BackupService.PruneBackups()
        Dim left = BackupService.ListBackups()
        Assert.Equal(20, left.Count)
        Assert.EndsWith("vault-20000123-120000.bin", left.First())
        Assert.EndsWith("vault-20000104-120000.bin", left.Last())
    End Sub

    <Fact>
    Public Sub SettingsAreClampedAndBadFilesGiveDefaults()
        ' Out-of-range values are pulled to the nearest limit: AutoLockMinutes 0 becomes 1 and
        ' HidePasswordsMinutes 150 becomes 99, while the theme name passes through unchanged.
        File.WriteAllText(SettingsService.GetSettingsPath(), "{""AutoLockMinutes"":0,""HidePasswordsMinutes"":150,""ThemeName"":""Office2010Black""}")
        Dim s = SettingsService.Load()
        Assert.Equal(1, s.AutoLockMinutes)
        Assert.Equal(99, s.HidePasswordsMinutes)
        Assert.Equal("Office2010Black", s.ThemeName)
        File.WriteAllText(SettingsService.GetSettingsPath(), "{not json")
        ' A file that is not JSON gives the defaults, where AutoLockMinutes is 5.
        Assert.Equal(5, SettingsService.Load().AutoLockMinutes)
    End Sub

    <Fact>
    Public Sub SettingsThatCannotBeWrittenAreReported()
        Ui.Run(Sub()
                   ' A folder in the file's place makes the write fail, as a read-only install does.
                   File.Delete(SettingsService.GetSettingsPath())
                   Directory.CreateDirectory(SettingsService.GetSettingsPath())
                   Try
                       ' The queued OK closes the error box that Save shows, and Ui.Seen keeps
                       ' that box's text for the check below.
                       Ui.AnswerBox(DialogResult.OK)
                       SettingsService.Save(New AppSettings With {.ThemeName = "Office2010Black"})
                       Assert.Contains("ρυθμίσεων", Ui.Seen.Single())
                   Finally
                       ' Removed in Finally because Dispose's File.Delete cannot delete a folder
                       ' at that path, and later tests need it to be a plain file path again.
                       Directory.Delete(SettingsService.GetSettingsPath())
                   End Try
               End Sub)
    End Sub
End Class
