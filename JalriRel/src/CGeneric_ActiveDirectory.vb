Option Strict On
Option Explicit On

Imports System.DirectoryServices
Imports GalvoTra

''' <summary>
''' Checks a user's credentials against the directory server of a domain with an LDAP bind. The
''' reason for a refused bind comes from the server's "data xxx" sub-code: 52e wrong password,
''' 525/530/531 unknown user or not allowed now, 532/773 password expired or to be reset,
''' 533/701 account disabled or expired, 775 account locked. Any other failure leaves the result
''' at 0 (no member) with the error text in strError.
''' </summary>
<ComClass()>
Public Class CGeneric_ActiveDirectory

    Public Sub New()
    End Sub

    Public Function AuthenticateUser(ByVal strDomain As String, ByVal strUsername As String, ByVal strPassword As String, ByRef venmResult As genmActiveDirectoryAuthenticationResult, ByRef strError As String) As Boolean
        venmResult = CType(0, genmActiveDirectoryAuthenticationResult)
        strError = ""

        Try
            Using objEntry As New DirectoryEntry("LDAP://" & strDomain, strDomain & "\" & strUsername, strPassword, AuthenticationTypes.Secure)
                ' Reading the native object forces the bind with these credentials.
                Dim objNative As Object = objEntry.NativeObject
            End Using
            venmResult = genmActiveDirectoryAuthenticationResult.Success
            Return True

        Catch ex As Exception
            strError = ex.Message
            Dim strDetail As String = ex.Message
            If TypeOf ex Is DirectoryServicesCOMException Then strDetail &= " " & DirectCast(ex, DirectoryServicesCOMException).ExtendedErrorMessage

            Dim objMatch As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(strDetail, "data ([0-9a-fA-F]{3})")
            If objMatch.Success Then
                Select Case objMatch.Groups(1).Value.ToLower
                    Case "52e"
                        venmResult = genmActiveDirectoryAuthenticationResult.Password_Incorrect
                    Case "525", "530", "531"
                        venmResult = genmActiveDirectoryAuthenticationResult.Login_Failure
                    Case "532", "773"
                        venmResult = genmActiveDirectoryAuthenticationResult.Password_Expired
                    Case "533", "701"
                        venmResult = genmActiveDirectoryAuthenticationResult.Account_Disabled
                    Case "775"
                        venmResult = genmActiveDirectoryAuthenticationResult.Account_Locked
                End Select
            ElseIf strDetail.IndexOf("invalid credentials", StringComparison.OrdinalIgnoreCase) >= 0 OrElse strDetail.IndexOf("unknown user name or bad password", StringComparison.OrdinalIgnoreCase) >= 0 Then
                venmResult = genmActiveDirectoryAuthenticationResult.Login_Failure
            End If

            Return False
        End Try
    End Function

End Class
