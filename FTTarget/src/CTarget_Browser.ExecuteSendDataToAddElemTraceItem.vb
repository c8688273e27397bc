' Carries out browser-side actions for CTarget_Browser: typing data into a page element,
' dispatching sequence actions, moving a table highlight to a cell and setting the browser zoom,
' plus two helpers that write an element's details to the trace. Each Execute method reads its
' settings from the action's ExtProp bag, finds its target (an element, a table or the topmost
' browser), reports dialog status through SetSLI or SetSLI_Wnd, and starts from a False result
' that only its last step can change. Every trace call goes through mobjDiagnostics and is guarded
' by a Nothing check and IsTraceOn. The Execute methods share one shape: trace the entry, do the
' work with GoTo ReleaseOBJS on any early stop, then a ReleaseOBJS block that clears local objects
' where there are any and traces the exit. Errors land in an ErrorHandler label that traces the
' number and description; Execute_SendData re-raises it, while the others resume or route to
' cleanup.
#Region " Option Statements "

Option Strict On
Option Explicit On

#End Region

#Region " Imports Statements "

Imports System.Reflection
Imports System.Text.RegularExpressions
Imports FTBrowser
Imports FTCollection
Imports MiraRex
Imports JalriRel
Imports GalvoTra
Imports FTScriptProject
Imports MeltaRia
Imports FTWin32
Imports mshtml
Imports SHDocVw
Imports System.Windows.Forms
Imports System.Threading
Imports EvlaRo

#End Region

Partial Public Class CTarget_Browser

#Region " Methods (Public Overrides) "

    ''' <summary>
    ''' NoInlining and NoOptimization keep this method in its own stack frame, so the
    ''' MethodBase.GetCurrentMethod calls below name Execute_SendData in the trace rather than a
    ''' caller it could have been inlined into.
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining Or System.Runtime.CompilerServices.MethodImplOptions.NoOptimization)>
    Public Function Execute_SendData( _
                        ByRef objAction As CAction, _
          Optional ByVal objElem As IHTMLElement = Nothing _
                                     ) As Boolean

        Dim objHTMLElement As IHTMLElement = Nothing
        Dim blnEncrypted As Boolean
        ' strTextToSend holds the DATA property exactly as stored, which is the encrypted text
        ' when ENCRYPTED is True; strUnencryptedData holds the plain form and then its
        ' token-translated form.
        Dim strTextToSend As String = String.Empty
        Dim strUnencryptedData As String = String.Empty
        ' strMessage is handed to the table finders and then to SetSLI, so any text the finders
        ' leave in it becomes the SLI info.
        Dim strMessage As String = ""

        ' Any runtime error jumps to ErrorHandler, which traces it and raises it again to the
        ' caller instead of returning False.
        On Error GoTo ErrorHandler

        ' Starting at False means every early GoTo ReleaseOBJS below reports failure without
        ' setting the result again.
        Execute_SendData = False

        If (Me.mobjDiagnostics IsNot Nothing) Then
            If (Me.mobjDiagnostics.IsTraceOn) Then
                Me.mobjDiagnostics.AddTraceEnter(
                    System.Reflection.MethodBase.GetCurrentMethod(), 3, genmTraceLineColor.enm_Default_Color)
                ' The action's stored element descriptors are traced before the lookup, so a
                ' failed search can be compared with what the action asked for.
                If (objAction IsNot Nothing) Then
                    Me.mobjDiagnostics.AddTraceItem(
                        System.Reflection.MethodBase.GetCurrentMethod(), "Action's Target Elem > Name:[" & objAction.ElemName & "];TagName:[" & objAction.ElemTagName & "];Type:[" & objAction.ElemType & "];Id:[" & objAction.ElemID & "];Alt:[" & objAction.ElemAlt & "];InnerText:[" & objAction.ElemInnerText & "];Value:[" & objAction.ElemValue & "]",
                        1, 0, False, genmTraceLineColor.enm_Default_Color, True, False)
                End If
            End If
        End If

        ' A Nothing action returns False with no error condition raised.
        If (objAction Is Nothing) Then GoTo ReleaseOBJS

        ' Resolution order: an element passed in by the caller always wins; otherwise table-style
        ' actions search the highlighted table, and all other actions go through RetryGetElement.
        If (objElem IsNot Nothing) Then
            objHTMLElement = objElem
        ElseIf (objAction.TreatAsTable) Then
            ' Or evaluates all three comparisons. For example ElemTagName "TH" selects
            ' FindTargetHighlight, while "INPUT" on a table-style action is searched for inside
            ' the highlighted cell by FindTargetElemInHighlightedCell.
            If (objAction.ElemTagName = "TD" Or objAction.ElemTagName = "TH" Or objAction.ElemTagName = "TABLE") Then
                objHTMLElement = Me.FindTargetHighlight(objAction, True, strMessage, Nothing)
            Else
                objHTMLElement = Me.FindTargetElemInHighlightedCell(objAction, True, strMessage, Nothing)
            End If
        Else
            'Try to retrieve the IHTMLElement Object by using the Retry Get Element Method.
            objHTMLElement = Me.RetryGetElement(objAction, True)
        End If

        ' SetSLI runs even when no element was found; a False return stops the send. When it
        ' accepts a Nothing element, the block below is skipped and the method returns False
        ' without calling HandleErrorCondition.
        If (Not SetSLI(objHTMLElement, strMessage)) Then GoTo ReleaseOBJS

        ' The tab switch comes before the visibility check and the send, so both act on the tab
        ' that holds the element.
        If (objHTMLElement IsNot Nothing) Then

            'Make sure the tab containing the IE Object is switched to.
            If (Not SwitchToTargetIEServerTab( _
                        objHTMLElement, False, System.IntPtr.Zero, Nothing)) Then GoTo ReleaseOBJS

            'VERIFY THAT THE TARGET ELEMENT IS VISIBLE.
            If (Not Me.mobjTargetBrowserHelper.IsElemVisible(objHTMLElement)) Then
                ' The message goes to HandleErrorCondition and the result stays False.
                Call Me.HandleErrorCondition("Send Data could not interact with the Target because it is invisible.")
                GoTo ReleaseOBJS
            End If

            With objAction.ExtProp

                ' DATA and ENCRYPTED are read without a PropertyExists check, so a send-data
                ' action is expected to carry both; only TAB_OUT_AFTER_SEND below is treated as
                ' optional.
                strTextToSend = CStr(.Value("DATA"))
                blnEncrypted = CBool(.Value("ENCRYPTED"))

                ' Decryption uses the run settings' encryption object and runs only when the
                ' action marks its data as encrypted.
                If (blnEncrypted) Then
                    strUnencryptedData = Me.mobjRunSettings.Core.Encryption.Decrypt(strTextToSend)
                Else
                    strUnencryptedData = strTextToSend
                End If

                'strUnencryptedData may contain Property Token(s). Need to translate them out.
                strUnencryptedData = Me.mobjRunSettings.Core.TranslateEntireString(strUnencryptedData)

                ' Translation failures show up in Error_Action.ErrorOccurred rather than as an
                ' exception, so this check must come right after TranslateEntireString; it stops
                ' the action before anything reaches the page.
                If (Me.mobjRunSettings.Error_Action.ErrorOccurred) Then
                    If (Me.mobjDiagnostics IsNot Nothing) Then
                        If (Me.mobjDiagnostics.IsTraceOn) Then
                            ' For encrypted data the trace line leaves the value out, so only data
                            ' stored unencrypted is ever echoed into the trace.
                            If (blnEncrypted) Then
                                Me.mobjDiagnostics.AddTraceItem(
                                    System.Reflection.MethodBase.GetCurrentMethod(), "TranslateEntireString() resulted in an ERROR -> ABORT Send!",
                                    0, 0, False, genmTraceLineColor.enm_Default_Color, True, False)
                            Else
                                Me.mobjDiagnostics.AddTraceItem(
                                    System.Reflection.MethodBase.GetCurrentMethod(), "TranslateEntireString(" + strTextToSend + ") resulted in an ERROR -> ABORT Send!",
                                    0, 0, False, genmTraceLineColor.enm_Default_Color, True, False)
                            End If
                        End If
                    End If
                    Call Me.HandleErrorCondition("Failed to send the data.")
                    GoTo ReleaseOBJS
                End If

                ' SendDataToBrowser gets the element, the stored DATA value with its ENCRYPTED
                ' flag, and the TRIM, CAPITALIZE, BEHAVIOR, KEYBOARDOVERRIDE and KEYBOARD settings
                ' cast to their enums, plus the action itself; TAB_OUT_AFTER_SEND defaults to
                ' False when the property is absent. Its Boolean result becomes this method's
                ' result.
                Execute_SendData = Me.SendDataToBrowser( _
                    objHTMLElement, strTextToSend, blnEncrypted, _
                    DirectCast(.Value("TRIM"), genmTrim), DirectCast(.Value("CAPITALIZE"), genmCaseAdjustment), DirectCast(.Value("BEHAVIOR"), genmSendBehavior), _
                    DirectCast(.Value("KEYBOARDOVERRIDE"), genmSendKeyboardOverride), DirectCast(.Value("KEYBOARD"), genmSendKeyboard), True, _
                    If(.PropertyExists("TAB_OUT_AFTER_SEND"), CBool(.Value("TAB_OUT_AFTER_SEND")), False), objAction)

                ' A False send raises the generic failure message; the result is already False.
                If (Not Execute_SendData) Then
                    Call Me.HandleErrorCondition("Failed to send the data.")
                    GoTo ReleaseOBJS
                End If

            End With

        End If

' Reached on success and on every early stop; On Error Resume Next keeps a failure during cleanup
' or the exit trace from re-entering ErrorHandler.
ReleaseOBJS:
        On Error Resume Next

        'Release the HTML Element object.
        objHTMLElement = Nothing

        'Diagnostics.
        If (Me.mobjDiagnostics IsNot Nothing) Then
            If (Me.mobjDiagnostics.IsTraceOn) Then
                Me.mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 0, genmTraceLineColor.enm_Default_Color)
            End If
        End If

        Exit Function

ErrorHandler:
        ' The result is forced to False before the error is traced.
        Execute_SendData = False

        'Capture the Function's Exceptions.
        Dim intErrNo As Integer = Err.Number
        ' Err is copied into locals first, because the diagnostics calls that follow can reset the
        ' Err object.
        Dim strErrDesc As String = Err.Description

        ' After tracing, Err.Raise passes the original number and description on to the caller,
        ' with this method's signature as the source, so the caller sees a raised error and not
        ' just a False return.
        If (Me.mobjDiagnostics IsNot Nothing) Then
            If (Me.mobjDiagnostics.IsTraceOn) Then
                Me.mobjDiagnostics.AddTraceErr(
                    System.Reflection.MethodBase.GetCurrentMethod(),
                    intErrNo, strErrDesc, 0, genmTraceLineColor.enm_Error_Color)
            End If
        End If

        'Rethrow the exception to the CActionProcessor.
        Err.Raise(intErrNo, System.Reflection.MethodBase.GetCurrentMethod.ToString, strErrDesc)

        GoTo ReleaseOBJS

    End Function

    ''' <summary>
    ''' Routes a sequence action to its handler by SequenceType and returns that handler's result;
    ''' non-sequence actions and unknown sequence types return False.
    ''' </summary>
    Public Function Execute_Sequence( _
               ByRef objAction As CAction) As Boolean

        On Error GoTo ErrorHandler

        Execute_Sequence = False

        'Diagnostics..
        If (Me.mobjDiagnostics IsNot Nothing) Then
            If (Me.mobjDiagnostics.IsTraceOn) Then
                Me.mobjDiagnostics.AddTraceEnter(
                    System.Reflection.MethodBase.GetCurrentMethod(), 3, genmTraceLineColor.enm_Default_Color)
            End If
        End If

        ' A Nothing action or one that is not enm_Sequence leaves the result False.
        If (objAction Is Nothing) Then GoTo ReleaseOBJS

        'Only Execute Sequences.
        If (objAction.ActionType <> genmActionType.enm_Sequence) Then GoTo ReleaseOBJS

        ' Both send-data kinds share one handler: ITI_SENDDATA and REG_SENDDATA go to
        ' Execute_Sequence_ITISendData, and ITI_SEARCH goes to Execute_Sequence_ITISearch.
        Select Case objAction.SequenceType
            Case genmSequenceType.ITI_SENDDATA, genmSequenceType.REG_SENDDATA
                Execute_Sequence = Me.Execute_Sequence_ITISendData(objAction)
            Case genmSequenceType.ITI_SEARCH
                Execute_Sequence = Me.Execute_Sequence_ITISearch(objAction)
            ' Any other sequence type is ignored and the method returns False.
            Case Else
                GoTo ReleaseOBJS
        End Select

' On Error Resume Next keeps the exit trace from raising into ErrorHandler.
ReleaseOBJS:
        On Error Resume Next

        'Diagnostics.
        If (Me.mobjDiagnostics IsNot Nothing) Then
            If (Me.mobjDiagnostics.IsTraceOn) Then
                Me.mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 0, genmTraceLineColor.enm_Default_Color)
            End If
        End If

        Exit Function

' The error is traced here and not raised to the caller.
ErrorHandler:
        'Capture the Function's Exceptions.
        Dim intErrNo As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If (Me.mobjDiagnostics IsNot Nothing) Then
            If (Me.mobjDiagnostics.IsTraceOn) Then
                Me.mobjDiagnostics.AddTraceErr(
                    System.Reflection.MethodBase.GetCurrentMethod(),
                    intErrNo, strErrDesc, 0, genmTraceLineColor.enm_Error_Color)
            End If
        End If

        ' Resume Next continues after the statement that failed; an error raised by a dispatched
        ' handler skips the assignment, so the result stays False.
        Resume Next

    End Function

    ''' <summary>
    ''' Finds the highlight table for the action, resolves the requested row and column, moves the
    ''' highlight there and scrolls it into view; the result is the MoveToCell outcome.
    ''' </summary>
    Public Function Execute_StartHighlight( _
        ByRef objAction As CAction) As Boolean

        ' intTargetRow and intTargetCol are filled by TranslateHighlightProperties. The match
        ' object records the table search and is handed to RetryGetTable.
        Dim intTargetRow As Integer, intTargetCol As Integer, objHighlightMatchObject As JalriRel.CMatchObject = Nothing
        Dim objHTMLTable As CHTMLTable = Nothing

        'The handle to the window to set the SLI with benign info incase 
        'the function fails.
        Dim intSLI_WndHandle As String = ""

        'The text that the SLI's info string will be set to.
        Dim strSLI_Info As String = ""

        ' Errors are traced and execution resumes, so later steps must cope with objects left
        ' Nothing by a failed call.
        On Error GoTo ErrorHandler

        Execute_StartHighlight = False

        If (Me.mobjDiagnostics IsNot Nothing) Then
            If (Me.mobjDiagnostics.IsTraceOn) Then
                Me.mobjDiagnostics.AddTraceEnter(
                    System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.enm_Default_Color)
            End If
        End If

        If (objAction Is Nothing) Then GoTo ReleaseOBJS

        ' The match object is created before the table search, gets the shared diagnostics object,
        ' and is disposed in ReleaseOBJS on every exit path.
        objHighlightMatchObject = New CMatchObject
        objHighlightMatchObject.Diagnostics = Me.mobjDiagnostics

        'Try to retrieve an instance of the Highlight Object's CHTMLTable class.
        objHTMLTable = Me.RetryGetTable(objAction, True, objHighlightMatchObject)

        'Check that a table was found.
        If (objHTMLTable Is Nothing) Then
            ' Both branches leave here; the SetSLI(Nothing, "") call still runs first so status is
            ' recorded for a missing table.
            If (Not SetSLI(Nothing, "")) Then GoTo ReleaseOBJS
            GoTo ReleaseOBJS
        End If

        'Find SLI info in case a dialog is raised.
        If (Not SetSLI(CType(objHTMLTable.Table, IHTMLElement), "")) Then
            ' The table element is passed to SetSLI so dialog status refers to the table when one
            ' was found.
            GoTo ReleaseOBJS
        End If

        'Make sure the tab containing the IE Object is switched to.
        If (Not Me.SwitchToTargetIEServerTab(CType(objHTMLTable.Table, IHTMLElement), False, System.IntPtr.Zero, Nothing)) Then GoTo ReleaseOBJS

        'DIAGNOSTICS....
        If (Me.mobjDiagnostics IsNot Nothing) Then
            ' The current and requested positions are traced before the move; the requested ones
            ' are the raw ROWPOS and COLPOS properties, before TranslateHighlightProperties turns
            ' them into numbers.
            If (Me.mobjDiagnostics.IsTraceOn) Then

                'Information Message.
                Me.mobjDiagnostics.AddTraceItem(
                System.Reflection.MethodBase.GetCurrentMethod(),
                "BEFORE SETTING the HIGHLIGHT -> Row=" & objHTMLTable.CurCellPos.Row & ", " & _
                "Column=" & objHTMLTable.CurCellPos.Col,
                0, 0, False, genmTraceLineColor.enm_Default_Color, True, False)

                'Extract the cell position.
                Me.mobjDiagnostics.AddTraceItem(
                    System.Reflection.MethodBase.GetCurrentMethod(),
                    "SET HIGHLIGHT to -> Row=" & CStr(objAction.ExtProp.Value("ROWPOS")) & ", " & _
                    "Column=" & CStr(objAction.ExtProp.Value("COLPOS")),
                    0, 0, False, genmTraceLineColor.enm_Default_Color, True, False)
            End If
        End If

        'GET THE ACTION INFORMATION..
        If (Not Me.TranslateHighlightProperties( _
                objAction, objHTMLTable, intTargetRow, intTargetCol, intSLI_WndHandle, strSLI_Info, True, True)) Then

            'TranslateHighlightProperties() MAY CONTAIN VALID SLI INFO.
            GoTo ReleaseOBJS

        End If

        '-------------------------------------------------------------------
        'ALL SET TO DO AN ACTION
        '-------------------------------------------------------------------
        Execute_StartHighlight = objHTMLTable.MoveToCell(intTargetRow, intTargetCol)

        'DIAGNOSTICS....
        If (Me.mobjDiagnostics IsNot Nothing) Then
            ' The position is traced again after MoveToCell, so a move that did not land on the
            ' requested cell shows up as a difference between the two trace lines.
            If (Me.mobjDiagnostics.IsTraceOn) Then

                'Information Message.
                Me.mobjDiagnostics.AddTraceItem(
                System.Reflection.MethodBase.GetCurrentMethod(),
                "AFTER SETTING the HIGHLIGHT -> Row=" & objHTMLTable.CurCellPos.Row & ", " & _
                "Column=" & objHTMLTable.CurCellPos.Col,
                0, 0, False, genmTraceLineColor.enm_Default_Color, True, False)

            End If
        End If

        'Scroll the highlight into view.
        objHTMLTable.CurCell.scrollIntoView(True)

' Reached on every exit path; On Error Resume Next lets cleanup and the SLI handling below finish
' even if one of them fails.
ReleaseOBJS:
        On Error Resume Next

        'Must Release Objects Properly to avoid Memory Leaks.
        '----------------------------------------------------
        'Release the HTMLTable class/variable.
        objHTMLTable = Nothing
        ' Dispose is called only when the object was created, so a Nothing action skips it.
        If (objHighlightMatchObject IsNot Nothing) Then
            objHighlightMatchObject.Dispose()
            objHighlightMatchObject = Nothing
        End If

        'Diagnostics.
        If (Me.mobjDiagnostics IsNot Nothing) Then
            If (Me.mobjDiagnostics.IsTraceOn) Then
                Me.mobjDiagnostics.AddTraceExit(
                    System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.enm_Default_Color)
            End If
        End If

        'If at least 1 Set SLI Item is set to set the SLI retrieve and raise SLI_Set_Failed Error.
        'If intSLI_WndHandle is blank, no setting of SLI needs to occur here.
        If (intSLI_WndHandle <> "") Then

            ' intSLI_WndHandle holds text, not a handle. The value "40000" is turned into an
            ' action-processing error; any other non-empty text is traced and passed to SetSLI_Wnd
            ' as the message.
            Select Case intSLI_WndHandle

                'DATABASE IS NOT LOADED
                Case CStr(40000)
                    'Diagnostics.
                    If (Me.mobjDiagnostics IsNot Nothing) Then
                        If (Me.mobjDiagnostics.IsTraceOn) Then
                            Me.mobjDiagnostics.AddTraceItem(
                                System.Reflection.MethodBase.GetCurrentMethod(),
                                "No database loaded.",
                                0, 0, False, genmTraceLineColor.enm_Default_Color, True, False)
                        End If
                    End If

                    'Set the Error.
                    Me.mobjRunSettings.Error_Action.SetError(
                                        genmActionErrorType.AET_ActionProcessingError,
                                        System.Reflection.MethodBase.GetCurrentMethod, "")

                    ' HandleErrorCondition gets an empty message here; the error itself was
                    ' already recorded by SetError.
                    Call Me.HandleErrorCondition("")
                    Exit Function

                Case Else
                    'Diagnostics.
                    If (Me.mobjDiagnostics IsNot Nothing) Then
                        If (Me.mobjDiagnostics.IsTraceOn) Then
                            Me.mobjDiagnostics.AddTraceItem(
                                System.Reflection.MethodBase.GetCurrentMethod(),
                                intSLI_WndHandle,
                                0, 0, False, genmTraceLineColor.enm_Default_Color, True, False)
                        End If
                    End If

                    ' The True argument is passed with the message. intSLI_WndHandle is text set
                    ' by TranslateHighlightProperties; an empty value skips this block.
                    Call SetSLI_Wnd(System.IntPtr.Zero, intSLI_WndHandle, True)
            End Select

        End If

        Exit Function

' Errors are traced and execution resumes after the failing statement. For example, an error
' inside RetryGetTable leaves objHTMLTable Nothing, and the check that follows ends the method.
ErrorHandler:
        'Capture the Function's Exceptions.
        Dim intErrNo As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If (Me.mobjDiagnostics IsNot Nothing) Then
            If (Me.mobjDiagnostics.IsTraceOn) Then
                Me.mobjDiagnostics.AddTraceErr(
                    System.Reflection.MethodBase.GetCurrentMethod(),
                    intErrNo, strErrDesc, 0, genmTraceLineColor.enm_Error_Color)
            End If
        End If

        Resume Next

    End Function

    ''' <summary>
    ''' Sets the zoom level of the topmost browser tab from the action's ZOOMSELECTION and
    ''' ZOOMAMOUNT; zoom in and zoom out are refused with a status message.
    ''' </summary>
    Public Function Execute_ZoomBrowser( _
              ByVal objAction As CAction) As Boolean

        ' The zoom is kept as a Double because the custom amount is parsed with CDbl, and it is
        ' only turned into an Integer at the ExecWB call.
        Dim lngZoom As Double
        Dim enmZoomSelection As genmZoomBrowser
        Dim objTargetBrowser As CBrowser = Nothing
        Dim objIE As SHDocVw.InternetExplorer = Nothing
        Dim objWebBrowser As SHDocVw.WebBrowser = Nothing
        Dim objWebBrowser_V1 As SHDocVw.WebBrowser_V1 = Nothing
        Dim blnGetVisibleWindow As Boolean
        Dim strZoomAmount As String
        Dim strStatusMsg As String
        Dim intSLITimeOut As Integer

        On Error GoTo ErrorHandler

        Execute_ZoomBrowser = False

        'DIAGNOSTICS....
        If (Me.mobjDiagnostics IsNot Nothing) Then
            If (Me.mobjDiagnostics.IsTraceOn) Then
                Me.mobjDiagnostics.AddTraceEnter(
                    System.Reflection.MethodBase.GetCurrentMethod, 0, genmTraceLineColor.enm_Default_Color)
            End If
        End If

        ' A Nothing action is traced and returns False.
        If (objAction Is Nothing) Then
            'DIAGNOSTICS....
            If (Me.mobjDiagnostics IsNot Nothing) Then
                If (Me.mobjDiagnostics.IsTraceOn) Then
                    Me.mobjDiagnostics.AddTraceItem(
                        System.Reflection.MethodBase.GetCurrentMethod,
                        "The action is Nothing!",
                        0, 0, False, genmTraceLineColor.enm_Default_Color, True, False)
                End If
            End If
            GoTo ReleaseOBJS
        End If

        objIE = Nothing
        objWebBrowser = Nothing
        objWebBrowser_V1 = Nothing

        'SET UP THE SLI TIMEOUT VARIABLE...
        '----------------------------------

        'Set the initial timeout value (default value).
        'Setting the seconds value to 0 has no effect, the initial value is used.
        blnGetVisibleWindow = False
        ' The timeout is set only when BROWSER_TIMING_TIMEOUT exists and is True: then
        ' blnGetVisibleWindow is True and the timeout is BROWSER_TIMING_TIMEOUT_SECS, or 5 if that
        ' property is absent. Otherwise the event gets False and 0.
        If (objAction.ExtProp.PropertyExists("BROWSER_TIMING_TIMEOUT")) Then
            If (CBool(objAction.ExtProp.Value("BROWSER_TIMING_TIMEOUT"))) Then
                blnGetVisibleWindow = True

                'Set the timeout value.
                If (objAction.ExtProp.PropertyExists("BROWSER_TIMING_TIMEOUT_SECS")) Then
                    intSLITimeOut = CInt(objAction.ExtProp.Value("BROWSER_TIMING_TIMEOUT_SECS"))
                Else
                    intSLITimeOut = 5
                End If
            End If
        End If

        'RAISE THE EVENT that determines if the browser is ready for interaction.
        'This Event was created to handle the "Are you Ready" processing needed for FO Browser Actions.
        '-----------------------------------------------------------------------------------------------
        Me.mobjRunSettings.RaiseEvent_WaitUntilBrowserIsReady(blnGetVisibleWindow, intSLITimeOut)

        'Some Info.
        If (Me.mobjDiagnostics IsNot Nothing) Then
            ' The readiness event runs before this search, so the browser is looked up only after
            ' the wait has finished.
            If (Me.mobjDiagnostics.IsTraceOn) Then
                Me.mobjDiagnostics.AddTraceItem(
                    System.Reflection.MethodBase.GetCurrentMethod, "Search for an OPEN IE Window",
                    0, 0, False, genmTraceLineColor.enm_Default_Color, True, False)
            End If
        End If

        ' A True return is not enough by itself: objWebBrowser is checked, and without it
        ' SetSLI(Nothing, "") records failure and the method returns False.
        If (Me.RetryGetTopmostIETabsCBrowserObj(objAction, objTargetBrowser, objIE, objWebBrowser, objWebBrowser_V1, False)) Then
            If (objWebBrowser IsNot Nothing) Then
                'Diagnostics.
                If (Me.mobjDiagnostics IsNot Nothing) Then
                    If (Me.mobjDiagnostics.IsTraceOn) Then
                        Me.mobjDiagnostics.AddTraceItem(
                            System.Reflection.MethodBase.GetCurrentMethod, "Found a reference to a running WebBrowser object.",
                            0, 0, False, genmTraceLineColor.enm_Default_Color, True, False)
                    End If
                End If
            Else
                'Diagnostics.
                If (Me.mobjDiagnostics IsNot Nothing) Then
                    If (Me.mobjDiagnostics.IsTraceOn) Then
                        Me.mobjDiagnostics.AddTraceItem(
                            System.Reflection.MethodBase.GetCurrentMethod, _
                            "No reference to a running WebBrowser object could be found -> Action Failed -> Call SetSLI(Nothing)",
                            0, 0, False, genmTraceLineColor.enm_Default_Color, True, False)
                    End If
                End If

                Call SetSLI(Nothing, "")
                GoTo ReleaseOBJS
            End If
        End If

        ' ZOOMSELECTION and ZOOMAMOUNT are read without a PropertyExists check. The amount passes
        ' through the token engine, so a property token can supply the custom value.
        With objAction.ExtProp

            'Retrieve the zoom amount.
            enmZoomSelection = DirectCast(.Value("ZOOMSELECTION"), genmZoomBrowser)
            strZoomAmount = CStr(.Value("ZOOMAMOUNT"))

            'Translate the Zoom Amount if it is a string.
            strZoomAmount = Me.mobjEngine_Tokens.TranslateEntireString(strZoomAmount, False)

        End With

        'DIAGNOSTICS....
        If (Me.mobjDiagnostics IsNot Nothing) Then
            If (Me.mobjDiagnostics.IsTraceOn) Then
                Me.mobjDiagnostics.AddTraceItem(
                    System.Reflection.MethodBase.GetCurrentMethod,
                    "Zoom selection is -> (" & enmZoomSelection.ToString & "), " & _
                    "and the custom zoom is -> (" & strZoomAmount & ").",
                    0, 0, False, genmTraceLineColor.enm_Default_Color, True, False)
            End If
        End If

        ' Each fixed choice sets a percentage directly. ZoomIn, ZoomOut and unknown values set a
        ' status message through SetSLI_Wnd and leave without calling ExecWB, so the result stays
        ' False.
        Select Case enmZoomSelection

            Case genmZoomBrowser.enm_ZoomIn

                'DIAGNOSTICS....
                If (Me.mobjDiagnostics IsNot Nothing) Then
                    If (Me.mobjDiagnostics.IsTraceOn) Then
                        Me.mobjDiagnostics.AddTraceDivider("*", 0, 100, genmTraceLineColor.enm_Default_Color)
                        Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                            "WARNING: genmZoomBrowser.ZoomIn is currently NOT Supported!",
                            0, 0, False, genmTraceLineColor.enm_Default_Color, True, False)
                        Me.mobjDiagnostics.AddTraceDivider("*", 0, 100, genmTraceLineColor.enm_Default_Color)
                    End If
                End If
                ' The message goes to SetSLI_Wnd with IntPtr.Zero as the window and False as the
                ' last argument.
                strStatusMsg = "The zoom could not be set because zooming in is not supported."
                Call SetSLI_Wnd(System.IntPtr.Zero, strStatusMsg, False)
                GoTo ReleaseOBJS

            Case genmZoomBrowser.enm_ZoomOut

                'DIAGNOSTICS....
                If (Me.mobjDiagnostics IsNot Nothing) Then
                    If (Me.mobjDiagnostics.IsTraceOn) Then
                        Me.mobjDiagnostics.AddTraceDivider("*", 0, 100, genmTraceLineColor.enm_Default_Color)
                        Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                            "WARNING: genmZoomBrowser.ZoomOut is currently NOT Supported!",
                            0, 0, False, genmTraceLineColor.enm_Default_Color, True, False)
                        Me.mobjDiagnostics.AddTraceDivider("*", 0, 100, genmTraceLineColor.enm_Default_Color)
                    End If
                End If
                strStatusMsg = "The zoom could not be set because zooming out is not supported."
                Call SetSLI_Wnd(System.IntPtr.Zero, strStatusMsg, False)
                GoTo ReleaseOBJS

            ' Example: enm_400percent sets lngZoom to 400, and ExecWB later receives CInt(400) =
            ' 400.
            Case genmZoomBrowser.enm_400percent

                lngZoom = 400

                'DIAGNOSTICS....
                If (Me.mobjDiagnostics IsNot Nothing) Then
                    If (Me.mobjDiagnostics.IsTraceOn) Then
                        Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                            "The new zoom is -> (" & lngZoom & ").",
                            0, 0, False, genmTraceLineColor.enm_Default_Color, True, False)
                    End If
                End If

            Case genmZoomBrowser.enm_200percent

                lngZoom = 200

                'DIAGNOSTICS....
                If (Me.mobjDiagnostics IsNot Nothing) Then
                    If (Me.mobjDiagnostics.IsTraceOn) Then
                        Me.mobjDiagnostics.AddTraceItem(
                            System.Reflection.MethodBase.GetCurrentMethod,
                            "The new zoom is -> (" & lngZoom & ").",
                            0, 0, False, genmTraceLineColor.enm_Default_Color, True, False)
                    End If
                End If

            Case genmZoomBrowser.enm_150percent

                lngZoom = 150

                'DIAGNOSTICS....
                If (Me.mobjDiagnostics IsNot Nothing) Then
                    If (Me.mobjDiagnostics.IsTraceOn) Then
                        Me.mobjDiagnostics.AddTraceItem(
                            System.Reflection.MethodBase.GetCurrentMethod,
                            "The new zoom is -> (" & lngZoom & ").",
                            0, 0, False, genmTraceLineColor.enm_Default_Color, True, False)
                    End If
                End If

            Case genmZoomBrowser.enm_125percent

                lngZoom = 125

                'DIAGNOSTICS....
                If (Me.mobjDiagnostics IsNot Nothing) Then
                    If (Me.mobjDiagnostics.IsTraceOn) Then
                        Me.mobjDiagnostics.AddTraceItem(
                            System.Reflection.MethodBase.GetCurrentMethod,
                            "The new zoom is -> (" & lngZoom & ").",
                            0, 0, False, genmTraceLineColor.enm_Default_Color, True, False)
                    End If
                End If

            Case genmZoomBrowser.enm_100percent

                lngZoom = 100

                'DIAGNOSTICS....
                If (Me.mobjDiagnostics IsNot Nothing) Then
                    If (Me.mobjDiagnostics.IsTraceOn) Then
                        Me.mobjDiagnostics.AddTraceItem(
                            System.Reflection.MethodBase.GetCurrentMethod,
                            "The new zoom is -> (" & lngZoom & ").",
                            0, 0, False, genmTraceLineColor.enm_Default_Color, True, False)
                    End If
                End If

            Case genmZoomBrowser.enm_75percent

                lngZoom = 75

                'DIAGNOSTICS....
                If (Me.mobjDiagnostics IsNot Nothing) Then
                    If (Me.mobjDiagnostics.IsTraceOn) Then
                        Me.mobjDiagnostics.AddTraceItem(
                            System.Reflection.MethodBase.GetCurrentMethod,
                            "The new zoom is -> (" & lngZoom & ").",
                            0, 0, False, genmTraceLineColor.enm_Default_Color, True, False)
                    End If
                End If

            Case genmZoomBrowser.enm_50percent

                lngZoom = 50

                'DIAGNOSTICS....
                If (Me.mobjDiagnostics IsNot Nothing) Then
                    If (Me.mobjDiagnostics.IsTraceOn) Then
                        Me.mobjDiagnostics.AddTraceItem(
                            System.Reflection.MethodBase.GetCurrentMethod,
                            "The new zoom is -> (" & lngZoom & ").",
                            0, 0, False, genmTraceLineColor.enm_Default_Color, True, False)
                    End If
                End If

                'CUSTOM
            Case genmZoomBrowser.enm_Custom

                'Must test to make sure that the value in strZoomAmount is numeric.
                If (IsNumeric(strZoomAmount) = False) Then
                    ' Non-numeric text such as an untranslated token fails here; the message text
                    ' states the accepted range, while the code itself only tests that the value
                    ' is numeric.
                    strStatusMsg = "Unable to set the zoom because the specified zoom" & _
                        " amount is invalid." & vbCrLf & vbCrLf & "(Zoom value must be between 10 and 1000.)"

                    'Diagnostics.
                    If (Me.mobjDiagnostics IsNot Nothing) Then
                        If (Me.mobjDiagnostics.IsTraceOn) Then
                            Me.mobjDiagnostics.AddTraceItem(
                                System.Reflection.MethodBase.GetCurrentMethod,
                                strStatusMsg,
                                0, 0, False, genmTraceLineColor.enm_Default_Color, True, False)
                        End If
                    End If

                    Call SetSLI_Wnd(System.IntPtr.Zero, strStatusMsg, False)

                    GoTo ReleaseOBJS
                Else
                    ' CDbl keeps any fraction; the later CInt rounds halves to the even number, so
                    ' "137.5" becomes 138 and "136.5" becomes 136.
                    lngZoom = CDbl(strZoomAmount)

                    'DIAGNOSTICS....
                    If (Me.mobjDiagnostics IsNot Nothing) Then
                        If (Me.mobjDiagnostics.IsTraceOn) Then
                            Me.mobjDiagnostics.AddTraceItem(
                                System.Reflection.MethodBase.GetCurrentMethod,
                                "The new zoom is -> (" & lngZoom & ").",
                                0, 0, False, genmTraceLineColor.enm_Default_Color, True, False)
                        End If
                    End If
                End If

            ' Reached for any enum value not listed above.
            Case Else

                'DIAGNOSTICS....
                If (Me.mobjDiagnostics IsNot Nothing) Then
                    If (Me.mobjDiagnostics.IsTraceOn) Then
                        Me.mobjDiagnostics.AddTraceItem(
                                System.Reflection.MethodBase.GetCurrentMethod,
                            "Entered the 'Else' of the select statement, UNEXPECTED ERROR.",
                            0, 0, False, genmTraceLineColor.enm_Default_Color, True, False)
                    End If
                End If

                strStatusMsg = "The zoom could not be set due to an unexpected error."
                Call SetSLI_Wnd(System.IntPtr.Zero, strStatusMsg, False)
                GoTo ReleaseOBJS
        End Select

        'Diagnostics.
        If (Me.mobjDiagnostics IsNot Nothing) Then
            ' OLECMDID_OPTICAL_ZOOM takes the zoom as an integer percentage, for example 125 for
            ' the 125 percent choice. OLECMDEXECOPT_DONTPROMPTUSER runs the command without asking
            ' the user.
            If (Me.mobjDiagnostics.IsTraceOn) Then
                Me.mobjDiagnostics.AddTraceItem(
                    System.Reflection.MethodBase.GetCurrentMethod,
                    "Before call to objWebBrowser.ExecWB(OLECMDID_OPTICAL_ZOOM, " & _
                    "OLECMDEXECOPT_DONTPROMPTUSER, CInt(" & lngZoom & "), IntPtr.Zero)",
                    0, 0, False, genmTraceLineColor.enm_Default_Color, True, False)
            End If
        End If

        'ExecWB() Note: lngZoom is of type DOUBLE.  ExecWB() wants type INTEGER
        'therefore the casting from Double to Integer is explicit.
        objWebBrowser.ExecWB(SHDocVw.OLECMDID.OLECMDID_OPTICAL_ZOOM, _
                             SHDocVw.OLECMDEXECOPT.OLECMDEXECOPT_DONTPROMPTUSER, _
                             CInt(lngZoom), IntPtr.Zero)

        'Diagnostics.
        If (Me.mobjDiagnostics IsNot Nothing) Then
            If (Me.mobjDiagnostics.IsTraceOn) Then
                Me.mobjDiagnostics.AddTraceItem(
                    System.Reflection.MethodBase.GetCurrentMethod,
                    "After call to objWebBrowser.ExecWB(OLECMDID_OPTICAL_ZOOM, " & _
                    "OLECMDEXECOPT_DONTPROMPTUSER, CInt(" & lngZoom & "), IntPtr.Zero)",
                    0, 0, False, genmTraceLineColor.enm_Default_Color, True, False)
            End If
        End If

        ' Reached only when ExecWB returned without raising; any earlier exit leaves the result
        ' False.
        Execute_ZoomBrowser = True

' Reached on success, on every early stop and from ErrorHandler. The browser references are
' cleared here so that no reference to the browser objects outlives the call.
ReleaseOBJS:
        On Error Resume Next

        'MANDATORY that we release these three objects to avoid a huge memory leak.
        '-------------------------------------------------------------------------
        objWebBrowser = Nothing
        objWebBrowser_V1 = Nothing
        objTargetBrowser = Nothing
        objIE = Nothing

        '3.3.5 - Now that we have executed a browser action, make sure the browser
        ' is brought to the foreground for subsequent FO actions.
        If (Me.mobjSessionSettings.OpMode = genmOpMode.enm_Front_Office) Then
            ' In front-office mode this runs on every exit, failures included, and activates the
            ' window whose handle is FTAppHandle.
            Me.mobjFTWin32.ActivateWindow(Me.mobjSessionSettings.FTAppHandle)
        End If

        'Diagnostics.
        If (Me.mobjDiagnostics IsNot Nothing) Then
            If (Me.mobjDiagnostics.IsTraceOn) Then
                Me.mobjDiagnostics.AddTraceExit(
                    System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.enm_Default_Color)
            End If
        End If
        Exit Function

' The error is recorded as a failed action through SetSLI(Nothing, ""), then traced; cleanup runs
' through ReleaseOBJS and the result stays False.
ErrorHandler:
        'Capture the Function's Exceptions.
        Dim intErrNo As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        'Set the Result Action to Failed.
        '---------------------------------------------------------------------------
        SetSLI(Nothing, "")

        'Diagnostics.
        If (Me.mobjDiagnostics IsNot Nothing) Then
            If (Me.mobjDiagnostics.IsTraceOn) Then
                Me.mobjDiagnostics.AddTraceErr(
                    System.Reflection.MethodBase.GetCurrentMethod,
                    intErrNo, strErrDesc, 0, genmTraceLineColor.enm_Error_Color)
            End If
        End If

        GoTo ReleaseOBJS

    End Function

    ''' <summary>
    ''' Writes one trace line describing an element, made by GetElemDetailStr from the lead text and
    ''' the element, shortened by LimitTraceLength; a Nothing element gets a fixed line instead.
    ''' </summary>
    Public Overloads Sub AddElemTraceItem( _
                        ByVal objMethodBase As System.Reflection.MethodBase, _
                        ByVal strLeadDetail As String, _
                        ByVal objElem As IHTMLElement, _
            Optional ByVal intIndentLev As Integer = 0, _
            Optional ByVal venmColor As genmTraceLineColor = genmTraceLineColor.enm_Default_Color)

        On Error GoTo ErrorHandler

        ' Both checks come before GetElemDetailStr, so no element details are built when tracing
        ' is off.
        If (Me.mobjDiagnostics Is Nothing) Then Exit Sub
        If (Not Me.mobjDiagnostics.IsTraceOn) Then Exit Sub

        'Note if objElem is not nothing, use the CTargetBrowserHelper.AddElemTraceItem() Method.
        If (objElem Is Nothing) Then
            ' A Nothing element still produces a trace line at the requested indent and color,
            ' then the method returns.
            Me.mobjDiagnostics.AddTraceItem(
                objMethodBase,
                "objElem Is Nothing -> Exit Function",
                intIndentLev, 0, False, venmColor, True, False)
            Exit Sub
        End If

        'Note if objElem is not nothing, use the CTargetBrowserHelper.AddElemTraceItem() Method.
        Dim strElemDetail As String = Me.mobjTargetBrowserHelper.GetElemDetailStr(
                    strLeadDetail, objElem)

        'Limit the message.
        strElemDetail = Me.mobjDiagnostics.LimitTraceLength(strElemDetail, 1)

        ' The shortened detail text is written with the caller's MethodBase, so the line is
        ' attributed to the caller and not to this helper.
        Me.mobjDiagnostics.AddTraceItem(
            objMethodBase, strElemDetail, intIndentLev, 0, False, venmColor, True, False)

        On Error Resume Next
        Exit Sub

' A failure while reading the element is traced under this method's name, and Resume Next carries
' on after the failing statement; nothing is raised to the caller.
ErrorHandler:
        Dim intErrNo As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If (Me.mobjDiagnostics IsNot Nothing) Then
            If (Me.mobjDiagnostics.IsTraceOn) Then
                Me.mobjDiagnostics.AddTraceItem(
                System.Reflection.MethodBase.GetCurrentMethod(),
                "Error " & CStr(intErrNo) & ": '" & strErrDesc,
                0, 0, False, genmTraceLineColor.enm_Default_Color, True, False)
            End If
        End If

        Resume Next

    End Sub

    ''' <summary>
    ''' Does the same as AddElemTraceItem but names the source by component and procedure strings
    ''' through AddTraceItem_Legacy instead of a MethodBase.
    ''' </summary>
    Public Overloads Sub AddElemTraceItem_Legacy( _
                    ByVal strSourceComponent As String, _
                    ByVal strSourceProcedure As String, _
                    ByVal strLeadDetail As String, _
                    ByVal objElem As IHTMLElement, _
        Optional ByVal intIndentLev As Integer = 0, _
        Optional ByVal venmColor As genmTraceLineColor = genmTraceLineColor.enm_Default_Color)

        On Error GoTo ErrorHandler

        ' Tracing off or no diagnostics object means no element details are built.
        If (Me.mobjDiagnostics Is Nothing) Then Exit Sub
        If (Not Me.mobjDiagnostics.IsTraceOn) Then Exit Sub

        'Note if objElem is not nothing, use the CTargetBrowserHelper.AddElemTraceItem() Method.
        If (objElem Is Nothing) Then
            ' The legacy call takes no separate second indent argument, unlike AddTraceItem.
            Me.mobjDiagnostics.AddTraceItem_Legacy(
                strSourceComponent, strSourceProcedure,
                "objElem Is Nothing -> Exit Function",
                intIndentLev, False, venmColor, True)
            Exit Sub
        End If

        'Note if objElem is not nothing, use the CTargetBrowserHelper.AddElemTraceItem() Method.
        Dim strElemDetail As String = Me.mobjTargetBrowserHelper.GetElemDetailStr(
                    strLeadDetail, objElem)

        'Limit the message.
        strElemDetail = Me.mobjDiagnostics.LimitTraceLength(strElemDetail, 1)

        ' The shortened detail is written under the caller-supplied component and procedure names.
        Me.mobjDiagnostics.AddTraceItem_Legacy(
            strSourceComponent, strSourceProcedure,
            strElemDetail, intIndentLev, False, venmColor, True)

        On Error Resume Next
        Exit Sub

' The error line goes through the MethodBase form of AddTraceItem under this method's name, not
' through the legacy call; Resume Next then carries on after the failing statement.
ErrorHandler:
        Dim intErrNo As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If (Me.mobjDiagnostics IsNot Nothing) Then
            If (Me.mobjDiagnostics.IsTraceOn) Then
                Me.mobjDiagnostics.AddTraceItem(
                System.Reflection.MethodBase.GetCurrentMethod(),
                "Error " & CStr(intErrNo) & ": '" & strErrDesc,
                0, 0, False, genmTraceLineColor.enm_Default_Color, True, False)
            End If
        End If

        Resume Next

    End Sub

#End Region

End Class
