' Builds an unlock request from a domain, user name, optional password, start time and timeout,
' encrypts it with CEncryption and stores it as a value under a fixed HKLM registry key, then
' reads an encrypted response value from the same key and maps it to a genmResponseCodes result.
' UnlockWorkstation formats the token and passes it to WriteUnlockToken, ReadResponseString
' decodes the reply, and ClearUnlockValues removes the request, the response and the diagnostics
' flag. Tracing goes through the optional Diagnostics object and is skipped when it is unset or
' tracing is off. Every method traps errors, traces them, and resumes at the next line, so no
' exception reaches a COM caller.
Option Strict On
Option Explicit On
Option Infer On

Imports EvlaRo
Imports GalvoTra
Imports FTWin32
Imports FTEncryption

Imports Microsoft.Win32

<ComClass()>
Public Class CUnlockWorkstation

    ''' <summary>
    ''' The request and response values both live under this key, so writing one and reading the
    ''' other go through the same registry location.
    ''' </summary>
    Private Const mstrVALRELIX_KEY As String = "SOFTWARE\Valrelix\Foxtrot"
    ''' <summary>
    ''' Subkey holding only the "Enabled" flag that WriteDiagnosticToken sets when tracing is on.
    ''' </summary>
    Private Const mstrDIAGNOSTICS_KEY As String = "SOFTWARE\Valrelix\Foxtrot\Diagnostics"
    Private Const mstrUNLOCK_WORKSTATION_KEY As String = "UnlockToken"
    Private Const mstrUNLOCK_RESPONSE_KEY As String = "UnlockResponse"
    Private Const mstrDIAGNOSTICS_ENABLED_KEY As String = "Enabled"

    ''' <summary>
    ''' Shared by the read and write paths: ReadResponseString creates it only when it is missing,
    ''' while WriteUnlockToken and WriteDiagnosticToken always replace it with a new instance.
    ''' </summary>
    Private mobjEncrypt As CEncryption

    ''' <summary>
    ''' Optional tracer. Every method checks it for Nothing and for IsTraceOn before each trace
    ''' call, so leaving it unset turns off all tracing without any other change.
    ''' </summary>
    Private mobjDiagnostics As CDiag

    Public Property Diagnostics() As CDiag
        Get
            Diagnostics = mobjDiagnostics
        End Get
        Set(ByVal Value As CDiag)
            mobjDiagnostics = Value
        End Set
    End Property

    ''' <summary>
    ''' Has no body beyond the error trap. A ComClass needs a public parameterless constructor so
    ''' that COM clients can create the object.
    ''' </summary>
    Public Sub New()
        On Error GoTo Error_Handler
        Exit Sub
Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number(), Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Removes the response and request values from the main key, then the Enabled flag from the
    ''' diagnostics subkey. A missing value makes DeleteValue raise an error, which the handler
    ''' traces before resuming at the following line. Because of that, blnSuccess still becomes True
    ''' after a failed delete, so the result only shows that the method reached its end.
    ''' </summary>
    Public Function ClearUnlockValues() As Boolean

        Dim objRegistry As New CWin32Helper
        Dim objKey As RegistryKey = Nothing
        Dim blnSuccess As Boolean = False
        On Error GoTo Err_ClearUnlockValues

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.tlcNormal)
            End If
        End If

        ' A Nothing result means the key could not be opened, and the delete step is skipped.
        objKey = objRegistry.CreateRegistrySubKey(mstrVALRELIX_KEY, Microsoft.Win32.RegistryHive.LocalMachine)

        If objKey Is Nothing Then
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                     "Unlock key doesn't exist, nothing to delete.")
                End If
            End If

        Else
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                     "Deleting UnlockKey and ResponseKey.")
                End If
            End If
            ' The response is deleted before the request. If this call fails, the handler resumes
            ' at the next line, so the request value is still attempted.
            objKey.DeleteValue(mstrUNLOCK_RESPONSE_KEY)
            objKey.DeleteValue(mstrUNLOCK_WORKSTATION_KEY)
        End If

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                     "Deleting Diagnostics key (if it exists).")
            End If
        End If
        ' The first key is closed before objKey is reused for the diagnostics subkey; otherwise
        ' that handle would never be closed.
        If Not objKey Is Nothing Then objKey.Close()
        objKey = objRegistry.CreateRegistrySubKey(mstrDIAGNOSTICS_KEY, Microsoft.Win32.RegistryHive.LocalMachine)
        If objKey Is Nothing Then
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                     "Registry key doesn't exist, nothing to delete.")
                End If
            End If
        Else
            objKey.DeleteValue(mstrDIAGNOSTICS_ENABLED_KEY)
        End If

        blnSuccess = True

        On Error Resume Next

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.tlcNormal)
            End If
        End If

        ' Closes whichever key was opened last, which is normally the diagnostics subkey.
        If Not objKey Is Nothing Then objKey.Close()
        objKey = Nothing
        objRegistry = Nothing

        Return blnSuccess

Err_ClearUnlockValues:

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description, 0, genmTraceLineColor.tlcAlert)
            End If
        End If

        Resume Next

    End Function

    ''' <summary>
    ''' Reads the encrypted response, decrypts it, strips the token tags and maps the number inside.
    ''' For example, "&lt;token&gt;-2&lt;/token&gt;" becomes -2 and then rcRequiresReboot. Any
    ''' number other than -1, 0, 1 or -2, text that is not an integer, or missing tags leaves the
    ''' default rcBlank.
    ''' </summary>
    Public Function ReadResponseString() As GalvoTra.genmResponseCodes

        Dim strResponse As String
        Dim strResponseEncrypted As String
        Dim objRegistry As New CWin32Helper
        Dim enmResponse As GalvoTra.genmResponseCodes
        Dim intResponseValue As Integer
        Dim objKey As RegistryKey = Nothing

        On Error GoTo Err_ReadResponseString

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.tlcNormal)
            End If
        End If

        objKey = objRegistry.CreateRegistrySubKey(mstrVALRELIX_KEY, Microsoft.Win32.RegistryHive.LocalMachine)

        strResponseEncrypted = ""
        ' rcBlank is the default result whenever the key, the value or a recognisable code is
        ' missing.
        enmResponse = GalvoTra.genmResponseCodes.rcBlank

        If Not objKey Is Nothing Then

            strResponseEncrypted = CType(objKey.GetValue(mstrUNLOCK_RESPONSE_KEY), String)

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                     "BEFORE key decryption. Encrypted key = " & strResponseEncrypted)
                End If
            End If

            ' Created lazily here, so reading a response works even when nothing has been written
            ' from this instance.
            If mobjEncrypt Is Nothing Then
                mobjEncrypt = New FTEncryption.CEncryption
            End If
            strResponse = mobjEncrypt.Decrypt(strResponseEncrypted)


            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                 "AFTER key decryption -> Response Code = " & strResponse)
                End If
            End If

            ' In VB a Nothing string compares equal to "", so a Nothing result from Decrypt also
            ' skips parsing.
            If Not strResponse = "" Then
                ' Both tags must be present. Replace then removes every occurrence, leaving only
                ' the text between them for TryParse.
                If strResponse.Contains("<token>") And strResponse.Contains("</token>") Then
                    strResponse = strResponse.Replace("<token>", "").Replace("</token>", "")
                    If Integer.TryParse(strResponse, intResponseValue) Then
                        Select Case intResponseValue
                            Case -1
                                enmResponse = GalvoTra.genmResponseCodes.rcError
                            Case 0
                                enmResponse = GalvoTra.genmResponseCodes.rcQuery
                            Case 1
                                enmResponse = GalvoTra.genmResponseCodes.rcSucceed
                            Case -2
                                enmResponse = GalvoTra.genmResponseCodes.rcRequiresReboot
                        End Select
                    End If
                End If
            End If
        End If

        On Error Resume Next

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.tlcNormal)
            End If
        End If

        objRegistry = Nothing
        If Not objKey Is Nothing Then objKey.Close()
        objKey = Nothing

        Return enmResponse

Err_ReadResponseString:

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description, 0, genmTraceLineColor.tlcAlert)
            End If
        End If

        Resume Next

    End Function

    ''' <summary>
    ''' Returns False without writing anything when the domain or user name is empty or Nothing,
    ''' since VB treats Nothing as equal to String.Empty. Otherwise the result is that of
    ''' WriteUnlockToken. The delay is added to the current time, and the timeout is written as
    ''' given, with 60000 as its default.
    ''' </summary>
    Public Function UnlockWorkstation(strDomain As String, strUsername As String, strPassword As String,
                                      Optional lngDelayInSeconds As Integer = 0,
                                      Optional lngTimeout As Integer = 60000) As Boolean

        On Error GoTo Err_UnlockWorkstation

        ' When tracing is on, the diagnostics flag is written before the trace entry itself, so
        ' the flag is in the registry before the token is written.
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                WriteDiagnosticToken()
            End If
        End If

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.tlcNormal)
            End If
        End If

        Dim strUnlockToken As String
        Dim blnSuccess As Boolean = False

        If strDomain <> String.Empty And
            strUsername <> String.Empty Then

            ' Each field is prefixed with "@" and followed by "|". For domain DOM, user user1, an
            ' empty password and the default timeout, the result is
            ' "@<token>|@<time>|@60000|@DOM|@user1|!|@</token>", where <time> is the current time
            ' plus the delay in MM/dd/yyyy HH:mm:ss.
            strUnlockToken = "@<token>|"

            strUnlockToken &= "@" & (Date.Now.AddSeconds(lngDelayInSeconds).ToString("MM/dd/yyyy HH:mm:ss")) & "|"
            strUnlockToken &= "@" & lngTimeout.ToString & "|"
            strUnlockToken &= "@" & strDomain & "|"
            strUnlockToken &= "@" & strUsername & "|"
            ' An empty password is written as a bare "!" with no "@", which separates "no
            ' password" from a password field. IIf evaluates both branches, and CStr converts its
            ' Object result back to String, as Option Strict requires.
            strUnlockToken &= CStr(IIf(strPassword = String.Empty, "!", "@" & strPassword)) & "|"
            strUnlockToken &= "@</token>"

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "BEFORE Writing UnlockToken")
                End If
            End If

            blnSuccess = WriteUnlockToken(strUnlockToken)

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "AFTER Writing UnlockToken")
                End If
            End If

        End If

        On Error Resume Next

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.tlcNormal)
            End If
        End If

        UnlockWorkstation = blnSuccess

        Exit Function

Err_UnlockWorkstation:

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description, 0, genmTraceLineColor.tlcAlert)
            End If
        End If

        Resume Next

    End Function

    ''' <summary>
    ''' Encrypts the given text, clears any earlier response value, and stores the ciphertext as the
    ''' request value. It returns True once the key has been obtained and the writes have run. An
    ''' error in a write is traced and resumed past, so it does not change the result.
    ''' </summary>
    Public Function WriteUnlockToken(strUnEncryptedString As String) As Boolean

        Dim objRegistry As New CWin32Helper
        Dim objKey As RegistryKey = Nothing
        Dim strKey As String
        Dim blnSuccess As Boolean = False

        On Error GoTo Err_WriteUnlockToken

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.tlcNormal)
            End If
        End If

        ' A new encryption object is created on every write, replacing any instance created by
        ' ReadResponseString.
        mobjEncrypt = New FTEncryption.CEncryption
        strKey = mobjEncrypt.Encrypt(strUnEncryptedString)

        objKey = objRegistry.CreateRegistrySubKey(mstrVALRELIX_KEY, Microsoft.Win32.RegistryHive.LocalMachine)


        If Not objKey Is Nothing Then

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "SUCCESS in obtaining the registry key.")
                End If
            End If

            With objKey

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Before Delete previous registry key.")
                    End If
                End If

                ' Writing an empty value first makes sure the value exists, so the DeleteValue
                ' call that follows doesn't raise an error for a missing name.
                .SetValue(mstrUNLOCK_RESPONSE_KEY, String.Empty, RegistryValueKind.String)
                ' Clearing the old response before writing the new request means
                ' ReadResponseString cannot return a reply left over from an earlier request.
                .DeleteValue(mstrUNLOCK_RESPONSE_KEY)

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                     "Previous registry key delete SUCCESS. Writing unlock key to registry...")
                    End If
                End If

                ' SetValue without a value kind stores the encrypted text as a string value.
                .SetValue(mstrUNLOCK_WORKSTATION_KEY, strKey)

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                 "SUCCESSFULLY wrote the unlock key to the registry.")
                    End If
                End If

            End With

            blnSuccess = True

        Else

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                             "FAILED to obtain access to the registry key for unlocking the workstation.")
                End If
            End If

        End If


        On Error Resume Next

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.tlcNormal)
            End If
        End If

        objRegistry = Nothing
        If Not objKey Is Nothing Then objKey.Close()
        objKey = Nothing

        WriteUnlockToken = blnSuccess

        Exit Function

Err_WriteUnlockToken:

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description, 0, genmTraceLineColor.tlcAlert)
            End If
        End If

        Resume Next

    End Function

    ''' <summary>
    ''' Sets Enabled to the string "True" in the diagnostics subkey. ClearUnlockValues later deletes
    ''' this value. UnlockWorkstation calls this only while tracing is on.
    ''' </summary>
    Public Function WriteDiagnosticToken() As Boolean

        Dim objRegistry As New CWin32Helper
        Dim objKey As RegistryKey = Nothing
        Dim blnSuccess As Boolean = False

        On Error GoTo Err_WriteDiagnosticToken

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.tlcNormal)
            End If
        End If

        mobjEncrypt = New FTEncryption.CEncryption
        objKey = objRegistry.CreateRegistrySubKey(mstrDIAGNOSTICS_KEY, Microsoft.Win32.RegistryHive.LocalMachine)

        If Not objKey Is Nothing Then

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "SUCCESS in creating the registry key for writing diagnostics.")
                End If
            End If

            With objKey

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Writing diagnostic subkey to registry...")
                    End If
                End If

                ' Stored as the text "True", not as a DWORD, because SetValue infers the registry
                ' kind from the String argument.
                .SetValue(mstrDIAGNOSTICS_ENABLED_KEY, "True")

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                 "SUCCESSFULLY wrote the diagnostic subkey to the registry.")
                    End If
                End If

            End With

            blnSuccess = True

        Else

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                             "FAILED to obtain access to the registry key for writing diagnostic key.")
                End If
            End If

        End If


        On Error Resume Next

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.tlcNormal)
            End If
        End If

        objRegistry = Nothing
        If Not objKey Is Nothing Then objKey.Close()
        objKey = Nothing

        WriteDiagnosticToken = blnSuccess

        Exit Function

Err_WriteDiagnosticToken:

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description, 0, genmTraceLineColor.tlcAlert)
            End If
        End If

        ' Resuming at the next line after the traced error lets the cleanup and the return of
        ' blnSuccess still run.
        Resume Next

    End Function

End Class
