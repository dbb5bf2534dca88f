' Stand-in for Generic.Foundation's Cipher: AES (Rijndael, 128-bit block) with a vendor's hex Password and
' Block as key material; the result is upper-case hex so it can go into a URL as it is.
Imports System.Security.Cryptography
Imports System.Text

Namespace Global.Generic.Foundation

    Public Enum CipherAlgorithm
        Rijndael
    End Enum

    Public NotInheritable Class Cipher

        Private Sub New()
        End Sub

        Public Shared Function Encrypt(text As String, algorithm As CipherAlgorithm, password As String, block As String) As String
            Dim plain As Byte() = Encoding.UTF8.GetBytes(text)
            Using aes As SymmetricAlgorithm = Create(algorithm, password, block), encryptor = aes.CreateEncryptor()
                Return ToHex(encryptor.TransformFinalBlock(plain, 0, plain.Length))
            End Using
        End Function

        ''' <summary>Throws FormatException on text that is not hex, CryptographicException on a wrong key.</summary>
        Public Shared Function Decrypt(text As String, algorithm As CipherAlgorithm, password As String, block As String) As String
            Dim data As Byte() = FromHex(text)
            Using aes As SymmetricAlgorithm = Create(algorithm, password, block), decryptor = aes.CreateDecryptor()
                Return Encoding.UTF8.GetString(decryptor.TransformFinalBlock(data, 0, data.Length))
            End Using
        End Function

        ' Key: the password's bytes when they are 16, 24 or 32 long, else their SHA-256.
        ' IV: the block's bytes when they are 16 long, else the first 16 bytes of their SHA-256.
        Private Shared Function Create(algorithm As CipherAlgorithm, password As String, block As String) As SymmetricAlgorithm
            If algorithm <> CipherAlgorithm.Rijndael Then Throw New NotSupportedException(algorithm.ToString())
            Dim key As Byte() = KeyMaterial(password)
            If key.Length <> 16 AndAlso key.Length <> 24 AndAlso key.Length <> 32 Then key = HashOf(key)
            Dim iv As Byte() = KeyMaterial(block)
            If iv.Length <> 16 Then iv = HashOf(iv).Take(16).ToArray()
            Dim aes As New RijndaelManaged()
            aes.BlockSize = 128
            aes.Mode = CipherMode.CBC
            aes.Padding = PaddingMode.PKCS7
            aes.Key = key
            aes.IV = iv
            Return aes
        End Function

        ' Hex text (as the admin screen generates it) gives its bytes; any other text its UTF-8 bytes.
        Private Shared Function KeyMaterial(value As String) As Byte()
            If String.IsNullOrEmpty(value) Then Throw New ArgumentException("Key material is required.")
            If IsHex(value) Then Return FromHex(value)
            Return Encoding.UTF8.GetBytes(value)
        End Function

        Private Shared Function HashOf(data As Byte()) As Byte()
            Using hash As SHA256 = SHA256.Create()
                Return hash.ComputeHash(data)
            End Using
        End Function

        Private Shared Function IsHex(value As String) As Boolean
            Return value.Length Mod 2 = 0 AndAlso value.All(Function(c) Uri.IsHexDigit(c))
        End Function

        Private Shared Function ToHex(data As Byte()) As String
            Dim sb As New StringBuilder(data.Length * 2)
            For Each b As Byte In data
                sb.Append(b.ToString("X2"))
            Next
            Return sb.ToString()
        End Function

        Private Shared Function FromHex(value As String) As Byte()
            If String.IsNullOrEmpty(value) OrElse Not IsHex(value) Then Throw New FormatException("The text is not hexadecimal.")
            Dim data(value.Length \ 2 - 1) As Byte
            For i As Integer = 0 To data.Length - 1
                data(i) = Convert.ToByte(value.Substring(i * 2, 2), 16)
            Next
            Return data
        End Function

    End Class

End Namespace
