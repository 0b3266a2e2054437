' Stand-in for the maker's MgrCryt.Simple3Des (not available): Triple DES keyed from a SHA1 hash of the key.
Imports System.Security.Cryptography
Imports System.Text

Namespace MgrCryt
    Public Class Simple3Des
        Private TDes As New TripleDESCryptoServiceProvider

        Public Sub New(ByVal Key As String)
            TDes.Key = Hash_Obt(Key, TDes.KeySize \ 8)
            TDes.IV = Hash_Obt("", TDes.BlockSize \ 8)
        End Sub

        Private Function Hash_Obt(ByVal Key As String, ByVal Lng As Integer) As Byte()
            Dim Hash() As Byte = New SHA1CryptoServiceProvider().ComputeHash(Encoding.Unicode.GetBytes(Key))
            ReDim Preserve Hash(Lng - 1)
            Return Hash
        End Function

        ' Base64 of the encrypted UTF-16 text. An empty text stays empty.
        Public Function EncryptData(ByVal Txt As String) As String
            If Txt = "" Then Return ""
            Dim Dat() As Byte = Encoding.Unicode.GetBytes(Txt)
            Return Convert.ToBase64String(TDes.CreateEncryptor().TransformFinalBlock(Dat, 0, Dat.Length))
        End Function

        Public Function DecryptData(ByVal Txt As String) As String
            If Txt = "" Then Return ""
            Dim Dat() As Byte = Convert.FromBase64String(Txt)
            Return Encoding.Unicode.GetString(TDes.CreateDecryptor().TransformFinalBlock(Dat, 0, Dat.Length))
        End Function
    End Class
End Namespace
