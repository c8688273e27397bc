' Sends a string to an HTML element, either as simulated keystrokes or by writing the element's
' 'value' attribute directly. It focuses the element first. Then it either clicks the element,
' when the action's CLICK_TARGET_BEFORE_SEND property is true, or brings the element's window to
' topmost, and it aborts when no parent window handle was found and the chosen mode needs one. In
' Auto mode the whole string is handed to MySendInput_Browser while OnKeyDown/OnKeyUp document
' handlers are attached. In any other mode the string is decrypted if needed, split into tokens
' and formatted, then typed token by token or gathered and written to 'value' according to the
' send behavior. One CleanUp block, reached on success, early exit and error, removes the
' handlers, restores trace, z-order and mouse position, and re-raises a caught error.
Option Strict Off
Option Explicit On

Imports mshtml
Imports GalvoTra
Imports MiraRex.modConstants_Key
Imports MiraRex.modConstants_MsgBox
Imports GalvoTra.modEnum_TechBrowser
Imports FTTechBrowser.modTechBrowser
Imports FTWin32.modAPI_Windows
Imports MeltaRia.modEnum_Tokens
Imports GalvoTra.modEnum_Key
Imports GalvoTra.modEnum_Diag
Imports GalvoTra.modEnum_Target
Imports GalvoTra.modEnum_IE
Imports FTEncryption.CEncryption_App
Imports FTEncryption.modEncrypt_Base
Imports GalvoTra.modEnum_Script
Imports GalvoTra.modEnum_Tech
Imports FTScriptProject.modScriptProject_Action

Partial Public Class CTarget_Browser

    'PRIVATE CLASS OBJECT VARIABLES

    ''' <summary>
    ''' Sends data to the Target Element for the passed in HTML Element.
    ''' </summary>
    Private Function SendDataToBrowser(ByVal objTargetElem As IHTMLElement, ByRef strOutputString As String, Optional ByVal blnEncrypted As Boolean = False, Optional ByVal venmTrim As GalvoTra.genmTrim = GalvoTra.genmTrim.None, Optional ByVal venmCase As GalvoTra.genmCaseAdjustment = GalvoTra.genmCaseAdjustment.None, Optional ByVal venmSendBehavior As GalvoTra.genmSendBehavior = GalvoTra.genmSendBehavior.None, Optional ByVal venmKeyboardOverride As GalvoTra.genmSendKeyboardOverride = GalvoTra.genmSendKeyboardOverride.Auto, Optional ByVal venmKeyboardSetting As GalvoTra.genmSendKeyboard = GalvoTra.genmSendKeyboard.ControlViaKey, Optional ByVal blnValidateKeyUpEvent As Boolean = True, Optional ByVal blnTabOutAfterSend As Boolean = False, Optional ByRef objAction As FTScriptProject.CAction = Nothing) As Boolean

        ' Not referenced in the body; tracing names the method through reflection instead.
        Const mstrSUBNAME As String = "SendDataToBrowser()"

        'VARIABLE DECLARATION
        Dim hwndElemsParentIEServer As IntPtr
        ' Set only by GiveIEWindowTopMostZOrder. While True, the window's topmost state must be
        ' undone, either in the non-Auto branch, in CleanUp or in ErrorHandler. Each place resets
        ' it so the restore runs at most once.
        Dim blnTargetWindowIsTopMost As Boolean
        Dim blnSuccess As Boolean
        ' Set only after the original cursor position is saved, so CleanUp restores the cursor
        ' only when the click path actually moved it.
        Dim blnMouseMoved As Boolean
        Dim pntOrigPos As POINTAPI
        Dim pntElemMousePos As POINTAPI
        Dim lngPauseMS As Integer
        Dim enumElemType As GalvoTra.genmBrowserType
        ' Set only on the Auto path, just before the key handlers are attached. CleanUp reads it
        ' to decide whether the OnKeyDown/OnKeyUp handlers must be removed.
        Dim blnMustTabOut_BeforeEntire As Boolean

        Dim strOutput As String
        Dim strToken As String
        Dim blnTokenIsVK As Boolean
        Dim blnIsFirstToken As Boolean
        ' Works as a run-once flag: Execute_SendData_Behavior is called before the first text or
        ' paste token only, and the flag is then cleared.
        Dim blnEncryptionSession As Boolean
        ' Reused for two things: first the current token after formatting, then, when the keyboard
        ' is not used, the final string written to the element's 'value'.
        Dim strOutputAsEnteredByUser As String = ""
        ' Collects the formatted text tokens when the keyboard is not used; virtual-key tokens are
        ' never added to it.
        Dim strOutputFinal As String = ""

        Dim rectElem As FTWin32.CRect

        ' The trace state at entry. Trace is switched off around keystroke sending, and this
        ' cached value lets every exit path switch it back on.
        Dim blnIsTraceOn_Cached As Boolean
        Dim lngRaiseErrNum As Integer = 0
        Dim strRaiseErrDescription As String = ""

        ' Any unexpected error jumps to ErrorHandler, which records it and resumes at CleanUp so
        ' that cleanup always runs before the error reaches the caller.
        On Error GoTo ErrorHandler

        'INITIALIZE VARIABLES
        blnSuccess = False

        If Not mobjDiagnostics Is Nothing Then
            blnIsTraceOn_Cached = mobjDiagnostics.IsTraceOn
        Else
            blnIsTraceOn_Cached = False '//Default to Trace is OFF
        End If

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod())
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "strOutputString = '" & strOutputString & "'")
            End If
        End If

        ' A missing element leaves blnSuccess False and goes straight to CleanUp. Nothing has been
        ' changed yet at this point, so CleanUp has nothing to undo.
        If objTargetElem Is Nothing Then GoTo CleanUp

        blnTargetWindowIsTopMost = False
        blnMouseMoved = False
        blnMustTabOut_BeforeEntire = False

        ' Focus errors are tolerated: the error number is only traced, and the method carries on
        ' with the send.
        On Error Resume Next

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "BEFORE call to 'objTargetElem.Focus()'")
        End If

        CType(objTargetElem, IHTMLElement2).focus()

        If Err.Number <> 0 Then
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "AFTER call to 'objTargetElem.Focus()' -> Error " & Err.Number & ": '" & Err.Description)
            End If
        Else
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "AFTER call to 'objTargetElem.Focus()' -> No Error")
            End If
        End If
        On Error GoTo ErrorHandler

        ' The extended property is converted with CBool only when it exists. With no action, or no
        ' such property, the else branch raises the window instead of clicking.
        If Not objAction Is Nothing AndAlso objAction.ExtProp.PropertyExists("CLICK_TARGET_BEFORE_SEND") AndAlso CBool(objAction.ExtProp.Value("CLICK_TARGET_BEFORE_SEND")) Then
            '//CLICK TARGET BEFORE SEND

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceDivider("=")
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "BEGIN -> Click Target Before Sending Data")
                    mobjDiagnostics.AddTraceDivider("=")
                End If
            End If

            ' GetElemsInfo fills rectElem and hwndElemsParentIEServer. Both the click point and
            ' the handle check below depend on what it fills in.
            rectElem = New FTWin32.CRect
            GetElemsInfo(objTargetElem, True, hwndElemsParentIEServer, True, rectElem, False, enumElemType)

            If hwndElemsParentIEServer <> IntPtr.Zero Then
                ' When CompareVersion returns True the click lands at the element's centre, for
                ' example Left 100 and Width 50 give X = 125. Otherwise the action's MouseX/MouseY
                ' are used as offsets from the element's top-left corner.
                If objAction.CompareVersion(GalvoTra.genmActionVersion.Send, 4, 7) Then
                    pntElemMousePos.X = rectElem.Left + rectElem.Width() / 2
                    pntElemMousePos.Y = rectElem.Top + rectElem.Height() / 2
                Else
                    pntElemMousePos.X = rectElem.Left + objAction.MouseX
                    pntElemMousePos.Y = rectElem.Top + objAction.MouseY
                End If
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Action Version=" & objAction.Version & "." & objAction.VersionMinor & "." & objAction.VersionRevision)
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "pntElemMousePos(X,Y)=(" & pntElemMousePos.X & "," & pntElemMousePos.Y & ")")
                    End If
                End If
                ' The cursor position is saved before the click so that CleanUp can put the cursor
                ' back after the send.
                mobjFTWin32.GetCursorPos(pntOrigPos.X, pntOrigPos.Y)
                blnMouseMoved = True

                Call mobjTargetHelper.Execute_MouseAction(hwndElemsParentIEServer, pntElemMousePos.X, pntElemMousePos.Y, genmClickType.SingleClick, genmBringTopMostBehavior.MoveOffLinkedMonitor, 400, 0, genmMouseButton.LeftButton, 0, 0, 0, genmTechnology.RenjuBrowser)
            End If

        Else
            '//DO NOT CLICK TARGET BEFORE SEND

            If venmKeyboardOverride = genmSendKeyboardOverride.Auto Or venmKeyboardOverride = genmSendKeyboardOverride.ByPassKeyboard_Set_VK_UP Or blnTabOutAfterSend = True Or (venmKeyboardOverride = genmSendKeyboardOverride.ByPassKeyboard_No_SetFocus And venmKeyboardSetting <> genmSendKeyboard.NotUsed) Then

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceDivider("=")
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "BEGIN -> Call GiveIEWindowTopMostZOrder() to give IE Window TopMost Z-Order and Input Focus")
                        mobjDiagnostics.AddTraceDivider("=")
                    End If
                End If
                ' Its result drives the topmost restore later on. If neither this call nor
                ' GetElemsInfo ran, hwndElemsParentIEServer stays at IntPtr.Zero.
                blnTargetWindowIsTopMost = GiveIEWindowTopMostZOrder(objTargetElem, True, hwndElemsParentIEServer, Nothing)
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceDivider("=")
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "END -> Call GiveIEWindowTopMostZOrder() to give IE Window TopMost Z-Order and Input Focus")
                        mobjDiagnostics.AddTraceDivider("=")
                    End If
                End If

            Else
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Using 'Bypass Keyboard' AND (blnTabOutAfterSend = False) -> Do NOT call GiveIEWindowTopMostZOrder() to give IE Window TopMost Z-Order and Input Focus")
                End If
            End If
        End If

        '//VERIFY DATA
        If hwndElemsParentIEServer = IntPtr.Zero Then
            '//DO NOT USE 'Target Data Send Via Keyboard'
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Failed to retrieve Target Element's Parent IE Window Handle!")
            End If

            ' The send is aborted for the modes that type into the window: Auto, Set_VK_UP, or
            ' No_SetFocus with the keyboard in use. blnSuccess is still False at this point. A
            ' tab-out alone does not abort here, so the other modes continue without a handle.
            If venmKeyboardOverride = genmSendKeyboardOverride.Auto Or venmKeyboardOverride = genmSendKeyboardOverride.ByPassKeyboard_Set_VK_UP Or (venmKeyboardOverride = genmSendKeyboardOverride.ByPassKeyboard_No_SetFocus And venmKeyboardSetting <> genmSendKeyboard.NotUsed) Then
                If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "ABORT Send!")
                    ' Both branches leave the same way; only the trace line differs.
                    GoTo CleanUp
                Else
                    GoTo CleanUp
                End If
            End If
        End If

        If venmKeyboardOverride = genmSendKeyboardOverride.Auto Then
            '//TARGET DATA SEND VIA KEYBOARD

            If Not mobjDiagnostics Is Nothing Then
                ' Keystroke tracing is suppressed unless IncludeSendDataKeyboardTrace is set. The
                ' cached flag restores it afterwards, or CleanUp does if the send fails.
                If mobjDiagnostics.IsTraceOn And Not mobjDiagnostics.IncludeSendDataKeyboardTrace Then mobjDiagnostics.IsTraceOn = False
            End If

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "venmKeyboardOverride = GalvoTra.genmSendKeyboardOverride.Auto -> Bef -> mobjTargetHelper.MySendInput_Browser() -> ADD HTMLDocument Event Handlers for -> OnKeyDown, OnKeyUp")
            End If
            ' The handlers are attached before any keystrokes are sent and are detached in
            ' CleanUp, whether the send succeeds or not.
            HandleHTMLDocEvent(genmHTMLEventType.OnKeyDown) = True
            HandleHTMLDocEvent(genmHTMLEventType.OnKeyUp) = True

            blnMustTabOut_BeforeEntire = True
            ' The raw string, the encryption flag, trim, case, behavior, key-up validation and
            ' tab-out are all handed on unchanged. A False result exits with blnSuccess False.
            If Not mobjTargetHelper.MySendInput_Browser(hwndElemsParentIEServer, objTargetElem, strOutputString, blnEncrypted, venmTrim, venmCase, venmSendBehavior, blnValidateKeyUpEvent, blnTabOutAfterSend) Then GoTo CleanUp

            If Not mobjDiagnostics Is Nothing Then
                If Not mobjDiagnostics.IsTraceOn And blnIsTraceOn_Cached Then
                    '//RESTORE Trace
                    mobjDiagnostics.IsTraceOn = True
                End If
            End If
        Else
            '//DO NOT USE "Target Data Send Via Keyboard"
            If venmKeyboardOverride = genmSendKeyboardOverride.ByPassKeyboard_Set_VK_UP Then
                ' Only Set_VK_UP starts with the first-token flag True, and nothing in the loop
                ' clears it.
                blnIsFirstToken = True
            Else
                blnIsFirstToken = False
            End If
            blnEncryptionSession = True

            ' Decryption happens only on this path. The Auto path passes the still-encrypted
            ' string to MySendInput_Browser.
            If blnEncrypted Then strOutput = mobjSessionSettings.Core.Encryption.Decrypt(strOutputString) Else strOutput = strOutputString

            strOutput = mobjEngine_Tokens.TranslateEntireString(strOutput, False)

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    ' Token text is traced only for strings that are not encrypted.
                    If blnEncrypted = False Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Translated String = '" & strOutput & "'")
                End If
            End If

            ' The loop relies on each GetStringToken call returning the next token from strOutput,
            ' and an empty string once none are left.
            strToken = mobjEngine_Tokens.GetStringToken(strOutput)

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    If blnEncrypted = False Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "strToken=[" & strToken & "]")
                End If
            End If


            If Not mobjDiagnostics Is Nothing Then
                ' Trace is suppressed for the whole token loop; the block after the loop restores
                ' it.
                If mobjDiagnostics.IsTraceOn And Not mobjDiagnostics.IncludeSendDataKeyboardTrace Then mobjDiagnostics.IsTraceOn = False
            End If

            Do While strToken <> ""
                '//Store the original Token contents
                strOutputAsEnteredByUser = strToken

                ' Virtual-key tokens are not formatted. In bypass mode they are also dropped.
                If mobjEngine_Tokens.GetTokenType(strToken) = genmTokenType.VirtualKey Then
                    blnTokenIsVK = True
                Else
                    blnTokenIsVK = False
                End If

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        If blnEncrypted = False Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Evaluated Output String => '" & strOutputAsEnteredByUser & "'")
                        Else
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Evaluated Output String is ENCRYPTED.")
                        End If
                    End If
                End If

                If blnTokenIsVK = False Then
                    ' Trim and case adjustment apply to each text token separately, not to the
                    ' whole string.
                    strOutputAsEnteredByUser = mobjFTWin32.FormatText(strOutputAsEnteredByUser, venmTrim, venmCase)
                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn = True Then
                            If blnEncrypted = False Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "AFTER calling FormatText(), strOutput=[" & strOutputAsEnteredByUser & "]")
                        End If
                    End If
                End If

                ' In bypass mode nothing is typed. Text tokens are only concatenated here and
                ' written to the element after the loop.
                If venmKeyboardSetting = genmSendKeyboard.NotUsed Then
                    '//KEYBOARD NOT USED

                    If blnTokenIsVK Then
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "BYPASS KEYBOARD > Token is a VIRTUAL KEY('" & strToken & "'). IGNORE it!")
                        End If
                    Else
                        strOutputFinal = strOutputFinal & strOutputAsEnteredByUser
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                If blnEncrypted = False Then
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "BYPASS KEYBOARD > strToken='" & strToken & "' > Current strOutput='" & strOutputAsEnteredByUser & "'")
                                Else
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "BYPASS KEYBOARD > strToken is ENCRYPTED.")
                                End If
                            End If
                        End If
                    End If

                Else
                    '//KEYBOARD USED

                    If blnTokenIsVK = False Or UCase(strOutputAsEnteredByUser) = "[^CONTROL+V]" Or UCase(strOutputAsEnteredByUser) = "[^CTRL+V]" Then
                        If blnEncryptionSession = True Then
                            If venmKeyboardSetting = genmSendKeyboard.NotUsed Then
                                mobjTargetHelper.Execute_SendData_Behavior(venmSendBehavior, genmSendKeyboard.NoBackspaces, blnIsFirstToken)
                            Else
                                mobjTargetHelper.Execute_SendData_Behavior(venmSendBehavior, venmKeyboardSetting, blnIsFirstToken)
                            End If
                            blnEncryptionSession = False
                        End If
                    End If

                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn = True Then
                            If blnEncrypted = False Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "SEND through KEYBOARD > strOutput=[" & strOutputAsEnteredByUser & "]")
                        End If
                    End If

                    If venmKeyboardSetting = genmSendKeyboard.NotUsed Then
                        ' Each token, virtual-key or text, is typed in order with the current
                        ' keyboard setting and first-token flag.
                        Call mobjTargetHelper.SendKeyboardChars(strOutputAsEnteredByUser, genmSendKeyboard.NoBackspaces, blnIsFirstToken)
                    Else
                        Call mobjTargetHelper.SendKeyboardChars(strOutputAsEnteredByUser, venmKeyboardSetting, blnIsFirstToken)
                    End If
                End If

                ' Fetching the next token here is what ends the loop once the helper returns an
                ' empty string.
                strToken = mobjEngine_Tokens.GetStringToken(strOutput)

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        If blnEncrypted = False Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Next strToken=[" & strToken & "]")
                    End If
                End If
            Loop

            If Not mobjDiagnostics Is Nothing Then
                ' Trace is restored only if it was on at entry and was switched off for the loop.
                If Not mobjDiagnostics.IsTraceOn And blnIsTraceOn_Cached Then
                    '//RESTORE Trace
                    mobjDiagnostics.IsTraceOn = True
                End If
            End If

            If venmKeyboardSetting = genmSendKeyboard.NotUsed Then
                '//KEYBOARD NOT USED ('ByPass Keyboard' is 'Yes')

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn = True Then
                        If blnEncrypted = False Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "BYPASS KEYBOARD -> Original Contents of Target='" & mobjTargetBrowserHelper.GetElemAttribute(objTargetElem, genmElemAttribute.Value) & "'")
                    End If
                End If

                ' With an existing value "abc" and collected text "12": Overwrite and None give
                ' "12", Append gives "abc12", InsertAtBegin gives "12abc". The existing value is
                ' read from the element each time it is needed.
                Select Case venmSendBehavior
                    Case genmSendBehavior.Overwrite
                        strOutputAsEnteredByUser = strOutputFinal
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "'Behavior' Option > OVERWRITE")
                        End If
                    Case genmSendBehavior.Append
                        strOutputAsEnteredByUser = mobjTargetBrowserHelper.GetElemAttribute(objTargetElem, genmElemAttribute.Value) & strOutputFinal
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "'Behavior' Option > APPEND")
                        End If
                    Case genmSendBehavior.InsertAtBegin
                        strOutputAsEnteredByUser = strOutputFinal & mobjTargetBrowserHelper.GetElemAttribute(objTargetElem, genmElemAttribute.Value)
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "'Behavior' Option > INSERT AT BEGINNING")
                        End If
                    Case genmSendBehavior.None
                        strOutputAsEnteredByUser = strOutputFinal
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "'Behavior' Option > NONE")
                        End If
                End Select

                '//-> Set ELEMENT's 'value' ATTRIBUTE to string output
                Call objTargetElem.setAttribute("value", strOutputAsEnteredByUser, 1)
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn = True Then
                        If blnEncrypted Then
                            '//Log Encrypted Session
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Set Target Element's 'value' attribute.")
                        Else
                            '//Log Non-Encrypted Session
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Set Target Element's 'value' attribute to > '" & strOutputAsEnteredByUser & "'")
                        End If
                    End If
                End If
            End If

            ' Tab-out is handled here only for the non-Auto modes. In Auto mode the flag is passed
            ' to MySendInput_Browser.
            If blnTabOutAfterSend = True Then
                ' A short pause between the data and the tab keystroke.
                lngPauseMS = 50

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceDivider("=")
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "BEGIN -> TAB OUT After Sending Data")
                        mobjDiagnostics.AddTraceDivider("=")
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "BEFORE applying Pause (" & lngPauseMS & " ms) -> BEFORE calling mobjTarget_Helper.SendKeyboardChars([^TAB])")
                    End If
                End If

                mobjTimer.Pause(lngPauseMS)

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "AFTER applying Pause (" & lngPauseMS & " ms) -> BEFORE calling mobjTarget_Helper.SendKeyboardChars([^TAB])")
                    End If
                End If

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn And Not mobjDiagnostics.IncludeSendDataKeyboardTrace Then mobjDiagnostics.IsTraceOn = False
                End If

                ' In bypass mode the tab is sent with the Backspaces setting and a first-token
                ' value of False. Otherwise the caller's keyboard setting and the current
                ' first-token flag are used.
                If venmKeyboardSetting = genmSendKeyboard.NotUsed Then
                    Call mobjTargetHelper.SendKeyboardChars("[^TAB]", genmSendKeyboard.Backspaces, False)
                Else
                    Call mobjTargetHelper.SendKeyboardChars("[^TAB]", venmKeyboardSetting, blnIsFirstToken)
                End If

                If Not mobjDiagnostics Is Nothing Then
                    If Not mobjDiagnostics.IsTraceOn And blnIsTraceOn_Cached Then
                        '//RESTORE Trace
                        mobjDiagnostics.IsTraceOn = True
                    End If
                End If

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceDivider("=")
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "END -> TAB OUT After Sending Data")
                        mobjDiagnostics.AddTraceDivider("=")
                    End If
                End If
            End If

            If blnTargetWindowIsTopMost = True Then
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "BEFORE calling BringWindowTopMost() to RESTORE Foxtrot with 'Topmost' status.")
                End If
                ' The window's topmost state is undone here on the normal path, and the flag is
                ' reset so CleanUp does not repeat it. On the Auto path it stays set and CleanUp
                ' does the restore.
                Call mobjFTWin32.BringWindowTopMost(hwndElemsParentIEServer, mobjSessionSettings.FTAppHandle, False, 50, mobjSessionSettings.OpMode)
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "AFTER calling BringWindowTopMost() to RESTORE Foxtrot with 'Topmost' status.")
                End If
                blnTargetWindowIsTopMost = False
            End If
        End If

        ' Reached only when no abort, helper failure or error occurred. Every earlier exit leaves
        ' this False.
        blnSuccess = True

CleanUp:
        ' Errors raised during cleanup are ignored so that every restore step gets its turn.
        On Error Resume Next
        rectElem = Nothing

        ' Detaches exactly the handlers the Auto path attached. It runs even when
        ' MySendInput_Browser failed.
        If blnMustTabOut_BeforeEntire = True Then
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "REMOVE HTMLDocument Event Handlers for -> OnKeyDown, OnKeyUp")
            End If
            HandleHTMLDocEvent(genmHTMLEventType.OnKeyDown) = False
            HandleHTMLDocEvent(genmHTMLEventType.OnKeyUp) = False
        End If

        If Not mobjDiagnostics Is Nothing Then
            ' Covers exits such as a helper failure that left trace suppressed before it could be
            ' restored.
            If Not mobjDiagnostics.IsTraceOn And blnIsTraceOn_Cached Then
                '//RESTORE Trace
                mobjDiagnostics.IsTraceOn = True
            End If
        End If


        ' Still True only when an exit skipped the normal restore, for example the Auto path, an
        ' abort or a helper failure.
        If blnTargetWindowIsTopMost = True Then

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "blnTargetWindowIsTopMost = True -> RESTORE Target App's ORIGINAL NON-Topmost status and give Foxtrot the Input Focus")
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Bef call to -> BringWindowTopMost(hwndElemsParentIEServer=" & CStr(Hex(hwndElemsParentIEServer.ToInt32())) & ", False, , " & mobjSessionSettings.OpMode & ")")
                End If
            End If

            Call mobjFTWin32.BringWindowTopMost(hwndElemsParentIEServer, mobjSessionSettings.FTAppHandle, False, 50, mobjSessionSettings.OpMode)

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Aft call to -> BringWindowTopMost(hwndElemsParentIEServer=" & CStr(Hex(hwndElemsParentIEServer.ToInt32())) & ", False, , " & mobjSessionSettings.OpMode & ")")
            End If

            blnTargetWindowIsTopMost = False
        End If

        If blnMouseMoved = True Then
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "RESTORE Mouse Cursor to Original Position BEFORE the Send > (X,Y) => (" & CStr(pntOrigPos.X) & "," & CStr(pntOrigPos.Y) & ")", 1)
            End If
            ' Puts the cursor back where it was before the pre-send click.
            Call mobjFTWin32.SetCursorPos(pntOrigPos.X, pntOrigPos.Y)
        End If

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod())
        End If


        ' The return value is set before any re-raise. When an error was caught, the caller
        ' receives the error instead of this False.
        SendDataToBrowser = blnSuccess

        If lngRaiseErrNum <> 0 Then
            ' Error trapping is turned off first, so Err.Raise reaches the caller instead of being
            ' swallowed by the On Error Resume Next above.
            On Error GoTo 0
            Err.Raise(lngRaiseErrNum, System.Reflection.MethodBase.GetCurrentMethod().ToString, strRaiseErrDescription)
        End If

        Exit Function

ErrorHandler:
        blnSuccess = False

        Dim lngErrNum As Integer
        Dim strErrDescription As String

        ' The error number and text are copied before further calls that could reset Err.
        lngErrNum = Err.Number
        strErrDescription = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error " & lngErrNum & ": '" & strErrDescription)
        End If

        'REMOVE Topmost attribute given to Target Application since FAILURE in sending data!
        If blnTargetWindowIsTopMost = True Then
            ' Unlike the other restores, this one passes two extra arguments. The flag is then
            ' reset so CleanUp does not restore the window a second time.
            Call mobjFTWin32.BringWindowTopMost(hwndElemsParentIEServer, mobjSessionSettings.FTAppHandle, False, 50, mobjSessionSettings.OpMode, False, 500)
            blnTargetWindowIsTopMost = False
        End If

        ' The error is re-raised to the caller after CleanUp with its original number and
        ' description, and this method is named as the source.
        lngRaiseErrNum = lngErrNum
        strRaiseErrDescription = strErrDescription

        ' Continues in CleanUp with the error recorded, so the restores run and the error is
        ' raised again afterwards.
        Resume CleanUp

    End Function

End Class
