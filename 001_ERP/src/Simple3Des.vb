Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Encrypts the passwords the database keeps (Login.Password, SPW.SPW, ERP_Adm.Adm_PW) and the
''' remembered password file of the sign-in form: Triple DES over the UTF-16 text, written as
''' Base64. DecryptData is the exact inverse of EncryptData, so text stored by one is read by the
''' other.
''' </summary>
Public Class Simple3Des
    Private ReadOnly TripleDes As New TripleDESCryptoServiceProvider
    ''' <summary>
    ''' Key phrase the key and the initialisation vector are derived from. Every stored password was
    ''' written with it, so it must not change.
    ''' </summary>
    Private Const KeyPhrase As String = "ERP.Login.Password"

    Public Sub New()
        TripleDes.Key = TruncateHash(KeyPhrase, TripleDes.KeySize \ 8)
        TripleDes.IV = TruncateHash("", TripleDes.BlockSize \ 8)
    End Sub
    ''' <summary>
    ''' SHA1 of the phrase, cut or zero-padded to Length bytes.
    ''' </summary>
    Private Function TruncateHash(ByVal Key As String, ByVal Length As Integer) As Byte()
        Dim Hash() As Byte
        Using sha1 As New SHA1CryptoServiceProvider
            Hash = sha1.ComputeHash(Encoding.Unicode.GetBytes(Key))
        End Using
        ReDim Preserve Hash(Length - 1)
        Return Hash
    End Function
    ''' <summary>
    ''' Base64 text of the encrypted PlainText.
    ''' </summary>
    Public Function EncryptData(ByVal PlainText As String) As String
        Dim PlainBytes() As Byte = Encoding.Unicode.GetBytes(If(PlainText, ""))
        Using ms As New IO.MemoryStream
            Using cs As New CryptoStream(ms, TripleDes.CreateEncryptor(), CryptoStreamMode.Write)
                cs.Write(PlainBytes, 0, PlainBytes.Length)
                cs.FlushFinalBlock()
                Return Convert.ToBase64String(ms.ToArray)
            End Using
        End Using
    End Function
    ''' <summary>
    ''' The plain text of what EncryptData wrote. Text it did not write raises an exception (bad
    ''' Base64 or padding).
    ''' </summary>
    Public Function DecryptData(ByVal EncryptedText As String) As String
        Dim EncryptedBytes() As Byte = Convert.FromBase64String(If(EncryptedText, ""))
        Using ms As New IO.MemoryStream
            Using cs As New CryptoStream(ms, TripleDes.CreateDecryptor(), CryptoStreamMode.Write)
                cs.Write(EncryptedBytes, 0, EncryptedBytes.Length)
                cs.FlushFinalBlock()
                Return Encoding.Unicode.GetString(ms.ToArray)
            End Using
        End Using
    End Function
End Class
