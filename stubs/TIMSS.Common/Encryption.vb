' Stand-in for TIMSS.Common's Encryption: AES with a key derived from the "EncryptionKey" appSetting shared
' with the member site; output is base64 of a random IV followed by the cipher text.
Imports System.Configuration
Imports System.Security.Cryptography
Imports System.Text

Namespace Global.TIMSS.Common

    Public NotInheritable Class Encryption

        Private Sub New()
        End Sub

        Public Shared Function Encrypt(text As String) As String
            Dim plain As Byte() = Encoding.UTF8.GetBytes(text)
            Using cipher As Aes = CreateAes()
                cipher.GenerateIV()
                Using encryptor = cipher.CreateEncryptor()
                    Dim cipherText As Byte() = encryptor.TransformFinalBlock(plain, 0, plain.Length)
                    Return Convert.ToBase64String(cipher.IV.Concat(cipherText).ToArray())
                End Using
            End Using
        End Function

        ''' <summary>Throws FormatException or CryptographicException when the text was not made by Encrypt with this key.</summary>
        Public Shared Function Decrypt(text As String) As String
            Dim data As Byte() = Convert.FromBase64String(text)
            If data.Length < 32 Then Throw New CryptographicException("The text is too short to be encrypted data.")
            Using cipher As Aes = CreateAes()
                cipher.IV = data.Take(16).ToArray()
                Using decryptor = cipher.CreateDecryptor()
                    Return Encoding.UTF8.GetString(decryptor.TransformFinalBlock(data, 16, data.Length - 16))
                End Using
            End Using
        End Function

        Private Shared Function CreateAes() As Aes
            Dim secret As String = ConfigurationManager.AppSettings("EncryptionKey")
            If String.IsNullOrEmpty(secret) Then Throw New ConfigurationErrorsException("The appSetting EncryptionKey is missing.")
            Dim cipher As Aes = Aes.Create()
            Using hash As SHA256 = SHA256.Create()
                cipher.Key = hash.ComputeHash(Encoding.UTF8.GetBytes(secret))
            End Using
            Return cipher
        End Function

    End Class

End Namespace
