Imports System.Security.Cryptography
Imports System.Text
Imports System.IO

''' <summary>
''' Encrypts and decrypts strings with AES and carries the result as Base64 text. Both methods
''' derive the same 256-bit key from the shared passphrase and salt with PBKDF2 at 10000 iterations,
''' so only matching values read the text back. Encrypt puts its random 16-byte IV in front of the
''' ciphertext, and Decrypt splits it off.
''' </summary>
Public Class CryptoHelper
    ' --- THIS IS THE KEY ---
    Private Shared ReadOnly EncryptionKey As String = "CHANGE_ME_ENCRYPTION_KEY"
    Private Shared ReadOnly Salt As Byte() = Encoding.UTF8.GetBytes("CHANGE_ME_SALT")

    ' Encrypt (For when you save SQL)
    Public Shared Function Encrypt(text As String) As String
        Dim derive As New Rfc2898DeriveBytes(EncryptionKey, Salt, 10000)
        Using aes As Aes = Aes.Create()
            aes.Key = derive.GetBytes(32) ' 256-bit key
            aes.GenerateIV()              ' A new Initialization Vector each time, written before the cipher

            Using ms As New MemoryStream()
                ' The IV goes first so Decrypt can read it back. Its 16 bytes match the AES block
                ' size.
                ms.Write(aes.IV, 0, 16)
                Using cs As New CryptoStream(ms, aes.CreateEncryptor(), CryptoStreamMode.Write)
                    Dim plainBytes As Byte() = Encoding.UTF8.GetBytes(text)
                    cs.Write(plainBytes, 0, plainBytes.Length)
                    ' Closing flushes the final padded block into ms before ToArray. Without it
                    ' the output would be cut short.
                    cs.Close()
                    Return Convert.ToBase64String(ms.ToArray())
                End Using
            End Using
        End Using
    End Function

    ' Decrypt (For when you open saved SQL)
    Public Shared Function Decrypt(cipherText As String) As String
        Dim derive As New Rfc2898DeriveBytes(EncryptionKey, Salt, 10000)
        Using aes As Aes = Aes.Create()
            aes.Key = derive.GetBytes(32)

            Dim cipherBytes As Byte() = Convert.FromBase64String(cipherText)
            aes.IV = cipherBytes.Take(16).ToArray()
            ' This reads only the bytes after the IV.
            Using ms As New MemoryStream(cipherBytes, 16, cipherBytes.Length - 16)
                Using cs As New CryptoStream(ms, aes.CreateDecryptor(), CryptoStreamMode.Read)
                    ' StreamReader decodes UTF-8 by default, which matches the bytes Encrypt
                    ' wrote.
                    Using sr As New StreamReader(cs)
                        Return sr.ReadToEnd()
                    End Using
                End Using
            End Using
        End Using
    End Function
End Class
