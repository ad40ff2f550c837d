Option Explicit On
Option Strict On

Imports System.IO

Imports System.Security.Cryptography
Imports System.Text

Friend Class clsEncryption

    Private m_TripleDes As TripleDESCryptoServiceProvider

    Private Function TruncateHash(key As String, length As Integer) As Byte()

        Dim sha1 As New SHA1CryptoServiceProvider

        ' Hash the key 
        Dim keyBytes() As Byte = System.Text.Encoding.Unicode.GetBytes(key)
        Dim hash() As Byte = sha1.ComputeHash(keyBytes)

        ' Cuts the 20-byte SHA-1 hash down to exactly length bytes, or pads it with zeros up to
        ' that length.
        ReDim Preserve hash(length - 1)
        Return hash

    End Function

    Sub New(key As String)
        m_TripleDes = New TripleDESCryptoServiceProvider

        ' KeySize is 192 bits by default, so 24 key bytes are needed. SHA-1 gives only 20, so
        ' ReDim Preserve fills the last 4 with zeros.
        m_TripleDes.Key = TruncateHash(key, m_TripleDes.KeySize \ 8)
        ' Both sides derive the IV the same way, so decryption needs only the same key string.
        ' BlockSize 64 \ 8 gives an 8-byte IV.
        m_TripleDes.IV = TruncateHash("", m_TripleDes.BlockSize \ 8)
    End Sub

    Public Function EncryptData(plaintext As String) As String

        ' Convert the plaintext string to a byte array. 
        Dim plaintextBytes() As Byte = System.Text.Encoding.Unicode.GetBytes(plaintext)

        ' Create the stream.
        Dim ms As New System.IO.MemoryStream
        ' Create the encoder to write to the stream.
        Dim encStream As New CryptoStream(ms, m_TripleDes.CreateEncryptor(), System.Security.Cryptography.CryptoStreamMode.Write)

        ' Use the crypto stream to write the byte array to the stream.
        encStream.Write(plaintextBytes, 0, plaintextBytes.Length)
        encStream.FlushFinalBlock()

        ' Convert the encrypted stream to a printable string. 
        Return Convert.ToBase64String(ms.ToArray)
    End Function

    Public Function DecryptData(encryptedtext As String) As String

        ' Convert the encrypted text string to a byte array. 
        Dim encryptedBytes() As Byte = Convert.FromBase64String(encryptedtext)

        ' Create the stream.
        Dim ms As New System.IO.MemoryStream
        ' Create the decoder to write to the stream.
        Dim decStream As New CryptoStream(ms, m_TripleDes.CreateDecryptor(), System.Security.Cryptography.CryptoStreamMode.Write)

        ' Use the crypto stream to write the byte array to the stream.
        decStream.Write(encryptedBytes, 0, encryptedBytes.Length)
        ' A wrong key or altered data usually fails here on padding with a CryptographicException.
        decStream.FlushFinalBlock()

        ' Convert the plaintext stream to a string. 
        Return System.Text.Encoding.Unicode.GetString(ms.ToArray)

    End Function
End Class
