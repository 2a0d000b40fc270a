Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Reversible encryption of the stored passwords; the key string selects the key.
''' </summary>
Public Class Crypto
    Public Enum Providers
        DES
    End Enum

    Private ReadOnly m_provider As Providers

    Public Sub New(ByVal provider As Providers)
        m_provider = provider
    End Sub

    ''' <summary>
    ''' The key string is hashed with MD5 over its UTF-8 bytes. Of the 16 hash bytes, the first 8
    ''' become the DES key and the last 8 the IV, so a given key string always yields the same key
    ''' and IV, and the same text always encrypts to the same output.
    ''' </summary>
    Private Function CreateAlgorithm(ByVal key As String) As SymmetricAlgorithm
        Dim algorithm As SymmetricAlgorithm = New DESCryptoServiceProvider()
        Dim hash() As Byte = MD5.Create().ComputeHash(Encoding.UTF8.GetBytes(key))
        algorithm.Key = hash.Take(8).ToArray()
        algorithm.IV = hash.Skip(8).ToArray()
        Return algorithm
    End Function

    Public Function Encrypt(ByVal text As String, ByVal key As String) As String
        ' Empty or Nothing text returns "" without encrypting, and Decrypt maps "" back to "", so
        ' an empty password round-trips.
        If String.IsNullOrEmpty(text) Then Return ""
        Dim data() As Byte = Encoding.UTF8.GetBytes(text)
        Using algorithm As SymmetricAlgorithm = CreateAlgorithm(key)
            Return Convert.ToBase64String(algorithm.CreateEncryptor().TransformFinalBlock(data, 0, data.Length))
        End Using
    End Function

    Public Function Decrypt(ByVal text As String, ByVal key As String) As String
        If String.IsNullOrEmpty(text) Then Return ""
        ' Text that is not valid Base64 throws here, before any decryption is attempted.
        Dim data() As Byte = Convert.FromBase64String(text)
        Using algorithm As SymmetricAlgorithm = CreateAlgorithm(key)
            Return Encoding.UTF8.GetString(algorithm.CreateDecryptor().TransformFinalBlock(data, 0, data.Length))
        End Using
    End Function
End Class
