Option Explicit On

Namespace Global.FOXEncryptionHelper

    ''' <summary>
    ''' The program's encrypted text files (logs written encrypted, line by line, with
    ''' FTEncryption.CEncryption): turns them into plain text files, hands them to the diagnostic
    ''' log viewer, and checks the signed-in user's password before a file is decrypted.
    ''' </summary>
    Public Class CEngine_Encryption

        Public Const DECRYPTED_FILE_PREFIX As String = "Decrypted_"

        Private ReadOnly mobjEncryption As New FTEncryption.CEncryption

        Public Property Win32Helper As FTWin32.CWin32Helper
        Public Property Diag As CDiag

        ''' <summary>The users of the session (to check the signed-in user's password).</summary>
        Public Property Users As FOXSession.CUsers

        ''' <summary>The lines of an encrypted file, decrypted (a line that does not decrypt is kept as it is).</summary>
        Public Function DecryptFileLines(ByVal strPath As String) As List(Of String)
            Dim objLines As New List(Of String)
            For Each strLine As String In IO.File.ReadAllLines(strPath)
                Dim strPlain As String = If(strLine.Trim() = String.Empty, String.Empty, mobjEncryption.Decrypt(strLine.Trim()))
                objLines.Add(If(strPlain = String.Empty AndAlso strLine.Trim() <> String.Empty, strLine, strPlain))
            Next
            Return objLines
        End Function

        ''' <summary>
        ''' Writes the plain text of an encrypted file beside it as "Decrypted_&lt;name&gt;". With
        ''' blnShowMsg the user is told where. False when the file could not be read or written.
        ''' </summary>
        Public Function ConvertEncryptedToPlainTextFile(ByVal strPath As String, ByVal ptrOwner As IntPtr, ByVal blnShowMsg As Boolean) As Boolean
            Try
                Dim strTarget As String = IO.Path.Combine(IO.Path.GetDirectoryName(strPath), DECRYPTED_FILE_PREFIX & IO.Path.GetFileName(strPath))
                IO.File.WriteAllLines(strTarget, DecryptFileLines(strPath))
                Trace("Decrypted '" & strPath & "' to '" & strTarget & "'")
                If blnShowMsg Then MsgBox("The decrypted file was saved as:" & vbCrLf & strTarget, MsgBoxStyle.Information)
                Return True
            Catch ex As Exception
                Trace("Could not decrypt '" & strPath & "': " & ex.Message)
                Return False
            End Try
        End Function

        ''' <summary>Puts the decrypted lines of an encrypted log into the trace, for the log viewer.</summary>
        Public Sub DisplayCypheredDiag(ByVal strPath As String)
            If Diag Is Nothing Then Exit Sub
            Diag.Clear()
            Dim intLine As Integer = 0
            For Each strLine As String In DecryptFileLines(strPath)
                intLine += 1
                Diag.TraceItems.Add(New CDiagTraceItem With {.LineNumber = intLine, .TimeStamp = Now, .Detail = strLine})
            Next
        End Sub

        ''' <summary>True when strPassword is the signed-in user's password.</summary>
        Public Function VerifyUserPassword(ByVal strPassword As String) As Boolean
            If Users Is Nothing OrElse Users.CurrentUser Is Nothing Then Return False
            Dim strStored As String = String.Empty
            Dim objStarterCore As JalriRel.CAppSecurity = Users.AppSecurity
            If objStarterCore Is Nothing OrElse Not objStarterCore.ReadUserProfile(Users.CurrentUser.ProfileID, strPassword:=strStored) Then Return False
            Return strStored = strPassword
        End Function

        Private Sub Trace(ByVal strText As String)
            If Diag IsNot Nothing AndAlso Diag.IsTraceOn Then Diag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), strText)
        End Sub

    End Class

End Namespace
