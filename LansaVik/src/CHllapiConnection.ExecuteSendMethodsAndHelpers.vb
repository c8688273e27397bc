' Sends keys, mnemonics and text to a terminal emulator session through the HLLAPI wrapper, and
' provides helpers for screen geometry and trace text. Each public send first calls WaitForReady
' with a 3000 timeout. On RUMBA sessions that wait uses mstrShortName; on other sessions it passes
' an empty name. The send may then move the cursor before the string goes out through
' FUNCT_SendKey_3. Execute_SendData builds on the other two senders: it can clear the target field
' first and tab out afterwards. Every method uses the same error shape: the handler traces and
' resumes, and an EndOfFunction label writes the exit trace and returns the result flag.
Option Explicit On
Option Compare Binary

#Region "Imports statements"

Imports System.Text
Imports EvlaRo
Imports GalvoTra
Imports FTHllapiAPI
Imports FTTimer

#End Region 'Imports statements

Partial Public Class CHllapiConnection

#Region "Member variables"

    'Private member variables (specific to this class)


#End Region 'Member variables


#Region "Public API methods"

    ''' <summary>
    ''' Sends one control key by enum and returns True only if FUNCT_SendKey_3 reports success. It
    ''' first waits up to 3000 for the session with the 3270 input-inhibit setting and no short
    ''' name. If that wait fails, the method returns False and keeps whatever message WaitForReady
    ''' put in strReturnErr.
    ''' </summary>
    Public Function Execute_SendCtrlKey(
                    ByVal venmCtrlKeyType As genmCtrlKeyType,
                    ByRef strReturnErr As String
                    ) As Boolean
        ' Runtime errors jump to ErrorHandler. It traces the error and resumes at the statement
        ' after the one that failed, so the method carries on instead of throwing to the caller.
        On Error GoTo ErrorHandler

        Dim strFuncName As String = ""
        Dim blnKeySent As Boolean = False

        'Check for entry trace
        If (Not (mobjDiagnostics Is Nothing)) _
                AndAlso (mobjDiagnostics.IsTraceOn = True) Then
            mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 1, genmTraceLineColor.genmTraceLineColorBlue)
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Inbound params -> (venmCtrlKeyType=" & CStr(venmCtrlKeyType) & ")", 1, 0, False, genmTraceLineColor.genmTraceLineColorBlue, True, False)
        End If

        'Wait until any pending locking events are cleared
        If Not WaitForReady(3000, strReturnErr, "", genmClearInputInhibitSettings.genmClrInputInh3270) Then
            'An error occurred before timeout
            GoTo EndOfFunction
        End If

        'Determine the name of the function to call in the hllapi DLL
        ' based on the Key Type  
        Dim objCtrlKeyDef As CHllapiCtrlKeyDef
        ' The characters sent are whatever mnemonic the emulator definition holds for this enum
        ' value, so the key's effect depends on that table rather than on this method.
        With mobjEmulatorDef.CtrlKeyDefs
            objCtrlKeyDef = .GetCtrlKeyDefFromEnum(venmCtrlKeyType)
            strFuncName = objCtrlKeyDef.CtrlKeyMnemonic
        End With

        'Check for debugging item
        If (Not (mobjDiagnostics Is Nothing)) _
            AndAlso (mobjDiagnostics.IsTraceOn = True) Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Mnemonic to send -> " & strFuncName, 1, 0, False, genmTraceLineColor.genmTraceLineColorBlue, True, False)
        End If

        'Send the key
        If Not FUNCT_SendKey_3(strFuncName) Then
            ' This message replaces any earlier text in strReturnErr only when the send itself
            ' fails.
            strReturnErr = "Unable to send the key to the emulator session."
            GoTo EndOfFunction
        Else
            blnKeySent = True
        End If

EndOfFunction:
        ' Switching to Resume Next here means a failure inside the exit trace cannot re-enter
        ' ErrorHandler and loop back through this block.
        On Error Resume Next
        'Check for exit trace
        If (Not (mobjDiagnostics Is Nothing)) _
                AndAlso (mobjDiagnostics.IsTraceOn = True) Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Returning " & CStr(blnKeySent.ToString.ToUpper), 1, 0, False, genmTraceLineColor.genmTraceLineColorBlue, True, False)
            mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 1, genmTraceLineColor.genmTraceLineColorBlue)
        End If
        Return blnKeySent


' Err is read into locals first, because the trace and print calls below could otherwise change it
' before it is reported.
ErrorHandler:
        Dim intErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If (Not (mobjDiagnostics Is Nothing)) _
                AndAlso (mobjDiagnostics.IsTraceOn = True) Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 1, genmTraceLineColor.genmTraceLineColorRed)
        End If
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc)
        ' Control returns to the statement after the one that raised, and that path still reaches
        ' EndOfFunction.
        Resume Next

    End Function

    ''' <summary>
    ''' Sends a key given as a text mnemonic, for sessions that take codes instead of 3270
    ''' mnemonics. The mnemonic is either "ASCII" followed by a number, handed to
    ''' Execute_AsciiGoldKey, or a plain numeric code sent with a Chr(255) prefix. intRow and intCol
    ''' default to 0 and are used only when blnMoveCursor is True. The result is True only after the
    ''' key has been handed over successfully.
    ''' </summary>
    Public Function Execute_TandemMnemonicKey(
                    ByVal venmClearInputInhibit As genmClearInputInhibitSettings,
                    strMnemonic As String,
                    ByVal blnMoveCursor As Boolean,
                    Optional intRow As Integer = Nothing,
                    Optional intCol As Integer = Nothing,
                    Optional ByRef strReturnErr As String = "") As Boolean
        On Error GoTo ErrorHandler

        Dim blnKeySent As Boolean = False

        'Check for entry trace
        If (Not (mobjDiagnostics Is Nothing)) _
            AndAlso (mobjDiagnostics.IsTraceOn = True) Then
            mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 1, genmTraceLineColor.genmTraceLineColorBlue)
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Inbound params -> (venmClearInputInhibit=" & CStr(venmClearInputInhibit.ToString) & ")", 1, 0, False, genmTraceLineColor.genmTraceLineColorBlue, True, False)
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Inbound params -> (strMnemonic=" & CStr(strMnemonic) & ")", 1, 0, False, genmTraceLineColor.genmTraceLineColorBlue, True, False)
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Inbound params -> (blnMoveCursor=" & CStr(blnMoveCursor.ToString) & ")", 1, 0, False, genmTraceLineColor.genmTraceLineColorBlue, True, False)
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Inbound params -> (intRow=" & CStr(intRow.ToString) & ")", 1, 0, False, genmTraceLineColor.genmTraceLineColorBlue, True, False)
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Inbound params -> (intCol=" & CStr(intCol.ToString) & ")", 1, 0, False, genmTraceLineColor.genmTraceLineColorBlue, True, False)
            ' strReturnErr is traced on entry because callers may pass in a variable that already
            ' holds text from an earlier call.
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Inbound params -> (strReturnErr=" & CStr(strReturnErr.ToString) & ")", 1, 0, False, genmTraceLineColor.genmTraceLineColorBlue, True, False)
        End If

        'Wait until any pending locking events are cleared
        'Identify the type of input inhibit to wait for
        'NOTE: - For 3270 terminals we wait to look for an unlock
        '      - For other host types we wait to see if all fields are unprotected
        If mobjEmulatorDef.HllapiType = genmHllapiType.genmRUMBA Then
            'Wait to look for all unprotected fields (wait for ready) using short name
            If Not WaitForReady(3000, strReturnErr, mstrShortName, venmClearInputInhibit) Then
                'An error occurred before timeout
                GoTo EndOfFunction
            End If
        Else
            'Wait for keyboard unlock (input inhibit)
            If Not WaitForReady(3000, strReturnErr, "", venmClearInputInhibit) Then
                'An error occurred before timeout
                GoTo EndOfFunction
            End If
        End If


        ' The cursor moves after the ready wait, so the key acts at the new position. When
        ' blnMoveCursor is False, the row and column are ignored.
        If blnMoveCursor Then
            'Move the cursor to the specified location
            If Not FUNCT_SetCurPos_40(intRow, intCol) Then
                strReturnErr = "Unable to move the cursor to the specified location."
                GoTo EndOfFunction
            End If
        End If


        'Check for debugging item
        If (Not (mobjDiagnostics Is Nothing)) _
                AndAlso (mobjDiagnostics.IsTraceOn = True) Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Tandem Mnemonic to send -> " & CStr(strMnemonic), 1, 0, False, genmTraceLineColor.genmTraceLineColorBlue, True, False)
        End If

        'Send the Mnemonic to the host
        If strMnemonic.Contains("ASCII") Then
            'Do way to handle the 3270 -> Tandem conversion
            Dim strAscii As String = Mid(strMnemonic, 6)
            ' Mid from position 6 drops the first five characters, so "ASCII13" yields "13". That
            ' passes IsNumeric and is sent as code 13.
            If IsNumeric(strAscii) Then
                ' Execute_AsciiGoldKey is called with no cursor move and a 0,0 position, because
                ' any requested move has already happened above. It also receives the 3270 inhibit
                ' setting, whatever this method was given.
                Dim intAscii As Integer = CInt(strAscii)
                ' A failure here is traced and ends the method early.
                If Execute_AsciiGoldKey(genmClearInputInhibitSettings.genmClrInputInh3270, intAscii, False, 0, 0, strReturnErr) = False Then
                    'Problem encountered
                    'Check for debugging item
                    If (Not (mobjDiagnostics Is Nothing)) _
                        AndAlso (mobjDiagnostics.IsTraceOn = True) Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The call to Execute_AsciiGoldKey failed to Enter with err [" & strReturnErr & "].", 1, 0, False, genmTraceLineColor.genmTraceLineColorBlue, True, False)
                    End If
                    GoTo EndOfFunction
                End If

            Else
                ' A non-numeric suffix, such as "ASCIIx", returns False without any message set by
                ' this method, so strReturnErr keeps its prior content.
                GoTo EndOfFunction
            End If
        Else
            ' Any mnemonic without "ASCII" must be a numeric key code string. It is sent as
            ' Chr(255) followed by the character for that code, so "27" becomes Chr(255) &
            ' Chr(27). A non-numeric string is not sent. An empty one, as the Clear Field of a
            ' session without the Tandem set gives, has nothing to send and counts as sent.
            If strMnemonic = "" Then
                'Nothing to send
            ElseIf Not IsNumeric(strMnemonic) Then
                strReturnErr = "Unable to send the key to the emulator session."
                GoTo EndOfFunction
            Else
                strMnemonic = Chr(255) & Chr(CInt(strMnemonic))
            End If
            ' An empty mnemonic still goes through FUNCT_SendKey_3 as an empty string, so that
            ' call's result decides whether the key counts as sent.
            If Not FUNCT_SendKey_3(strMnemonic) Then
                'Failed to send data to the host
                strReturnErr = "Unable to send the key to the emulator session."
                GoTo EndOfFunction
            End If
        End If

        ' This line is reached only when neither branch jumped to EndOfFunction, so True means
        ' every step above succeeded.
        blnKeySent = True

EndOfFunction:
        On Error Resume Next
        'Check for exit trace
        If (Not (mobjDiagnostics Is Nothing)) _
                AndAlso (mobjDiagnostics.IsTraceOn = True) Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Returning " & CStr(blnKeySent.ToString.ToUpper), 1, 0, False, genmTraceLineColor.genmTraceLineColorBlue, True, False)
            mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 1, genmTraceLineColor.genmTraceLineColorBlue)
        End If
        ' The caller sees False for any early exit, and strReturnErr holds the message from
        ' whichever step stopped the method.
        Return blnKeySent

ErrorHandler:
        Dim intErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If (Not (mobjDiagnostics Is Nothing)) _
                AndAlso (mobjDiagnostics.IsTraceOn = True) Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 1, genmTraceLineColor.genmTraceLineColorRed)
        End If
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc)
        Resume Next
    End Function

    ''' <summary>
    ''' Types strData into the session and returns True once the data has been sent. It waits for
    ''' ready, optionally moves the cursor and optionally clears the field first. After a successful
    ''' send it can tab out. Clearing and tabbing use Tandem/ASCII keys on RUMBA sessions and 3270
    ''' control keys elsewhere. A failed wait, cursor move or clear stops the method before any data
    ''' is sent.
    ''' </summary>
    Public Function Execute_SendData(
                    ByVal venmClearInputInhibit As genmClearInputInhibitSettings,
                    strData As String,
                    blnOverwrite As Boolean,
                    ByVal blnMoveCursor As Boolean,
                    Optional intRow As Integer = Nothing,
                    Optional intCol As Integer = Nothing,
                    Optional blnTabOutAfterSend As Boolean = False,
                    Optional ByRef strReturnErr As String = "") As Boolean
        On Error GoTo ErrorHandler

        Dim blnDataSent As Boolean = False

        'Check for entry trace
        If (Not (mobjDiagnostics Is Nothing)) _
                AndAlso (mobjDiagnostics.IsTraceOn = True) Then
            mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 1, genmTraceLineColor.genmTraceLineColorBlue)
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Inbound params -> (venmClearInputInhibit=" & CStr(venmClearInputInhibit.ToString) & ")" &
                                         "(strData='" & CStr(strData) & "')" &
                                         "(blnOverwrite=" & CStr(blnOverwrite) & ")" &
                                         "(blnMoveCursor=" & CStr(blnMoveCursor) & ")" &
                                         "(intRow=" & CStr(intRow) & ")" &
                                         "(intCol=" & CStr(intCol) & ")", 1, 0, False, genmTraceLineColor.genmTraceLineColorBlue, True, False)
        End If

        'Wait until any pending locking events are cleared
        If mobjEmulatorDef.HllapiType = genmHllapiType.genmRUMBA Then
            'Wait to look for all unprotected fields (wait for ready) using short name
            If Not WaitForReady(3000, strReturnErr, mstrShortName, venmClearInputInhibit) Then
                'An error occurred before timeout
                GoTo EndOfFunction
            End If
        Else
            'Wait for keyboard unlock (input inhibit)
            If Not WaitForReady(3000, strReturnErr, "", venmClearInputInhibit) Then
                'An error occurred before timeout
                GoTo EndOfFunction
            End If
        End If

        ' The cursor moves before the clear, so the clear and the data both land at the requested
        ' position. With blnMoveCursor False, they act wherever the cursor already is.
        If blnMoveCursor Then
            'Move the cursor to the specified location
            If Not FUNCT_SetCurPos_40(intRow, intCol) Then
                strReturnErr = "Unable to move the cursor to the specified location."
                GoTo EndOfFunction
            End If
        End If


        ' With blnOverwrite False, the data is typed over the existing field contents from the
        ' cursor position onward.
        If blnOverwrite Then
            'Clear the target field first
            'Send a "Clear the field" to the target position
            If mobjEmulatorDef.HllapiType = genmHllapiType.genmRUMBA Then
                Dim strClearFieldMnemonic As String = ""
                With mobjEmulatorDef.CtrlKeyDefs
                    'Clear Field command definition for Tandem: RedoFrom
                    strClearFieldMnemonic = .GetTandemCtrlKeyDefFromEnum(genmTandemCtrlKeyType.genmNonFTClearField).CtrlKeyMnemonic
                End With

                ' The cursor flag is False here, so the row and column passed along are ignored,
                ' and the field is cleared at the position set above. Execute_TandemMnemonicKey
                ' runs its own ready wait before sending the clear mnemonic.
                If Not Execute_TandemMnemonicKey(genmClearInputInhibitSettings.genmClrInputInh3270, strClearFieldMnemonic, False, CInt(intRow), CInt(intCol), strReturnErr) Then
                    'Failed to send clear field
                    strReturnErr = "Unable to clear the field before sending the data."
                    GoTo EndOfFunction
                End If
            Else
                ' Execute_SendCtrlKey waits for ready again before the clear. On failure its
                ' message is replaced by the clear-specific text below.
                If Not Execute_SendCtrlKey(genmCtrlKeyType.genmClear, strReturnErr) Then
                    'Failed to clear the target field
                    strReturnErr = "Unable to clear the field before sending the data."
                    GoTo EndOfFunction
                End If
            End If
        End If

        'Send the data to the host
        If Not FUNCT_SendKey_3(strData) Then
            'Failed to send data to the host
            strReturnErr = "Unable to send the data to the emulator session."
        Else
            'Data sent successfully
            If blnTabOutAfterSend Then
                'Send a "Tab" after the data was sent
                If mobjEmulatorDef.HllapiType = genmHllapiType.genmRUMBA Then
                    ' Code 9 is the ASCII tab. On RUMBA sessions a failed tab is only traced: the
                    ' method still returns True, and strReturnErr can then hold the tab error even
                    ' though the result is True.
                    If Execute_AsciiGoldKey(genmClearInputInhibitSettings.genmClrInputInh3270, 9, False, 0, 0, strReturnErr) = False Then
                        'Problem encountered
                        'Check for debugging item
                        If (Not (mobjDiagnostics Is Nothing)) _
                            AndAlso (mobjDiagnostics.IsTraceOn = True) Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The call to Execute_AsciiGoldKey failed to Tab with err [" & strReturnErr & "].", 1, 0, False, genmTraceLineColor.genmTraceLineColorBlue, True, False)
                        End If
                    End If
                Else
                    ' Outside RUMBA sessions, a failed tab ends the method with False, even though
                    ' the data has already been sent.
                    If Not Execute_SendCtrlKey(genmCtrlKeyType.genmTab, strReturnErr) Then
                        'Failed to tab out of the field
                        strReturnErr = "Unable to tab out of the field after the data was sent."
                        GoTo EndOfFunction
                    End If
                End If

            End If

            'Return "successful" for the function
            blnDataSent = True
        End If

' Both the success and failure paths arrive here, so this is the single place the result is traced
' and returned.
EndOfFunction:
        On Error Resume Next
        'Check for exit trace
        If (Not (mobjDiagnostics Is Nothing)) _
                AndAlso (mobjDiagnostics.IsTraceOn = True) Then
            ' The error text is added to the trace only when the result is False, so successful
            ' calls log just "Returning TRUE".
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Returning " & CStr(blnDataSent.ToString.ToUpper) &
                                         IIf(blnDataSent = False, " -> (strReturnErr='" & CStr(strReturnErr) & "')", "").ToString, 1, 0, False, genmTraceLineColor.genmTraceLineColorBlue, True, False)
            mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 1, genmTraceLineColor.genmTraceLineColorBlue)
        End If
        Return blnDataSent


ErrorHandler:
        Dim intErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If (Not (mobjDiagnostics Is Nothing)) _
                AndAlso (mobjDiagnostics.IsTraceOn = True) Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 1, genmTraceLineColor.genmTraceLineColorRed)
        End If
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc)
        Resume Next
    End Function

#End Region 'Public API methods


#Region "Helper functions"


    ''' <summary>
    ''' Maps a one-letter host type code to the genmHostType enum and returns genmHostUnknown for
    ''' anything it does not recognize. The comparison is case-insensitive, so "t" and "T" both give
    ''' genmHost3270. The whole string must equal one letter, so "TX" or an empty string falls to
    ''' the unknown case.
    ''' </summary>
    Private Function ConvertHostTypeCharToEnum(
                    ByVal strHostTypeChar As String
                    ) As genmHostType
        Dim venmHostType As genmHostType = genmHostType.genmHostUnknown
        On Error GoTo ErrorHandler

        'Check for entry trace
        If (Not (mobjDiagnostics Is Nothing)) _
                AndAlso (mobjDiagnostics.IsTraceOn = True) Then
            mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 3, genmTraceLineColor.genmTraceLineColorDefault)
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Inbound params -> (strHostTypeChar='" & strHostTypeChar & "')", 3, 0, False, genmTraceLineColor.genmTraceLineColorDefault, True, False)
        End If

        Select Case strHostTypeChar.ToUpper
            Case "A" 'AS400 / 5250
                'Direct
                venmHostType = genmHostType.genmHostOS400
            Case "D" 'Data General 200/211
                'Direct
                venmHostType = genmHostType.genmHostD200
            Case "F" 'DEC VT-series
                'Workstation Connected
                venmHostType = genmHostType.genmHostDecVT
            ' "H" maps to the same genmHostOS400 value as "A", so callers cannot tell the two
            ' letters apart from the result.
            Case "H"
                'Direct
                venmHostType = genmHostType.genmHostOS400
            Case "O" 'Honeywell VIP
                'Direct
                venmHostType = genmHostType.genmHostVIP
            Case "T" 'IBM 3270
                'Workstation Connected
                venmHostType = genmHostType.genmHost3270
            Case "V"
                'Workstation Connected
                venmHostType = genmHostType.genmHostHP
            ' No assignment happens in this case, so the value set at the top, genmHostUnknown, is
            ' returned after the warning trace.
            Case Else
                If (Not (mobjDiagnostics Is Nothing)) _
                    AndAlso (mobjDiagnostics.IsTraceOn = True) Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "WARNING: This Host Type character is NOT RECOGNIZED!", 3, 0, True, genmTraceLineColor.genmTraceLineColorAttentionRed, True, False)
                End If
                GoTo EndOfFunction
        End Select


EndOfFunction:
        On Error Resume Next
        'Check for exit trace
        If (Not (mobjDiagnostics Is Nothing)) _
                AndAlso (mobjDiagnostics.IsTraceOn = True) Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Returning -> (venmHostType=" & CStr(venmHostType.ToString()) & ")", 3, 0, False, genmTraceLineColor.genmTraceLineColorDefault, True, False)
            mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 3, genmTraceLineColor.genmTraceLineColorDefault)
        End If
        Return venmHostType


ErrorHandler:
        Dim intErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If (Not (mobjDiagnostics Is Nothing)) _
                AndAlso (mobjDiagnostics.IsTraceOn = True) Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 3, genmTraceLineColor.genmTraceLineColorRed)
        End If
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc)
        Resume Next
    End Function

    ''' <summary>
    ''' Renders a byte array for trace output as one "{value, 'char'}" pair per element, with zero
    ''' bytes shown as Null. For example, bytes 65 and 0 give "aryByteData -&gt; {65, 'A'}{0,
    ''' 'Null'}". A Nothing array yields the prefix followed by "[Nothing]".
    ''' </summary>
    Private Function FriendlyByteString(ByRef aryByteData() As Byte) As String
        Dim strResult As String = "aryByteData -> "
        On Error GoTo ErrorHandler

        If (aryByteData Is Nothing) Then
            strResult &= "[Nothing]"
        Else
            ' For an empty array the upper bound is one below the lower bound, so the loop does
            ' not run and only the prefix is returned.
            For intCount = aryByteData.GetLowerBound(0) To aryByteData.GetUpperBound(0)
                strResult &= "{" & CStr(aryByteData(intCount)) & ", '" & CStr(IIf(aryByteData(intCount) = 0, "Null", Chr(aryByteData(intCount)).ToString)) & "'}"
            Next
        End If

        Return strResult


ErrorHandler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next
    End Function

    ''' <summary>
    ''' Renders a Char array for trace output the same way as FriendlyByteString. Here, though, the
    ''' first part of each pair is the character itself rather than its numeric code, so 'A' appears
    ''' as "{A, 'A'}".
    ''' </summary>
    Private Function FriendlyCharString(ByRef aryCharData() As Char) As String
        Dim strResult As String = "aryCharData -> "
        On Error GoTo ErrorHandler

        If (aryCharData Is Nothing) Then
            strResult &= "[Nothing]"
        Else
            For intCount = aryCharData.GetLowerBound(0) To aryCharData.GetUpperBound(0)
                ' Asc tests for the zero character. In that case only the quoted part says Null,
                ' while the first part still holds the raw zero character.
                strResult &= "{" & CStr(aryCharData(intCount)) & ", '" & CStr(IIf(Asc(aryCharData(intCount)) = 0, "Null", aryCharData(intCount).ToString)) & "'}"
            Next
        End If

        Return strResult


ErrorHandler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next
    End Function

    ''' <summary>
    ''' Builds a one-line description of an HLLAPI return code: a SUCCESS or FAILED prefix, the
    ''' numeric code, and a short explanation. For a failed busy code the output reads "Function
    ''' FAILED (Return Code &lt;n&gt;: The target emulator session is currently busy.)". Codes with
    ''' no case below get the generic unexpected-error text.
    ''' </summary>
    Private Function FriendlyReturnCodeDetails(
                    ByVal venmReturnCode As genmHLLAPIReturnCode
                    ) As String
        Dim strResult As String = String.Empty
        Dim strDetails As String = String.Empty
        On Error GoTo ErrorHandler

        ' Only the Successful code counts as success; every other value, including unlisted ones,
        ' is labelled FAILED.
        If venmReturnCode = genmHLLAPIReturnCode.genmHllapiReturnCodeSuccessful Then
            strResult = "Function executed SUCCESSFULLY"
        Else
            strResult = "Function FAILED"
        End If
        strResult &= " (Return Code " & CStr(venmReturnCode) & ": "

        Select Case venmReturnCode
            Case genmHLLAPIReturnCode.genmHllapiReturnCodeSuccessful
                strDetails = "The function was successful."

            Case genmHLLAPIReturnCode.genmHllapiReturnCodeInvalidLink
                strDetails = "The target emulator session could not be located."

            Case genmHLLAPIReturnCode.genmHllapiReturnCodeSystemBusy
                strDetails = "The target emulator session is currently busy."

            Case genmHLLAPIReturnCode.genmHllapiReturnCodeSessionLocked
                strDetails = "The target emulator session is currently locked."

            Case genmHLLAPIReturnCode.genmHllapiReturnCodeSystemError
                strDetails = "A system error occurred."

            ' SessionBusy gives the same wording as SystemBusy, so the numeric code in the prefix
            ' is the only way to tell them apart.
            Case genmHLLAPIReturnCode.genmHllapiReturnCodeSessionBusy
                strDetails = "The target emulator session is currently busy."

            Case Else
                strDetails = "An unexpected error occurred."

        End Select
        strResult &= strDetails & ")"

        Return strResult


ErrorHandler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Function


    ''' <summary>
    ''' Converts a 1-based linear screen position into a 1-based row and column, using the session's
    ''' column count from FUNCT_QuerySessionStatus_22. It returns False and leaves intRow and intCol
    ''' unchanged if the status query fails. This is the inverse of GetPositionFromRowCol.
    ''' </summary>
    Private Function GetRowColFromPosition(
                    ByVal intPosition As Integer,
                    ByRef intRow As Integer,
                    ByRef intCol As Integer
                    ) As Boolean
        Dim intTotalCols As Integer = 0
        Dim intTotalRows As Integer = 0 'Not used, but required parm/value in hllapi function
        Dim dblRow As Double
        Dim dblColumn As Double
        Dim blnResult As Boolean = False
        On Error GoTo ErrorHandler

        Dim venmHostType As genmHostType = genmHostType.genmHostUnknown


        ' Only the column count from this query is used. The row count and host type are filled in
        ' but not read afterwards.
        If Not FUNCT_QuerySessionStatus_22(intTotalCols, intTotalRows, venmHostType, "") Then
            GoTo EndOfFunction
        End If

        'Calculate the row and col
        dblRow = (intPosition / intTotalCols)
        ' This takes the ceiling of position divided by columns. With 80 columns, position 80
        ' gives exactly 1.0 and row 1, while position 81 gives 1.0125, which floors to 1 and
        ' becomes row 2.
        If Math.Round(dblRow) = dblRow Then
            'This is a whole number, i.e. this position is at the first column of it's row (number)
            intRow = CInt(dblRow)
        Else
            'This is a decimal number, i.e. this position is in the middle of the row being calculated
            intRow = CInt(Math.Floor(dblRow) + 1)
        End If

        ' The column is the remainder after removing whole rows. With 80 columns, position 81
        ' gives 81 - 80 = 1, and position 160 gives 160 - 160 = 0, which the next step turns into
        ' column 80.
        dblColumn = (intPosition / intTotalCols)
        intCol = CInt(Math.Floor(dblColumn))
        intCol = intPosition - (intTotalCols * intCol)
        ' A zero remainder means the position is the last cell of its row, so the column is set to
        ' the full width instead of 0.
        If intCol = 0 Then
            intCol = intTotalCols
        End If

        blnResult = True

EndOfFunction:
        On Error Resume Next
        GetRowColFromPosition = blnResult
        Exit Function


ErrorHandler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next
    End Function

    ''' <summary>
    ''' Returns the number of character cells on the screen, rows times columns, taken from
    ''' GetRowAndColumnCount; a 24 by 80 screen gives 1920. The result is 0 if the counts cannot be
    ''' read or either count is not positive, and each of those cases is traced in red.
    ''' </summary>
    Public Function GetTotalScreenTextLength() As Integer
        On Error GoTo ErrorHandler

        Dim intResult As Integer = 0
        Dim intTotalCols As Integer = 0
        Dim intTotalRows As Integer = 0

        'Check for entry trace
        If (Not (mobjDiagnostics Is Nothing)) _
                AndAlso (mobjDiagnostics.IsTraceOn = True) Then
            mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.genmTraceLineColorDefault)
        End If


        'Get the total number of Columns
        If GetRowAndColumnCount(intTotalRows, intTotalCols) = False Then
            'Unable to obtain the number of rows and columns in the screen...
            If (Not (mobjDiagnostics Is Nothing)) _
                    AndAlso (mobjDiagnostics.IsTraceOn = True) Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Total number of Rows and Columns could not be obtained.", 0, 0, False, genmTraceLineColor.genmTraceLineColorRed, True, False)
            End If
        Else
            'Got number of rows and columns, calculate the maximum text length of the screen...
            '<length> = <row_count> * <column_count>
            If intTotalCols > 0 Then
                'Calculate the total screen text length
                If intTotalRows > 0 Then
                    ' The product is taken only after both counts are confirmed positive, so a
                    ' zero or negative count never yields a nonzero length.
                    intResult = intTotalCols * intTotalRows
                Else
                    'Did not get the total Row count
                    If (Not (mobjDiagnostics Is Nothing)) _
                            AndAlso (mobjDiagnostics.IsTraceOn = True) Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Total Rows obtained were less than or equal to 0.", 0, 0, False, genmTraceLineColor.genmTraceLineColorRed, True, False)
                    End If
                End If
            Else
                'Did not get the total Columns count
                If (Not (mobjDiagnostics Is Nothing)) _
                        AndAlso (mobjDiagnostics.IsTraceOn = True) Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Total Columns obtained were less than or equal to 0.", 0, 0, False, genmTraceLineColor.genmTraceLineColorRed, True, False)
                End If
            End If
        End If
        ' No label marks this spot, and the normal path simply falls through to it. Resume Next
        ' stops a failure in the exit trace from jumping into ErrorHandler.
        On Error Resume Next
        'Check for exit trace
        GetTotalScreenTextLength = intResult
        If (Not (mobjDiagnostics Is Nothing)) _
                AndAlso (mobjDiagnostics.IsTraceOn = True) Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Returning -> (intResult=" & CStr(intResult.ToString()) & ")", 0, 0, False, genmTraceLineColor.genmTraceLineColorDefault, True, False)
            mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.genmTraceLineColorDefault)
        End If
        ' The explicit exit keeps the normal path from running on into the ErrorHandler block
        ' below.
        Exit Function
ErrorHandler:
        Dim intErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If (Not (mobjDiagnostics Is Nothing)) _
                AndAlso (mobjDiagnostics.IsTraceOn = True) Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 0, genmTraceLineColor.genmTraceLineColorRed)
        End If
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc)
        Resume Next
    End Function


    ''' <summary>
    ''' Converts a 1-based row and column into a 1-based linear screen position, the inverse of
    ''' GetRowColFromPosition. The screen size is looked up only when neither dimension is supplied.
    ''' The result is 0 if that lookup fails.
    ''' </summary>
    Private Function GetPositionFromRowCol(
                    ByVal intRow As Integer,
                    ByVal intCol As Integer,
                    Optional intTotalRows As Integer = Nothing,
                    Optional intTotalCols As Integer = Nothing
                    ) As Integer
        Dim intResult As Integer = 0
        On Error GoTo ErrorHandler

        'If neither the Screen Width nor Height was passed, look them up...
        If intTotalRows = 0 And intTotalCols = 0 Then
            ' The session is queried only when both optional sizes are 0. If a caller passes just
            ' one of them, the other stays 0 and is used as-is in the formula.
            If Not FUNCT_QuerySessionStatus_22(intTotalCols, intTotalRows, genmHostType.genmHostUnknown, "") Then
                GoTo EndOfFunction
            End If
        End If

        ' With 80 columns, row 2 column 1 gives 80 * 1 + 1 = 81, and row 1 column 80 gives 80,
        ' matching what GetRowColFromPosition returns for those positions.
        intResult = intTotalCols * (intRow - 1) + intCol

EndOfFunction:
        On Error Resume Next
        Return intResult

ErrorHandler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Function


#End Region 'Private functions

End Class
