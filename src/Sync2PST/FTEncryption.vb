Imports System.Security.Cryptography
Module FTEncryption

    ''' <summary>
    ''' Overwritten by each Encrypt and Decrypt call with the UTF-8 bytes of the first 8 characters
    ''' of the given key; DES needs exactly 8 key bytes, so a key that yields fewer or more bytes
    ''' makes CreateEncryptor or CreateDecryptor throw.
    ''' </summary>
    Private key As Byte() = {}
    ''' <summary>
    ''' A fixed IV shared by both methods, so with the same key a given plaintext always encrypts to
    ''' the same Base64 text.
    ''' </summary>
    Private IV As Byte() = {&H12, &H34, &H56, &H78, &H90, &HAB, &HCD, &HEF}

    Public Function Decrypt(ByVal stringToDecrypt As String, ByVal sEncryptionKey As String) As String
        Dim result As String = ""
        If String.IsNullOrEmpty(stringToDecrypt) Then Return ""
        Dim inputByteArray(stringToDecrypt.Length) As Byte
        key = System.Text.Encoding.UTF8.GetBytes(Left(sEncryptionKey, 8))
        Dim des As New DESCryptoServiceProvider()
        ' Input must be Base64 text produced by Encrypt; invalid Base64 throws FormatException,
        ' and a wrong key usually fails the padding check at FlushFinalBlock.
        inputByteArray = Convert.FromBase64String(stringToDecrypt)
        Using ms As New System.IO.MemoryStream()
            Using cs As New CryptoStream(ms, des.CreateDecryptor(key, IV), CryptoStreamMode.Write)
                cs.Write(inputByteArray, 0, inputByteArray.Length)
                cs.FlushFinalBlock()
                cs.Close()
            End Using
            Dim encoding As System.Text.Encoding = System.Text.Encoding.UTF8
            result = encoding.GetString(ms.ToArray())
            ms.Close()
        End Using
        Return result
    End Function

    Public Function Encrypt(ByVal stringToEncrypt As String, ByVal SEncryptionKey As String) As String
        Dim result As String = ""
        If String.IsNullOrEmpty(stringToEncrypt) Then Return ""
        key = System.Text.Encoding.UTF8.GetBytes(Left(SEncryptionKey, 8))
        Dim des As New DESCryptoServiceProvider()
        Dim inputByteArray() As Byte = System.Text.Encoding.UTF8.GetBytes(stringToEncrypt)
        Using ms As New System.IO.MemoryStream()
            Using cs As New CryptoStream(ms, des.CreateEncryptor(key, IV), CryptoStreamMode.Write)
                cs.Write(inputByteArray, 0, inputByteArray.Length)
                cs.FlushFinalBlock()
                cs.Close()
            End Using
            result = Convert.ToBase64String(ms.ToArray())
            ms.Close()
        End Using
        Return result
    End Function
End Module
