' Stand-in for the maker's framework (Jallavik.Framework.Core.clTripleDES): encrypts and decrypts a text
' with TripleDES; the key is taken from a text (its MD5 hash), the IV from a GUID; the cipher is Base64 text.
Imports System.Security.Cryptography
Imports System.Text

Namespace Jallavik.Framework.Core

    Public Class clTripleDES

        Private mKey() As Byte
        Private mIV() As Byte

        Public Sub New(ByVal sKey As String, ByVal gIV As Guid)
            Using md5 As MD5 = MD5.Create()
                mKey = md5.ComputeHash(Encoding.UTF8.GetBytes(If(sKey, "")))
            End Using
            mIV = New Byte(7) {}
            Array.Copy(gIV.ToByteArray(), mIV, 8)
        End Sub

        Public Function Encrypt(ByVal sText As String) As String
            Dim b() As Byte = Encoding.UTF8.GetBytes(If(sText, ""))
            Using t As New TripleDESCryptoServiceProvider, enc As ICryptoTransform = t.CreateEncryptor(mKey, mIV)
                Return Convert.ToBase64String(enc.TransformFinalBlock(b, 0, b.Length))
            End Using
        End Function

        Public Function Decrypt(ByVal sText As String) As String
            Dim b() As Byte = Convert.FromBase64String(If(sText, ""))
            Using t As New TripleDESCryptoServiceProvider, dec As ICryptoTransform = t.CreateDecryptor(mKey, mIV)
                Return Encoding.UTF8.GetString(dec.TransformFinalBlock(b, 0, b.Length))
            End Using
        End Function

    End Class

End Namespace
