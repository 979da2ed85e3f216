Imports Microsoft.VisualBasic
Imports System.Security.Cryptography
Imports System.IO
Imports System.Text

''' <summary>
''' Shared helpers that DES-encrypt a UTF-8 string to Base64 and back. Both take the first 8 key
''' characters as the key and the shared Keys array as the IV.
''' </summary>
Public Class DES
    ''' <summary>
    ''' Both methods use this array as the initialization vector, so the same text and key always
    ''' produce the same ciphertext.
    ''' </summary>
    Private Shared Keys() As Byte = {&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0}

    ''' <summary>
    ''' 使用DES加密
    ''' </summary>
    ''' <param name="encryptString">待加密字符串</param>
    ''' <param name="encryptKey">加密密钥，长度为8位</param>
    ''' <returns>加密后字符串</returns>
    Public Shared Function EncryptDES(ByVal encryptString As String, ByVal encryptKey As String) As String
        ' Only the first 8 characters are used, and a shorter key throws in Substring. DES needs
        ' exactly 8 key bytes, so non-ASCII characters that encode to more UTF-8 bytes make
        ' CreateEncryptor fail.
        Dim rgbKey() As Byte = Encoding.UTF8.GetBytes(encryptKey.Substring(0, 8))
        Dim rgbIV() As Byte = Keys
        Dim inputByteArray() As Byte = Encoding.UTF8.GetBytes(encryptString)
        Dim dCSP As New DESCryptoServiceProvider()
        Dim mStream As New MemoryStream()
        Dim cStream As New CryptoStream(mStream, dCSP.CreateEncryptor(rgbKey, rgbIV), CryptoStreamMode.Write)
        cStream.Write(inputByteArray, 0, inputByteArray.Length)
        ' FlushFinalBlock writes the padded last block. Without it, the Base64 output would lack
        ' that block.
        cStream.FlushFinalBlock()

        Return Convert.ToBase64String(mStream.ToArray())
    End Function
    ''' <summary>
    ''' 使用DES解密
    ''' </summary>
    ''' <param name="decryptString">待解密字符串</param>
    ''' <param name="decryptKey">解密密钥，长度为8位</param>
    ''' <returns>返回解密后的值</returns>
    Public Shared Function DecryptDES(ByVal decryptString As String, ByVal decryptKey As String) As String
        Dim rgbKey() As Byte = Encoding.UTF8.GetBytes(decryptKey.Substring(0, 8))
        Dim rgbIV() As Byte = Keys
        ' Expects Base64 produced by EncryptDES with the same first 8 key characters. A wrong key
        ' usually fails at FlushFinalBlock with a padding error.
        Dim inputByteArray() As Byte = Convert.FromBase64String(decryptString)
        Dim dCSP As New DESCryptoServiceProvider()
        Dim mStream As New MemoryStream()
        Dim cStream As New CryptoStream(mStream, dCSP.CreateDecryptor(rgbKey, rgbIV), CryptoStreamMode.Write)
        cStream.Write(inputByteArray, 0, inputByteArray.Length)
        cStream.FlushFinalBlock()

        Return Encoding.UTF8.GetString(mStream.ToArray())
    End Function


End Class
