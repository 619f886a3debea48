' Stand-in for Sicurezza.dnCrypt of the maker's library caltevex.com, written for this project
' from its callers: real AES-256 (CBC, PKCS7) over UTF-8 text, the cipher text in Base64.
Imports System.Security.Cryptography

Namespace caltevex.com.Sicurezza

    Public Enum eALGORITMO
        AES_256
    End Enum

    Public Class dnCrypt

        Public Property key As Byte()
        Public Property iv As Byte()

        Public Sub New(ByVal algorithm As eALGORITMO)
        End Sub

        Public Sub New(ByVal iv As Byte(), ByVal key As Byte(), ByVal algorithm As eALGORITMO)
            Me.iv = iv
            Me.key = key
        End Sub

        Public Function generateIV() As Byte()
            Using aes As Aes = Aes.Create()
                aes.GenerateIV()
                Return aes.IV
            End Using
        End Function

        Public Function Codifica(ByVal text As String) As String
            Using aes As Aes = Create(), encryptor = aes.CreateEncryptor()
                Dim plain As Byte() = System.Text.Encoding.UTF8.GetBytes(text)
                Return Convert.ToBase64String(encryptor.TransformFinalBlock(plain, 0, plain.Length))
            End Using
        End Function

        Public Function decodifica(ByVal text As String) As String
            Using aes As Aes = Create(), decryptor = aes.CreateDecryptor()
                Dim cipher As Byte() = Convert.FromBase64String(text)
                Return System.Text.Encoding.UTF8.GetString(decryptor.TransformFinalBlock(cipher, 0, cipher.Length))
            End Using
        End Function

        Private Function Create() As Aes
            Dim aes As Aes = Aes.Create()
            aes.KeySize = 256
            aes.Key = key
            aes.IV = iv
            Return aes
        End Function

    End Class

End Namespace
