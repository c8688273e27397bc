Option Explicit On
Option Strict On

''' <summary>
''' Reads values stored by versions before CEncryption (the legacy Users table passwords and the
''' encrypted text of old actions). The legacy text cipher is FTWin32's CWin32Helper.DecryptText,
''' so this class hands on to it.
''' </summary>
<ComClass()>
Public Class CGeneric_Encryption_Legacy

    Private mobjFTWin32 As FTWin32.CWin32Helper

    Public Sub New()
        mobjFTWin32 = New FTWin32.CWin32Helper
    End Sub

    ''' <summary>Decrypts text written by the legacy EncryptText.</summary>
    Public Function DecryptText(ByVal strText As String) As String
        If String.IsNullOrEmpty(strText) Then Return ""
        Return mobjFTWin32.DecryptText(strText)
    End Function

    ''' <summary>Legacy passwords were stored with the same text cipher.</summary>
    Public Function DecryptPassword(ByVal strPassword As String) As String
        Return DecryptText(strPassword)
    End Function

End Class
