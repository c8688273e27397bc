' Drives a HLLAPI-attached emulator session through a set of single screen actions. One method
' picks the session parameter list for the configured host type and applies it through the dll.
' The Execute_ methods send keys, copy screen text, move the cursor and search the presentation
' space, calling FUNCT_ dll wrappers in a fixed order. Each returns a Boolean and reports the
' reason for a failure through a ByRef error string. Most of them first call WaitForReady, and
' Execute_Enter reuses Execute_AsciiGoldKey on Zephyr sessions. Every method sends errors to a
' handler that logs through mobjDiagnostics and PrintDebugMessage and then resumes, and each ends
' at an ExitRoutine label that writes trace output and assigns the result.
Option Compare Binary
Option Explicit On
Imports System
Imports System.Reflection

Imports FTTimer


''' -----------------------------------------------------------------------------
''' Class:      CHllapiConnection
''' -----------------------------------------------------------------------------
''' <summary>
''' This class encapsulates a connection to a mainframe emulator (via a Hllapi dll)
''' and provides various emulator actions.
''' </summary>
''' -----------------------------------------------------------------------------
Partial Public Class CHllapiConnection

#Region " Private Class Member Variable Declarations "
#End Region

#Region " Private Methods "

#Region "Preparatory Methods"


  ''' -----------------------------------------------------------------------------
  ''' Member:  SetEmulatorSessionParams
  ''' Type:    Function
  ''' Parent:  CHllapiConnection
  ''' -----------------------------------------------------------------------------
  ''' <summary>
  ''' This function sets the Hllapi session parameters for the current host type
  ''' and returns True if they were set successfully, False otherwise.
  ''' </summary>
  ''' <returns>Boolean</returns>
  ''' <remarks>
  '''   Call this method after all other methods, as it performs a SetSessionParams()
  '''   call to the Hllapi dll (which causes the host to invoke the profile script).
  '''   This behavior facilitates the ability to make late modifications to the 
  '''   shortname/appid/pres space and then connect (as the session params are computed
  '''   within the member databags of the 'CHllapiConnection' class instance).
  '''   
  '''   The session parameters, by the way, control how the Hllapi dll interacts with
  '''   the mainframe emulator (i.e. wait time session settings, presentation space
  '''   update logic, and failed attachment retry logic).
  ''' </remarks>
  ''' -----------------------------------------------------------------------------
  Public Function SetEmulatorSessionParams() As Boolean
    ' Stays empty until a host branch below fills it; a branch that exits early never sends it to
    ' the dll.
    Dim strSessionParams As String = String.Empty
    Dim blnResult As Boolean = False

    ' Any runtime error jumps to ErrorHandler, which logs it and resumes at the next statement.
    ' The method therefore still reaches ExitRoutine and returns whatever blnResult holds at that
    ' point.
    On Error GoTo ErrorHandler
    If (Not mobjDiagnostics Is Nothing) AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(MethodInfo.GetCurrentMethod(), 1)

    ' An Unknown host type has no parameter list, so the method returns False without calling the
    ' dll.
    Select Case mvenmHostType
      Case GalvoTra.genmHostType.Unknown : GoTo ExitRoutine
    End Select

    ' When mblnSessionParamsSet is already True the method returns False, not True. A False result
    ' can therefore mean either that the parameters were applied earlier or that applying them
    ' failed.
    If (mblnSessionParamsSet) Then
      If (Not mobjDiagnostics Is Nothing) AndAlso mobjDiagnostics.IsTraceOn Then _
        mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), _
                                     "Session parameters have ALREADY been set -> (mblnSessionParamsSet=" & mblnSessionParamsSet.ToString() & ")", _
                                     1, , , , True)
      GoTo ExitRoutine
    End If

    '-------------- Determine Used Session Parameters -------------

    Select Case mvenmHostType
      ' TN3270 and TN5250 hosts share one comma-separated option list, which is passed to the dll
      ' unchanged.
      Case GalvoTra.genmHostType.tn3270, GalvoTra.genmHostType.tn5250
        strSessionParams = "CONLOG,DISCONLOG,TWAIT,NOEAB,FPAUSE"

      ' This group adds NORESET and OLDOIA and omits DISCONLOG, compared with the tn3270/tn5250
      ' list.
      Case GalvoTra.genmHostType.vt3270, GalvoTra.genmHostType.Zephyr
        strSessionParams = "CONLOG,TWAIT,NOEAB,NORESET,FPAUSE,OLDOIA"

      ' Visionware uses the shortest list, without TWAIT.
      Case GalvoTra.genmHostType.Visionware
        strSessionParams = "CONLOG,NOEAB,FPAUSE"

      ' Manual hosts take their list from the emulator definition's supported-host entry, so the
      ' value comes from configuration rather than from this method.
      Case GalvoTra.genmHostType.Manual
        ' Use SupportedHost definition.
        strSessionParams = mobjEmulatorDef.SupportedHosts.GetSupportedHostFromHostType(GalvoTra.genmHostType.Manual).SessionParams

      ' Any host type not matched above is traced as unhandled and returns False without calling
      ' the dll.
      Case Else
        If (Not mobjDiagnostics Is Nothing) AndAlso mobjDiagnostics.IsTraceOn Then _
          mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "UNHANDLED Host Type!", 1, , True, , True)
        GoTo ExitRoutine

    End Select

    '-------------- Invoke Emulator Profile Script For Setting Params -------------
    If (Not mobjDiagnostics Is Nothing) AndAlso mobjDiagnostics.IsTraceOn Then _
      mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), _
                                   "BEFORE Setting Session Params -> (strSessionParams='" & strSessionParams & "')", _
                                   1, , , , True)
    ' Only a successful FUNCT_SetSessionParameters_9 call sets blnResult to True; every other path
    ' returns False.
    If Not FUNCT_SetSessionParameters_9(strSessionParams) Then
      '-------------- Failure -------------
      If (Not mobjDiagnostics Is Nothing) AndAlso mobjDiagnostics.IsTraceOn Then _
        mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "FAILED to set Session Params.", 1, , , , True)
    Else
      '-------------- Success -------------
      If (Not mobjDiagnostics Is Nothing) AndAlso mobjDiagnostics.IsTraceOn Then _
        mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "SUCCESSFULLY set Session Params.", 1, , , , True)
      blnResult = True
    End If

ExitRoutine:
    ' Errors are ignored from here on, so a failure while tracing cannot re-enter ErrorHandler and
    ' the result is still assigned.
    On Error Resume Next

    SetEmulatorSessionParams = blnResult

    If (Not mobjDiagnostics Is Nothing) AndAlso mobjDiagnostics.IsTraceOn Then
      mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), _
                                   "Returning " & blnResult.ToString.ToUpper & " -> (blnResult=" & blnResult.ToString & ")", _
                                   1, , , , True)
      mobjDiagnostics.AddTraceExit(MethodInfo.GetCurrentMethod(), 1)
    End If

    Exit Function
' Err is copied into locals first because the trace and debug calls that follow may reset it
' before it is reported.
ErrorHandler:
    Dim intLocalErrNum As Integer = Err.Number
    Dim strLocalErrDesc As String = Err.Description
    If (Not mobjDiagnostics Is Nothing) AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod(), intLocalErrNum, strLocalErrDesc, 1, GalvoTra.genmTraceLineColor.Error)
    PrintDebugMessage(MethodInfo.GetCurrentMethod(), intLocalErrNum, strLocalErrDesc)
    ' Execution resumes at the statement after the one that failed. A failure before the success
    ' branch therefore leaves blnResult False.
    Resume Next
  End Function

  Public Function TestShortName(ByVal strShortName As String) As Boolean
    Dim blnResult As Boolean = False
    On Error GoTo ErrorHandler

    '----------------------------------------------------------------------
    '   THIS FUNCTION SHOULD NOT BE CALLED FROM OUTSIDE THIS CLASS
    '----------------------------------------------------------------------

    On Error Resume Next

    TestShortName = blnResult
    Exit Function

ErrorHandler:
    Dim intLocalErrNum As Integer = Err.Number
    Dim strLocalErrDesc As String = Err.Description
    If (Not mobjDiagnostics Is Nothing) AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod(), intLocalErrNum, strLocalErrDesc, 0, GalvoTra.genmTraceLineColor.Error)
    PrintDebugMessage(MethodInfo.GetCurrentMethod(), intLocalErrNum, strLocalErrDesc)

    Exit Function
  End Function

#End Region

#Region "Execute Emulator Code Methods"

  ''' <summary>
  ''' Sends one character, given by its character code, as a keystroke. The code is validated,
  ''' WaitForReady is called, the cursor is optionally moved to intRow/intCol, and the character
  ''' goes out through FUNCT_SendKey_3. A failed validation, cursor move or send returns False with
  ''' strReturnErr set here; when WaitForReady fails, the message comes from WaitForReady.
  ''' </summary>
  Public Function Execute_AsciiGoldKey(ByVal venmClearInputInhibit As GalvoTra.genmClearInputInhibitSettings, _
                                       ByVal intAsciiCode As Integer, _
                                       ByVal blnMoveCursor As Boolean, _
                                       ByVal intRow As Integer, _
                                       ByVal intCol As Integer, _
                                       ByRef strReturnErr As String) As Boolean
    On Error GoTo ErrorHandler
    Dim blnResult As Boolean = False
    ' Holds the one-character key string built from intAsciiCode; it stays empty when validation
    ' fails.
    Dim strChar As String = String.Empty

    If (Not mobjDiagnostics Is Nothing) AndAlso mobjDiagnostics.IsTraceOn Then
      mobjDiagnostics.AddTraceEnter(MethodInfo.GetCurrentMethod(), 1, GalvoTra.genmTraceLineColor.Hllapi)
      mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Inbound params -> " & _
                                   "(venmClearInputInhibit=" & venmClearInputInhibit.ToString & ")" & _
                                   "(intAsciiCode=" & intAsciiCode & ")", _
                                   1, , , GalvoTra.genmTraceLineColor.Hllapi, True)
    End If

    ' Codes outside 1 to 255 are rejected before any dll call. For example, 0 or 256 return False
    ' with the message below, while 13 passes.
    If intAsciiCode < 1 Or Not intAsciiCode <= 255 Then
      strReturnErr = "An invalid Ascii Code was provided (must be between 1 and 255)."
      If (Not mobjDiagnostics Is Nothing) AndAlso mobjDiagnostics.IsTraceOn Then _
        mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), _
                                     "An INVALID Ascii Code was provided (must be between 1 and 255)", _
                                     1, , , GalvoTra.genmTraceLineColor.Hllapi, True)
      GoTo ExitRoutine
    Else
      ' Chr turns the code into a one-character string; for example, 13 becomes a carriage-return
      ' character, which is how Execute_Enter sends Enter on Zephyr sessions.
      strChar = Chr(intAsciiCode)
      If (Not mobjDiagnostics Is Nothing) AndAlso mobjDiagnostics.IsTraceOn Then _
        mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), _
                                     "Ascii code " & intAsciiCode.ToString & " was converted to character: '" & strChar & "'", _
                                     1, , , GalvoTra.genmTraceLineColor.Hllapi, True)
    End If


    ' The session must be ready before the cursor moves or the key is sent. The caller's
    ' input-inhibit setting is passed straight to WaitForReady, together with the same 3000 value
    ' used by the other Execute_ methods.
    If Not WaitForReady(3000, strReturnErr, "", venmClearInputInhibit) Then GoTo ExitRoutine

    ' intRow and intCol are used only when blnMoveCursor is True. Execute_Enter passes False with
    ' zeros, so the key goes to wherever the cursor already is.
    If blnMoveCursor Then
      If Not FUNCT_SetCurPos_40(intRow, intCol) Then
        strReturnErr = "Unable to move the cursor to the specified location."
        GoTo ExitRoutine
      End If
    End If

    ' The converted character itself is the key string handed to the dll.
    If Not FUNCT_SendKey_3(strChar) Then

      strReturnErr = "Unable to send the Ascii Gold key to the emulator session."
      GoTo ExitRoutine
    End If


    blnResult = True

ExitRoutine:
    On Error Resume Next
    If (Not mobjDiagnostics Is Nothing) AndAlso mobjDiagnostics.IsTraceOn Then
      mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), _
                                   "Returning " & blnResult.ToString.ToUpper() & _
                                   IIf(Not blnResult, " -> (strReturnErr='" & strReturnErr & "')", ""), 1, , , GalvoTra.genmTraceLineColor.Hllapi, True)
      mobjDiagnostics.AddTraceExit(MethodInfo.GetCurrentMethod(), 1, GalvoTra.genmTraceLineColor.Hllapi)
    End If
    Execute_AsciiGoldKey = blnResult
    Exit Function
ErrorHandler:
    Dim intLocalErrNum As Integer = Err.Number
    Dim strLocalErrDesc As String = Err.Description
    If (Not mobjDiagnostics Is Nothing) AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod(), intLocalErrNum, strLocalErrDesc, 1, GalvoTra.genmTraceLineColor.Error)
    PrintDebugMessage(MethodInfo.GetCurrentMethod(), intLocalErrNum, strLocalErrDesc)
    Resume Next
  End Function

  ''' <summary>
  ''' Clears a locked keyboard. On Zephyr emulators the work is delegated to
  ''' Execute_TandemMnemonicKey, which gets a WaitForUnlockState setting. Other emulators send the
  ''' mnemonic directly, with no WaitForReady call first. strReturnErr is optional, so callers may
  ''' ignore the reason for a failure.
  ''' </summary>
  Public Function Execute_UnlockScreen(Optional ByRef strReturnErr As String = "") As Boolean
    On Error GoTo ErrorHandler
    Dim blnResult As Boolean = False

    If (Not mobjDiagnostics Is Nothing) AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(MethodInfo.GetCurrentMethod(), 1, GalvoTra.genmTraceLineColor.Hllapi)

    ' The branch depends on the emulator definition's Hllapi type, not on mvenmHostType.
    If mobjEmulatorDef.HllapiType = GalvoTra.genmHllapiType.Zephyr Then
      ' The code 131 is passed as a string through CStr, with no cursor move.
      ' Execute_TandemMnemonicKey fills strReturnErr itself, so no message is written here on
      ' failure.
      If Not Execute_TandemMnemonicKey(GalvoTra.genmClearInputInhibitSettings.WaitForUnlockState, _
                                       CStr(131), _
                                       False, 0, 0, strReturnErr) Then
        GoTo ExitRoutine

      End If

    Else
      ' "@R" is the HLLAPI Reset key mnemonic, sent as is through FUNCT_SendKey_3.
      If Not FUNCT_SendKey_3("@R") Then
        strReturnErr = "Unable to unlock the screen."
        GoTo ExitRoutine
      End If
    End If

    blnResult = True

ExitRoutine:
    On Error Resume Next
    If (Not mobjDiagnostics Is Nothing) AndAlso mobjDiagnostics.IsTraceOn Then
      mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), _
                                   "Returning " & blnResult.ToString.ToUpper, _
                                   1, , , GalvoTra.genmTraceLineColor.Hllapi, True)
      mobjDiagnostics.AddTraceExit(MethodInfo.GetCurrentMethod(), 1, GalvoTra.genmTraceLineColor.Hllapi)
    End If
    Execute_UnlockScreen = blnResult
    Exit Function
ErrorHandler:
    Dim intLocalErrNum As Integer = Err.Number
    Dim strLocalErrDesc As String = Err.Description
    If (Not mobjDiagnostics Is Nothing) AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod(), intLocalErrNum, strLocalErrDesc, 1, GalvoTra.genmTraceLineColor.Error)
    PrintDebugMessage(MethodInfo.GetCurrentMethod(), intLocalErrNum, strLocalErrDesc)
    Resume Next
  End Function

  ''' <summary>
  ''' Reads intLength characters of screen text into strData. The read starts at intRow/intCol, or
  ''' at the current cursor when the address type is Relative. Every failure path clears strData at
  ''' ExitRoutine, so a False result always comes with empty data.
  ''' </summary>
  Public Function Execute_CopyData(ByVal venmClearInputInhibit As GalvoTra.genmClearInputInhibitSettings, _
                                   ByVal venmEmulatorAddressType As GalvoTra.genmEmulatorAddressType, _
                                   ByVal intRow As Integer, _
                                   ByVal intCol As Integer, _
                                   ByVal intLength As Integer, _
                                   ByRef strData As String, _
                                   ByRef strReturnErr As String) As Boolean
    On Error GoTo ErrorHandler
    Dim blnResult As Boolean = False

    If (Not mobjDiagnostics Is Nothing) AndAlso mobjDiagnostics.IsTraceOn Then
      mobjDiagnostics.AddTraceEnter(MethodInfo.GetCurrentMethod(), 1, GalvoTra.genmTraceLineColor.Hllapi)
      mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), _
                                   "Inbound params -> " & _
                                   "(venmClearInputInhibit=" & venmClearInputInhibit.ToString() & ")" & _
                                   "(venmEmulatorAddressType=" & venmEmulatorAddressType.ToString & ")" & _
                                   "(intRow=" & intRow & ")" & _
                                   "(intCol=" & intCol & ")" & _
                                   "(intLength=" & intLength & ")", _
                                   1, , , GalvoTra.genmTraceLineColor.Hllapi, True)
    End If

    If Not WaitForReady(3000, strReturnErr, "", venmClearInputInhibit) Then GoTo ExitRoutine

    ' For Relative addressing the intRow and intCol passed in are ignored and replaced with the
    ' cursor position. For example, with the cursor at row 5, column 10 and intLength 8, eight
    ' characters are copied starting at row 5, column 10.
    If venmEmulatorAddressType = GalvoTra.genmEmulatorAddressType.Relative Then
      Dim intCursorRow As Integer = 0
      Dim intCursorCol As Integer = 0
      ' The return code is required by the FUNCT_QueryCursorLoc_7 signature but is not examined
      ' here; only the Boolean result decides success.
      Dim enumHLLAPIReturnCode As GalvoTra.genmHLLAPIReturnCode = GalvoTra.genmHLLAPIReturnCode.ReturnCode_STATUS_SUCCESSFUL
      If Not FUNCT_QueryCursorLoc_7(intCursorRow, intCursorCol, enumHLLAPIReturnCode, "") Then
        strReturnErr = "Unable to copy the data from the emulator session."
        GoTo ExitRoutine
      End If
      intRow = intCursorRow
      intCol = intCursorCol
    End If

    ' FUNCT_CopyPSToString_8 fills strData through its ByRef argument; a failure gives the same
    ' generic message as a failed cursor query.
    If Not FUNCT_CopyPSToString_8(intRow, intCol, intLength, strData) Then
      strReturnErr = "Unable to copy the data from the emulator session."
      GoTo ExitRoutine
    End If

    blnResult = True

ExitRoutine:
    On Error Resume Next
    ' Prevents a partially filled or stale strData from reaching the caller when any step failed.
    If Not blnResult Then strData = ""
    If (Not mobjDiagnostics Is Nothing) AndAlso mobjDiagnostics.IsTraceOn Then
      mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), _
                                   "Returning " & blnResult.ToString.ToUpper & " -> (strData='" & strData & "')", _
                                   1, , , GalvoTra.genmTraceLineColor.Hllapi, True)
      mobjDiagnostics.AddTraceExit(MethodInfo.GetCurrentMethod(), 1, GalvoTra.genmTraceLineColor.Hllapi)
    End If
    Execute_CopyData = blnResult
    Exit Function
ErrorHandler:
    Dim intLocalErrNum As Integer = Err.Number
    Dim strLocalErrDesc As String = Err.Description
    If (Not mobjDiagnostics Is Nothing) AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod(), intLocalErrNum, strLocalErrDesc, 1, GalvoTra.genmTraceLineColor.Error)
    PrintDebugMessage(MethodInfo.GetCurrentMethod(), intLocalErrNum, strLocalErrDesc)
    Resume Next
  End Function

  ''' <summary>
  ''' Sends Enter after waiting for the unlocked state. On Zephyr emulators it sends character 13
  ''' through Execute_AsciiGoldKey. On other emulators it sends the Enter mnemonic from the
  ''' emulator's control-key definitions.
  ''' </summary>
  Public Function Execute_Enter(ByRef strReturnErr As String) As Boolean
    On Error GoTo ErrorHandler
    Dim blnResult As Boolean = False

    If (Not mobjDiagnostics Is Nothing) AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(MethodInfo.GetCurrentMethod(), 1, GalvoTra.genmTraceLineColor.Hllapi)

    ' Both branches wait with WaitForUnlockState. Only Zephyr passes mstrShortName to
    ' WaitForReady; the others pass an empty string.
    If mobjEmulatorDef.HllapiType = GalvoTra.genmHllapiType.Zephyr Then
      If Not WaitForReady(3000, strReturnErr, mstrShortName, GalvoTra.genmClearInputInhibitSettings.WaitForUnlockState) Then GoTo ExitRoutine
    Else
      If Not WaitForReady(3000, strReturnErr, "", GalvoTra.genmClearInputInhibitSettings.WaitForUnlockState) Then GoTo ExitRoutine
    End If

    If mobjEmulatorDef.HllapiType = GalvoTra.genmHllapiType.Zephyr Then
      ' Execute_AsciiGoldKey calls WaitForReady again before sending, so a Zephyr session is
      ' checked twice. Its own error text is kept in strReturnErr and copied into the trace.
      If Not Execute_AsciiGoldKey(GalvoTra.genmClearInputInhibitSettings.WaitForUnlockState, 13, False, 0, 0, strReturnErr) Then
        If (Not mobjDiagnostics Is Nothing) AndAlso mobjDiagnostics.IsTraceOn Then _
          mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "The call to Execute_AsciiGoldKey failed to Enter with err [" & strReturnErr & "].", 1, , , GalvoTra.genmTraceLineColor.Hllapi, True)
        GoTo ExitRoutine
      End If
    Else
      Dim strEnterHllapiKey As String
      ' The Enter mnemonic is read from configuration on each call, so changing a definition
      ' changes what this method sends.
      With mobjEmulatorDef.CtrlKeyDefs.GetCtrlKeyDefFromEnum(GalvoTra.genmCtrlKeyType.Enter)
        strEnterHllapiKey = .CtrlKeyMnemonic
      End With
      If Not FUNCT_SendKey_3(strEnterHllapiKey) Then
        strReturnErr = "Unable to send an Enter to the emulator session."
        GoTo ExitRoutine
      End If
    End If

    blnResult = True

ExitRoutine:
    On Error Resume Next
    If (Not mobjDiagnostics Is Nothing) AndAlso mobjDiagnostics.IsTraceOn Then
      mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), _
                                   "Returning " & blnResult.ToString.ToUpper, _
                                   1, , , GalvoTra.genmTraceLineColor.Hllapi, True)
      mobjDiagnostics.AddTraceExit(MethodInfo.GetCurrentMethod(), 1, GalvoTra.genmTraceLineColor.Hllapi)
    End If
    Execute_Enter = blnResult
    Exit Function
ErrorHandler:
    Dim intLocalErrNum As Integer = Err.Number
    Dim strLocalErrDesc As String = Err.Description
    If (Not mobjDiagnostics Is Nothing) AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod(), intLocalErrNum, strLocalErrDesc, 1, GalvoTra.genmTraceLineColor.Error)
    PrintDebugMessage(MethodInfo.GetCurrentMethod(), intLocalErrNum, strLocalErrDesc)
    Resume Next
  End Function

  ''' <summary>
  ''' Sends a mnemonic string unchanged through FUNCT_SendKey_3 after WaitForReady, optionally
  ''' moving the cursor first. Row and column default to 0 and are ignored unless blnMoveCursor is
  ''' True.
  ''' </summary>
  Public Function Execute_MnemonicKey(ByVal venmClearInputInhibit As GalvoTra.genmClearInputInhibitSettings, _
                                      ByVal strMnemonic As String, _
                                      ByVal blnMoveCursor As Boolean, _
                                      Optional ByVal intRow As Integer = 0, _
                                      Optional ByVal intCol As Integer = 0, _
                                      Optional ByRef strReturnErr As String = "") As Boolean
    On Error GoTo ErrorHandler
    Dim blnResult As Boolean = False

    If (Not mobjDiagnostics Is Nothing) AndAlso mobjDiagnostics.IsTraceOn Then
      mobjDiagnostics.AddTraceEnter(MethodInfo.GetCurrentMethod(), 1, GalvoTra.genmTraceLineColor.Hllapi)
      mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Inbound params -> " & _
                                   "(venmClearInputInhibit=" & venmClearInputInhibit.ToString & ")" & _
                                   "(strMnemonic='" & strMnemonic & "')" & _
                                   "(blnMoveCursor=" & blnMoveCursor & ")" & _
                                   "(intRow=" & intRow.ToString & ")" & _
                                   "(intCol=" & intCol.ToString & ")", _
                                   1, , , GalvoTra.genmTraceLineColor.Hllapi, True)
    End If

    If Not WaitForReady(3000, strReturnErr, "", venmClearInputInhibit) Then GoTo ExitRoutine

    If blnMoveCursor Then
      If Not FUNCT_SetCurPos_40(intRow, intCol) Then
        strReturnErr = "Unable to move the cursor to the specified location."
        GoTo ExitRoutine
      End If
    End If
    ' strMnemonic is not checked here; if the dll call fails, the caller gets False with the
    ' generic message below.
    If Not FUNCT_SendKey_3(strMnemonic) Then
      strReturnErr = "Unable to send the Mnemonic Key to the emulator session."
      GoTo ExitRoutine
    End If

    blnResult = True

ExitRoutine:
    On Error Resume Next
    If (Not mobjDiagnostics Is Nothing) AndAlso mobjDiagnostics.IsTraceOn Then
      mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), _
                                   "Returning " & blnResult.ToString.ToUpper, _
                                   1, , , GalvoTra.genmTraceLineColor.Hllapi, True)
      mobjDiagnostics.AddTraceExit(MethodInfo.GetCurrentMethod(), 1, GalvoTra.genmTraceLineColor.Hllapi)
    End If
    Execute_MnemonicKey = blnResult
    Exit Function
ErrorHandler:
    Dim intLocalErrNum As Integer = Err.Number
    Dim strLocalErrDesc As String = Err.Description
    If (Not mobjDiagnostics Is Nothing) AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod(), intLocalErrNum, strLocalErrDesc, 1, GalvoTra.genmTraceLineColor.Error)
    PrintDebugMessage(MethodInfo.GetCurrentMethod(), intLocalErrNum, strLocalErrDesc)
    Resume Next
  End Function

  ''' <summary>
  ''' Computes a cursor target and moves the cursor there. The base is intTargetRow/intTargetCol
  ''' when blnMoveCursor is True, otherwise the current cursor. A RelativePosition move then applies
  ''' the vertical and horizontal changes, and the result is clamped to the screen size before
  ''' FUNCT_SetCurPos_40 is called.
  ''' </summary>
  Public Function Execute_MoveCursor(ByVal venmClearInputInhibit As GalvoTra.genmClearInputInhibitSettings, _
                                     ByVal blnMoveCursor As Boolean, _
                                     ByVal intTargetRow As Integer, _
                                     ByVal intTargetCol As Integer, _
                                     ByVal venmMoveType As GalvoTra.genmMoveCursorMoveType, _
                                     ByVal venmVertChange As GalvoTra.genmMoveCursorVerticalChange, _
                                     ByVal venmHorizChange As GalvoTra.genmMoveCursorHorizontalChange, _
                                     ByVal intVertRows As Integer, _
                                     ByVal intHorizCols As Integer, _
                                     ByRef strReturnErr As String) As Boolean

    On Error GoTo ErrorHandler
    Dim blnResult As Boolean = False

    If (Not mobjDiagnostics Is Nothing) AndAlso mobjDiagnostics.IsTraceOn Then
      mobjDiagnostics.AddTraceEnter(MethodInfo.GetCurrentMethod(), 1, GalvoTra.genmTraceLineColor.Hllapi)
      mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Inbound params -> " & _
                                   "(venmClearInputInhibit=" & venmClearInputInhibit.ToString & ")" & _
                                   "(blnMoveCursor=" & blnMoveCursor.ToString & ")" & _
                                   "(intTargetRow=" & intTargetRow.ToString & ")" & _
                                   "(intTargetCol=" & intTargetCol.ToString & ")" & _
                                   "(venmMoveType=" & venmMoveType.ToString & ")" & _
                                   "(venmVertChange=" & venmVertChange.ToString & ")" & _
                                   "(venmHorizChange=" & venmHorizChange.ToString & ")" & _
                                   "(intVertRows=" & intVertRows.ToString & ")" & _
                                   "(intHorizCols=" & intHorizCols.ToString & ")", _
                                   1, , , GalvoTra.genmTraceLineColor.Hllapi, True)
    End If

    If Not WaitForReady(3000, strReturnErr, "", venmClearInputInhibit) Then GoTo ExitRoutine

    '**************************************************************************
    '								GET THE CURRENT CURSOR POSITION
    '**************************************************************************
    Dim lngCurrentRow As Long
    ' The working position is held as Long while it may lie off screen; it is narrowed with CInt
    ' only after clamping.
    Dim lngCurrentCol As Long

    ' With blnMoveCursor True the current cursor is never queried, so relative changes are
    ' measured from the given target.
    If blnMoveCursor Then
      lngCurrentRow = intTargetRow
      lngCurrentCol = intTargetCol
    Else
      Dim intCurrentRow As Integer = 0
      Dim intCurrentCol As Integer = 0
      Dim enuHllapiRetCode As GalvoTra.genmHLLAPIReturnCode = GalvoTra.genmHLLAPIReturnCode.ReturnCode_STATUS_SUCCESSFUL
      If Not FUNCT_QueryCursorLoc_7(intCurrentRow, intCurrentCol, enuHllapiRetCode, "") Then
        strReturnErr = "Unable to move the cursor because the current cursor position could not be obtained."
        GoTo ExitRoutine
      End If
      lngCurrentRow = intCurrentRow
      lngCurrentCol = intCurrentCol
    End If

    '------ Calc Pos ------
    Select Case venmMoveType
      ' Only RelativePosition changes the base position. Any other move type moves to the base
      ' position as is, subject only to the clamping below.
      Case GalvoTra.genmMoveCursorMoveType.RelativePosition
        Select Case venmVertChange
          Case GalvoTra.genmMoveCursorVerticalChange.NoChange
          ' Increase and Decrease add or subtract the counts without bounds. For example, row 5
          ' with Decrease 10 gives -5, which the clamp below turns into 1.
          Case GalvoTra.genmMoveCursorVerticalChange.Increase : lngCurrentRow += intVertRows
          Case GalvoTra.genmMoveCursorVerticalChange.Decrease : lngCurrentRow -= intVertRows
          ' Home sets the row to 1 directly, whatever the count.
          Case GalvoTra.genmMoveCursorVerticalChange.Home : lngCurrentRow = 1
          Case GalvoTra.genmMoveCursorVerticalChange.End : lngCurrentRow = 99999  '---force end out of range (then adjusted below)
        End Select
        Select Case venmHorizChange
          Case GalvoTra.genmMoveCursorHorizontalChange.NoChange
          ' The column follows the same rules as the row, independently, so a move may change one
          ' axis, both or neither.
          Case GalvoTra.genmMoveCursorHorizontalChange.Increase : lngCurrentCol += intHorizCols
          Case GalvoTra.genmMoveCursorHorizontalChange.Decrease : lngCurrentCol -= intHorizCols
          Case GalvoTra.genmMoveCursorHorizontalChange.Home : lngCurrentCol = 1
          Case GalvoTra.genmMoveCursorHorizontalChange.End : lngCurrentCol = 99999  '---force end out of range (then adjusted below)
        End Select
    End Select

    '**************************************************************************
    '								ADJUST IF NECESSARY
    '**************************************************************************
    Dim intWidth As Integer = 0
    Dim intHeight As Integer = 0
    Dim enuHostType As GalvoTra.genmHostType = GalvoTra.genmHostType.Unknown
    ' Width and height come from FUNCT_QuerySessionStatus_22. If that call fails, the method
    ' returns False without setting strReturnErr.
    If Not FUNCT_QuerySessionStatus_22(intWidth, intHeight, enuHostType, "") Then GoTo ExitRoutine
    ' Clamps the position into 1..height and 1..width. On a 24-row, 80-column screen, the End
    ' value 99999 becomes row 24 or column 80, and column 0 becomes 1.
    If lngCurrentRow > intHeight Then
      lngCurrentRow = intHeight
    ElseIf lngCurrentRow < 1 Then
      lngCurrentRow = 1
    End If
    If lngCurrentCol > intWidth Then
      lngCurrentCol = intWidth
    ElseIf lngCurrentCol < 1 Then
      lngCurrentCol = 1
    End If

    '**************************************************************************
    '								MOVE CURSOR
    '**************************************************************************
    If Not FUNCT_SetCurPos_40(CInt(lngCurrentRow), CInt(lngCurrentCol)) Then
      strReturnErr = "Unable to move the cursor to the specified location."
      GoTo ExitRoutine
    End If

    blnResult = True

    '**************************************************************************
    '								EXIT ROUTINE
    '**************************************************************************
ExitRoutine:
    On Error Resume Next
    If (Not mobjDiagnostics Is Nothing) AndAlso mobjDiagnostics.IsTraceOn Then
      mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), _
                                   "Returning " & blnResult.ToString.ToUpper() & _
                                   IIf(Not blnResult, " -> (strReturnErr='" & strReturnErr & "')", ""), 1, , , GalvoTra.genmTraceLineColor.Hllapi, True)
      mobjDiagnostics.AddTraceExit(MethodInfo.GetCurrentMethod(), 1, GalvoTra.genmTraceLineColor.Hllapi)
    End If
    Execute_MoveCursor = blnResult
    Exit Function
ErrorHandler:
    Dim intLocalErrNum As Integer = Err.Number
    Dim strLocalErrDesc As String = Err.Description
    If (Not mobjDiagnostics Is Nothing) AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod(), intLocalErrNum, strLocalErrDesc, 1, GalvoTra.genmTraceLineColor.Error)
    PrintDebugMessage(MethodInfo.GetCurrentMethod(), intLocalErrNum, strLocalErrDesc)
    Resume Next
  End Function

  ''' <summary>
  ''' Looks for strSearchFor in the full screen text, reports a hit through blnSearchMatchFound and
  ''' can move the cursor to it. The return value tells whether the operation completed, not whether
  ''' a match was found. blnSearchMatchFound is written only on a match, so a search with no match
  ''' leaves it as the caller passed it in.
  ''' </summary>
  Public Function Execute_SearchScreen(ByVal venmClearInputInhibit As GalvoTra.genmClearInputInhibitSettings, _
                                       ByVal strSearchFor As String, _
                                       ByVal venmSearchDirection As GalvoTra.genmSearchScreenSearchDirection, _
                                       ByVal venmStartAt As GalvoTra.genmSearchScreenStartFrom, _
                                       ByVal blnMatchCase As Boolean, _
                                       ByVal blnMoveCursor As Boolean, _
                                       ByRef blnSearchMatchFound As Boolean, _
                                       ByRef strReturnErr As String) As Boolean

    On Error GoTo ErrorHandler

    '**************************************************************************
    '									DECLARATIONS
    '**************************************************************************
    Dim blnResult As Boolean = False

    ' The screen dimensions give both the length of the text copy and the loop bounds below.
    Dim intScreenWidth As Integer = 0
    Dim intScreenHeight As Integer = 0
    Dim strScreenText As String = String.Empty

    Dim intStartPos As Integer = 0
    Dim intEndPos As Integer = 0
    Dim intStep As Integer = 0

    Dim intSearchLen As Integer = 0
    Dim intFoundPos As Integer = 0
    Dim intPos As Integer = 0
    Dim intFoundRow As Integer = 0
    Dim intFoundCol As Integer = 0
    Dim strSubString As String = String.Empty

    If (Not mobjDiagnostics Is Nothing) AndAlso mobjDiagnostics.IsTraceOn Then
      mobjDiagnostics.AddTraceEnter(MethodInfo.GetCurrentMethod(), 1, GalvoTra.genmTraceLineColor.Hllapi)
      mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Inbound params -> " & _
                                   "(venmClearInputInhibit=" & venmClearInputInhibit.ToString & ")" & _
                                   "(strSearchFor='" & strSearchFor.ToString & "')" & _
                                   "(venmSearchDirection=" & venmSearchDirection.ToString & ")" & _
                                   "(venmStartAt=" & venmStartAt.ToString & ")" & _
                                   "(blnMatchCase=" & blnMatchCase.ToString & ")" & _
                                   "(blnMoveCursor=" & blnMoveCursor.ToString & ")", _
                                   1, , , GalvoTra.genmTraceLineColor.Hllapi, True)
    End If

    If Not WaitForReady(3000, strReturnErr, "", venmClearInputInhibit) Then GoTo ExitRoutine

    '**************************************************************************
    '						GET THE PRESENTATION SPACE DIMENSIONS AND DATA
    '**************************************************************************
    Dim enmHostType As GalvoTra.genmHostType = GalvoTra.genmHostType.Unknown
    If Not FUNCT_QuerySessionStatus_22(intScreenWidth, intScreenHeight, enmHostType, "") Then
      strReturnErr = "Unable to search the screen.  The screen size could not be obtained."
      GoTo ExitRoutine
    End If
    ' Copying width times height characters from row 1, column 1 gives one flat string, with each
    ' screen row following the previous one. A 24 by 80 screen, for example, gives a
    ' 1920-character string indexed 0 to 1919.
    If Not FUNCT_CopyPSToString_8(1, 1, intScreenWidth * intScreenHeight, strScreenText) Then
      strReturnErr = "Unable to search the screen. The screen text could not be obtained."
      GoTo ExitRoutine
    End If

    '**************************************************************************
    '			DETERMINE INITIAL STARTING POSITION, ENDING POSITION AND STEP
    '**************************************************************************
    Dim intRow, intCol As Integer
    ' The cursor is read even when searching from Home or End; a failure here ends the search
    ' before any comparison.
    If Not GetCurrentCursorRowAndCol(intRow, intCol) Then
      strReturnErr = "Unable to search the screen. The current cursor position coult not be obtained."
      GoTo ExitRoutine
    End If
    ' The cursor is converted to a linear position by GetPositionFromRowCol, which sets the
    ' starting index when the search does not begin at Home or End.
    Dim intCurPos As Integer = GetPositionFromRowCol(intRow, intCol, 0, 0)
    If venmSearchDirection = GalvoTra.genmSearchScreenSearchDirection.Forward Then
      '------ SEARCHING FORWARD ------
      If venmStartAt = GalvoTra.genmSearchScreenStartFrom.Home Then
        ' A forward search from Home begins at index 0; any other start value begins at the
        ' cursor's linear position.
        intStartPos = 0
      Else
        intStartPos = intCurPos
      End If
      ' The end bound equals the text length, one past the last index; the substring guard in the
      ' loop skips indexes where the search text would run past the end.
      intEndPos = (intScreenWidth * intScreenHeight)
      intStep = 1
    Else
      '------ SEARCHING BACKWARD ------
      If venmStartAt = GalvoTra.genmSearchScreenStartFrom.End Then
        ' A backward search from End also starts one past the last index; the guard skips
        ' candidates until the search text fits.
        intStartPos = (intScreenWidth * intScreenHeight)
      Else
        ' A backward search from the cursor starts at intCurPos - 2. If that is below 0, the loop
        ' runs zero times because the start already lies past the end bound of 0.
        intStartPos = intCurPos - 2
      End If
      intEndPos = 0
      intStep = -1
    End If

    '**************************************************************************
    '							PERFORM THE SEARCH
    '**************************************************************************
    intSearchLen = strSearchFor.Length
    ' For a case-insensitive search both sides are uppercased: the search text once here and each
    ' candidate substring inside the loop.
    If Not blnMatchCase Then strSearchFor = strSearchFor.ToUpper()

    ' The first match in the direction of travel wins. An empty search string has length 0 and so
    ' matches the first index tried; from Home that gives a found position of 1.
    For intPos = intStartPos To intEndPos Step intStep
      ' Keeps Substring within the text. With 1920 characters and a 3-character search, index 1918
      ' gives 1920, which is not below 1920, so it is skipped; index 1917 gives 1919 and is
      ' compared.
      If (intPos + intSearchLen - 1) < strScreenText.Length Then
        strSubString = strScreenText.Substring(intPos, intSearchLen)
        If Not blnMatchCase Then strSubString = strSubString.ToUpper()
        If strSubString = strSearchFor Then
          blnSearchMatchFound = True
          ' Converts the zero-based string index into a one-based position; a match at index 85,
          ' for example, is stored as 86.
          intFoundPos = intPos + 1
          Exit For
        End If
      End If
    Next

    '**************************************************************************
    '						MOVE THE CURSOR TO THE SEARCH RESULT
    '**************************************************************************
    If blnMoveCursor And blnSearchMatchFound Then
      GetRowColFromPosition(intFoundPos, intFoundRow, intFoundCol)
      If Not FUNCT_SetCurPos_40(intFoundRow, intFoundCol) Then
        strReturnErr = "Unable to move the cursor to the search result."
        GoTo ExitRoutine
      End If
    End If

    ' Reached whether or not a match was found, so True here means the screen was read and
    ' searched without a failed call.
    blnResult = True

ExitRoutine:
    On Error Resume Next
    If (Not mobjDiagnostics Is Nothing) AndAlso mobjDiagnostics.IsTraceOn Then
      mobjDiagnostics.AddTraceExit(MethodInfo.GetCurrentMethod(), 1, GalvoTra.genmTraceLineColor.Hllapi)
    End If
    Execute_SearchScreen = blnResult
    Exit Function
ErrorHandler:
    Dim intLocalErrNum As Integer = Err.Number
    Dim strLocalErrDesc As String = Err.Description
    If (Not mobjDiagnostics Is Nothing) AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod(), intLocalErrNum, strLocalErrDesc, 1, GalvoTra.genmTraceLineColor.Error)
    PrintDebugMessage(MethodInfo.GetCurrentMethod(), intLocalErrNum, strLocalErrDesc)
    Resume Next
  End Function

#End Region

#End Region

End Class
