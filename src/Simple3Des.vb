Imports System.Security.Cryptography

''' <summary>
''' Triple DES with the key and IV taken from a SHA1 hash of a key string; cipher text is Base64.
''' Keeps the settings in the registry and each mail's subject (keyed with the sender's address).
''' </summary>
Public NotInheritable Class Simple3Des
    Private TripleDes As New TripleDESCryptoServiceProvider

    Public Sub New(ByVal key As String)
        TripleDes.Key = TruncateHash(key, TripleDes.KeySize \ 8)
        TripleDes.IV = TruncateHash(key, TripleDes.BlockSize \ 8)
    End Sub

    Private Function TruncateHash(ByVal key As String, ByVal length As Integer) As Byte()
        Dim hash As Byte() = New SHA1CryptoServiceProvider().ComputeHash(System.Text.Encoding.Unicode.GetBytes(key))
        ReDim Preserve hash(length - 1)
        Return hash
    End Function

    Public Function EncryptData(ByVal plaintext As String) As String
        Dim plainBytes As Byte() = System.Text.Encoding.Unicode.GetBytes(plaintext)
        Dim encryptor As ICryptoTransform = TripleDes.CreateEncryptor()
        Return Convert.ToBase64String(encryptor.TransformFinalBlock(plainBytes, 0, plainBytes.Length))
    End Function

    ' Text that is not this key's cipher text (a plain subject) comes back unchanged.
    Public Function DecryptData(ByVal encryptedtext As String) As String
        Try
            Dim encryptedBytes As Byte() = Convert.FromBase64String(encryptedtext)
            If encryptedBytes.Length = 0 Then Return encryptedtext
            Dim decryptor As ICryptoTransform = TripleDes.CreateDecryptor()
            Return System.Text.Encoding.Unicode.GetString(decryptor.TransformFinalBlock(encryptedBytes, 0, encryptedBytes.Length))
        Catch ex As Exception
            Return encryptedtext
        End Try
    End Function
End Class
