' Stand-in for the maker's Ftp_Corecrypto library (clsCoreCrypto), which is not served anywhere: string encryption keyed by the given key, plus its fso (Scripting.FileSystemObject) object.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Namespace Ftp_Corecrypto
    Public Class clsCoreCrypto
        Public fso As New Scripting.FileSystemObject

        Public Function EncryptString(ByVal Text As String, ByVal Key As String) As String
            If Text Is Nothing OrElse Text = "" Then Return ""
            Using Cipher As New RijndaelManaged, Mem As New MemoryStream
                Cipher.Key = MakeKey(Key)
                Cipher.GenerateIV()
                Mem.Write(Cipher.IV, 0, Cipher.IV.Length)
                Using Crypt As New CryptoStream(Mem, Cipher.CreateEncryptor(), CryptoStreamMode.Write)
                    Dim Data() As Byte = Encoding.UTF8.GetBytes(Text)
                    Crypt.Write(Data, 0, Data.Length)
                End Using
                Return Convert.ToBase64String(Mem.ToArray())
            End Using
        End Function

        Public Function DecryptString(ByVal Text As String, ByVal Key As String) As String
            If Text Is Nothing OrElse Text = "" Then Return ""
            Dim Data() As Byte = Convert.FromBase64String(Text)
            Using Cipher As New RijndaelManaged, Mem As New MemoryStream
                Cipher.Key = MakeKey(Key)
                Dim IV(15) As Byte
                Array.Copy(Data, IV, IV.Length)
                Cipher.IV = IV
                Using Crypt As New CryptoStream(Mem, Cipher.CreateDecryptor(), CryptoStreamMode.Write)
                    Crypt.Write(Data, IV.Length, Data.Length - IV.Length)
                End Using
                Return Encoding.UTF8.GetString(Mem.ToArray())
            End Using
        End Function

        Private Shared Function MakeKey(ByVal Key As String) As Byte()
            Using Hash As New SHA256Managed
                Return Hash.ComputeHash(Encoding.UTF8.GetBytes(Key))
            End Using
        End Function
    End Class
End Namespace
