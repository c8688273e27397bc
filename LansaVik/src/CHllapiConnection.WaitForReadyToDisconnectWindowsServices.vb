' Wraps raw HLLAPI calls for one emulator session and builds a readiness wait on top of them. Each
' FUNCT_ method fills a byte buffer, a length and a return-code slot and passes them to the
' private FTHLLAPI. FTHLLAPI forwards them through mobjHllapiAPI together with the emulator type
' from mobjEmulatorDef. The caller then decides success from the return code, and also from the
' extra function return when mobjEmulatorDef selects the TANDEM HLLAPI type. WaitForReady repeats
' FUNCT_ConnectPS_1 until it succeeds or a timeout passes, while mobjDiagnostics and the default
' session name mstrShortName are shared by every method.
Option Strict Off
Option Explicit On

Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Text
Imports JalriRel
Imports GalvoTra
Imports FTHllapiAPI
Imports FTTimer


Partial Public Class CHllapiConnection

#Region " Private member variables "

#End Region

#Region " Wait for connection to come ready "

    ''' <summary>
    ''' Returns True once a connect call for the session reports success, and False if the timeout
    ''' runs out first or the optional clear of the input inhibit fails. On False, strReturnErr is
    ''' set to a fixed busy message. A successful connect is not undone here, so the caller
    ''' continues with the session connected.
    ''' </summary>
    Private Function WaitForReady( _
            Optional ByVal intMilliseoncdTimeout As Integer = 0, _
            Optional ByRef strReturnErr As String = "", _
            Optional ByVal strShortName As String = "", _
            Optional ByVal venmClearInputInhibit As genmClearInputInhibitSettings = genmClearInputInhibitSettings.gintCLEAR_INPUT_INHIBIT_OFF) As Boolean

        ' If a statement raises an error, control jumps to ErrorHandler, which logs the error and
        ' then resumes at the statement after the one that failed, so the method carries on with
        ' whatever state it had at that point.
        On Error GoTo ErrorHandler

        Dim objInternalTimer As CHighPerformanceTimer = Nothing
        Dim objTotalTimer As CHighPerformanceTimer = Nothing

        Dim venmReturnCode As genmHLLAPIReturnCode = genmHLLAPIReturnCode.gintRETURN_CODE_SUCCESS

        Dim blnSuccess As Boolean = False

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), 1, genmTraceLineColor.gintCOLOUR_PURPLE)
            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Inboud params -> (intMillisecondTimeout=" & CStr(intMilliseoncdTimeout) & ")", 1, 0, False, genmTraceLineColor.gintCOLOUR_PURPLE, True, False)
        End If

        ' Adds a clear input inhibit command firstly
        If venmClearInputInhibit = genmClearInputInhibitSettings.gintCLEAR_INPUT_INHIBIT_ON Then
            ' A failed clear jumps to CleanupAndExit before any timer exists. blnSuccess is still
            ' False there, so the message set by ClearInputInhibit is replaced by the busy
            ' message.
            If ClearInputInhibit(strReturnErr) = False Then
                GoTo CleanupAndExit
            End If
        End If

        ' Two timers are used. objTotalTimer measures the whole wait against the timeout, and
        ' objInternalTimer only provides the short pause between retries.
        objInternalTimer = New CHighPerformanceTimer
        objTotalTimer = New CHighPerformanceTimer

        objTotalTimer.StartTimer()

        ' The loop tests its condition at the bottom, so at least one connect attempt is always
        ' made. With the default timeout of 0, the method tries exactly once and then gives up.
        Do
            ' The connect call's Boolean and its return code are both checked. Only the success
            ' code ends the wait, and it jumps past the failure trace straight to EmulatorSettled.
            If FUNCT_ConnectPS_1(venmReturnCode, strShortName) Then
                Select Case venmReturnCode
                    Case genmHLLAPIReturnCode.gintRETURN_CODE_SUCCESS
                        blnSuccess = True
                        GoTo EmulatorSettled
                End Select
            End If

            ' Only the OIA-not-available code waits 100 ms before retrying. Any other failure code
            ' retries at once, so with a 1000 ms timeout the loop can make many quick attempts.
            If venmReturnCode = genmHLLAPIReturnCode.gintRETURN_CODE_OIA_NOT_AVAILABLE Then
                ' Delay the restart a little as the emulator's just not ready yet
                objInternalTimer.Pause(100, 0)
            End If

        Loop While objTotalTimer.CalculateElapsedTime(False, "") < intMilliseoncdTimeout

        ' Control reaches this point only when the elapsed time has reached the timeout without a
        ' successful connect.
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Emulator FAILED to settle after " & intMilliseoncdTimeout.ToString() & " milliseconds.", 1, 0, False, genmTraceLineColor.gintCOLOUR_PURPLE, True, False)
        End If

        GoTo CleanupAndExit

' The success path falls through from here into CleanupAndExit, so both outcomes share the same
' cleanup and return.
EmulatorSettled:

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Emulator settled after " & objTotalTimer.CalculateElapsedTime(False, "") & " milliseconds.", 1, 0, False, genmTraceLineColor.gintCOLOUR_PURPLE, True, False)
        End If

CleanupAndExit:

        ' From here on, errors are ignored so that cleanup and the return value are always
        ' reached. The timers can still be Nothing if the clear of the input inhibit failed, which
        ' is why each is checked before it is stopped.
        On Error Resume Next

        If objTotalTimer IsNot Nothing Then
            objTotalTimer.StopTimer()
            objTotalTimer = Nothing
        End If

        If objInternalTimer IsNot Nothing Then
            objInternalTimer.StopTimer()
            objInternalTimer = Nothing
        End If

        ' The busy message is written for every failure, including a timeout and a failed clear of
        ' the input inhibit.
        If blnSuccess = False Then
            strReturnErr = "The emulator session is currently busy."
        End If

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            ' IIf evaluates both of its branches, but only the failure text is shown, and only
            ' when blnSuccess is False.
            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Returning " & CStr(blnSuccess.ToString.ToUpper) & IIf(blnSuccess = False, " -> (strReturnErr='" & strReturnErr & "')", ""), 1, 0, False, genmTraceLineColor.gintCOLOUR_PURPLE, True, False)
            mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), 1, genmTraceLineColor.gintCOLOUR_PURPLE)
        End If

        WaitForReady = blnSuccess

        Exit Function

ErrorHandler:

        Dim intErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 1, genmTraceLineColor.gintCOLOUR_RED)
        End If

        Call PrintDebugMessage(MethodBase.GetCurrentMethod(), intErrNum, strErrDesc)

        ' After logging, execution continues at the statement after the one that failed. An error
        ' inside the loop therefore does not end the wait by itself.
        Resume Next

    End Function

#End Region

#Region " HLLAPI function calls "

    ''' <summary>
    ''' Forwards one HLLAPI call to mobjHllapiAPI and returns that call's Boolean result. The
    ''' function number, buffer, length and return code are passed through by reference so the
    ''' wrapper can update them. If mobjEmulatorDef is Nothing, the call is skipped and False is
    ''' returned with the ByRef values unchanged. Because callers stop when this returns False,
    ''' their later reads of mobjEmulatorDef.HllapiType are only reached when the definition is set.
    ''' </summary>
    Private Function FTHLLAPI(ByRef uintHllapiFunctNumber As UInt32, _
                              ByVal aryByteData() As Byte, _
                              ByRef uintArraySize As UInt32, _
                              ByRef uintReturnCode As UInt32, _
                              ByRef intFunctionReturn As Integer) As Boolean

        On Error GoTo ErrorHandler

        Dim blnSuccess As Boolean = False

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            With mobjDiagnostics
                .AddTraceEnter(MethodBase.GetCurrentMethod(), 3, genmTraceLineColor.gintCOLOUR_PURPLE)
                ' The buffer is decoded with the system default code page for the trace only, and
                ' a Nothing buffer is shown as a placeholder instead.
                .AddHllapiItem(MethodBase.GetCurrentMethod(), CStr(uintHllapiFunctNumber), If(aryByteData Is Nothing, "[NOTHING]", Encoding.Default.GetString(aryByteData)), CShort(uintArraySize), CShort(uintReturnCode), 3, genmTraceLineColor.gintCOLOUR_PURPLE)
            End With
        End If

        If mobjEmulatorDef Is Nothing Then

            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "WARNING: mobjEmulatorDef is NOTHING!", 3, 0, True, genmTraceLineColor.gintCOLOUR_DEFAULT, True, False)
            End If

        Else

            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "mobjEmulatorDef -> (.PComm4Default = " & CStr(mobjEmulatorDef.PComm4Default) & ")(.EmulatorType = " & mobjEmulatorDef.EmulatorType.ToString & ")(.HllapiType = " & mobjEmulatorDef.HllapiType.ToString & ")", 3, 0, False, genmTraceLineColor.gintCOLOUR_PURPLE, True, False)
            End If

            ' The emulator type from mobjEmulatorDef is the only extra input added to the caller's
            ' arguments. intFunctionReturn receives the separate function result that the TANDEM
            ' checks in the callers depend on.
            blnSuccess = mobjHllapiAPI.FTHllapi(uintHllapiFunctNumber, aryByteData, uintArraySize, uintReturnCode, mobjEmulatorDef.EmulatorType, intFunctionReturn)

        End If

CleanupAndExit:
        ' Errors in the exit trace are ignored so that the result is still assigned and returned.
        On Error Resume Next

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            With mobjDiagnostics
                .AddTraceItem(MethodBase.GetCurrentMethod(), "Returning -> blnResult = " & CStr(blnSuccess.ToString.ToUpper) & " -> " & _
                    "uintReturnCode=" & CStr(uintReturnCode.ToString) & " -> " & _
                    "intFunctionReturn=" & CStr(intFunctionReturn.ToString), 3, 0, False, genmTraceLineColor.gintCOLOUR_PURPLE, True, False)
                .AddTraceExit(MethodBase.GetCurrentMethod(), 3, genmTraceLineColor.gintCOLOUR_PURPLE)
            End With
        End If

        FTHLLAPI = blnSuccess

        Exit Function

ErrorHandler:

        Dim intErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 3, genmTraceLineColor.gintCOLOUR_RED)
        End If

        Call PrintDebugMessage(MethodBase.GetCurrentMethod(), intErrNum, strErrDesc)

        ' An error during the forwarded call leaves blnSuccess False and continues into
        ' CleanupAndExit, so the caller sees a failed call.
        Resume Next

    End Function

    ''' <summary>
    ''' Connects to a session using HLLAPI function number 1 and returns True only if the call goes
    ''' through and reports success. venmReturnCode is ByRef and hands the raw code back, which lets
    ''' WaitForReady tell a not-yet-ready session apart from other failures.
    ''' </summary>
    Public Function FUNCT_ConnectPS_1( _
        Optional ByRef venmReturnCode As genmHLLAPIReturnCode = genmHLLAPIReturnCode.gintRETURN_CODE_SUCCESS, _
        Optional ByVal strShortName As String = "") As Boolean

        On Error GoTo ErrorHandler

        Dim blnSuccess As Boolean = False

        Dim uint4ByteData As UInt32
        Dim aryByteData() As Byte = Nothing

        ' intRC starts at -1, so on the TANDEM path a function return that is never written counts
        ' as a failure rather than a success.
        Dim intRC As Integer = -1

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), 2, genmTraceLineColor.gintCOLOUR_DARK_CYAN)
        End If

        ' The length slot is set to 1 and passed by reference, so the call may change it.
        uint4ByteData = 1

        ' A non-empty strShortName overrides the class default. For example, passing "B" uses "B",
        ' while passing "" falls back to mstrShortName.
        If strShortName <> "" Then

            aryByteData = Encoding.Default.GetBytes(strShortName)

        Else

            aryByteData = Encoding.Default.GetBytes(mstrShortName)

        End If

        ' With Option Strict Off, the enum venmReturnCode can be passed to FTHLLAPI's UInt32 ByRef
        ' parameter. VB passes a converted temporary and copies the result back into
        ' venmReturnCode after the call.
        If FTHLLAPI(1, _
                    aryByteData, _
                    uint4ByteData, _
                    venmReturnCode, _
                    intRC) = False Then
            GoTo CleanupAndExit
        End If

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), FriendlyReturnCodeDetails(venmReturnCode), 2, 0, False, genmTraceLineColor.gintCOLOUR_DARK_CYAN, True, False)
        End If

        ' If the TANDEM HLLAPI is in use, the HLLAPI function call returns an additional return code
        If mobjEmulatorDef.HllapiType = genmHllapiType.gintFTHLLAPI_TANDEM Then

            If intRC <> 0 Then

                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "The TANDEM function call FAILED -> intFunctionReturn = " & intRC.ToString, 2, 0, True, genmTraceLineColor.gintCOLOUR_DEFAULT, True, False)
                End If
            ElseIf venmReturnCode = genmHLLAPIReturnCode.gintRETURN_CODE_SUCCESS Then
                blnSuccess = True

            Else

                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "intFunctionReturn returned SUCCESS(0) -> But venmReturnCode = " & venmReturnCode.ToString & " -> Return False (Failure)", 2, 0, False, genmTraceLineColor.gintCOLOUR_DARK_CYAN, True, False)
                End If

            End If

        Else

            If venmReturnCode = genmHLLAPIReturnCode.gintRETURN_CODE_SUCCESS Then
                blnSuccess = True
            End If

        End If

CleanupAndExit:

        ' Errors in the exit trace are ignored so that the function result is still set.
        On Error Resume Next

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Returning " & CStr(blnSuccess.ToString.ToUpper), 2, 0, False, genmTraceLineColor.gintCOLOUR_DARK_CYAN, True, False)
            mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), 2, genmTraceLineColor.gintCOLOUR_DARK_CYAN)
        End If

        FUNCT_ConnectPS_1 = blnSuccess

        Exit Function

ErrorHandler:

        Dim intErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 2, genmTraceLineColor.gintCOLOUR_RED)
        End If

        Call PrintDebugMessage(MethodBase.GetCurrentMethod(), intErrNum, strErrDesc)

        Resume Next

    End Function

    ''' <summary>
    ''' Runs HLLAPI function number 101 for the session and follows the same success rules as
    ''' FUNCT_ConnectPS_1. The return code is a local here, so callers only get the Boolean and
    ''' cannot tell one failure code from another.
    ''' </summary>
    Public Function FUNCT_ConnectWindowsServices_101( _
        Optional ByVal strShortName As String = "") As Boolean

        On Error GoTo ErrorHandler

        Dim blnSuccess As Boolean = False

        Dim uint4ByteData As UInt32
        Dim aryByteData() As Byte = Nothing

        Dim venmReturnCode As genmHLLAPIReturnCode = genmHLLAPIReturnCode.gintRETURN_CODE_SUCCESS

        Dim intRC As Integer = -1

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), 2, genmTraceLineColor.gintCOLOUR_DARK_CYAN)
        End If

        ' The session name is chosen the same way as in the connect call: a non-empty argument
        ' wins, otherwise mstrShortName is used.
        uint4ByteData = 1

        If strShortName <> "" Then

            aryByteData = Encoding.Default.GetBytes(strShortName)

        Else

            aryByteData = Encoding.Default.GetBytes(mstrShortName)

        End If

        If FTHLLAPI(101, _
                    aryByteData, _
                    uint4ByteData, _
                    venmReturnCode, _
                    intRC) = False Then
            GoTo CleanupAndExit
        End If

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), FriendlyReturnCodeDetails(venmReturnCode), 2, 0, False, genmTraceLineColor.gintCOLOUR_DARK_CYAN, True, False)
        End If

        ' If the TANDEM HLLAPI is in use, the HLLAPI function call returns an additional return code
        If mobjEmulatorDef.HllapiType = genmHllapiType.gintFTHLLAPI_TANDEM Then

            If intRC <> 0 Then

                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "The TANDEM function call FAILED -> intFunctionReturn = " & intRC.ToString, 2, 0, True, genmTraceLineColor.gintCOLOUR_DEFAULT, True, False)
                End If
            ElseIf venmReturnCode = genmHLLAPIReturnCode.gintRETURN_CODE_SUCCESS Then
                blnSuccess = True

            Else

                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "intFunctionReturn returned SUCCESS(0) -> But venmReturnCode = " & venmReturnCode.ToString & " -> Return False (Failure)", 2, 0, False, genmTraceLineColor.gintCOLOUR_DARK_CYAN, True, False)
                End If

            End If

        Else

            If venmReturnCode = genmHLLAPIReturnCode.gintRETURN_CODE_SUCCESS Then
                blnSuccess = True
            End If

        End If

CleanupAndExit:

        On Error Resume Next

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Returning " & CStr(blnSuccess.ToString.ToUpper), 2, 0, False, genmTraceLineColor.gintCOLOUR_DARK_CYAN, True, False)
            mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), 2, genmTraceLineColor.gintCOLOUR_DARK_CYAN)
        End If

        FUNCT_ConnectWindowsServices_101 = blnSuccess

        Exit Function

ErrorHandler:

        Dim intErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 2, genmTraceLineColor.gintCOLOUR_RED)
        End If

        Call PrintDebugMessage(MethodBase.GetCurrentMethod(), intErrNum, strErrDesc)

        ' As in the other methods, after logging, execution resumes at the next statement, and
        ' blnSuccess is left False unless it was already set.
        Resume Next

    End Function

    ''' <summary>
    ''' Copies intLength characters of the screen, starting at intRow and intCol, into strData using
    ''' HLLAPI function number 8. strData is written only on success, so after a failure the
    ''' caller's previous value stays. The trace shows strData in both cases.
    ''' </summary>
    Public Function FUNCT_CopyPSToString_8(ByVal intRow As Long, ByVal intCol As Long, ByVal intLength As Long, ByRef strData As String) As Boolean

        On Error GoTo ErrorHandler

        Dim blnSuccess As Boolean = False

        Dim uint4ByteData As UInt32
        Dim aryByteData() As Byte = Nothing

        Dim venmReturnCode As genmHLLAPIReturnCode = genmHLLAPIReturnCode.gintRETURN_CODE_SUCCESS

        Dim intRC As Integer = -1

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), 2, genmTraceLineColor.gintCOLOUR_DARK_CYAN)
            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Inboud Params -> (intRow=" & CStr(intRow) & ")(intCol=" & CStr(intCol) & ")(intLength=" & CStr(intLength) & ")", 2, 0, False, genmTraceLineColor.gintCOLOUR_DARK_CYAN, True, False)
        End If

        ' With Option Strict Off, the Long is converted to UInt32. A negative length cannot
        ' convert and raises an error, which the handler logs before resuming.
        uint4ByteData = intLength
        ' The buffer is filled in advance with spaces so that it has room for the copied text. For
        ' example, intLength = 80 gives 80 space bytes under a single-byte default code page.
        aryByteData = Encoding.Default.GetBytes(Space(uint4ByteData))

        ' For this function, the return-code slot also carries the starting screen position into
        ' the call, using the value from GetPositionFromRowCol, and the result code comes back in
        ' the same variable.
        venmReturnCode = GetPositionFromRowCol(intRow, intCol, 0, 0)

        If FTHLLAPI(8, _
                    aryByteData, _
                    uint4ByteData, _
                    venmReturnCode, _
                    intRC) = False Then
            GoTo CleanupAndExit
        End If

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), FriendlyReturnCodeDetails(venmReturnCode), 2, 0, False, genmTraceLineColor.gintCOLOUR_DARK_CYAN, True, False)
        End If

        ' If the TANDEM HLLAPI is in use, the HLLAPI function call returns an additional return code
        If mobjEmulatorDef.HllapiType = genmHllapiType.gintFTHLLAPI_TANDEM Then

            If intRC <> 0 Then

                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "The TANDEM function call FAILED -> intFunctionReturn = " & intRC.ToString, 2, 0, True, genmTraceLineColor.gintCOLOUR_DEFAULT, True, False)
                End If
            ElseIf venmReturnCode = genmHLLAPIReturnCode.gintRETURN_CODE_SUCCESS Then
                ' The buffer filled by the call is decoded with the system default code page, the
                ' same encoding used to create it.
                strData = Encoding.Default.GetString(aryByteData)
                blnSuccess = True

            Else

                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "intFunctionReturn returned SUCCESS(0) -> But venmReturnCode = " & venmReturnCode.ToString & " -> Return False (Failure)", 2, 0, False, genmTraceLineColor.gintCOLOUR_DARK_CYAN, True, False)
                End If

            End If

        Else

            ' With a non-TANDEM type, the copied text is accepted on the return code alone.
            If venmReturnCode = genmHLLAPIReturnCode.gintRETURN_CODE_SUCCESS Then
                strData = Encoding.Default.GetString(aryByteData)
                blnSuccess = True
            End If

        End If

CleanupAndExit:

        On Error Resume Next

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            ' On failure, the trace shows whatever strData held before the call, because it is
            ' only written on success.
            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Returning " & CStr(blnSuccess.ToString.ToUpper) & " -> (strData='" & strData & "')", 2, 0, False, genmTraceLineColor.gintCOLOUR_DARK_CYAN, True, False)
            mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), 2, genmTraceLineColor.gintCOLOUR_DARK_CYAN)
        End If

        FUNCT_CopyPSToString_8 = blnSuccess

        Exit Function

ErrorHandler:

        Dim intErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 2, genmTraceLineColor.gintCOLOUR_RED)
        End If

        Call PrintDebugMessage(MethodBase.GetCurrentMethod(), intErrNum, strErrDesc)

        Resume Next

    End Function

    ''' <summary>
    ''' Disconnects the session using HLLAPI function number 2, with the same name choice and
    ''' success rules as FUNCT_ConnectPS_1. The raw return code is handed back through the ByRef
    ''' venmReturnCode.
    ''' </summary>
    Public Function FUNCT_DisconnectPS_2( _
        Optional ByRef venmReturnCode As genmHLLAPIReturnCode = genmHLLAPIReturnCode.gintRETURN_CODE_SUCCESS, _
        Optional ByVal strShortName As String = "") As Boolean

        On Error GoTo ErrorHandler

        Dim blnSuccess As Boolean = False

        Dim uint4ByteData As UInt32
        Dim aryByteData() As Byte = Nothing

        Dim intRC As Integer = -1

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), 2, genmTraceLineColor.gintCOLOUR_DARK_CYAN)
        End If

        ' The length slot is 1, the same as in the connect call, and it is passed by reference so
        ' the call may change it.
        uint4ByteData = 1

        If strShortName <> "" Then

            aryByteData = Encoding.Default.GetBytes(strShortName)

        Else

            aryByteData = Encoding.Default.GetBytes(mstrShortName)

        End If

        If FTHLLAPI(2, _
                    aryByteData, _
                    uint4ByteData, _
                    venmReturnCode, _
                    intRC) = False Then
            GoTo CleanupAndExit
        End If

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), FriendlyReturnCodeDetails(venmReturnCode), 2, 0, False, genmTraceLineColor.gintCOLOUR_DARK_CYAN, True, False)
        End If

        ' If the TANDEM HLLAPI is in use, the HLLAPI function call returns an additional return code
        If mobjEmulatorDef.HllapiType = genmHllapiType.gintFTHLLAPI_TANDEM Then

            If intRC <> 0 Then

                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "The TANDEM function call FAILED -> intFunctionReturn = " & intRC.ToString, 2, 0, True, genmTraceLineColor.gintCOLOUR_DEFAULT, True, False)
                End If
            ElseIf venmReturnCode = genmHLLAPIReturnCode.gintRETURN_CODE_SUCCESS Then
                blnSuccess = True

            Else

                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "intFunctionReturn returned SUCCESS(0) -> But venmReturnCode = " & venmReturnCode.ToString & " -> Return False (Failure)", 2, 0, False, genmTraceLineColor.gintCOLOUR_DARK_CYAN, True, False)
                End If

            End If

        Else

            If venmReturnCode = genmHLLAPIReturnCode.gintRETURN_CODE_SUCCESS Then
                blnSuccess = True
            End If

        End If

CleanupAndExit:

        ' Cleanup ignores errors so that the result assignment and Exit Function are always
        ' reached.
        On Error Resume Next

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Returning " & CStr(blnSuccess.ToString.ToUpper), 2, 0, False, genmTraceLineColor.gintCOLOUR_DARK_CYAN, True, False)
            mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), 2, genmTraceLineColor.gintCOLOUR_DARK_CYAN)
        End If

        FUNCT_DisconnectPS_2 = blnSuccess

        Exit Function

ErrorHandler:

        Dim intErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 2, genmTraceLineColor.gintCOLOUR_RED)
        End If

        Call PrintDebugMessage(MethodBase.GetCurrentMethod(), intErrNum, strErrDesc)

        Resume Next

    End Function

    ''' <summary>
    ''' Runs HLLAPI function number 102 for the session and follows the same success rules as
    ''' FUNCT_ConnectWindowsServices_101. Its return code stays local, so only the Boolean reaches
    ''' the caller.
    ''' </summary>
    Public Function FUNCT_DisconnectWindowsServices_102( _
        Optional ByVal strShortName As String = "") As Boolean

        On Error GoTo ErrorHandler

        Dim blnSuccess As Boolean = False

        Dim uint4ByteData As UInt32
        Dim aryByteData() As Byte = Nothing

        Dim venmReturnCode As genmHLLAPIReturnCode = genmHLLAPIReturnCode.gintRETURN_CODE_SUCCESS

        Dim intRC As Integer = -1

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), 2, genmTraceLineColor.gintCOLOUR_DARK_CYAN)
        End If

        uint4ByteData = 1

        If strShortName <> "" Then

            aryByteData = Encoding.Default.GetBytes(strShortName)

        Else

            aryByteData = Encoding.Default.GetBytes(mstrShortName)

        End If

        ' The buffer holds the chosen session name and the length slot holds 1, the same as in the
        ' other session calls. A False result from FTHLLAPI skips every return-code check.
        If FTHLLAPI(102, _
                    aryByteData, _
                    uint4ByteData, _
                    venmReturnCode, _
                    intRC) = False Then
            GoTo CleanupAndExit
        End If

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), FriendlyReturnCodeDetails(venmReturnCode), 2, 0, False, genmTraceLineColor.gintCOLOUR_DARK_CYAN, True, False)
        End If

        ' If the TANDEM HLLAPI is in use, the HLLAPI function call returns an additional return code
        If mobjEmulatorDef.HllapiType = genmHllapiType.gintFTHLLAPI_TANDEM Then

            If intRC <> 0 Then

                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "The TANDEM function call FAILED -> intFunctionReturn = " & intRC.ToString, 2, 0, True, genmTraceLineColor.gintCOLOUR_DEFAULT, True, False)
                End If
            ElseIf venmReturnCode = genmHLLAPIReturnCode.gintRETURN_CODE_SUCCESS Then
                blnSuccess = True

            Else

                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "intFunctionReturn returned SUCCESS(0) -> But venmReturnCode = " & venmReturnCode.ToString & " -> Return False (Failure)", 2, 0, False, genmTraceLineColor.gintCOLOUR_DARK_CYAN, True, False)
                End If

            End If

        Else

            If venmReturnCode = genmHLLAPIReturnCode.gintRETURN_CODE_SUCCESS Then
                blnSuccess = True
            End If

        End If

CleanupAndExit:

        ' Errors during the exit trace are ignored so that the Boolean result is still returned.
        On Error Resume Next

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Returning " & CStr(blnSuccess.ToString.ToUpper), 2, 0, False, genmTraceLineColor.gintCOLOUR_DARK_CYAN, True, False)
            mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), 2, genmTraceLineColor.gintCOLOUR_DARK_CYAN)
        End If

        FUNCT_DisconnectWindowsServices_102 = blnSuccess

        Exit Function

ErrorHandler:

        Dim intErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 2, genmTraceLineColor.gintCOLOUR_RED)
        End If

        Call PrintDebugMessage(MethodBase.GetCurrentMethod(), intErrNum, strErrDesc)

        ' After an error, execution resumes at the next statement, so a fault before blnSuccess is
        ' set leads to a False result.
        Resume Next

    End Function

#End Region

End Class
