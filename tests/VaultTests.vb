' Tests saving and loading the vault file through VaultService. Each test writes to its own file
' in a fresh GUID-named temporary folder, so tests never share a file. The tests cover a full
' round trip, a case-different password, content that is not a vault, a missing file, and a
' hand-built file in the older layout.
Imports System.Security.Cryptography
Imports System.Text

Public Class VaultTests
    Private Shared Function TempFile(name As String) As String
        ' ToString("N") gives 32 hex digits without dashes.
        Dim dir = Path.Combine(Path.GetTempPath(), "fenriZa-tests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Return Path.Combine(dir, name)
    End Function

    <Fact>
    Public Sub SavedVaultLoadsWithItsPasswordOnly()
        Dim file = TempFile("vault.bin")
        Dim entries As New List(Of VaultEntry) From {New VaultEntry With {.Name = "Τράπεζα", .Password = "κωδ1", .Folder = "Φ"}}
        Dim trash As New List(Of VaultEntry) From {New VaultEntry With {.Name = "Παλιό"}}
        VaultService.SaveVault("master", entries, trash, New List(Of String) From {"Φ"},
                               New List(Of DeletedFolder) From {New DeletedFolder With {.Path = "Κ"}}, file)
        Dim data = VaultService.LoadVault("master", file)
        Assert.Equal("κωδ1", data.Entries.Single().Password)
        Assert.Equal("Παλιό", data.Deleted.Single().Name)
        Assert.Equal("Φ", data.Folders.Single())
        Assert.Equal("Κ", data.DeletedFolders.Single().Path)
        ' "Master" differs only in case, and that is enough to fail decryption.
        Assert.Throws(Of CryptographicException)(Function() VaultService.LoadVault("Master", file))
    End Sub

    <Fact>
    Public Sub DamagedOrForeignFilesAreNotTakenForAWrongPassword()
        Dim file = TempFile("vault.bin")
        IO.File.WriteAllText(file, "not a vault at all")
        ' Record.Exception with IsType requires exactly InvalidDataException, so foreign content
        ' is not reported as a wrong password.
        Dim ex = Record.Exception(Function() VaultService.LoadVault("master", file))
        Assert.IsType(Of InvalidDataException)(ex)
        Assert.Throws(Of FileNotFoundException)(Function() VaultService.LoadVault("master", TempFile("none.bin")))
    End Sub

    <Fact>
    Public Sub VersionOneFileWithABareListStillLoads()
        Dim file = TempFile("vault.bin")
        Dim salt = New Byte(15) {}, nonce = New Byte(11) {}, tag = New Byte(15) {}
        Dim json = Encoding.UTF8.GetBytes("[{""Name"":""Παλιά"",""Password"":""p""}]")
        ' The key is PBKDF2 with SHA-256, 1000 iterations and 32 bytes. The loader can only match
        ' it if the file carries the same salt and count.
        Dim key = New Rfc2898DeriveBytes(Encoding.UTF8.GetBytes("master"), salt, 1000, HashAlgorithmName.SHA256).GetBytes(32)
        Dim cipher = New Byte(json.Length - 1) {}
        ' AesGcm with a 16-byte tag fills the tag array during Encrypt.
        Using gcm As New AesGcm(key, 16)
            gcm.Encrypt(nonce, json, cipher, tag)
        End Using
        Using w As New BinaryWriter(IO.File.Create(file))
            ' BinaryWriter writes each Integer as four little-endian bytes. The layout is the
            ' 8-byte ASCII header, 1, 1000, then salt (16), nonce (12), tag (16) and the
            ' ciphertext.
            w.Write(Encoding.ASCII.GetBytes("PMVAULT1")) : w.Write(1) : w.Write(1000)
            w.Write(salt) : w.Write(nonce) : w.Write(tag) : w.Write(cipher)
        End Using
        ' The plaintext is a bare JSON array, and the loader takes it as the entry list. Deleted
        ' and Folders come back as empty lists, not Nothing.
        Dim data = VaultService.LoadVault("master", file)
        Assert.Equal("Παλιά", data.Entries.Single().Name)
        Assert.Empty(data.Deleted)
        Assert.Empty(data.Folders)
    End Sub
End Class
