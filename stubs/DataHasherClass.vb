' Stand-in for the maker's EncryptDecrypt library (DataHasherClass), which is not served anywhere: AES keyed by the password.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Namespace EncryptDecrypt
    Public Class DataHasherClass

        Public Function strEncrypt_String(ByVal Text As String, ByVal Password As String) As String
            If Text Is Nothing OrElse Text = "" Then Return ""
            Dim Salt(15) As Byte
            Dim Rng As New RNGCryptoServiceProvider
            Rng.GetBytes(Salt)
            Using Cipher As Aes = MakeAes(Password, Salt), Mem As New MemoryStream
                Mem.Write(Salt, 0, Salt.Length)
                Using Crypt As New CryptoStream(Mem, Cipher.CreateEncryptor(), CryptoStreamMode.Write)
                    Dim Data() As Byte = Encoding.UTF8.GetBytes(Text)
                    Crypt.Write(Data, 0, Data.Length)
                End Using
                Return Convert.ToBase64String(Mem.ToArray())
            End Using
        End Function

        Public Function strDecrypt_String(ByVal Text As String, ByVal Password As String) As String
            If Text Is Nothing OrElse Text = "" Then Return ""
            Dim Data() As Byte = Convert.FromBase64String(Text)
            Dim Salt(15) As Byte
            Array.Copy(Data, Salt, Salt.Length)
            Using Cipher As Aes = MakeAes(Password, Salt), Mem As New MemoryStream
                Using Crypt As New CryptoStream(Mem, Cipher.CreateDecryptor(), CryptoStreamMode.Write)
                    Crypt.Write(Data, Salt.Length, Data.Length - Salt.Length)
                End Using
                Return Encoding.UTF8.GetString(Mem.ToArray())
            End Using
        End Function

        Private Shared Function MakeAes(ByVal Password As String, ByVal Salt() As Byte) As Aes
            Dim KeyMaker As New Rfc2898DeriveBytes(Password, Salt, 10000)
            Dim Result As Aes = Aes.Create()
            Result.Key = KeyMaker.GetBytes(32)
            Result.IV = KeyMaker.GetBytes(16)
            Return Result
        End Function

    End Class
End Namespace
