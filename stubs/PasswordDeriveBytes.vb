' Stand-in for System.Security.Cryptography.PasswordDeriveBytes.CryptDeriveKey, which Mono does not
' support ("CspParameters are not supported by Mono"). cls_bl_db binds to this class, in the
' project's root namespace, before the framework's. The key is derived as the Windows CryptoAPI
' CryptDeriveKey documents it: the password is hashed, and a key no longer than the hash is its
' first bytes.
Imports System.Security.Cryptography

Friend Class PasswordDeriveBytes
    Private m_password() As Byte

    Public Sub New(ByVal password As String, ByVal salt() As Byte)
        m_password = New System.Text.UTF8Encoding(False).GetBytes(password)
    End Sub

    Public Function CryptDeriveKey(ByVal alg_name As String, ByVal alg_hash_name As String, ByVal key_size As Integer, ByVal iv() As Byte) As Byte()
        Dim hash() As Byte = HashAlgorithm.Create(alg_hash_name).ComputeHash(m_password)
        Dim key(key_size \ 8 - 1) As Byte
        Array.Copy(hash, key, key.Length)
        Return key
    End Function
End Class
