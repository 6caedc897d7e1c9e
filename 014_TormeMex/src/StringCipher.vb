' Encrypt and Decrypt agree on one layout: 16 bytes of salt, then 16 bytes of IV, then the cipher
' text. Both pass the stored salt to DeriveKey, so the same pass phrase yields the same 32-byte
' key. Each Encrypt call draws a new salt and IV, so the same text encrypted twice gives different
' output, and Decrypt needs only the pass phrase.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Symmetric string encryption under a pass phrase: AES-256 (CBC, PKCS7) with the key derived from the pass
''' phrase and a fresh random salt; the text is Base64 of salt, IV and cipher text together.
''' </summary>
Public NotInheritable Class StringCipher

    ''' <summary>
    ''' Decrypt reads the salt and IV back by these sizes, so changing either makes earlier cipher
    ''' texts unreadable.
    ''' </summary>
    Private Const SALT_SIZE As Integer = 16
    Private Const IV_SIZE As Integer = 16
    ''' <summary>
    ''' A different iteration count derives a different key, so existing cipher texts would no
    ''' longer decrypt.
    ''' </summary>
    Private Const ITERATIONS As Integer = 10000

    Private Sub New()
    End Sub

    Public Shared Function Encrypt(plainText As String, passPhrase As String) As String
        Dim salt(SALT_SIZE - 1) As Byte
        Using rng As New RNGCryptoServiceProvider()
            rng.GetBytes(salt)
        End Using
        Using aes As New RijndaelManaged() With {.KeySize = 256, .BlockSize = 128, .Mode = CipherMode.CBC, .Padding = PaddingMode.PKCS7}
            aes.Key = DeriveKey(passPhrase, salt)
            aes.GenerateIV()
            Dim plain As Byte() = Encoding.UTF8.GetBytes(plainText)
            Using output As New MemoryStream()
                output.Write(salt, 0, salt.Length)
                output.Write(aes.IV, 0, aes.IV.Length)
                Using cs As New CryptoStream(output, aes.CreateEncryptor(), CryptoStreamMode.Write)
                    cs.Write(plain, 0, plain.Length)
                    ' FlushFinalBlock writes the last padded block before the buffer is read;
                    ' without it the output would be cut short.
                    cs.FlushFinalBlock()
                    ' Length example: 5 bytes of UTF-8 pad to one 16-byte block, so 16 + 16 + 16 =
                    ' 48 bytes, which is 64 Base64 characters.
                    Return Convert.ToBase64String(output.ToArray())
                End Using
            End Using
        End Using
    End Function

    Public Shared Function Decrypt(cipherText As String, passPhrase As String) As String
        Dim all As Byte() = Convert.FromBase64String(cipherText)
        Dim salt As Byte() = all.Take(SALT_SIZE).ToArray()
        Dim iv As Byte() = all.Skip(SALT_SIZE).Take(IV_SIZE).ToArray()
        ' The cipher text is everything after the first 32 bytes; a wrong pass phrase gives a
        ' wrong key, which usually shows as a padding error thrown by TransformFinalBlock.
        Dim cipher As Byte() = all.Skip(SALT_SIZE + IV_SIZE).ToArray()
        Using aes As New RijndaelManaged() With {.KeySize = 256, .BlockSize = 128, .Mode = CipherMode.CBC, .Padding = PaddingMode.PKCS7}
            Using dec As ICryptoTransform = aes.CreateDecryptor(DeriveKey(passPhrase, salt), iv)
                Return Encoding.UTF8.GetString(dec.TransformFinalBlock(cipher, 0, cipher.Length))
            End Using
        End Using
    End Function

    Private Shared Function DeriveKey(passPhrase As String, salt As Byte()) As Byte()
        Using kdf As New Rfc2898DeriveBytes(passPhrase, salt, ITERATIONS)
            ' 32 bytes is the 256-bit key size set on the cipher in both methods.
            Return kdf.GetBytes(32)
        End Using
    End Function

End Class
