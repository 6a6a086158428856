Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System.Text.Json
Imports System.Collections.Generic

Public Class VaultService
    ''' <summary>
    ''' Eight ASCII bytes open every file, followed by a 4-byte version, 4-byte iteration count,
    ''' 16-byte salt, 12-byte nonce, 16-byte tag and the ciphertext, making a 60-byte header.
    ''' </summary>
    Private Const Magic As String = "PMVAULT1"
    ''' <summary>
    ''' SaveVault always writes version 2, while LoadVault still accepts version 1 files.
    ''' </summary>
    Private Const FileVersion As Integer = 2
    Private Const Iterations As Integer = 100000
    ''' <summary>
    ''' A 32-byte key makes AesGcm run as AES-256; the 12-byte nonce and 16-byte tag are the sizes
    ''' both methods read and write.
    ''' </summary>
    Private Const KeySize As Integer = 32
    Private Const SaltSize As Integer = 16
    Private Const NonceSize As Integer = 12
    Private Const TagSize As Integer = 16

    Private Shared ReadOnly DefaultVaultPath As String = Path.Combine(AppContext.BaseDirectory, "vault.bin")

    ''' <summary>Returns the vault file path. Uses AppContext.BaseDirectory unless filePath is specified.</summary>
    Public Shared Function GetVaultPath(Optional filePath As String = Nothing) As String
        ' A null or empty path falls back to vault.bin beside the executable.
        Return If(String.IsNullOrEmpty(filePath), DefaultVaultPath, filePath)
    End Function

    ''' <summary>Checks whether the vault file exists.</summary>
    Public Shared Function VaultExists(Optional filePath As String = Nothing) As Boolean
        Return File.Exists(GetVaultPath(filePath))
    End Function

    Public Shared Sub SaveVault(masterPassword As String, entries As List(Of VaultEntry), deleted As List(Of VaultEntry), Optional filePath As String = Nothing)
        ' The shorter overloads pass Nothing for the folder lists, which the full overload stores
        ' as empty lists.
        SaveVault(masterPassword, entries, deleted, Nothing, Nothing, filePath)
    End Sub

    Public Shared Sub SaveVault(masterPassword As String, entries As List(Of VaultEntry), deleted As List(Of VaultEntry), vaultFolders As List(Of String), Optional filePath As String = Nothing)
        SaveVault(masterPassword, entries, deleted, vaultFolders, Nothing, filePath)
    End Sub

    Public Shared Sub SaveVault(masterPassword As String, entries As List(Of VaultEntry), deleted As List(Of VaultEntry), vaultFolders As List(Of String), deletedFolders As List(Of DeletedFolder), Optional filePath As String = Nothing)
        Dim fullPath As String = GetVaultPath(filePath)
        ' The caller's lists are stored by reference; a Nothing entries or deleted list is
        ' serialized as JSON null and comes back as an empty list from LoadVault.
        Dim content As New VaultData With {.Entries = entries, .Deleted = deleted}
        content.Folders = If(vaultFolders Is Nothing, New List(Of String)(), vaultFolders)
        content.DeletedFolders = If(deletedFolders Is Nothing, New List(Of DeletedFolder)(), deletedFolders)

        ' A fresh random salt and nonce on every save give each file its own key and nonce; both
        ' are written unencrypted into the header so LoadVault can rebuild the key.
        Dim salt As Byte() = New Byte(SaltSize - 1) {} : RandomNumberGenerator.Create().GetBytes(salt)
        Dim nonce As Byte() = New Byte(NonceSize - 1) {} : RandomNumberGenerator.Create().GetBytes(nonce)
        Dim key As Byte() = DeriveKey(masterPassword, salt, Iterations)

        Dim jsonText As String = JsonSerializer.Serialize(content, New JsonSerializerOptions With {.WriteIndented = True})
        Dim jsonBytes As Byte() = Encoding.UTF8.GetBytes(jsonText)

        ' GCM ciphertext is exactly as long as the plaintext, so a 500-byte JSON gives 500 bytes
        ' of ciphertext plus the separate 16-byte tag.
        Dim cipherText As Byte() = New Byte(jsonBytes.Length - 1) {}
        Dim tag As Byte() = New Byte(TagSize - 1) {}
        Using gcm As New AesGcm(key, TagSize)
            gcm.Encrypt(nonce, jsonBytes, cipherText, tag)
        End Using

        ' Creates the target folder when a custom path points into one that does not exist yet.
        Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(fullPath)))
        Using fs As New FileStream(fullPath, FileMode.Create, FileAccess.Write)
            Using bw As New BinaryWriter(fs, Encoding.UTF8)
                ' Byte arrays are written raw without length prefixes and integers as 4-byte
                ' little-endian values, so this order must match the reads in LoadVault exactly.
                bw.Write(Encoding.ASCII.GetBytes(Magic))
                bw.Write(FileVersion)
                bw.Write(Iterations)
                bw.Write(salt)
                bw.Write(nonce)
                bw.Write(tag)
                bw.Write(cipherText)
            End Using
        End Using
    End Sub

    Public Shared Function LoadVault(masterPassword As String, Optional filePath As String = Nothing) As VaultData
        Dim fullPath As String = GetVaultPath(filePath)

        If Not File.Exists(fullPath) Then
            Throw New FileNotFoundException("Το αρχείο θόλου δεν βρέθηκε.", fullPath)
        End If

        Using fs As New FileStream(fullPath, FileMode.Open, FileAccess.Read)
            Using br As New BinaryReader(fs, Encoding.UTF8)
                ' A file shorter than eight bytes yields a shorter string and fails this check as
                ' well.
                Dim header As String = Encoding.ASCII.GetString(br.ReadBytes(8))
                If header <> Magic Then
                    Throw New InvalidDataException("Μη έγκυρο αρχείο θόλου.")
                End If

                Dim formatVersion As Integer = br.ReadInt32()
                If formatVersion <> 1 AndAlso formatVersion <> FileVersion Then
                    Throw New InvalidDataException("Μη υποστηριζόμενη έκδοση αρχείου θόλου.")
                End If

                ' Uses the count stored in the file rather than the constant, so files saved with
                ' another count still open.
                Dim storedIterations As Integer = br.ReadInt32()
                Dim salt As Byte() = br.ReadBytes(SaltSize)
                Dim nonce As Byte() = br.ReadBytes(NonceSize)
                Dim tag As Byte() = br.ReadBytes(TagSize)
                ' The ciphertext is everything after the header; for a 560-byte file that is 560 −
                ' 60 = 500 bytes.
                Dim cipherText As Byte() = br.ReadBytes(CInt(fs.Length - fs.Position))

                Dim key As Byte() = DeriveKey(masterPassword, salt, storedIterations)

                Dim plaintext As Byte() = New Byte(cipherText.Length - 1) {}
                Try
                    Using gcm As New AesGcm(key, TagSize)
                        gcm.Decrypt(nonce, cipherText, tag, plaintext)
                    End Using
                Catch ex As AuthenticationTagMismatchException
                    ' A wrong password and altered file bytes both fail the tag check and surface
                    ' as this same exception.
                    Throw New CryptographicException("Λάθος κύριος κωδικός πρόσβασης.", ex)
                End Try

                Dim jsonText As String = Encoding.UTF8.GetString(plaintext)

                ' Version 1 payloads hold a bare entry list; the object initializer keeps the
                ' constructor's empty Folders and DeletedFolders.
                If formatVersion = 1 Then
                    ' Backward compatibility: v1 stores a raw List(Of VaultEntry)
                    Dim entryList As List(Of VaultEntry) = JsonSerializer.Deserialize(Of List(Of VaultEntry))(jsonText)
                    Return New VaultData With {
                        .Entries = If(entryList, New List(Of VaultEntry)()),
                        .Deleted = New List(Of VaultEntry)()
                    }
                Else
                    ' A JSON null payload deserializes to Nothing and results in an empty vault.
                    Dim loaded As VaultData = JsonSerializer.Deserialize(Of VaultData)(jsonText)
                    If loaded Is Nothing Then
                        Return New VaultData()
                    End If
                    ' Each list is replaced when missing or null in the JSON, so callers always
                    ' receive four non-null lists.
                    If loaded.Entries Is Nothing Then
                        loaded.Entries = New List(Of VaultEntry)()
                    End If
                    If loaded.Deleted Is Nothing Then
                        loaded.Deleted = New List(Of VaultEntry)()
                    End If
                    If loaded.Folders Is Nothing Then
                        loaded.Folders = New List(Of String)()
                    End If
                    If loaded.DeletedFolders Is Nothing Then
                        loaded.DeletedFolders = New List(Of DeletedFolder)()
                    End If
                    Return loaded
                End If
            End Using
        End Using
    End Function

    Private Shared Function DeriveKey(masterPassword As String, salt As Byte(), Optional iterationCount As Integer = Iterations) As Byte()
        ' PBKDF2 with HMAC-SHA256 over the UTF-8 password bytes; the same password, salt and count
        ' always give the same 32-byte key, which lets LoadVault reproduce the key used at save
        ' time.
        Return New Rfc2898DeriveBytes(Encoding.UTF8.GetBytes(masterPassword), salt, iterationCount, HashAlgorithmName.SHA256).GetBytes(KeySize)
    End Function
End Class
