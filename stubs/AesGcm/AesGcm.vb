' Stand-in for System.Security.Cryptography.AesGcm and AuthenticationTagMismatchException, which
' exist only on .NET 8: net48 lacks them, so VaultService gets these, handing the work on to
' BouncyCastle's GCM. Only the members VaultService calls.
Imports Org.BouncyCastle.Crypto
Imports Org.BouncyCastle.Crypto.Modes
Imports Org.BouncyCastle.Crypto.Engines
Imports Org.BouncyCastle.Crypto.Parameters

Namespace System.Security.Cryptography

    ''' <summary>Thrown by Decrypt when the tag does not match (wrong key or altered bytes).</summary>
    Public Class AuthenticationTagMismatchException
        Inherits CryptographicException

        Public Sub New(message As String, inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

    ''' <summary>AES in GCM mode with the tag kept apart from the ciphertext.</summary>
    Public NotInheritable Class AesGcm
        Implements IDisposable

        Private ReadOnly _key As Byte()
        Private ReadOnly _tagSize As Integer

        Public Sub New(key As Byte(), tagSizeInBytes As Integer)
            _key = CType(key.Clone(), Byte())
            _tagSize = tagSizeInBytes
        End Sub

        Private Function Run(encrypt As Boolean, nonce As Byte(), input As Byte()) As Byte()
            Dim gcm As New GcmBlockCipher(New AesEngine())
            gcm.Init(encrypt, New AeadParameters(New KeyParameter(_key), _tagSize * 8, nonce))
            Dim output As Byte() = New Byte(gcm.GetOutputSize(input.Length) - 1) {}
            Dim n As Integer = gcm.ProcessBytes(input, 0, input.Length, output, 0)
            gcm.DoFinal(output, n)
            Return output
        End Function

        ''' <summary>Writes the ciphertext (as long as the plaintext) and the tag.</summary>
        Public Sub Encrypt(nonce As Byte(), plaintext As Byte(), ciphertext As Byte(), tag As Byte())
            Dim output = Run(True, nonce, plaintext)
            Array.Copy(output, 0, ciphertext, 0, plaintext.Length)
            Array.Copy(output, plaintext.Length, tag, 0, _tagSize)
        End Sub

        ''' <summary>Checks the tag and writes the plaintext; a mismatch throws AuthenticationTagMismatchException.</summary>
        Public Sub Decrypt(nonce As Byte(), ciphertext As Byte(), tag As Byte(), plaintext As Byte())
            Dim input As Byte() = New Byte(ciphertext.Length + tag.Length - 1) {}
            Array.Copy(ciphertext, input, ciphertext.Length)
            Array.Copy(tag, 0, input, ciphertext.Length, tag.Length)
            Try
                Dim output = Run(False, nonce, input)
                Array.Copy(output, plaintext, ciphertext.Length)
            Catch ex As InvalidCipherTextException
                Throw New AuthenticationTagMismatchException("The computed authentication tag did not match the input authentication tag.", ex)
            End Try
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Array.Clear(_key, 0, _key.Length)
        End Sub
    End Class

End Namespace
