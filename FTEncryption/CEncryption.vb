Option Explicit On
Option Strict On

Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Encrypts the values the program stores (access codes, SMTP, FTP and Office passwords, unlock
''' tokens). Encrypt gives Base64 text of a random IV followed by the AES-256-CBC cipher text of the
''' UTF-8 value; Decrypt reads that form back. OldDecrypt reads the older form (hex text of
''' Rijndael-CBC with key and IV derived from the key text), so stored values can be re-encrypted.
''' An empty value stays empty both ways; text that is not in the expected form decrypts to "".
''' </summary>
<ComClass()>
Public Class CEncryption

#Region "Class Variables"
    ''' <summary>The key text the program holds for the current and the old scheme.</summary>
    Private Const mstrKEY As String = "ENCRYPTION_KEY_PLACEHOLDER"
    Private Shared ReadOnly mbteSALT As Byte() = Encoding.ASCII.GetBytes("FTEncryption")
#End Region

#Region "Methods"
    Public Function Encrypt(ByVal strText As String) As String
        If String.IsNullOrEmpty(strText) Then Return ""

        Using objAes As Aes = Aes.Create()
            objAes.Key = DeriveKey(mstrKEY, 32)
            objAes.GenerateIV()
            Using objStream As New MemoryStream
                objStream.Write(objAes.IV, 0, objAes.IV.Length)
                Using objCrypto As New CryptoStream(objStream, objAes.CreateEncryptor(), CryptoStreamMode.Write)
                    Dim bteText As Byte() = Encoding.UTF8.GetBytes(strText)
                    objCrypto.Write(bteText, 0, bteText.Length)
                End Using
                Return Convert.ToBase64String(objStream.ToArray())
            End Using
        End Using
    End Function

    Public Function Decrypt(ByVal strEncryptedText As String) As String
        If String.IsNullOrEmpty(strEncryptedText) Then Return ""

        Try
            Dim bteData As Byte() = Convert.FromBase64String(strEncryptedText)
            If bteData.Length < 32 Then Return ""

            Using objAes As Aes = Aes.Create()
                objAes.Key = DeriveKey(mstrKEY, 32)
                Dim bteIV(15) As Byte
                Array.Copy(bteData, bteIV, 16)
                objAes.IV = bteIV
                Return Transform(objAes.CreateDecryptor(), bteData, 16)
            End Using
        Catch ex As Exception
            ' Not Base64, wrong length or padding: not a value this class encrypted.
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Reads a value stored in the older form. strKey "" means the program's own key. A value
    ''' that is not in the older form (for example one that is still plain text) comes back as it
    ''' was, so an upgrade that runs twice does not lose it.
    ''' </summary>
    Public Function OldDecrypt(ByVal strEncryptedText As String, ByVal strKey As String) As String
        If String.IsNullOrEmpty(strEncryptedText) Then Return ""
        If strKey = "" Then strKey = mstrKEY

        Try
            If strEncryptedText.Length Mod 2 <> 0 Then Return strEncryptedText
            Dim bteData(strEncryptedText.Length \ 2 - 1) As Byte
            For intIndex As Integer = 0 To bteData.Length - 1
                bteData(intIndex) = Convert.ToByte(strEncryptedText.Substring(intIndex * 2, 2), 16)
            Next

            Using objRijndael As New RijndaelManaged
                Dim bteKeyIV As Byte() = DeriveKey(strKey, 48)
                Dim bteKey(31) As Byte, bteIV(15) As Byte
                Array.Copy(bteKeyIV, 0, bteKey, 0, 32)
                Array.Copy(bteKeyIV, 32, bteIV, 0, 16)
                objRijndael.Key = bteKey
                objRijndael.IV = bteIV
                Return Transform(objRijndael.CreateDecryptor(), bteData, 0)
            End Using
        Catch ex As Exception
            Return strEncryptedText
        End Try
    End Function
#End Region

#Region "Helpers"
    Private Shared Function DeriveKey(ByVal strKey As String, ByVal intLength As Integer) As Byte()
        Using objDerive As New Rfc2898DeriveBytes(strKey, mbteSALT, 1000)
            Return objDerive.GetBytes(intLength)
        End Using
    End Function

    Private Shared Function Transform(ByVal objTransform As ICryptoTransform, ByVal bteData As Byte(), ByVal intOffset As Integer) As String
        Using objStream As New MemoryStream
            Using objCrypto As New CryptoStream(objStream, objTransform, CryptoStreamMode.Write)
                objCrypto.Write(bteData, intOffset, bteData.Length - intOffset)
            End Using
            Return Encoding.UTF8.GetString(objStream.ToArray())
        End Using
    End Function
#End Region

End Class
