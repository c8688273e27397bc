' Answers yes/no questions about the machine, the running session and pieces of text: whether
' credential provider files and a registry key are present, whether executables are running,
' whether strings look like integers, percentages, phone numbers or bracketed functions, whether
' URLs and paths are intranet, local or under restricted Windows folders, and how windows relate
' by ownership. Most methods share one pattern: On Error GoTo a handler that traces the error
' number and description through mobjDiagnostics when it is set and tracing is on, and the caller
' then gets the value built so far instead of an exception. Several methods delegate to
' mobjFenreBex. Others combine helpers of the class such as FileExists,
' GetLocalExeVirtualDirectory, GetFoxtrotProgramDataFolder, GetOperatingSystem and IsSubDirectory.
' IsNewFoxtrotSuiteInstallation builds on IsInWindowsRestrictedFolder, and IsPhoneNumber builds on
' IsInteger.
Option Strict Off
Option Explicit On

Imports FTWin32.FenreBex
Imports MiraRex.MiraRex
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Security.Permissions
Imports System.Reflection.MethodBase
Imports FTTimer
Imports System.Net
Imports EvlaRo
Imports System.Text.RegularExpressions


Namespace FTWin32
    Partial Public Class CWin32Helper

        ''' <summary>
        ''' Reports installed only when FTCredentialProvider.dll and
        ''' FTCredentialProviderEncryption.dll both exist in the folder
        ''' Environment.SpecialFolder.System names. The second file is looked for only after the
        ''' first is found, and each found or missing file is written to the trace when tracing is
        ''' on.
        ''' </summary>
        Public Function IsFoxtrotCredentialProviderInstalled() As Boolean

            Dim lngReturnCode As Integer
            Dim strDescription As String
            Dim strFTCredentialProviderPath As String
            Dim strFTCredentialProviderEncryptionPath As String
            Dim blnIsFTCredentialProviderInstalled As Boolean

            On Error GoTo ErrorHandler

            ' Starting at False means every path except the one where both files are found reports
            ' not installed, and that includes the error handler.
            blnIsFTCredentialProviderInstalled = False

            ' FinishPath joins the system folder and the file name; the same folder is used for
            ' both files, so the pair must sit side by side.
            strFTCredentialProviderPath = FinishPath(Environment.GetFolderPath(Environment.SpecialFolder.System), "FTCredentialProvider.dll")

            strFTCredentialProviderEncryptionPath = FinishPath(Environment.GetFolderPath(Environment.SpecialFolder.System), "FTCredentialProviderEncryption.dll")

            ' The checks are nested rather than combined so that the trace can name exactly which
            ' of the two files was missing.
            If FileExists(strFullPath:=strFTCredentialProviderPath) = True Then

                If Not (mobjDiagnostics Is Nothing) Then
                    If mobjDiagnostics.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceItem(objMethodBase:=GetCurrentMethod(),
                                                     strDetail:="File Exists -> " & strFTCredentialProviderPath,
                                                     intIndentLev:=0)
                    End If 'If (mobjDiagnostics.IsTraceOn = True) Then
                End If 'If Not (mobjDiagnostics Is Nothing) Then

                '2 of 2 files exist that make up the foxtrot crdential provider pair... Consider it installed
                If FileExists(strFullPath:=strFTCredentialProviderEncryptionPath) = True Then

                    If Not (mobjDiagnostics Is Nothing) Then
                        If mobjDiagnostics.IsTraceOn = True Then
                            mobjDiagnostics.AddTraceItem(objMethodBase:=GetCurrentMethod(),
                                                         strDetail:="File Exists -> " & strFTCredentialProviderEncryptionPath,
                                                         intIndentLev:=0)
                        End If 'If (mobjDiagnostics.IsTraceOn = True) Then
                    End If 'If Not (mobjDiagnostics Is Nothing) Then

                    ' This is the only assignment of True, reached just when both FileExists calls
                    ' returned True.
                    blnIsFTCredentialProviderInstalled = True
                    ' Else strFTCredentialProviderEncryptionPath
                ElseIf Not (mobjDiagnostics Is Nothing) Then
                    If mobjDiagnostics.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceItem(objMethodBase:=GetCurrentMethod(),
                                                     strDetail:="Missing File -> " & strFTCredentialProviderEncryptionPath,
                                                     intIndentLev:=0)
                    End If 'If (mobjDiagnostics.IsTraceOn = True) Then
                End If 'If Not (mobjDiagnostics Is Nothing) Then

                ' Else strFTCredentialProviderPath
            ElseIf Not (mobjDiagnostics Is Nothing) Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(objMethodBase:=GetCurrentMethod(),
                                                 strDetail:="Missing File -> " & strFTCredentialProviderPath,
                                                 intIndentLev:=0)
                End If 'If (mobjDiagnostics.IsTraceOn = True) Then
            End If 'If Not (mobjDiagnostics Is Nothing) Then

            ' From here on errors are ignored, so a failure while writing the final trace line
            ' cannot send control back into ErrorHandler, and the computed flag is still returned.
            On Error Resume Next


            If Not (mobjDiagnostics Is Nothing) Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(objMethodBase:=GetCurrentMethod(),
                                                 strDetail:="Return -> " & CStr(blnIsFTCredentialProviderInstalled),
                                                 intIndentLev:=0)
                End If 'If (mobjDiagnostics.IsTraceOn = True) Then
            End If 'If Not (mobjDiagnostics Is Nothing) Then

            IsFoxtrotCredentialProviderInstalled = blnIsFTCredentialProviderInstalled

            Exit Function

' The handler has no Resume, so after tracing the error the function ends with the flag as it
' stood. That is False unless both files had already been confirmed.
ErrorHandler:

            '********************************************************************************************************
            '##NOTE Can't call through to IReportErr here do to IReport.Chm being outside Intell. Client branch of CVS
            '********************************************************************************************************
            lngReturnCode = Err.Number
            strDescription = Err.Description
            If Not (mobjDiagnostics Is Nothing) Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceErr(objMethodBase:=GetCurrentMethod(),
                                                intErrNo:=lngReturnCode,
                                                strErrDescription:=strDescription,
                                                intIndentLev:=0)
                End If 'If (mobjDiagnostics.IsTraceOn = True) Then
            End If 'If Not (mobjDiagnostics Is Nothing) Then

            IsFoxtrotCredentialProviderInstalled = blnIsFTCredentialProviderInstalled

        End Function 'IsFoxtrotCredentialProviderInstalled

        ''' <summary>
        ''' Checks only the registry side: True when the credential provider subkey named by this
        ''' GUID exists under HKEY_LOCAL_MACHINE. File presence is checked by
        ''' IsFoxtrotCredentialProviderInstalled, so the two answers can differ.
        ''' </summary>
        Public Function IsFoxtrotCredentialProviderRegistered() As Boolean

            Dim blnIsFoxtrotCredentialProviderRegistered As Boolean

            Dim lngReturnCode As Integer
            Dim strDescription As String

            On Error GoTo ErrorHandler

            ' Preset so that a failure inside SubKeyExists leaves False in place.
            blnIsFoxtrotCredentialProviderRegistered = False
            blnIsFoxtrotCredentialProviderRegistered = SubKeyExists(SubKey:="SOFTWARE\Microsoft\Windows\CurrentVersion\" & "Authentication\" & "Credential Providers\" & "{1F78FD39-692A-46af-B6F6-162E1318A3CA}",
                                                                    RootHive:=RegistryHive.LocalMachine)

            On Error Resume Next

            IsFoxtrotCredentialProviderRegistered = blnIsFoxtrotCredentialProviderRegistered

            Exit Function

ErrorHandler:

            '********************************************************************************************************
            '##NOTE Can't call through to IReportErr here do to IReport.Chm being outside Intell. Client branch of CVS
            '********************************************************************************************************
            lngReturnCode = Err.Number
            strDescription = Err.Description
            If Not (mobjDiagnostics Is Nothing) Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceErr(objMethodBase:=GetCurrentMethod(),
                                                intErrNo:=lngReturnCode,
                                                strErrDescription:=strDescription,
                                                intIndentLev:=0)
                End If
            End If
            ' Resume Next continues after the failing statement. If SubKeyExists raised, the flag
            ' keeps the False set before the call, and that is what gets returned.
            Resume Next

        End Function 'IsFoxtrotCredentialProviderRegistered

        ''' <summary>
        ''' Delegates to mobjFenreBex.IsFoxtrotExeRunning, with the window handle argument starting
        ''' at IntPtr.Zero, and traces the answer at indent level 1. If the call or the tracing
        ''' raises, it returns False.
        ''' </summary>
        Public Function IsFoxtrotExeRunning() As Boolean

            Dim lngReturnCode As Integer
            Dim strDescription As String
            Dim hwndFoxtrot As IntPtr
            Dim blnFoxtrotExeIsRunning As Boolean

            hwndFoxtrot = IntPtr.Zero

            On Error GoTo ErrorHandler

            ' If mobjFenreBex is Nothing this call raises, ErrorHandler traces it, and the
            ' function returns the default False.
            blnFoxtrotExeIsRunning = mobjFenreBex.IsFoxtrotExeRunning(hwndFoxtrot)

            If Not (mobjDiagnostics Is Nothing) Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(objMethodBase:=GetCurrentMethod(),
                                                 strDetail:="Call to mobjFenreBex.IsFoxtrotExeRunning() " &
                                                               "Returned -> " & CStr(blnFoxtrotExeIsRunning),
                                                 intIndentLev:=1)
                End If 'If (mobjDiagnostics.IsTraceOn = True) Then
            End If 'If Not (mobjDiagnostics Is Nothing) Then

            On Error Resume Next
            IsFoxtrotExeRunning = blnFoxtrotExeIsRunning

            Exit Function

ErrorHandler:

            '********************************************************************************************************
            '##NOTE Can't call through to IReportErr here do to IReport.Chm being outside Intell. Client branch of CVS
            '********************************************************************************************************
            lngReturnCode = Err.Number
            strDescription = Err.Description
            If Not (mobjDiagnostics Is Nothing) Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceErr(objMethodBase:=GetCurrentMethod(),
                                                intErrNo:=lngReturnCode,
                                                strErrDescription:=strDescription,
                                                intIndentLev:=0)
                End If
            End If

            ' The handler ends the function with the default False, or with whatever the delegate
            ' had already returned before a later trace call failed.
            IsFoxtrotExeRunning = blnFoxtrotExeIsRunning

        End Function

        ''' <summary>
        ''' Same shape as IsFoxtrotExeRunning, but it asks mobjFenreBex.IsFoxtrotXExeRunning; any
        ''' error yields False.
        ''' </summary>
        Public Function IsFoxtrotXExeRunning() As Boolean

            Dim lngReturnCode As Integer
            Dim strDescription As String
            Dim hwndFoxtrotX As IntPtr
            Dim blnFoxtrotXExeIsRunning As Boolean

            hwndFoxtrotX = IntPtr.Zero

            On Error GoTo ErrorHandler

            ' hwndFoxtrotX starts at IntPtr.Zero when passed, as in IsFoxtrotExeRunning.
            blnFoxtrotXExeIsRunning = mobjFenreBex.IsFoxtrotXExeRunning(hwndFoxtrotX)

            If Not (mobjDiagnostics Is Nothing) Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(objMethodBase:=GetCurrentMethod(),
                                                 strDetail:="Call to mobjFenreBex.IsFoxtrotXExeRunning() " &
                                                               "Returned -> " & CStr(blnFoxtrotXExeIsRunning),
                                                 intIndentLev:=1)
                End If
            End If

            On Error Resume Next
            IsFoxtrotXExeRunning = blnFoxtrotXExeIsRunning

            Exit Function

ErrorHandler:

            '*******************************************************************************************
            'Can't call MsgBox() from IRunningObjectTable object because FenreBex was initialized UAC.
            '*******************************************************************************************
            lngReturnCode = Err.Number
            strDescription = Err.Description
            If Not (mobjDiagnostics Is Nothing) Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceErr(objMethodBase:=GetCurrentMethod(),
                                                intErrNo:=lngReturnCode,
                                                strErrDescription:=strDescription,
                                                intIndentLev:=0)
                End If
            End If

            IsFoxtrotXExeRunning = blnFoxtrotXExeIsRunning

        End Function

        ''' <summary>
        ''' Passes strURL straight to mobjFenreBex.IsFTP. This wrapper adds only error trapping and
        ''' does not trace the result.
        ''' </summary>
        Public Function IsFTP(strURL As String) As Boolean

            Dim lngReturnCode As Integer
            Dim strDescription As String
            Dim blnIsFTP As Boolean

            On Error GoTo ErrorHandler

            blnIsFTP = mobjFenreBex.IsFTP(strURL)

            On Error Resume Next

            IsFTP = blnIsFTP

            Exit Function

ErrorHandler:

            '********************************************************************************************************
            '##NOTE Can't call through to IReportErr here do to IReport.Chm being outside Intell. Client branch of CVS
            '********************************************************************************************************
            lngReturnCode = Err.Number
            strDescription = Err.Description
            If Not (mobjDiagnostics Is Nothing) Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceErr(objMethodBase:=GetCurrentMethod(),
                                                intErrNo:=lngReturnCode,
                                                strErrDescription:=strDescription,
                                                intIndentLev:=0)
                End If
            End If

            ' After a failed delegate call, Resume Next falls through to the return, so the caller
            ' gets the Boolean default False.
            Resume Next

        End Function

        ''' <summary>
        ''' Ready means FTSessionControl.cfg exists in at least one of two places. The local exe
        ''' virtual directory is tried first and the program data folder second.
        ''' </summary>
        Public Function IsFTSessionControlCfgReady() As Boolean

            Dim blnFTSessionControlCfgIsReady As Boolean

            'Find it first

            Dim strFTSessionControlCfgFolder As String = String.Empty
            Dim strFTSessionControlCfgFilePath As String = String.Empty
            Dim strProgramDataFolder As String = String.Empty
            Dim strDescription As String

            On Error GoTo ErrorHandler

            blnFTSessionControlCfgIsReady = False

            ' Both folders are fetched before any check. If either lookup raises, the handler
            ' returns False even when the file is present in the other folder.
            strFTSessionControlCfgFolder = GetLocalExeVirtualDirectory()

            strProgramDataFolder = GetFoxtrotProgramDataFolder()

            ' Built by plain concatenation, so each folder value must already end in a path
            ' separator for the file name to land inside it.
            strFTSessionControlCfgFilePath = strFTSessionControlCfgFolder & "FTSessionControl.cfg"

            If (FileExists(strFullPath:=strFTSessionControlCfgFilePath) = False) Then

                strFTSessionControlCfgFilePath = strProgramDataFolder & "FTSessionControl.cfg"

                If (FileExists(strFullPath:=strFTSessionControlCfgFilePath) = True) Then

                    blnFTSessionControlCfgIsReady = True

                End If 'If (FileExists(strFTSessionControlCfgFilePath) = True) Then

            Else
                ' The first location wins: the program data folder is not looked at when the
                ' virtual directory copy exists.
                blnFTSessionControlCfgIsReady = True
            End If 'If (FileExists(strFTSessionControlCfgFilePath) = False) Then

            On Error Resume Next
            IsFTSessionControlCfgReady = blnFTSessionControlCfgIsReady

            Exit Function

ErrorHandler:

            Dim lngReturnCode As Integer

            lngReturnCode = Err.Number
            strDescription = Err.Description
            If Not (mobjDiagnostics Is Nothing) Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceErr(objMethodBase:=GetCurrentMethod(),
                                                intErrNo:=lngReturnCode,
                                                strErrDescription:=strDescription,
                                                intIndentLev:=0)
                End If
            End If

            ' Without Resume the function ends here, returning True only if a file had been found
            ' before the error.
            IsFTSessionControlCfgReady = blnFTSessionControlCfgIsReady

        End Function 'IsFTSessionControlCfgReady

        ''' <summary>
        ''' Recognises text shaped as [?...]: it must begin with "[?" and its last "]" must be the
        ''' final character.
        ''' </summary>
        Public Function IsFunction(strFunction As String) As Boolean

            Dim strTestFunction As String = String.Empty
            Dim strChar As String

            strChar = "["

            Dim chrCharacter As Char
            Dim lngReturnCode As Integer
            Dim strDescription As String
            Dim blnResult As Boolean

            On Error GoTo ErrorHandler

            blnResult = False

            '####################################################################
            'This checks for the beginning function braces and the ending braces
            '####################################################################
            blnResult = InStr(strFunction, "[?") = 1 And InStrRev(strFunction, "]") = Len(strFunction)

            If (blnResult = True) Then

                '######################################################################################
                'Loops through the string until the first "[" is found.  If the character at that point
                'is also a questions mark "?", then assume this is a function.
                '######################################################################################
                For Each chrCharacter In strFunction

                    ' Every string reaching this loop starts with "[", so the first character
                    ' matches strChar and the loop exits at once, leaving strTestFunction empty.
                    If (CStr(chrCharacter) = strChar) Then

                        If (CStr(chrCharacter) = "?") Then
                            Exit For
                        Else
                            Exit For
                        End If

                    End If

                    strTestFunction = strTestFunction & chrCharacter

                Next 'For Each chrCharacter In strFunction

                ' True follows directly from the prefix and suffix test made before the loop.
                blnResult = True

            Else

                blnResult = False

            End If

            On Error Resume Next
            IsFunction = blnResult

            Exit Function

ErrorHandler:

            lngReturnCode = Err.Number
            strDescription = Err.Description
            If Not (mobjDiagnostics Is Nothing) Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceErr(objMethodBase:=GetCurrentMethod(),
                                                intErrNo:=lngReturnCode,
                                                strErrDescription:=strDescription,
                                                intIndentLev:=0)
                End If
            End If
            IsFunction = blnResult

        End Function

        ''' <summary>
        ''' Reports whether hwndTarget is minimized by delegating to mobjFenreBex.IsIconic_API; an
        ''' error in the call returns False.
        ''' </summary>
        Public Function IsIconic(hwndTarget As IntPtr) As Boolean

            Dim blnResult As Boolean
            Dim lngReturnCode As Integer
            Dim strDescription As String

            'Reports the Windows' Minimization Status

            On Error GoTo ErrorHandler

            blnResult = False

            blnResult = mobjFenreBex.IsIconic_API(hwndTarget)

            On Error Resume Next
            IsIconic = blnResult

            Exit Function

ErrorHandler:

            lngReturnCode = Err.Number
            strDescription = Err.Description
            If Not (mobjDiagnostics Is Nothing) Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceErr(objMethodBase:=GetCurrentMethod(),
                                                intErrNo:=lngReturnCode,
                                                strErrDescription:=strDescription,
                                                intIndentLev:=0)
                End If
            End If
            IsIconic = blnResult

        End Function

        ''' <summary>
        ''' Rejects text that IsNumeric refuses, text with a ".", and text with a "," after the first
        ''' character. For example "42" is True, while "12.5" and "1,000" are False.
        ''' </summary>
        Public Function IsInteger(ByRef strSource As String) As Boolean

            Dim lngReturnCode As Integer
            Dim strDescription As String

            ' Assigned before anything else, so each early Exit Function and the error path return
            ' False.
            IsInteger = False

            On Error GoTo ErrorHandler

            '####################################################################################
            'Decimal points can pass as Numeric, so deny them and Don't use the period character
            '####################################################################################
            If (IsNumeric(strSource) = False) Then

                ' Rejects text IsNumeric refuses, such as "abc" or the empty string.
                Exit Function

            ElseIf (InStr(1, strSource, ".", vbTextCompare) > 0) Then
                ' Any period rejects the text whatever the digits around it, so "3.0" fails just
                ' like "12.5".
                Exit Function

            ElseIf InStr(1, strSource, ",", vbTextCompare) > 1 Then
                ' Only a comma after the first character is refused, so a comma in position 1 is
                ' left to IsNumeric alone.
                Exit Function

            End If

            ' Reached only when all three tests pass, as with "42" or "-7".
            IsInteger = True
            Exit Function

            On Error Resume Next

            Exit Function

ErrorHandler:

            lngReturnCode = Err.Number
            strDescription = Err.Description
            If Not (mobjDiagnostics Is Nothing) Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceErr(objMethodBase:=GetCurrentMethod(),
                                                intErrNo:=lngReturnCode,
                                                strErrDescription:=strDescription,
                                                intIndentLev:=0)
                End If
            End If
            ' Resume Next continues after the faulting line, and the False set at the start stays
            ' as the result.
            Resume Next

        End Function

        ''' <summary>
        ''' Returns True, meaning the address is treated as intranet and rejected, in these cases:
        ''' it does not parse as an absolute URI, its host is a literal IP, it is a file URI, its
        ''' scheme is neither http nor https, its host has no dot, or any address it resolves to is
        ''' private, link-local or loopback. strIntranetKeyword is reset and then set to whatever caused the
        ''' result. For an accepted URL it is set to the whole URL.
        ''' </summary>
        Public Function IsIntranet(strURL As String, Optional ByRef strIntranetKeyword As String = "") As Boolean
            'Extends IsLocalPath(..): tells whether a URL is intended for the local network (Intranet) or not


            Dim newUri As Uri = Nothing
            Dim newIP As Net.IPAddress = Nothing

            Dim SegsofFilePath() As String

            Dim IpAddressList() As Net.IPAddress
            Dim bytesIp() As Byte

            ' Serves only as the indent level for this method's trace lines and takes no part in
            ' the decision.
            Dim segsOfAddress As Integer = 2 'CLUE_0002

            Dim lngReturnCode As Integer                        'this function intentionally ignores filesystem Intranet entries
            Dim strDescription As String
            ' Starts at the Boolean default False; only the rejection branches below set it True.
            Dim blnIsIntranet As Boolean

            On Error GoTo ErrorHandler

            ' Cleared first so the caller never sees a keyword left from an earlier call; every
            ' branch below sets it again.
            strIntranetKeyword = "" 'reset input param't
            ' Text without a scheme, such as "intranetpage/home", fails TryCreate. It is rejected,
            ' and the whole input becomes the keyword.
            If (System.Uri.TryCreate(strURL, UriKind.Absolute, newUri) = False) Then 'this shouldn't be a negative presentation, but we want to be conservative
                blnIsIntranet = True
                strIntranetKeyword = strURL 'CLUE_0002
                If Not (mobjDiagnostics Is Nothing) Then 'CLUE_0002
                    If (mobjDiagnostics.IsTraceOn = True) Then _
                        mobjDiagnostics.AddTraceItem(objMethodBase:=GetCurrentMethod(),
                                                     strDetail:="URL wasn't parsed correctly --> rejected",
                                                     intIndentLev:=segsOfAddress)
                End If

            ElseIf (System.Net.IPAddress.TryParse(newUri.Host, newIP) = True) Then '  So, we have a Host, but this may be an IP:port
                blnIsIntranet = True 'reject that URL
                strIntranetKeyword = newIP.ToString() 'CLUE_0002
                If Not (mobjDiagnostics Is Nothing) Then 'CLUE_0002
                    If (mobjDiagnostics.IsTraceOn = True) Then _
                        mobjDiagnostics.AddTraceItem(objMethodBase:=GetCurrentMethod(),
                                                     strDetail:="URL is an IP --> rejected",
                                                     intIndentLev:=segsOfAddress)
                End If

            ElseIf (newUri.IsFile = True) Then 'filepath, no destination domain is at risk
                'ignore a file:// entry
                SegsofFilePath = strURL.Split("\"c)
                blnIsIntranet = True 'reject - its a file
                strIntranetKeyword = SegsofFilePath(SegsofFilePath.Length - 1) 'CLUE_0002
                If Not (mobjDiagnostics Is Nothing) Then 'CLUE_0002
                    If (mobjDiagnostics.IsTraceOn = True) Then _
                        mobjDiagnostics.AddTraceItem(objMethodBase:=GetCurrentMethod(),
                                                     strDetail:="URL is a file --> rejected",
                                                     intIndentLev:=segsOfAddress)
                End If

            ElseIf (newUri.Scheme <> System.Uri.UriSchemeHttp And newUri.Scheme <> System.Uri.UriSchemeHttps) Then 'none of : http:// or https:// is interecepted by Network Inspection @Firewall, we can reject these
                blnIsIntranet = True
                strIntranetKeyword = newUri.Host 'CLUE_0002
                If Not (mobjDiagnostics Is Nothing) Then
                    If (mobjDiagnostics.IsTraceOn = True) Then _
                        mobjDiagnostics.AddTraceItem(objMethodBase:=GetCurrentMethod(),
                                                     strDetail:="URL not http or https --> rejected", 'CLUE_0002
                                                     intIndentLev:=segsOfAddress)
                End If

            ElseIf (newUri.Host.Contains(".") = False) Then 'intranet host urls often dont have a dot, while internet urls do.. host.domain.com(:443)
                'note: this is problematical for port redirected Intranet URLs; however, this is an extraordinary case and likely intentional

                blnIsIntranet = True
                strIntranetKeyword = newUri.Host
                If Not (mobjDiagnostics Is Nothing) Then 'CLUE_0002
                    If (mobjDiagnostics.IsTraceOn = True) Then _
                        mobjDiagnostics.AddTraceItem(objMethodBase:=GetCurrentMethod(),
                                                     strDetail:="URL contains no '.' --> rejected", 'CLUE_0002
                                                     intIndentLev:=segsOfAddress)
                End If

            Else 'it is a url

                ' Only http or https URLs whose host is dotted and not a literal IP reach this DNS
                ' lookup. If the lookup raises, the error goes to ErrorHandler.
                IpAddressList = Net.Dns.GetHostAddresses(newUri.Host)

                For Each objIpAddress As System.Net.IPAddress In IpAddressList

                    bytesIp = objIpAddress.GetAddressBytes()

                    'handle windows 10 machine uris resulting in defaultNS 127.0.0.1
                    If (bytesIp(0) = 10) Or ((bytesIp(0) = 192) And (bytesIp(1) = 168)) Or ((bytesIp(0) = 172) And (bytesIp(1) >= 16) And (bytesIp(1) <= 31)) Or ((bytesIp(0) = 169) And (bytesIp(1) = 254)) Or objIpAddress.IsIPv6LinkLocal Or objIpAddress.IsIPv6SiteLocal Or ((objIpAddress.AddressFamily = System.Net.Sockets.AddressFamily.InterNetworkV6) AndAlso ((bytesIp(0) And &HFE) = &HFC)) Or System.Net.IPAddress.IsLoopback(objIpAddress) = True Then
                        ' One local address is enough to reject the URL, even if the host also
                        ' resolves to public addresses.
                        blnIsIntranet = True
                        strIntranetKeyword = objIpAddress.ToString() 'CLUE_0002
                        If Not (mobjDiagnostics Is Nothing) Then ' CLUE_0002
                            If (mobjDiagnostics.IsTraceOn = True) Then _
                                mobjDiagnostics.AddTraceItem(objMethodBase:=GetCurrentMethod(),
                                                             strDetail:="URL's IPlookup returned a local IP --> rejected", 'CLUE_0002
                                                             intIndentLev:=segsOfAddress)
                        End If
                        ' Stops at the first local address, so the keyword names that address
                        ' rather than a later one.
                        Exit For

                    End If

                Next objIpAddress

                If (blnIsIntranet = False) Then 'False = "!= True"
                    ' For an accepted URL the keyword is the whole original string, not just the
                    ' host.
                    strIntranetKeyword = strURL
                    If Not (mobjDiagnostics Is Nothing) Then 'CLUE_0002
                        If (mobjDiagnostics.IsTraceOn = True) Then _
                            mobjDiagnostics.AddTraceItem(objMethodBase:=GetCurrentMethod(),
                                                         strDetail:="URL passed all of the intranet checks --> accepted", 'CLUE_0002
                                                         intIndentLev:=segsOfAddress)
                    End If
                End If
            End If
            On Error Resume Next
            IsIntranet = blnIsIntranet


            Exit Function


ErrorHandler:

            lngReturnCode = Err.Number
            strDescription = Err.Description
            If Not (mobjDiagnostics Is Nothing) Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceErr(objMethodBase:=GetCurrentMethod(),
                                                intErrNo:=lngReturnCode,
                                                strErrDescription:=strDescription,
                                                intIndentLev:=0)
                End If
            End If
            ' Resume Next continues after the faulting statement, so the returned value is
            ' whatever blnIsIntranet held; a failure before any branch set it leaves False.
            Resume Next


        End Function


        ''' <summary>
        ''' True when strPath lies under any of the three folders GetWindowsRestrictedFolder
        ''' reports, as judged by IsSubDirectory. When that helper returns False, the result stays
        ''' False.
        ''' </summary>
        Public Function IsInWindowsRestrictedFolder(strPath As String) As Boolean

            Dim strDenyWindowsPath As String = String.Empty
            Dim strProgramFilesPath As String = String.Empty
            Dim strProgramData As String = String.Empty
            Dim strTestPath As String = String.Empty
            Dim lngReturnCode As Integer
            Dim strDescription As String

            On Error GoTo ErrorHandler

            IsInWindowsRestrictedFolder = False

            ' A trailing backslash is added when missing, so "C:\Program Files\App" is compared as
            ' "C:\Program Files\App\". strPath is passed by value, so the caller's string is
            ' unchanged. An empty path becomes "\".
            strTestPath = Right(strPath, 1)
            If (InStr(strTestPath, "\") = 0) Then
                strPath = strPath & "\"
            End If

            If (GetWindowsRestrictedFolder(strDenyWindowsPath, strProgramFilesPath, strProgramData) = True) Then

                ' Or does not short-circuit, so all three IsSubDirectory calls run even after one
                ' returns True.
                If (IsSubDirectory(strRoot:=strDenyWindowsPath, strPath:=strPath) = True) Or (IsSubDirectory(strRoot:=strProgramFilesPath, strPath:=strPath) = True) Or (IsSubDirectory(strRoot:=strProgramData, strPath:=strPath) = True) Then
                    IsInWindowsRestrictedFolder = True
                Else
                    IsInWindowsRestrictedFolder = False
                End If

            End If

            On Error Resume Next

            Exit Function

' There is no Resume and no reassignment, so an error returns whatever value the function already
' held: False unless it had been set True before the fault.
ErrorHandler:

            lngReturnCode = Err.Number
            strDescription = Err.Description
            If Not (mobjDiagnostics Is Nothing) Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceErr(objMethodBase:=GetCurrentMethod(),
                                                intErrNo:=lngReturnCode,
                                                strErrDescription:=strDescription,
                                                intIndentLev:=0)
                End If
            End If

        End Function


        ''' <summary>
        ''' Classifies a path as being on this machine and reports its kind through the optional
        ''' ByRef flags. The flags are only ever set to True, so a flag passed in as True comes back
        ''' True whatever the path.
        ''' </summary>
        Public Function IsLocalPath(strPath As String,
                                    Optional ByRef blnIsLocalFixedDrive As Boolean = False,
                                    Optional ByRef blnIsMappedDrive As Boolean = False,
                                    Optional ByRef blnIsUNCPath As Boolean = False) As Boolean

            Dim lngReturnCode As Integer
            Dim strDescription As String
            Dim blnResult As Boolean
            Dim lngDrvType As Integer
            Dim strComputer As String = String.Empty
            Dim strDriveLetter As String = String.Empty
            Dim strComputerName As String = String.Empty
            Dim lngPosition As Integer

            On Error GoTo ErrorHandler

            blnResult = False

            ' UNC branch: "\\PC1\share\file.txt" is local only when PC1 matches the local computer
            ' name, compared case-insensitively.
            If (Left(strPath, 2) = "\\") Then

                strComputer = Mid(strPath, 3)

                '############################################################################################################
                'This returns the first character position where a "\" is located. This position represents where the 
                'Computer Name ends and the Share Path Begins. This stops confusion with Computer Names that have a "$"
                'character incorporated into their name i.e. \\Computer\Share$Path\Path\etc
                '############################################################################################################
                lngPosition = InStr(1, strComputer, "\")
                ' For "\\PC1\share" the text after the slashes is "PC1\share", the backslash sits
                ' at 4 and the name is "PC1". For "\\PC1" there is no backslash, so the name
                ' becomes empty and the UNC flag is not set.
                If (lngPosition > 1) Then
                    strComputer = Left(strComputer, lngPosition - 1)
                    blnIsUNCPath = True
                Else
                    strComputer = ""
                End If

                If (UCase(strComputer) = UCase(GetComputerName())) Then
                    blnResult = True
                End If

                '############################################################################################################
                'This checks if the Path is on just a standard Drive "X:\" and not a Computer "\\Computer"
                '############################################################################################################
            Else

                ' Trim is applied only in this branch, so leading spaces are tolerated before a
                ' drive letter but not before a UNC prefix.
                strPath = Trim(strPath)

                ' A path rooted at "/" is on this machine's own disks.
                If Left(strPath, 1) = "/" Then
                    ' A path starting with "/" is reported as a local fixed drive without asking
                    ' the system.
                    blnIsLocalFixedDrive = True
                    Return True
                End If

                '####################################
                'Checks the 2nd character is a colon
                '####################################
                If (InStr(1, strPath, ":") <> 2) Then
                    ' Exiting here leaves the result at its default False. "C:" passes with the
                    ' colon at 2, while "abc" or "\temp" fail.
                    Exit Function
                End If 'If (InStr(1, strPath, ":") <> 2) Then

                '####################################################################################################
                'Returns the first "X:" of the path's Drive Letter and makes it "X:\" for the API Function. The API
                'here will 'usually' self verify that the drive is in the Computer before launching off...
                'It must be a FIXED DRIVE that is attached if it passes, so don't check for the computer name here...
                'It is not NOT possible since GetDriveType API can only return DRIVE_REMOTE when the remote drive has
                'already been established, and this is only possible if the "\\Computer".
                '####################################################################################################
                strDriveLetter = Mid(strPath, 1, 2)

                ' GetDriveType is given the root form, for example "D:\" built from
                ' "D:\data\x.txt".
                strDriveLetter = strDriveLetter & "\"

                lngDrvType = modAPI_Windows.GetDriveType(strDriveLetter)

                ' Codes 3 and 4 are the Win32 DRIVE_FIXED and DRIVE_REMOTE values; every other
                ' drive type returns False.
                Select Case lngDrvType
                    Case 3 'DRIVE_FIXED

                        blnIsLocalFixedDrive = True
                        blnResult = True

                        Return blnResult 'returns are more readable than nested conditions and dont create 'deep desent' conditionals
                    Case 4 'DRIVE_REMOTE - mapped drives need to be excluded

                        ' The mapped flag is set even when the drive turns out to point at another
                        ' machine.
                        blnIsMappedDrive = True
                        ' strComputerName is compared with the local computer name right after
                        ' this call, so a mapped drive counts as local only when that name
                        ' matches.
                        GetUNCPath(strDriveLetter, strComputerName)

                        If (UCase(strComputerName) = UCase(GetComputerName())) Then
                            blnResult = True
                        Else
                            Return blnResult

                        End If
                    Case Else

                        Return blnResult 'floppys, optical, etc do not qualify

                End Select

            End If 'If (Left(strPath, 2) = "\\") Then

            ' Reached only from the UNC branch or from a mapped drive whose name matched; the
            ' other cases have already returned.
            IsLocalPath = blnResult

            Exit Function

' Without Resume the function ends here, returning blnResult as it stood before the error.
ErrorHandler:

            lngReturnCode = Err.Number
            strDescription = Err.Description
            If Not (mobjDiagnostics Is Nothing) Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceErr(objMethodBase:=GetCurrentMethod(),
                                                intErrNo:=lngReturnCode,
                                                strErrDescription:=strDescription,
                                                intIndentLev:=0)
                End If
            End If
            IsLocalPath = blnResult

        End Function


        ''' <summary>
        ''' True only when all of these hold: GetOperatingSystem reports Windows 7, 8 or 10; the
        ''' local exe path is in a restricted Windows folder; the local exe virtual directory does
        ''' not exist; and FTSessionControl.cfg is absent from the program data folder. Example: an
        ''' exe under Program Files on Windows 10, with neither the virtual directory nor the cfg
        ''' file, gives True. If either one exists, the answer is False.
        ''' </summary>
        Public Function IsNewFoxtrotSuiteInstallation() As Boolean

            Dim strLocalExePath As String = String.Empty
            Dim strVirtualDirectory As String = String.Empty
            Dim strFTSessionControlCfgFilePath As String = String.Empty
            Dim strProgramDataFolder As String = String.Empty
            Dim blnIsNewFoxtrotSuiteInstall As Boolean
            Dim lngReturnCode As Integer
            Dim strDescription As String
            Dim enumWindowsOSVersion As GalvoTra.genmOperatingSystem

            On Error GoTo ErrorHandler

            blnIsNewFoxtrotSuiteInstall = False

            strLocalExePath = GetLocalExePath

            enumWindowsOSVersion = GetOperatingSystem()

            ' Same OS set as IsRestrictedFolderOperatingSystem; any other OS value skips every
            ' check and returns False.
            If (enumWindowsOSVersion = GalvoTra.genmOperatingSystem.opsWindows7 _
             OrElse enumWindowsOSVersion = GalvoTra.genmOperatingSystem.opsWindows8 _
             OrElse enumWindowsOSVersion = GalvoTra.genmOperatingSystem.opsWindows10) Then

                ' IsInWindowsRestrictedFolder appends a backslash only to its own copy of the
                ' path, so strLocalExePath here is unchanged.
                If (IsInWindowsRestrictedFolder(strLocalExePath) = True) Then

                    '##############################
                    'Is Foxtrot Server on Windows 7
                    '##############################

                    strVirtualDirectory = GetLocalExeVirtualDirectory()

                    ' When the virtual directory exists, that alone settles the answer as False
                    ' and the program data file is never looked at.
                    If DirectoryExists(strVirtualDirectory) = False Then

                        'on windows 8 FTSessionControl.cfg no longer exists in VirtualStore because it is always on because UAC has been switched off.

                        'At this point the User BVT on the Resellers machine validates that the Administrator has ran Foxtrot Server right after a new install
                        'if so then FTSessionControl and ProgramData\Yellow and User BVT in VirtualStore will exist. Note: if the user is non Administrator
                        'account and has been working in Foxtrot all day, then the cfg cache file and ProgramData\Yellow will exist but the ProgramData directory 
                        'in the VirtualStore will not exist until they sign in with Admin rights

                        strProgramDataFolder = GetFoxtrotProgramDataFolder()

                        ' Built by direct concatenation, so the program data folder value must end
                        ' with a separator.
                        strFTSessionControlCfgFilePath = strProgramDataFolder & "FTSessionControl.cfg"

                        ' A cfg file that is present leaves the result False.
                        If (FileExists(strFullPath:=strFTSessionControlCfgFilePath) = False) Then

                            blnIsNewFoxtrotSuiteInstall = True

                        End If 'If (FileExists(strFTSessionControlCfgFilePath) = False) Then
                        'Else Answer was yes

                    End If 'If (DirectoryExists(strVirtualDirectory) = False) Then
                    'Else result is True

                End If 'If (IsInWindowsRestrictedFolder(strLocalExePath) = True) Then
                'Else result is False

            End If 'If (enumWindowsOSVersion = GalvoTra.genmOperatingSystem.opsWindows7 _
            'OrElse enumWindowsOSVersion = GalvoTra.genmOperatingSystem.opsWindows8 _
            'OrElse enumWindowsOSVersion = GalvoTra.genmOperatingSystem.opsWindows10) Then

            On Error Resume Next
            IsNewFoxtrotSuiteInstallation = blnIsNewFoxtrotSuiteInstall

            Exit Function

' Without Resume the function returns the flag as it stood, so an error before the final check
' yields False.
ErrorHandler:

            lngReturnCode = Err.Number
            strDescription = Err.Description
            If Not (mobjDiagnostics Is Nothing) Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceErr(objMethodBase:=GetCurrentMethod(),
                                                intErrNo:=lngReturnCode,
                                                strErrDescription:=strDescription,
                                                intIndentLev:=0)
                End If
            End If
            IsNewFoxtrotSuiteInstallation = blnIsNewFoxtrotSuiteInstall


        End Function


        ''' <summary>
        ''' True when hwndOwnerToMatch equals the target's immediate owner, its root ancestor or its
        ''' root owner. Because GetAncestor with GA_ROOT returns a top-level window itself, passing
        ''' the same handle twice gives True. A zero hwndOwnerToMatch matches whenever any of the
        ''' three lookups returns zero.
        ''' </summary>
        Public Function IsOwnerOf(hwndTarget As IntPtr, hwndOwnerToMatch As IntPtr) As Boolean

            Dim hwndTargetRoot As IntPtr = IntPtr.Zero
            Dim hwndTargetRootOwner As IntPtr = IntPtr.Zero
            Dim hwndTargetOwner As IntPtr = IntPtr.Zero
            Dim lngReturnCode As Integer
            Dim strDescription As String
            Dim blnIsOwnerOf As Boolean = False

            On Error GoTo ErrorHandler

            If Not (mobjDiagnostics Is Nothing) Then

                If (mobjDiagnostics.IsTraceOn = True) Then
                    mobjDiagnostics.AddTraceEnter(objMethodBase:=GetCurrentMethod(),
                                                  intIndentLev:=0)
                    mobjDiagnostics.AddTraceItem(objMethodBase:=GetCurrentMethod(),
                                                 strDetail:="Inbound params -> " &
                                                              "(hwndTarget=" & Hex(hwndTarget.ToInt32) & ")" &
                                                              "(hwndOwnerToMatch=" & Hex(hwndOwnerToMatch.ToInt32) & ")",
                                                 intIndentLev:=0)
                End If
            End If

            ' The result is preset to False before any API call, so an early error reaches CleanUp
            ' with False.
            blnIsOwnerOf = False
            IsOwnerOf = False

            'This ie the 1st window Up (could be target window)
            hwndTargetOwner = GetWindow(hwndTarget, FenreBex.genmGetWindowRelationship.GW_OWNER)

            If Not (mobjDiagnostics Is Nothing) Then
                If (mobjDiagnostics.IsTraceOn = True) Then
                    mobjDiagnostics.AddTraceItem(objMethodBase:=GetCurrentMethod(),
                                                 strDetail:="GetWindow(hwndTarget=" & Hex(hwndTarget.ToInt32) & ", GW_OWNER) " &
                                                              "=> hwndRootOwner=" & Hex(hwndTargetOwner.ToInt32),
                                                 intIndentLev:=0)
                End If
            End If

            'This is the 1st visable window up (not target window)
            hwndTargetRoot = modAPI_Windows.GetAncestor(hwndTarget, 2) 'GA_ROOT

            If Not (mobjDiagnostics Is Nothing) Then
                If (mobjDiagnostics.IsTraceOn = True) Then
                    mobjDiagnostics.AddTraceItem(objMethodBase:=GetCurrentMethod(),
                                                 strDetail:="GetAncestor(hwndTarget=" & Hex(hwndTarget.ToInt32) & ", GA_ROOT) " &
                                                              "=> hwndRoot=" & Hex(hwndTargetRoot.ToInt32),
                                                 intIndentLev:=0)
                End If
            End If

            ' GA_ROOTOWNER follows the owner chain from the root, so an owned popup reports the
            ' top window that ultimately owns it.
            hwndTargetRootOwner = modAPI_Windows.GetAncestor(hwndTarget, 3) 'GA_ROOTOWNER

            If Not (mobjDiagnostics Is Nothing) Then
                If (mobjDiagnostics.IsTraceOn = True) Then
                    mobjDiagnostics.AddTraceItem(objMethodBase:=GetCurrentMethod(),
                                                 strDetail:="GetAncestor(hwndTarget=" & Hex(hwndTarget.ToInt32) & ", GA_ROOTOWNER) " &
                                                              "=> hwndRootOwner=" & Hex(hwndTargetRootOwner.ToInt32),
                                                 intIndentLev:=0)
                End If
            End If

            ' OrElse stops at the first equal handle; all three values have already been fetched
            ' and traced above.
            If (hwndTargetOwner = hwndOwnerToMatch) OrElse
               (hwndTargetRoot = hwndOwnerToMatch) OrElse
               (hwndTargetRootOwner = hwndOwnerToMatch) Then

                If Not (mobjDiagnostics Is Nothing) Then
                    If (mobjDiagnostics.IsTraceOn = True) Then
                        mobjDiagnostics.AddTraceItem(objMethodBase:=GetCurrentMethod(),
                                                     strDetail:="MATCH FOUND " &
                                                                  "(hwndOwnerToMatch=" & Hex(hwndOwnerToMatch.ToInt32) & ")" &
                                                                  "(hwndOwner=" & Hex(hwndTargetOwner.ToInt32) & ")" &
                                                                  "(hwndRoot=" & Hex(hwndTargetRoot.ToInt32) & ")" &
                                                                  "(hwndRootOwner=" & Hex(hwndTargetRootOwner.ToInt32) & ")",
                                                     intIndentLev:=0,
                                                     venmColor:=GalvoTra.genmTraceLineColor.colGreenLight)
                    End If
                End If

                blnIsOwnerOf = True

            End If

' The normal path and ErrorHandler (through Resume CleanUp) both end here, so the result is
' assigned and the exit trace follows the entry trace on either path.
CleanUp:

            On Error Resume Next

            IsOwnerOf = blnIsOwnerOf

            If Not (mobjDiagnostics Is Nothing) Then
                If (mobjDiagnostics.IsTraceOn = True) Then
                    mobjDiagnostics.AddTraceExit(objMethodBase:=GetCurrentMethod(),
                                                 intIndentLev:=0)
                End If
            End If


            Exit Function

ErrorHandler:

            lngReturnCode = Err.Number
            strDescription = Err.Description
            If Not (mobjDiagnostics Is Nothing) Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceErr(objMethodBase:=GetCurrentMethod(),
                                                intErrNo:=lngReturnCode,
                                                strErrDescription:=strDescription,
                                                intIndentLev:=0)
                End If
            End If
            ' Resume CleanUp returns the value held at the failure instead of raising to the
            ' caller.
            Resume CleanUp

        End Function


        ''' <summary>
        ''' True when the last character is "%" and what precedes it passes IsNumeric. "0000254%"
        ''' gives "0000254", so True. "%" alone leaves an empty string, which IsNumeric refuses. An
        ''' empty input fails the first test.
        ''' </summary>
        Public Function IsPercentage(ByRef strSource As String) As Boolean

            Dim blnIsPercentage As Boolean
            Dim lngReturnCode As Integer
            Dim strDescription As String
            Dim strChar As String
            Dim strTest As String

            On Error GoTo ErrorHandler

            blnIsPercentage = False

            '#############################################
            'The number could be like: 0000254%
            'So Check the last character for a "%" symbol
            '#############################################
            strChar = Right(strSource, 1)
            ' This early exit happens before IsPercentage is assigned, so the function returns the
            ' default False.
            If (strChar <> "%") Then Exit Function

            '############################################
            'Test the left part of the stream for numbers
            '############################################
            strTest = Left(strSource, Len(strSource) - 1)
            If (IsNumeric(strTest)) Then
                blnIsPercentage = True
            End If

            IsPercentage = blnIsPercentage

            Exit Function

ErrorHandler:

            lngReturnCode = Err.Number
            strDescription = Err.Description
            If Not (mobjDiagnostics Is Nothing) Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceErr(objMethodBase:=GetCurrentMethod(),
                                                intErrNo:=lngReturnCode,
                                                strErrDescription:=strDescription,
                                                intIndentLev:=0)
                End If
            End If
            ' After an error, Resume Next continues with the following statement, and the function
            ' still returns only what it has assigned: False by default.
            Resume Next

        End Function

        ''' <summary>
        ''' Accepts text ending in ddd-dddd preceded either by -ddd or by (ddd). It checks from the
        ''' right, testing each segment with IsInteger, and does not examine anything before the
        ''' area code.
        ''' </summary>
        Public Function IsPhoneNumber(ByRef strSource As String) As Boolean

            Dim blnIsPhoneNumber As Boolean
            Dim lngReturnCode As Integer
            Dim strDescription As String
            Dim strSeg As String
            Dim strTemp As String

            On Error GoTo ErrorHandler

            blnIsPhoneNumber = False

            ' Trace for "555-123-4567": "4567" passes, leaving "555-123-". The dash is removed and
            ' "123" passes, leaving "555-". That dash leads to the area code check on "555", so
            ' the result is True.
            strSeg = Right(strSource, 4)

            ' IsInteger also refuses text with a period or an inner comma, so "12.4" as the last
            ' four characters fails.
            If IsInteger(strSeg) = False Then
                Exit Function
            End If

            strTemp = Left(strSource, Len(strSource) - 4)

            If (Right(strTemp, 1) <> "-") Then
                Exit Function
            End If

            strTemp = Left(strTemp, Len(strTemp) - 1)
            strSeg = Right(strTemp, 3)

            If IsInteger(strSeg) = False Then
                Exit Function
            End If

            strTemp = Left(strTemp, Len(strTemp) - 3)

            ' Dash form: only the three characters before the dash are tested, so "1-555-123-4567"
            ' is also True, because "555" passes and the leading "1-" is ignored.
            If (Right(strTemp, 1) = "-") Then

                strTemp = Left(strTemp, Len(strTemp) - 1)
                strSeg = Right(strTemp, 3)
                If IsInteger(strSeg) Then
                    blnIsPhoneNumber = True
                End If

                IsPhoneNumber = blnIsPhoneNumber
                Exit Function

            End If

            ' Bracket form: "(555)123-4567" leaves "(555)" after the exchange. The ")" and "555"
            ' are removed in turn, and the remaining "(" makes it True. "(555) 123-4567" fails
            ' because a space comes right before the exchange.
            If (Right(strTemp, 1) = ")") Then

                strTemp = Left(strTemp, Len(strTemp) - 1)
                strSeg = Right(strTemp, 3)

                If IsInteger(strSeg) Then

                    strTemp = Left(strTemp, Len(strTemp) - 3)

                    If (Right(strTemp, 1) = "(") Then
                        blnIsPhoneNumber = True
                    End If

                End If

            End If

            IsPhoneNumber = blnIsPhoneNumber

            Exit Function

ErrorHandler:

            lngReturnCode = Err.Number
            strDescription = Err.Description
            If Not (mobjDiagnostics Is Nothing) Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceErr(objMethodBase:=GetCurrentMethod(),
                                                intErrNo:=lngReturnCode,
                                                strErrDescription:=strDescription,
                                                intIndentLev:=0)
                End If
            End If
            ' Resume Next continues after the failing statement; blnIsPhoneNumber stays False
            ' unless a completed check had already set it.
            Resume Next

        End Function

        ''' <summary>
        ''' Delegates to mobjFenreBex.IsPointOnAnyScreen with the two coordinates; an error returns
        ''' False.
        ''' </summary>
        Public Function IsPointOnAnyScreen(lngX As Integer, lngY As Integer) As Boolean

            Dim blnResult As Boolean
            Dim lngReturnCode As Integer
            Dim strDescription As String

            On Error GoTo ErrorHandler

            blnResult = mobjFenreBex.IsPointOnAnyScreen(lngX, lngY)

            On Error Resume Next

            IsPointOnAnyScreen = blnResult

            Exit Function

ErrorHandler:

            lngReturnCode = Err.Number
            strDescription = Err.Description
            If Not (mobjDiagnostics Is Nothing) Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceErr(objMethodBase:=GetCurrentMethod(),
                                                intErrNo:=lngReturnCode,
                                                strErrDescription:=strDescription,
                                                intIndentLev:=0)
                End If
            End If
            IsPointOnAnyScreen = blnResult

        End Function


        ''' <summary>
        ''' True only for the Windows 7, 8 and 10 values of GalvoTra.genmOperatingSystem returned by
        ''' GetOperatingSystem; every other value returns False.
        ''' </summary>
        Public Function IsRestrictedFolderOperatingSystem() As Boolean

            Dim lngReturnCode As Integer
            Dim strDescription As String
            Dim blnIsRestrictedFolderOperatingSystem As Boolean
            Dim enumWindowsOSVersion As GalvoTra.genmOperatingSystem

            On Error GoTo ErrorHandler

            blnIsRestrictedFolderOperatingSystem = False

            enumWindowsOSVersion = GetOperatingSystem()

            If (enumWindowsOSVersion = GalvoTra.genmOperatingSystem.opsWindows7 _
             OrElse enumWindowsOSVersion = GalvoTra.genmOperatingSystem.opsWindows8 _
             OrElse enumWindowsOSVersion = GalvoTra.genmOperatingSystem.opsWindows10) Then

                blnIsRestrictedFolderOperatingSystem = True

            End If 'If (enumWindowsOSVersion = GalvoTra.genmOperatingSystem.opsWindows7 _

            On Error Resume Next
            IsRestrictedFolderOperatingSystem = blnIsRestrictedFolderOperatingSystem

            Exit Function

ErrorHandler:

            lngReturnCode = Err.Number
            strDescription = Err.Description
            If Not (mobjDiagnostics Is Nothing) Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceErr(objMethodBase:=GetCurrentMethod(),
                                                intErrNo:=lngReturnCode,
                                                strErrDescription:=strDescription,
                                                intIndentLev:=0)
                End If
            End If
            ' Ends without Resume, returning False unless the OS check had already succeeded.
            IsRestrictedFolderOperatingSystem = blnIsRestrictedFolderOperatingSystem

        End Function

    End Class 'CWin32Helper
End Namespace 'FTWin32
