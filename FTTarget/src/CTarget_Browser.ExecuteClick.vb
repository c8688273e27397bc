' Turns one recorded mouse action into input on an HTML element in a browser window. Execute_Click
' first resolves the target element from the passed objElem, from a table-aware highlight lookup
' or from a retry lookup. It then gates the element through SetSLI and SwitchToTargetIEServerTab
' and branches on the action type. Each branch either drives the real mouse at a screen point
' inside the element's parent window, using GetElemsInfo's rectangle and
' mobjTargetHelper.Execute_MouseAction, or fires DOM events on the element directly when the mouse
' is bypassed or the element cannot take focus. Every outcome, including failures, ends in a
' shared exit block that pauses, raises the wait-for-browser event with the action's optional
' timeout and hands back the parent window handle. Errors go to a handler that logs them and
' resumes at the next statement, so an error does not end the method by itself.
Option Strict Off
Option Explicit On

Imports MiraRex.modMain
Imports MiraRex.modExpose
Imports MiraRex.modGlobalDefaults
Imports MiraRex.modConstQuaviTor
Imports FTCollection.modNorrorel
Imports MiraRex.modEngine_Tokens
Imports MiraRex.modGlobal_Tokens
Imports MiraRex.modApplicationPaths
Imports MiraRex.modScriptParagraphs
Imports MiraRex.modVBA
Imports FTWin32.modAPI_GDI
Imports FTWin32.modAPI_Windows
Imports FTWin32.modDesktop
Imports FTCollection.modStrings_Formatting
Imports FTCollection.modCollection_Aux
Imports FTCollection.modEnum_Info
Imports FTEncryption.modEncryption

Partial Public Class CTarget_Browser
    Implements IDisposable          'Changed - 3/27/2013

    ''' <summary>
    ''' Returns True once an element was found, passed SetSLI and the tab switch, and the chosen
    ''' branch ran to its end without jumping out; this includes a left click that the checkbox
    ''' rules decided not to apply. It stays False when objAction is Nothing, the action type is not
    ''' one of the eight mouse types, no element is found, or a branch jumps to ExitFunction.
    ''' hwndFoundTarget is written at exit, and a supplied objElem is used as is with no lookup.
    ''' </summary>
    Public Function Execute_Click(ByRef objAction As FTScriptProject.CAction, _
                                  ByVal venmBringTopMostBehavior As GalvoTra.genmBringTopMostBehavior, _
                                  ByRef hwndFoundTarget As IntPtr, _
                                  Optional ByVal objElem As mshtml.IHTMLElement = Nothing) As Boolean
        '************************************************************************************
        'Description:   This procedure clicks from a specific location of a link in the
        '               specified window.
        '
        'Parameters:    objAction - Click action
        '               hwndFoundTarget - Window handle containing the link.
        '               objElem - Optional Html element to click.
        '
        'Returns:       True on success, False otherwise.
        '
        'Modification history:
        '
        ' Date      Reason
        ' 06/27/14  Added RaiseEvent_WaitUntilBrowserIsReady()
        ' 09/17/14  Pull objElem through subs that need it instead of recalling it
        '************************************************************************************

        Dim hwndElemsParentIE As IntPtr
        ' Hover duration parsed from HOVERTIME; it stays 0 when the translated text is not numeric
        ' and is raised to 1 before it is passed on.
        Dim lngHoverTime As Integer
        ' Click count, repeat interval and down/up interval for SuperClick; each keeps its default
        ' 0 when its property does not translate to a number, and that 0 is passed to
        ' Execute_MouseAction unchanged.
        Dim lngClickCount As Integer
        Dim lngRepeatSpeed As Integer
        Dim lngClickSpeed As Integer
        ' Scratch text reused for each numeric property in turn; it is reassigned before every
        ' read, so one property's text never carries into the next.
        Dim strNumber As String
        Dim objHTMLElem As mshtml.IHTMLElement
        ' Passed to the two table lookups and then to SetSLI; on the RetryGetElement path no
        ' lookup receives it, so SetSLI gets it exactly as initialised here.
        Dim strRetryErrMessage As String = ""      'Added - 02/04/13
        ' Success flag returned at exit; it is set True only after the inner Select finishes, so
        ' any jump to ExitFunction before that point leaves it False.
        Dim blnResult As Boolean
        ' Decides whether the left click is applied at all; only the checkbox rules can turn it
        ' off, and when it is off neither the mouse nor fired events are used.
        Dim blnClickIT As Boolean
        ' Button read from MOUSEBUTTON for SuperClick, MouseDown and MouseUp; the property value
        ' is converted to the enum implicitly, which Option Strict Off allows.
        Dim enmMouseButton As GalvoTra.genmMouseButton
        Dim enmActionType As GalvoTra.genmAction
        ' Screen point handed to Execute_MouseAction, built from the element's screen rectangle
        ' plus either half its size or the action's MouseX/MouseY offset.
        Dim pntMousePos As POINTAPI
        ' Recreated before each GetElemsInfo call, which fills it with the element's screen
        ' coordinates.
        Dim rectScreenElemRect As FTWin32.CRect
        ' The same element seen through IHTMLElement3, the MSHTML interface that offers FireEvent;
        ' the assignment from IHTMLElement is an implicit cast permitted by Option Strict Off.
        Dim objHTMLElemExt As mshtml.IHTMLElement3  'Added - 09/12/16
        ' Supplies every fixed pause in the method: the 1000 ms delay for elements where
        ' IsITISubmitBtn returns True, the 10 ms gaps between fired events and the 400 ms settle
        ' at exit.
        Dim objTimer As FTTimer.CHighPerformanceTimer      'Added - 10/13/16
        ' Filled at exit from the BROWSER_TIMING_TIMEOUT properties and passed to the
        ' wait-for-browser event; both keep False and 0 when the property is absent or false.
        Dim blnUseAddlWait As Boolean      'Added - 11/22/16
        Dim intWaitTimeout As Integer      'Added - 11/22/16
        ' Number and text of the last trapped error, set either in a focus Case Else or in
        ' ErrHandler; they are only traced and kept locally, never returned to the caller.
        Dim intErrNumber As Integer        'Added - 11/28/16
        Dim strErrDescription As String        'Added - 11/28/16
        ' Delay applied before any action on an element for which IsITISubmitBtn returns True.
        Dim intWaitMs As Integer       'Added - 12/03/18

        ' From here a runtime error jumps to ErrHandler, which logs it and resumes at the
        ' following statement. The focus blocks below switch to Resume Next for a moment so they
        ' can read Err.Number themselves, and then restore this handler.
        On Error GoTo ErrHandler

        'Added - 09/12/16 - This variable used to determine if actual click was performed.
        blnResult = False      'Changed - 01/07/17 name change


        'Added - 10/13/16
        objTimer = New FTTimer.CHighPerformanceTimer()

        'Diagnostics code
        If Not mobjDiagnostics Is Nothing Then
            ' Every trace call in this method sits inside these two checks, so with no diagnostics
            ' object or tracing off none of the trace arguments are built and none of the element
            ' attribute reads used only for tracing are made.
            If mobjDiagnostics.IsTraceOn Then

                ' Opens a trace scope for this method at detail level 3; the matching AddTraceExit
                ' is in the exit block that all outcomes reach, so failed runs close the scope as
                ' well.
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 3)

                'Trace out action's Target Elem name, html tag, index & inner text
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                    "Action's Target Elem -> " & _
                                                    "Name:[" & objAction.ElemName & "];" & _
                                                    "TagName:[" & objAction.ElemTagName & "];" & _
                                                    "Type:[" & objAction.ElemType & "];" & _
                                                    "Id:[" & objAction.ElemID & "];" & _
                                                    "Alt:[" & objAction.ElemAlt & "];" & _
                                                    "InnerText:[" & objAction.ElemInnerText & "];" & _
                                                    "Value:[" & objAction.ElemValue & "]", _
                                                    3)

                ' Logs the current thread's COM apartment state next to the action details; the
                ' MSHTML calls that follow, including focus, FireEvent and click, are all made on
                ' this thread.
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, " -> Thread = " & _
                                                System.Threading.Thread.CurrentThread.GetApartmentState.ToString, 3)

                'Added - 3/3/14
                If Not objElem Is Nothing Then
                    ' Logs the caller-supplied element only; when objElem is Nothing the element
                    ' found by the lookups below is not logged at this point.
                    mobjTargetBrowserHelper.LogElemDetails(objElem, System.Reflection.MethodBase.GetCurrentMethod, "Elem to Click", 3)
                End If
            End If
        End If

        'Added - 03/18/16
        'Ensure that we have a valid action.
        If Not objAction Is Nothing Then

            ' Read once and used by both the outer and the inner Select, so the two switches
            ' always agree on which action is being run.
            enmActionType = objAction.ActionType

            ' Only the eight mouse-style actions listed in the first case do anything. Any other
            ' action type skips straight to the exit block with the result False, which still
            ' pauses and waits for the browser.
            Select Case enmActionType

                '*************************
                'click mouse BUTTON DOWN
                'click mouse BUTTON DOWN
                'click mouse BUTTON DOWN
                Case GalvoTra.genmAction.enmAction_Click, _
                GalvoTra.genmAction.enmAction_DoubleClick, _
                GalvoTra.genmAction.enmAction_RightClick, _
                GalvoTra.genmAction.enmAction_SuperClick, _
                GalvoTra.genmAction.enmAction_HoverMouse, _
                GalvoTra.genmAction.enmAction_MouseUp, _
                GalvoTra.genmAction.enmAction_MouseDown, _
                GalvoTra.genmAction.enmAction_MoveMouse

                    'Added optional objElem param - 9/16/14

                    'Added - 3/25/13 - this allows the Clicks to work when the Target is within a table and is treated as a table element
                    If Not objElem Is Nothing Then
                        ' A caller-supplied element skips every lookup, so TreatAsTable and the
                        ' retry logic apply only when objElem is Nothing.
                        objHTMLElem = objElem      'Added - 9/16/14
                    Else
                        ' Table-treated targets avoid RetryGetElement: a TD, TH or TABLE tag is
                        ' resolved directly through FindTargetHighlight, while any other tag is
                        ' searched for inside the highlighted cell. Both calls also receive
                        ' strRetryErrMessage, which is then handed to SetSLI.
                        If objAction.TreatAsTable = True Then
                            If objAction.ElemTagName = "TD" Or _
                                objAction.ElemTagName = "TH" Or _
                                objAction.ElemTagName = "TABLE" Then
                                objHTMLElem = FindTargetHighlight(objAction, True, strRetryErrMessage)      'Changed - 02/04/13
                            Else
                                objHTMLElem = FindTargetElemInHighlightedCell(objAction, True, strRetryErrMessage)      'Changed - 02/04/13
                            End If
                        Else
                            'Changed - 02/04/13
                            objHTMLElem = RetryGetElement(objAction, True)      'Changed - 02/04/13
                        End If
                    End If
                    'End code add.

                    If SetSLI(objHTMLElem, strRetryErrMessage) = False Then Exit Select       'Changed - 02/04/13

                    ' A Nothing element ends the work here with the result False; SetSLI has
                    ' already been called with it and the retry message by this point.
                    If Not objHTMLElem Is Nothing Then

                        '****
                        'Added - 09/12/16
                        objHTMLElemExt = objHTMLElem

                        ' A False return from SwitchToTargetIEServerTab abandons the action before
                        ' any focus, event or mouse input is sent, leaving the result False.
                        If SwitchToTargetIEServerTab(objHTMLElem) = False Then
                            Exit Select
                        End If

                        '****
                        'For ITI submit btn which causes WB event handlers to fire on invisible conf page
                        If IsITISubmitBtn(objHTMLElem) = True Then
                            ' This delay runs before the action-specific branch, so it applies to
                            ' every one of the eight actions on such an element, not only to
                            ' clicks, and it is added to the other pauses further down.
                            intWaitMs = 1000
                            If Not mobjDiagnostics Is Nothing Then
                                If mobjDiagnostics.IsTraceOn Then
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                        "Target Elem is an ITI Submit Button -> Apply Delay(" & _
                                        intWaitMs & "ms) before applying the Click", _
                                        3)
                                End If
                            End If

                            'Changed - 09/16/17
                            objTimer.Pause(intWaitMs)
                        End If

                        ' Inside this block the leading-dot references, such as .ExtProp, refer to
                        ' objAction.
                        With objAction

                            ' Each case reads its own extended properties, tries focus and then
                            ' either uses the real mouse or falls back to fired events. A case
                            ' that reaches its end falls out to the line that sets the result
                            ' True, while an early GoTo ExitFunction leaves it False.
                            Select Case enmActionType

                                '*************************
                                'click BUTTON DOWN
                                'click BUTTON DOWN
                                'click BUTTON DOWN
                                Case GalvoTra.genmAction.enmAction_Click

                                    'Diagnostics code
                                    If Not mobjDiagnostics Is Nothing Then
                                        If mobjDiagnostics.IsTraceOn Then
                                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "enmAction_Click -> Execute 'Left Mouse Click' on Browser Target")
                                        End If
                                    End If

                                    ' Defaults to applying the click. Only a live checkbox whose
                                    ' action has ISCHECKBOX set to True and a CLICKTYPE of check
                                    ' or uncheck can turn it off.
                                    blnClickIT = True

                                    '09.24.08 - Added code to bypass the mouse depending on the target checkmark setting for checkboxes.
                                    If mobjTargetBrowserHelper.GetHTMLElemType(objHTMLElem) = GalvoTra.genmHtmlElemType.enmHTMLCheckBoxElem Then      'Changed - 9/16/14
                                        ' The checkbox rules need both the live element type to be
                                        ' a checkbox and the action to carry ISCHECKBOX. A missing
                                        ' property, or one that converts to False, leaves the
                                        ' click on, so a plain toggling click follows.
                                        If .ExtProp.PropertyExists("ISCHECKBOX") Then
                                            If CBool(.ExtProp.Value("ISCHECKBOX")) = True Then

                                                If Not mobjDiagnostics Is Nothing Then
                                                    If mobjDiagnostics.IsTraceOn Then
                                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Target is a CHECKBOX > Checkstate BEFORE the Click > " & _
                                                                        mobjTargetBrowserHelper.GetElemAttribute(objHTMLElem, GalvoTra.genmElemAttribute.enmElemAttribute_Checked))
                                                    End If
                                                End If

                                                ' Examples: CLICKTYPE check on an unchecked box
                                                ' clicks, and on a checked box it skips. Uncheck is
                                                ' the reverse, and toggle always clicks. Any other
                                                ' CLICKTYPE value matches no case and leaves
                                                ' blnClickIT at its default True.
                                                Select Case CType(.ExtProp.Value("CLICKTYPE"), GalvoTra.genmClickActionClickType)
                                                    Case GalvoTra.genmClickActionClickType.enmClickType_ToggleOption
                                                        'By default apply the click to toggle the checkbox
                                                        If Not mobjDiagnostics Is Nothing Then
                                                            If mobjDiagnostics.IsTraceOn Then
                                                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Checkbox Option > TOGGLE > " & CStr(Not CBool(mobjTargetBrowserHelper.GetElemAttribute(objHTMLElem, GalvoTra.genmElemAttribute.enmElemAttribute_Checked))))
                                                            End If
                                                        End If
                                                        blnClickIT = True
                                                    Case GalvoTra.genmClickActionClickType.enmClickCheckbox
                                                        'Apply the click only if the checkbox is currently unchecked
                                                        If CBool(mobjTargetBrowserHelper.GetElemAttribute(objHTMLElem, GalvoTra.genmElemAttribute.enmElemAttribute_Checked)) = False Then
                                                            blnClickIT = True
                                                            If Not mobjDiagnostics Is Nothing Then
                                                                If mobjDiagnostics.IsTraceOn Then
                                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Checkbox Option > CHECK > Apply Click")
                                                                End If
                                                            End If
                                                        Else
                                                            blnClickIT = False
                                                            If Not mobjDiagnostics Is Nothing Then
                                                                If mobjDiagnostics.IsTraceOn Then
                                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Checkbox Option > CHECK > ALREADY checked > Do NOT Apply Click")
                                                                End If
                                                            End If
                                                        End If
                                                    Case GalvoTra.genmClickActionClickType.enmClickUncheckCheckbox
                                                        'Apply the click only if the checkbox is currently checked
                                                        If CBool(mobjTargetBrowserHelper.GetElemAttribute(objHTMLElem, GalvoTra.genmElemAttribute.enmElemAttribute_Checked)) = True Then
                                                            blnClickIT = True
                                                            If Not mobjDiagnostics Is Nothing Then
                                                                If mobjDiagnostics.IsTraceOn Then
                                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Checkbox Option > UNcheck > Apply Click")
                                                                End If
                                                            End If
                                                        Else
                                                            blnClickIT = False
                                                            If Not mobjDiagnostics Is Nothing Then
                                                                If mobjDiagnostics.IsTraceOn Then
                                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Checkbox Option > UNcheck > ALREADY unchecked > Do NOT Apply Click")
                                                                End If
                                                            End If
                                                        End If
                                                End Select
                                            End If
                                        End If
                                    End If


                                    '*************************************
                                    'Execute Alternate BYPASS MOUSE check

                                    'Changed (from BEFORE CLICK mouse check) - 06/23/09
                                    If blnClickIT = True Then

                                        'Added to support ignore mouse for Click action
                                        If CBool(.ExtProp.Value("BYPASSMOUSE")) = True Then

                                            'Diagnostics code
                                            If Not mobjDiagnostics Is Nothing Then
                                                ' Bypass mode never moves the real cursor. It sends
                                                ' mousedown, mouseup and click through the DOM, so
                                                ' it needs no screen rectangle, no window handle and
                                                ' no unlocked workstation, and hwndFoundTarget comes
                                                ' back as IntPtr.Zero for this path.
                                                If mobjDiagnostics.IsTraceOn Then
                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Bypass Mouse -> BEFORE calling IHTMLElement.Focus()")
                                                End If
                                            End If

                                            ' Even in bypass mode focus is tried only for the two
                                            ' bring-forward behaviours, and with any other
                                            ' behaviour the events reach an element without focus.
                                            ' An error from focus here is not caught locally: it
                                            ' goes to ErrHandler, which logs it and carries on
                                            ' with the event firing.
                                            If venmBringTopMostBehavior = GalvoTra.genmBringTopMostBehavior.enmBringScriptAppForwardAfterLaunch Or _
                                                            venmBringTopMostBehavior = GalvoTra.genmBringTopMostBehavior.enmBringTargetAppTopMostBeforeAction Then
                                                ' IHTMLElement2 is the MSHTML interface that carries
                                                ' focus(); the cast to it relies on the implicit
                                                ' conversion allowed by Option Strict Off.
                                                CType(objHTMLElem, mshtml.IHTMLElement2).focus()
                                            End If

                                            'Diagnostics code
                                            If Not mobjDiagnostics Is Nothing Then
                                                If mobjDiagnostics.IsTraceOn Then
                                                    'Changed - 10/18/16
                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Bypass Mouse -> AFTER calling IHTMLElement.Focus()")
                                                End If
                                            End If

                                            '******************************
                                            'Trigger OnMouse & Click Events Manually
                                            'Only performing one down/up in order to avoid OnClick handler firing twice on page.

                                            If Not mobjDiagnostics Is Nothing Then
                                                If mobjDiagnostics.IsTraceOn Then
                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Bypass Mouse -> BEFORE triggering OnMouseDown, OnMouseUp, OnClick Events.")
                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Pause 10ms BEFORE Firing Event -> OnMouseDown")
                                                End If
                                            End If

                                            'Add 10ms delay between firing events to allow enough time for '.focus()' to occur and for event to process.
                                            objTimer.Pause(10)

                                            'Changed - 10/13/16
                                            If Not mobjDiagnostics Is Nothing Then
                                                If mobjDiagnostics.IsTraceOn Then
                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "BEFORE MANUALLY Firing Event -> OnMouseDown")
                                                End If
                                            End If

                                            'onmousedown
                                            objHTMLElemExt.FireEvent("onmousedown", System.Reflection.Missing.Value)

                                            'Changed - 10/13/16
                                            If Not mobjDiagnostics Is Nothing Then
                                                If mobjDiagnostics.IsTraceOn Then
                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "AFTER MANUALLY Firing Event -> OnMouseDown")
                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Pause 10ms BEFORE Firing Event -> OnMouseUp")
                                                End If
                                            End If

                                            ' Pumps pending window messages so the page's handlers
                                            ' for the mousedown just fired can run before mouseup
                                            ' is sent; the 10 ms pause after it gives the focus
                                            ' change and those handlers time to finish.
                                            Application.DoEvents()

                                            'Add 10ms delay between firing events to allow enough time for '.focus()' to occur and for event to process.
                                            objTimer.Pause(10)

                                            'Changed - 10/13/16
                                            If Not mobjDiagnostics Is Nothing Then
                                                If mobjDiagnostics.IsTraceOn Then
                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "BEFORE MANUALLY Firing Event -> OnMouseUp")
                                                End If
                                            End If

                                            'onmouseup
                                            objHTMLElemExt.FireEvent("onmouseup", System.Reflection.Missing.Value)

                                            'Changed - 10/13/16
                                            If Not mobjDiagnostics Is Nothing Then
                                                If mobjDiagnostics.IsTraceOn Then
                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "AFTER MANUALLY Firing Event > OnMouseUp")
                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Pause 10ms BEFORE Calling -> objHTMLElem.Click")
                                                End If
                                            End If

                                            ' Same message pump after mouseup, so the element has
                                            ' processed a complete down/up pair before click() is
                                            ' called.
                                            Application.DoEvents()

                                            'Add 10ms delay between firing events to allow enough time for '.focus()' to occur and for event to process.
                                            objTimer.Pause(10)

                                            '***************************************
                                            'For an ITI Submit btn, force garbage collection before the click.
                                            If IsITISubmitBtn(objHTMLElem) = True Then     'Added - 12/03/18
                                                If Not mobjDiagnostics Is Nothing Then
                                                    If mobjDiagnostics.IsTraceOn Then
                                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Bef objHTMLElem.Click" & _
                                                                                    " -> Call -> GC.Collect")
                                                    End If
                                                End If

                                                ' A full collection followed by waiting for
                                                ' finalizers runs finalization for unreachable
                                                ' objects, including released COM wrappers, just
                                                ' before the click. The same step precedes the click
                                                ' or the mouse action in both other left-click
                                                ' paths, but not in the right-click or other action
                                                ' paths.
                                                GC.Collect()

                                                If Not mobjDiagnostics Is Nothing Then
                                                    If mobjDiagnostics.IsTraceOn Then
                                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Bef Call" & _
                                                                                    " -> GC.WaitForPendingFinalizers")
                                                    End If
                                                End If

                                                ' Blocks this thread until the finalizer queue has
                                                ' been processed, so no finalizer from the
                                                ' collection above is still running when the click
                                                ' is sent.
                                                GC.WaitForPendingFinalizers()

                                                If Not mobjDiagnostics Is Nothing Then
                                                    If mobjDiagnostics.IsTraceOn Then
                                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Aft Call" & _
                                                                                    " -> GC.WaitForPendingFinalizers")
                                                    End If
                                                End If
                                            End If
                                            'End code add.

                                            'Changed - 9/28/16
                                            If Not mobjDiagnostics Is Nothing Then
                                                If mobjDiagnostics.IsTraceOn Then
                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "BEFORE Triggering OnClick event via 'Click' Method.")
                                                End If
                                            End If

                                            ' click() raises onclick and runs the element's
                                            ' default action, such as following a link or
                                            ' submitting a form. onmousedown and onmouseup were
                                            ' fired explicitly above because click() does not
                                            ' raise them.
                                            objHTMLElem.click()

                                            'Changed - 9/28/16
                                            If Not mobjDiagnostics Is Nothing Then
                                                If mobjDiagnostics.IsTraceOn Then
                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "AFTER Triggering OnClick event via 'Click' Method.")
                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "BEFORE calling 'DoEvents'")
                                                End If
                                            End If

                                            ' Lets the page process the click and whatever it
                                            ' starts before the exit block begins its 400 ms pause
                                            ' and the wait for the browser.
                                            Application.DoEvents()

                                            'Diagnostics code
                                            If Not mobjDiagnostics Is Nothing Then
                                                If mobjDiagnostics.IsTraceOn Then
                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Bypass Mouse > AFTER triggering OnMouseDown, OnMouseUp, OnClick Events.")
                                                End If
                                            End If

                                        Else
                                            'Ensure the workstation is unlocked before executing the Click code.       'Added - 12/14/13
                                            If mobjFTWin32.IsWorkstationUnlocked = False Then
                                                ' SetSLI receives no element, only a message naming
                                                ' the action, and the method returns False without
                                                ' touching focus or the mouse. This lock check
                                                ' guards only the left click's mouse path; the other
                                                ' actions do not check it.
                                                SetSLI(Nothing, "The '" & mobjActionDefs.RetrieveActionNameFromActionType(enmActionType) & "' Action failed because the workstation is locked.")
                                                GoTo ExitFunction
                                            End If

                                            'Diagnostics code
                                            If Not mobjDiagnostics Is Nothing Then
                                                If mobjDiagnostics.IsTraceOn Then
                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Use Mouse > BEFORE calling IHTMLElement.Focus()")
                                                End If
                                            End If

                                            '.focus() raises an error for invisible elements.
                                            On Error Resume Next
                                            ' Focus is tried only for the two bring-forward
                                            ' behaviours, with Resume Next active, so a failing
                                            ' focus() is examined through Err.Number just below
                                            ' instead of reaching ErrHandler.
                                            If venmBringTopMostBehavior = GalvoTra.genmBringTopMostBehavior.enmBringScriptAppForwardAfterLaunch Or _
                                                            venmBringTopMostBehavior = GalvoTra.genmBringTopMostBehavior.enmBringTargetAppTopMostBeforeAction Then
                                                CType(objHTMLElem, mshtml.IHTMLElement2).focus()
                                            End If

                                            ' Three outcomes. 2110 is treated as an invisible
                                            ' element and answered with fired events. 0 is a
                                            ' successful focus and uses the real mouse. Anything
                                            ' else records the error and leaves with False.
                                            Select Case Err.Number

                                                Case 2110

                                                    'Diagnostics code
                                                    If Not mobjDiagnostics Is Nothing Then
                                                        If mobjDiagnostics.IsTraceOn Then
                                                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The Target Element is INVISIBLE.")
                                                        End If
                                                    End If

                                                    ' Clearing the error and restoring the handler
                                                    ' before the fallback means errors from FireEvent or
                                                    ' click() are logged through ErrHandler instead of
                                                    ' being skipped silently under Resume Next.
                                                    Err.Clear()
                                                    On Error GoTo ErrHandler

                                                    'Diagnostics code
                                                    If Not mobjDiagnostics Is Nothing Then
                                                        If mobjDiagnostics.IsTraceOn Then
                                                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Err.Number = 2110 - Target is INVISIBLE > BEFORE using ALTERNATE method to trigger the CLICK .. NOT the Mouse.")
                                                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Pause 10ms BEFORE Firing Event -> OnMouseDown")
                                                        End If
                                                    End If

                                                    ' The invisible-element fallback repeats bypass mode
                                                    ' step for step, with the same 10 ms pauses, message
                                                    ' pumps and collection for IsITISubmitBtn elements.
                                                    ' The only difference is that focus has already been
                                                    ' tried and has failed.
                                                    objTimer.Pause(10)

                                                    'Changed - 9/28/16
                                                    If Not mobjDiagnostics Is Nothing Then
                                                        If mobjDiagnostics.IsTraceOn Then
                                                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "BEFORE MANUALLY Firing Event > OnMouseDown")
                                                        End If
                                                    End If

                                                    'onmousedown
                                                    objHTMLElemExt.FireEvent("onmousedown", System.Reflection.Missing.Value)

                                                    'Changed - 9/28/16
                                                    If Not mobjDiagnostics Is Nothing Then
                                                        If mobjDiagnostics.IsTraceOn Then
                                                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "AFTER MANUALLY Firing Event > OnMouseDown")
                                                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Pause 10ms BEFORE Firing Event -> OnMouseUp")
                                                        End If
                                                    End If

                                                    Application.DoEvents()

                                                    objTimer.Pause(10)

                                                    'Changed - 9/28/16
                                                    If Not mobjDiagnostics Is Nothing Then
                                                        If mobjDiagnostics.IsTraceOn Then
                                                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "BEFORE MANUALLY Firing Event > OnMouseUp")
                                                        End If
                                                    End If

                                                    'onmouseup
                                                    objHTMLElemExt.FireEvent("onmouseup", System.Reflection.Missing.Value)

                                                    'Changed - 9/28/16
                                                    If Not mobjDiagnostics Is Nothing Then
                                                        If mobjDiagnostics.IsTraceOn Then
                                                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "AFTER MANUALLY Firing Event > OnMouseUp")
                                                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Pause 10ms BEFORE Calling -> objHTMLElem.Click")
                                                        End If
                                                    End If

                                                    Application.DoEvents()

                                                    objTimer.Pause(10)

                                                    'For an ITI Submit btn, force garbage collection before the click.
                                                    If IsITISubmitBtn(objHTMLElem) = True Then
                                                        If Not mobjDiagnostics Is Nothing Then
                                                            If mobjDiagnostics.IsTraceOn Then
                                                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Bef objHTMLElem.Click" & _
                                                                                            " -> Call -> GC.Collect")
                                                            End If
                                                        End If

                                                        ' Same collect-and-wait step as in bypass mode,
                                                        ' placed directly before the click on the invisible
                                                        ' element.
                                                        GC.Collect()

                                                        If Not mobjDiagnostics Is Nothing Then
                                                            If mobjDiagnostics.IsTraceOn Then
                                                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Bef Call" & _
                                                                                            " -> GC.WaitForPendingFinalizers")
                                                            End If
                                                        End If

                                                        GC.WaitForPendingFinalizers()

                                                        If Not mobjDiagnostics Is Nothing Then
                                                            If mobjDiagnostics.IsTraceOn Then
                                                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Aft Call" & _
                                                                                            " -> GC.WaitForPendingFinalizers")
                                                            End If
                                                        End If
                                                    End If

                                                    'Changed - 9/28/16
                                                    If Not mobjDiagnostics Is Nothing Then
                                                        If mobjDiagnostics.IsTraceOn Then
                                                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "BEFORE Triggering OnClick event via 'Click' Method.")
                                                        End If
                                                    End If

                                                    ' Fires onclick and the default action on the
                                                    ' invisible element. No real mouse input is sent, so
                                                    ' hwndElemsParentIE is never filled and
                                                    ' hwndFoundTarget stays IntPtr.Zero for this path.
                                                    objHTMLElem.click()

                                                    'Changed - 9/28/16
                                                    If Not mobjDiagnostics Is Nothing Then
                                                        If mobjDiagnostics.IsTraceOn Then
                                                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "AFTER Triggering OnClick event via 'Click' Method.")
                                                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "BEFORE calling 'DoEvents'")
                                                        End If
                                                    End If

                                                    Application.DoEvents()

                                                    'Diagnostics code
                                                    If Not mobjDiagnostics Is Nothing Then
                                                        If mobjDiagnostics.IsTraceOn Then
                                                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Err.Number = 2110 - Target is INVISIBLE > AFTER using ALTERNATE method to trigger the CLICK .. NOT the Mouse.")
                                                        End If
                                                    End If

                                                Case 0
                                                    ' Focus succeeded or was not attempted, so the
                                                    ' normal handler is restored before the mouse path
                                                    ' and any error from here on goes to ErrHandler.
                                                    On Error GoTo ErrHandler

                                                    'Diagnostics code
                                                    If Not mobjDiagnostics Is Nothing Then
                                                        If mobjDiagnostics.IsTraceOn Then
                                                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The Target Element is VISIBLE. Use the Mouse Buffer to CLICK the Target Element.")

                                                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Retrieve Target Element's: <1> Parent IE Window Handle <2> Screen Rect")
                                                        End If
                                                    End If

                                                    ' A new rectangle for each call. GetElemsInfo fills
                                                    ' it with screen coordinates and writes the parent
                                                    ' window handle into hwndElemsParentIE, which is
                                                    ' also the value handed back through hwndFoundTarget
                                                    ' at exit.
                                                    rectScreenElemRect = New FTWin32.CRect()

                                                    'Get the handle to the target Elements parent IE window.
                                                    Call GetElemsInfo(objHTMLElem, True, hwndElemsParentIE, True, rectScreenElemRect, False)

                                                    'Ensure we have a valid window handle.
                                                    If hwndElemsParentIE = IntPtr.Zero Then
                                                        'Diagnostics code
                                                        If Not mobjDiagnostics Is Nothing Then
                                                            If mobjDiagnostics.IsTraceOn Then
                                                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "FAILED to obtain hwndElemsParentIE -> Abort -> Return False!")
                                                            End If
                                                        End If

                                                        ' No mouse input is sent without a parent window, so
                                                        ' a zero handle ends the action with False and
                                                        ' hwndFoundTarget is returned as IntPtr.Zero.
                                                        GoTo ExitFunction
                                                    End If

                                                    ' Which formula applies depends only on what
                                                    ' CompareVersion returns for this action. Click,
                                                    ' RightClick and DoubleClick make this choice, while
                                                    ' SuperClick, HoverMouse, MouseDown, MouseUp and
                                                    ' MoveMouse always use the offset form.
                                                    With pntMousePos
                                                        '***************************
                                                        'Get target mouse position
                                                        'Newer actions click from the middle, older ones from the recorded spot.
                                                        If objAction.CompareVersion(GalvoTra.genmActionVersion.ActionVersion_1, 4, 7, 0) Then
                                                            ' Centre point: with Left 100, Top 50, Width 80 and
                                                            ' Height 20 the click lands at (140, 60). The /
                                                            ' operator gives a floating-point result, which is
                                                            ' converted implicitly when stored in the point.
                                                            .X = rectScreenElemRect.Left + (rectScreenElemRect.Width / 2)
                                                            .Y = rectScreenElemRect.Top + (rectScreenElemRect.Height / 2)
                                                        Else
                                                            ' Offset point: with Left 100, Top 50, MouseX 12 and
                                                            ' MouseY 8 the click lands at (112, 58), keeping the
                                                            ' same offset from the element's top-left corner
                                                            ' wherever the element now sits on screen.
                                                            .X = rectScreenElemRect.Left + objAction.MouseX       'Changed - 03/20/13
                                                            .Y = rectScreenElemRect.Top + objAction.MouseY
                                                        End If

                                                        'Diagnostics code
                                                        If Not mobjDiagnostics Is Nothing Then
                                                            If mobjDiagnostics.IsTraceOn Then
                                                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Action Version=" & objAction.Version & "." & objAction.VersionMinor & "." & objAction.VersionRevision)

                                                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "pntElemMousePos(X,Y)=(" & .X & "," & .Y & ")")
                                                            End If
                                                        End If

                                                    End With

                                                    'For an ITI Submit btn, force garbage collection before the mouse action.
                                                    If IsITISubmitBtn(objHTMLElem) = True Then
                                                        If Not mobjDiagnostics Is Nothing Then
                                                            If mobjDiagnostics.IsTraceOn Then
                                                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Bef Execute_MouseAction" & _
                                                                                            " -> Call -> GC.Collect")
                                                            End If
                                                        End If

                                                        ' The collection runs after the point is known and
                                                        ' right before Execute_MouseAction, so the only work
                                                        ' left between it and the real click is that call.
                                                        GC.Collect()

                                                        If Not mobjDiagnostics Is Nothing Then
                                                            If mobjDiagnostics.IsTraceOn Then
                                                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Bef Call" & _
                                                                                            " -> GC.WaitForPendingFinalizers")
                                                            End If
                                                        End If

                                                        GC.WaitForPendingFinalizers()

                                                        If Not mobjDiagnostics Is Nothing Then
                                                            If mobjDiagnostics.IsTraceOn Then
                                                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Aft Call" & _
                                                                                            " -> GC.WaitForPendingFinalizers")
                                                            End If
                                                        End If
                                                    End If

                                                    'Call function to execute CLICK at location
                                                    Call mobjTargetHelper.Execute_MouseAction(hwndElemsParentIE, _
                                                                                                pntMousePos.X, _
                                                                                                pntMousePos.Y, _
                                                                                                GalvoTra.genmClickType.enmMouseClick, _
                                                                                                venmBringTopMostBehavior)

                                                ' A focus error other than 2110 is kept in
                                                ' intErrNumber and strErrDescription and the action
                                                ' ends with False. Resume Next is still active at
                                                ' the jump, and the exit block sets it again anyway.
                                                Case Else
                                                    If Not mobjDiagnostics Is Nothing Then
                                                        If mobjDiagnostics.IsTraceOn Then
                                                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                                        "Error " & Err.Number & " [" & Err.Description & "] occurred in '" & System.Reflection.MethodBase.GetCurrentMethod.ToString & "'.", _
                                                                                        0, , False, , True)
                                                        End If
                                                    End If
                                                    intErrNumber = Err.Number      'Added - 11/28/16
                                                    strErrDescription = Err.Description        'Added - 11/28/16
                                                    GoTo ExitFunction      'Changed - 11/28/16

                                            End Select

                                        End If          'End Bypass Mouse check.
                                    End If              'End Check for Execute click -- blnClickIt = True

                                    ' Traces the checkbox state after the click so it can be
                                    ' compared with the value traced before the checkbox rules;
                                    ' the attribute is read only when tracing is on.
                                    If Not mobjDiagnostics Is Nothing Then
                                        If mobjDiagnostics.IsTraceOn Then
                                            'Added - 3/29/13
                                            If mobjTargetBrowserHelper.GetHTMLElemType(objHTMLElem) = GalvoTra.genmHtmlElemType.enmHTMLCheckBoxElem Then
                                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                              "Target is a CHECKBOX > Checkstate AFTER the Click (which may or may NOT have been applied) > " & _
                                                                              mobjTargetBrowserHelper.GetElemAttribute(objHTMLElem, GalvoTra.genmElemAttribute.enmElemAttribute_Checked))
                                            End If
                                        End If
                                    End If


                                    '*************************
                                    'RIGHT click
                                Case GalvoTra.genmAction.enmAction_RightClick

                                    'Diagnostics code
                                    If Not mobjDiagnostics Is Nothing Then
                                        If mobjDiagnostics.IsTraceOn Then
                                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "enmAction_RightClick -> Execute 'Right Mouse Click' on Browser Target")
                                        End If
                                    End If

                                    'Diagnostics code
                                    If Not mobjDiagnostics Is Nothing Then
                                        If mobjDiagnostics.IsTraceOn Then
                                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Use Mouse > BEFORE calling IHTMLElement.Focus()")
                                        End If
                                    End If

                                    '.focus() raises an error for invisible elements.
                                    On Error Resume Next
                                    If venmBringTopMostBehavior = GalvoTra.genmBringTopMostBehavior.enmBringScriptAppForwardAfterLaunch Or _
                                                    venmBringTopMostBehavior = GalvoTra.genmBringTopMostBehavior.enmBringTargetAppTopMostBeforeAction Then
                                        CType(objHTMLElem, mshtml.IHTMLElement2).focus()
                                    End If

                                    ' Same focus-driven three-way choice as the left click, but
                                    ' the right click has no bypass-mouse option, no checkbox
                                    ' rules and no locked-workstation check.
                                    Select Case Err.Number

                                        ' On an invisible element the fallback fires
                                        ' mousedown, mouseup and contextmenu; click() is not
                                        ' called, so no onclick or default action runs.
                                        ' Unlike the left Click path there are no
                                        ' 10 ms pauses and no ITI garbage collection here.
                                        Case 2110

                                            'Diagnostics code
                                            If Not mobjDiagnostics Is Nothing Then
                                                If mobjDiagnostics.IsTraceOn Then
                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The Target Element is INVISIBLE.")
                                                End If
                                            End If

                                            ' As in the left-click fallback, the handler is
                                            ' restored first so that errors from the fired events
                                            ' are logged rather than skipped.
                                            Err.Clear()
                                            On Error GoTo ErrHandler

                                            'Diagnostics code
                                            If Not mobjDiagnostics Is Nothing Then
                                                If mobjDiagnostics.IsTraceOn Then
                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Err.Number = 2110 - Target is INVISIBLE > BEFORE using ALTERNATE method to trigger the CLICK .. NOT the Mouse.")
                                                End If
                                            End If

                                            'Changed - 9/28/16
                                            If Not mobjDiagnostics Is Nothing Then
                                                If mobjDiagnostics.IsTraceOn Then
                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "BEFORE MANUALLY Firing Event > OnMouseDown")
                                                End If
                                            End If

                                            'onmousedown
                                            objHTMLElemExt.FireEvent("onmousedown", System.Reflection.Missing.Value)

                                            'Changed - 9/28/16
                                            If Not mobjDiagnostics Is Nothing Then
                                                If mobjDiagnostics.IsTraceOn Then
                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "AFTER MANUALLY Firing Event > OnMouseDown")
                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "BEFORE calling 'DoEvents'")
                                                End If
                                            End If

                                            Application.DoEvents()

                                            'Changed - 9/28/16
                                            If Not mobjDiagnostics Is Nothing Then
                                                If mobjDiagnostics.IsTraceOn Then
                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "BEFORE MANUALLY Firing Event > OnMouseUp")
                                                End If
                                            End If

                                            'onmouseup
                                            objHTMLElemExt.FireEvent("onmouseup", System.Reflection.Missing.Value)

                                            'Changed - 9/28/16
                                            If Not mobjDiagnostics Is Nothing Then
                                                If mobjDiagnostics.IsTraceOn Then
                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "AFTER MANUALLY Firing Event > OnMouseUp")
                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "BEFORE calling 'DoEvents'")
                                                End If
                                            End If

                                            Application.DoEvents()

                                            'Changed - 9/28/16
                                            If Not mobjDiagnostics Is Nothing Then
                                                If mobjDiagnostics.IsTraceOn Then
                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "BEFORE Triggering OnClick event via 'Click' Method.")
                                                End If
                                            End If

                                            ' Raises oncontextmenu, the event a right click
                                            ' gives, without onclick or the default action.
                                            objHTMLElemExt.FireEvent("oncontextmenu", System.Reflection.Missing.Value)

                                            'Changed - 9/28/16
                                            If Not mobjDiagnostics Is Nothing Then
                                                If mobjDiagnostics.IsTraceOn Then
                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "AFTER Triggering OnClick event via 'Click' Method.")
                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "BEFORE calling 'DoEvents'")
                                                End If
                                            End If

                                            Application.DoEvents()

                                            'Diagnostics code
                                            If Not mobjDiagnostics Is Nothing Then
                                                If mobjDiagnostics.IsTraceOn Then
                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Err.Number = 2110 - Target is INVISIBLE > AFTER using ALTERNATE method to trigger the CLICK .. NOT the Mouse.")
                                                End If
                                            End If

                                        ' Visible element: the real right button is used at a
                                        ' point computed exactly as for the left click.
                                        Case 0
                                            On Error GoTo ErrHandler

                                            'Diagnostics code
                                            If Not mobjDiagnostics Is Nothing Then
                                                If mobjDiagnostics.IsTraceOn Then
                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The Target Element is VISIBLE. Use the Mouse Buffer to CLICK the Target Element.")

                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Retrieve Target Element's: <1> Parent IE Window Handle <2> Screen Rect")
                                                End If
                                            End If

                                            rectScreenElemRect = New FTWin32.CRect()

                                            'Get the handle to the target Elements parent IE window.
                                            Call GetElemsInfo(objHTMLElem, True, hwndElemsParentIE, True, rectScreenElemRect, False)

                                            'Ensure we have a valid window handle.
                                            If hwndElemsParentIE = IntPtr.Zero Then
                                                'Diagnostics code
                                                If Not mobjDiagnostics Is Nothing Then
                                                    If mobjDiagnostics.IsTraceOn Then
                                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "FAILED to obtain hwndElemsParentIE -> Abort -> Return False!")
                                                    End If
                                                End If

                                                GoTo ExitFunction
                                            End If

                                            ' Point chosen by the same rule as the left click: the
                                            ' element's centre or the recorded offset, depending
                                            ' only on CompareVersion.
                                            With pntMousePos
                                                '***************************
                                                'Get target mouse position
                                                If objAction.CompareVersion(GalvoTra.genmActionVersion.ActionVersion_1, 4, 7, 0) Then
                                                    .X = rectScreenElemRect.Left + (rectScreenElemRect.Width / 2)
                                                    .Y = rectScreenElemRect.Top + (rectScreenElemRect.Height / 2)
                                                Else
                                                    .X = rectScreenElemRect.Left + objAction.MouseX
                                                    .Y = rectScreenElemRect.Top + objAction.MouseY
                                                End If

                                                'Diagnostics code
                                                If Not mobjDiagnostics Is Nothing Then
                                                    If mobjDiagnostics.IsTraceOn Then
                                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Action Version=" & objAction.Version & "." & objAction.VersionMinor & "." & objAction.VersionRevision)

                                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "pntElemMousePos(X,Y)=(" & .X & "," & .Y & ")")
                                                    End If
                                                End If

                                            End With

                                            'Call function to execute RIGHT CLICK at location
                                            Call mobjTargetHelper.Execute_MouseAction(hwndElemsParentIE, _
                                                                                        pntMousePos.X, _
                                                                                        pntMousePos.Y, _
                                                                                        GalvoTra.genmClickType.enmMouseRightClick, _
                                                                                        venmBringTopMostBehavior)

                                        ' An unexpected focus error ends the right click with
                                        ' False and keeps the error details for the trace.
                                        Case Else
                                            If Not mobjDiagnostics Is Nothing Then
                                                If mobjDiagnostics.IsTraceOn Then
                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                                "Error " & Err.Number & " [" & Err.Description & "] occurred in '" & System.Reflection.MethodBase.GetCurrentMethod.ToString & "'.", _
                                                                                0, , False, , True)
                                                End If
                                            End If
                                            intErrNumber = Err.Number
                                            strErrDescription = Err.Description
                                            GoTo ExitFunction

                                    End Select

                                    ' The checkbox state is traced after a right click too,
                                    ' although this path never applies the checkbox rules, so the
                                    ' value shows only what the right click itself changed.
                                    If Not mobjDiagnostics Is Nothing Then
                                        If mobjDiagnostics.IsTraceOn Then
                                            If mobjTargetBrowserHelper.GetHTMLElemType(objHTMLElem) = GalvoTra.genmHtmlElemType.enmHTMLCheckBoxElem Then
                                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                              "Target is a CHECKBOX > Checkstate AFTER the Click (which may or may NOT have been applied) > " & _
                                                                              mobjTargetBrowserHelper.GetElemAttribute(objHTMLElem, GalvoTra.genmElemAttribute.enmElemAttribute_Checked))
                                            End If
                                        End If
                                    End If


                                    'Added - 03/22/13
                                Case GalvoTra.genmAction.enmAction_SuperClick
                                    'Clicks with user specified optional attributes for Mouse Button, Click Count, repeat/click speeds.

                                    'Diagnostics code
                                    If Not mobjDiagnostics Is Nothing Then
                                        If mobjDiagnostics.IsTraceOn Then
                                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "enmAction_SuperClick -> Execute 'Super Click' on Browser Target")
                                        End If
                                    End If

                                    '**********************
                                    'Get Mouse Button Type
                                    enmMouseButton = .ExtProp.Value("MOUSEBUTTON")


                                    '***********************
                                    'Get Number of Clicks
                                    strNumber = ""     'Changed - 01/24/14
                                    ' Each SuperClick setting is read as text and passed through
                                    ' TranslateEntireString, so it may hold tokens that resolve to
                                    ' a number at run time. Text that is still not numeric after
                                    ' translation leaves the setting at 0.
                                    strNumber = .ExtProp.Value("CLICKCOUNT")
                                    strNumber = mobjEngine_Tokens.TranslateEntireString(strNumber)     'Changed - 01/24/14
                                    ' CInt rounds to the nearest integer, with halves going to the
                                    ' even neighbour: "2.5" gives 2, "3.5" gives 4 and "3.4" gives
                                    ' 3.
                                    If IsNumeric(strNumber) Then lngClickCount = CInt(strNumber)

                                    '***************************
                                    'Get Click Repeat Interval
                                    strNumber = ""     'Changed - 01/24/14
                                    strNumber = .ExtProp.Value("CLICKREPEATSPEED")
                                    strNumber = mobjEngine_Tokens.TranslateEntireString(strNumber)     'Changed - 01/24/14
                                    ' Repeat speed and, below, click speed follow the same
                                    ' translate-then-convert rule. A number too large for Integer
                                    ' makes CInt raise an overflow, which ErrHandler logs before
                                    ' resuming, so the setting stays 0.
                                    If IsNumeric(strNumber) Then lngRepeatSpeed = CInt(strNumber)

                                    '*********************************
                                    'Get Click Mouse Down/UP Interval
                                    strNumber = ""     'Changed - 01/24/14
                                    strNumber = .ExtProp.Value("CLICKSPEED")
                                    strNumber = mobjEngine_Tokens.TranslateEntireString(strNumber)     'Changed - 01/24/14
                                    If IsNumeric(strNumber) Then lngClickSpeed = CInt(strNumber)


                                    '***************************************
                                    'Diagnostics code
                                    If Not mobjDiagnostics Is Nothing Then
                                        If mobjDiagnostics.IsTraceOn Then
                                            'Changed - 10/24/16
                                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Use Mouse > BEFORE calling IHTMLElement.Focus()")
                                        End If
                                    End If

                                    '.focus() raises an error for invisible elements.
                                    On Error Resume Next
                                    ' SuperClick has no invisible-element fallback: a 2110 from
                                    ' focus falls into Case Else, is recorded, and ends the action
                                    ' with False.
                                    If venmBringTopMostBehavior = GalvoTra.genmBringTopMostBehavior.enmBringScriptAppForwardAfterLaunch Or _
                                            venmBringTopMostBehavior = GalvoTra.genmBringTopMostBehavior.enmBringTargetAppTopMostBeforeAction Then
                                        CType(objHTMLElem, mshtml.IHTMLElement2).focus()
                                    End If

                                    Select Case Err.Number

                                        Case 0
                                            On Error GoTo ErrHandler

                                            'Diagnostics code
                                            If Not mobjDiagnostics Is Nothing Then
                                                If mobjDiagnostics.IsTraceOn Then
                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The Target Element is VISIBLE. Use the Mouse Buffer to CLICK the Target Element.")

                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Retrieve Target Element's: <1> Parent IE Window Handle <2> Screen Rect")
                                                End If
                                            End If

                                            rectScreenElemRect = New FTWin32.CRect()

                                            'Get the handle to the target Elements parent IE window.
                                            Call GetElemsInfo(objHTMLElem, True, hwndElemsParentIE, True, rectScreenElemRect, False)

                                            'Ensure we have a valid window handle.
                                            If hwndElemsParentIE = IntPtr.Zero Then
                                                'Diagnostics code
                                                If Not mobjDiagnostics Is Nothing Then
                                                    If mobjDiagnostics.IsTraceOn Then
                                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "FAILED to obtain hwndElemsParentIE -> Abort -> Return False!")
                                                    End If
                                                End If

                                                GoTo ExitFunction
                                            End If

                                            ' SuperClick always offsets by MouseX and MouseY from
                                            ' the element's top-left corner and never uses the
                                            ' centre, whatever CompareVersion would return.
                                            With pntMousePos
                                                '***************************
                                                'Get target mouse position
                                                .X = rectScreenElemRect.Left + objAction.MouseX       'Changed - 03/20/13
                                                .Y = rectScreenElemRect.Top + objAction.MouseY

                                                'Diagnostics code
                                                If Not mobjDiagnostics Is Nothing Then
                                                    If mobjDiagnostics.IsTraceOn Then
                                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Action Version=" & objAction.Version & "." & objAction.VersionMinor & "." & objAction.VersionRevision)

                                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "pntElemMousePos(X,Y)=(" & .X & "," & .Y & ")")
                                                    End If
                                                End If

                                            End With

                                            'Call function to execute CLICK at location
                                            Call mobjTargetHelper.Execute_MouseAction(hwndElemsParentIE, _
                                                                                        pntMousePos.X, _
                                                                                        pntMousePos.Y, _
                                                                                        GalvoTra.genmClickType.enmMouseSuperClick, _
                                                                                        venmBringTopMostBehavior, _
                                                                                        , _
                                                                                        , _
                                                                                        enmMouseButton, _
                                                                                        lngClickCount, _
                                                                                        lngRepeatSpeed, _
                                                                                        lngClickSpeed)
                                        ' Any focus failure, invisible elements included, ends
                                        ' SuperClick with False and keeps the error for the trace.
                                        Case Else
                                            'Diagnostics code
                                            If Not mobjDiagnostics Is Nothing Then
                                                If mobjDiagnostics.IsTraceOn Then
                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                                "Error " & Err.Number & " [" & Err.Description & "] occurred in '" & System.Reflection.MethodBase.GetCurrentMethod.ToString & "'.", _
                                                                                0, , False, , True)
                                                End If
                                            End If
                                            intErrNumber = Err.Number      'Added - 11/28/16
                                            strErrDescription = Err.Description        'Added - 11/28/16
                                            GoTo ExitFunction      'Changed - 11/28/16
                                    End Select


                                    '*************************
                                    'DOUBLE click
                                Case GalvoTra.genmAction.enmAction_DoubleClick

                                    'Diagnostics code
                                    If Not mobjDiagnostics Is Nothing Then
                                        If mobjDiagnostics.IsTraceOn Then
                                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "enmAction_DoubleClick -> Execute 'Double Click' on Browser Target.")
                                        End If
                                    End If

                                    'Diagnostics code
                                    If Not mobjDiagnostics Is Nothing Then
                                        If mobjDiagnostics.IsTraceOn Then
                                            'Changed - 10/24/16
                                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Use Mouse > BEFORE calling IHTMLElement.Focus()")
                                        End If
                                    End If

                                    '.focus() raises an error for invisible elements.
                                    On Error Resume Next
                                    If venmBringTopMostBehavior = GalvoTra.genmBringTopMostBehavior.enmBringScriptAppForwardAfterLaunch Or _
                                           venmBringTopMostBehavior = GalvoTra.genmBringTopMostBehavior.enmBringTargetAppTopMostBeforeAction Then
                                        CType(objHTMLElem, mshtml.IHTMLElement2).focus()
                                    End If

                                    ' Unlike Click and RightClick, a double click on an invisible
                                    ' target is not emulated with events. A 2110 ends the action
                                    ' with False, because this action is sent only through the
                                    ' real mouse.
                                    Select Case Err.Number

                                        Case 2110

                                            'Diagnostics code
                                            If Not mobjDiagnostics Is Nothing Then
                                                If mobjDiagnostics.IsTraceOn Then
                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Err.Number = 2110 - Target is INVISIBLE -> CANNOT apply Double Click!")
                                                End If
                                            End If

                                            ' Err.Clear drops the focus error so that nothing from
                                            ' it is recorded. The handler is not restored here
                                            ' because the jump goes straight to the exit block,
                                            ' which sets Resume Next itself.
                                            Err.Clear()
                                            GoTo ExitFunction

                                        Case 0
                                            On Error GoTo ErrHandler

                                            'Diagnostics code
                                            If Not mobjDiagnostics Is Nothing Then
                                                If mobjDiagnostics.IsTraceOn Then
                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The Target Element is VISIBLE. Use the Mouse Buffer to DOUBLE-CLICK the Target Element.")

                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Retrieve Target Element's: <1> Parent IE Window Handle <2> Screen Rect")
                                                End If
                                            End If

                                            rectScreenElemRect = New FTWin32.CRect()

                                            'Get the handle to the target Elements parent IE window.
                                            Call GetElemsInfo(objHTMLElem, True, hwndElemsParentIE, True, rectScreenElemRect, False)

                                            'Ensure we have a valid window handle.
                                            If hwndElemsParentIE = IntPtr.Zero Then
                                                'Diagnostics code
                                                If Not mobjDiagnostics Is Nothing Then
                                                    If mobjDiagnostics.IsTraceOn Then
                                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "FAILED to obtain hwndElemsParentIE -> Abort -> Return False!")
                                                    End If
                                                End If

                                                GoTo ExitFunction
                                            End If

                                            ' Double click uses the same centre-or-offset rule as
                                            ' Click and RightClick, chosen by CompareVersion.
                                            With pntMousePos
                                                '***************************
                                                'Get target mouse position
                                                'Newer actions click from the middle, older ones from the recorded spot.
                                                If objAction.CompareVersion(GalvoTra.genmActionVersion.ActionVersion_1, 4, 7, 0) Then
                                                    .X = rectScreenElemRect.Left + (rectScreenElemRect.Width / 2)
                                                    .Y = rectScreenElemRect.Top + (rectScreenElemRect.Height / 2)
                                                Else
                                                    .X = rectScreenElemRect.Left + objAction.MouseX       'Changed - 03/20/13
                                                    .Y = rectScreenElemRect.Top + objAction.MouseY
                                                End If

                                                'Diagnostics code
                                                If Not mobjDiagnostics Is Nothing Then
                                                    If mobjDiagnostics.IsTraceOn Then
                                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Action Version=" & objAction.Version & "." & objAction.VersionMinor & "." & objAction.VersionRevision)

                                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "pntElemMousePos(X,Y)=(" & .X & "," & .Y & ")")
                                                    End If
                                                End If

                                            End With

                                            'Call function to execute DOUBLE CLICK at location
                                            Call mobjTargetHelper.Execute_MouseAction( _
                                                                                        hwndElemsParentIE, _
                                                                                        pntMousePos.X, _
                                                                                        pntMousePos.Y, _
                                                                                        GalvoTra.genmClickType.enmMouseDoubleClick, _
                                                                                        venmBringTopMostBehavior)

                                        ' Any other focus error ends the double click with False
                                        ' and keeps the number and description for the trace.
                                        Case Else
                                            'Diagnostics code
                                            If Not mobjDiagnostics Is Nothing Then
                                                If mobjDiagnostics.IsTraceOn Then
                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                                "Error " & Err.Number & " [" & Err.Description & "] occurred in '" & System.Reflection.MethodBase.GetCurrentMethod.ToString & "'.", _
                                                                                0, , False, , True)
                                                End If
                                            End If
                                            intErrNumber = Err.Number      'Added - 11/28/16
                                            strErrDescription = Err.Description        'Added - 11/28/16
                                            GoTo ExitFunction      'Changed - 11/28/16
                                    End Select

                                    ' Traces the checkbox state after a double click, which fires
                                    ' two clicks and so can leave a checkbox in its starting
                                    ' state.
                                    If Not mobjDiagnostics Is Nothing Then
                                        If mobjDiagnostics.IsTraceOn Then
                                            'Added - 3/29/13
                                            If mobjTargetBrowserHelper.GetHTMLElemType(objHTMLElem) = GalvoTra.genmHtmlElemType.enmHTMLCheckBoxElem Then
                                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                              "Target is a CHECKBOX > Checkstate AFTER the Click (which may or may NOT have been applied) > " & _
                                                                              mobjTargetBrowserHelper.GetElemAttribute(objHTMLElem, GalvoTra.genmElemAttribute.enmElemAttribute_Checked))
                                            End If
                                        End If
                                    End If
                                    '(END) enmAction_DoubleClick


                                    '*****************
                                Case GalvoTra.genmAction.enmAction_HoverMouse

                                    'Diagnostics code
                                    If Not mobjDiagnostics Is Nothing Then
                                        If mobjDiagnostics.IsTraceOn Then
                                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "enmAction_HoverMouse -> Execute 'Hover Mouse' on Browser Target.")
                                        End If
                                    End If

                                    'Diagnostics code
                                    If Not mobjDiagnostics Is Nothing Then
                                        If mobjDiagnostics.IsTraceOn Then
                                            'Changed - 10/24/16
                                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Use Mouse > BEFORE calling IHTMLElement.Focus()")
                                        End If
                                    End If

                                    '.focus() raises an error for invisible elements.
                                    On Error Resume Next
                                    If venmBringTopMostBehavior = GalvoTra.genmBringTopMostBehavior.enmBringScriptAppForwardAfterLaunch Or _
                                           venmBringTopMostBehavior = GalvoTra.genmBringTopMostBehavior.enmBringTargetAppTopMostBeforeAction Then
                                        CType(objHTMLElem, mshtml.IHTMLElement2).focus()
                                    End If

                                    Select Case Err.Number

                                        ' As with DoubleClick, an invisible element is not
                                        ' hovered: the error is cleared and the action ends with
                                        ' False.
                                        Case 2110

                                            'Diagnostics code
                                            If Not mobjDiagnostics Is Nothing Then
                                                If mobjDiagnostics.IsTraceOn Then
                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Err.Number = 2110 - Target is INVISIBLE -> CANNOT apply Double Click!")
                                                End If
                                            End If

                                            Err.Clear()
                                            GoTo ExitFunction

                                        Case 0
                                            On Error GoTo ErrHandler

                                            'Diagnostics code
                                            If Not mobjDiagnostics Is Nothing Then
                                                If mobjDiagnostics.IsTraceOn Then
                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The Target Element is VISIBLE. Use the Mouse Buffer to DOUBLE-CLICK the Target Element.")

                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Retrieve Target Element's: <1> Parent IE Window Handle <2> Screen Rect")
                                                End If
                                            End If

                                            rectScreenElemRect = New FTWin32.CRect()

                                            'Get the handle to the target Elements parent IE window.
                                            Call GetElemsInfo(objHTMLElem, True, hwndElemsParentIE, True, rectScreenElemRect, False)

                                            'Ensure we have a valid window handle.
                                            If hwndElemsParentIE = IntPtr.Zero Then
                                                'Diagnostics code
                                                If Not mobjDiagnostics Is Nothing Then
                                                    If mobjDiagnostics.IsTraceOn Then
                                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "FAILED to obtain hwndElemsParentIE -> Abort -> Return False!")
                                                    End If
                                                End If

                                                GoTo ExitFunction
                                            End If

                                            ' Hover uses the offset form only, never the element's
                                            ' centre.
                                            With pntMousePos
                                                '***************************
                                                'Get target mouse position
                                                .X = rectScreenElemRect.Left + objAction.MouseX       'Changed - 03/20/13
                                                .Y = rectScreenElemRect.Top + objAction.MouseY

                                                'Diagnostics code
                                                If Not mobjDiagnostics Is Nothing Then
                                                    If mobjDiagnostics.IsTraceOn Then
                                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "pntElemMousePos(X,Y)=(" & .X & "," & .Y & ")")
                                                    End If
                                                End If

                                            End With

                                            'Get ExtProp for hover time
                                            strNumber = .ExtProp.Value("HOVERTIME")
                                            ' HOVERTIME may contain tokens, so it is translated
                                            ' before the numeric check; unlike the SuperClick
                                            ' settings, strNumber is not cleared first because the
                                            ' property read overwrites it anyway.
                                            strNumber = mobjEngine_Tokens.TranslateEntireString(strNumber)     'Changed - 01/24/14
                                            ' Examples: "250" gives 250. "0", "-5" or non-numeric
                                            ' text give 1 after the floor below, so
                                            ' Execute_MouseAction never receives a hover time
                                            ' under 1.
                                            If IsNumeric(strNumber) Then lngHoverTime = CInt(strNumber)

                                            'Ensure that hover time has a min value of 1ms
                                            If lngHoverTime < 1 Then lngHoverTime = 1

                                            'Call function to execute HOVER at location
                                            Call mobjTargetHelper.Execute_MouseAction(hwndElemsParentIE, _
                                                                                        pntMousePos.X, _
                                                                                        pntMousePos.Y, _
                                                                                        GalvoTra.genmClickType.enmMouseHover, _
                                                                                        venmBringTopMostBehavior, _
                                                                                        , _
                                                                                        lngHoverTime)
                                        ' Any focus error other than 2110 ends the hover with
                                        ' False and records the error.
                                        Case Else
                                            'Diagnostics code
                                            If Not mobjDiagnostics Is Nothing Then
                                                If mobjDiagnostics.IsTraceOn Then
                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                                "Error " & Err.Number & " [" & Err.Description & "] occurred in '" & System.Reflection.MethodBase.GetCurrentMethod.ToString & "'.", _
                                                                                0, , False, , True)
                                                End If
                                            End If
                                            intErrNumber = Err.Number      'Added - 11/28/16
                                            strErrDescription = Err.Description        'Added - 11/28/16
                                            GoTo ExitFunction      'Changed - 11/28/16
                                    End Select

                                ' Sends the enmMouseDown click type with the button from
                                ' MOUSEBUTTON. There is no invisible-element case, so any focus
                                ' error ends the action with False.
                                Case GalvoTra.genmAction.enmAction_MouseDown

                                    'Diagnostics code
                                    If Not mobjDiagnostics Is Nothing Then
                                        If mobjDiagnostics.IsTraceOn Then
                                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "enmAction_MouseDown -> Execute 'Mouse Down' on Browser Target")
                                        End If
                                    End If

                                    'Diagnostics code
                                    If Not mobjDiagnostics Is Nothing Then
                                        If mobjDiagnostics.IsTraceOn Then
                                            'Changed - 10/24/16
                                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Use Mouse > BEFORE calling IHTMLElement.Focus()")
                                        End If
                                    End If

                                    '.focus() raises an error for invisible elements.
                                    On Error Resume Next
                                    If venmBringTopMostBehavior = GalvoTra.genmBringTopMostBehavior.enmBringScriptAppForwardAfterLaunch Or _
                                            venmBringTopMostBehavior = GalvoTra.genmBringTopMostBehavior.enmBringTargetAppTopMostBeforeAction Then
                                        CType(objHTMLElem, mshtml.IHTMLElement2).focus()
                                    End If

                                    ' Only a clean focus, or a focus that was not attempted,
                                    ' reaches the mouse path; everything else goes to Case Else.
                                    Select Case Err.Number
                                        Case 0
                                            On Error GoTo ErrHandler

                                            'Diagnostics code
                                            If Not mobjDiagnostics Is Nothing Then
                                                If mobjDiagnostics.IsTraceOn Then
                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The Target Element is VISIBLE. Use the Mouse Buffer to CLICK the Target Element.")

                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Retrieve Target Element's: <1> Parent IE Window Handle <2> Screen Rect")
                                                End If
                                            End If

                                            rectScreenElemRect = New FTWin32.CRect()

                                            'Get the handle to the target Elements parent IE window.
                                            Call GetElemsInfo(objHTMLElem, True, hwndElemsParentIE, True, rectScreenElemRect, False)

                                            'Ensure we have a valid window handle.
                                            If hwndElemsParentIE = IntPtr.Zero Then
                                                'Diagnostics code
                                                If Not mobjDiagnostics Is Nothing Then
                                                    If mobjDiagnostics.IsTraceOn Then
                                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "FAILED to obtain hwndElemsParentIE -> Abort -> Return False!")
                                                    End If
                                                End If

                                                GoTo ExitFunction
                                            End If

                                            ' Point uses the recorded offset only, so a MouseDown
                                            ' and a later MouseUp on the same element with the
                                            ' same offsets target the same spot if the element has
                                            ' not moved.
                                            With pntMousePos
                                                '***************************
                                                'Get target mouse position
                                                .X = rectScreenElemRect.Left + objAction.MouseX       'Changed - 03/20/13
                                                .Y = rectScreenElemRect.Top + objAction.MouseY

                                                'Diagnostics code
                                                If Not mobjDiagnostics Is Nothing Then
                                                    If mobjDiagnostics.IsTraceOn Then
                                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Action Version=" & objAction.Version & "." & objAction.VersionMinor & "." & objAction.VersionRevision)

                                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "pntElemMousePos(X,Y)=(" & .X & "," & .Y & ")")
                                                    End If
                                                End If

                                            End With

                                            '************************
                                            'Get Mouse Button Type
                                            enmMouseButton = .ExtProp.Value("MOUSEBUTTON")

                                            'Call function to execute MOUSE DOWN at location
                                            Call mobjTargetHelper.Execute_MouseAction( _
                                                                                        hwndElemsParentIE, _
                                                                                        pntMousePos.X, _
                                                                                        pntMousePos.Y, _
                                                                                        GalvoTra.genmClickType.enmMouseDown, _
                                                                                        venmBringTopMostBehavior, _
                                                                                        , _
                                                                                        , _
                                                                                        enmMouseButton)

                                        ' Focus failure ends MouseDown with False, and no button
                                        ' press is sent.
                                        Case Else
                                            'Diagnostics code
                                            If Not mobjDiagnostics Is Nothing Then
                                                If mobjDiagnostics.IsTraceOn Then
                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                                "Error " & Err.Number & " [" & Err.Description & "] occurred in '" & System.Reflection.MethodBase.GetCurrentMethod.ToString & "'.", _
                                                                                0, , False, , True)
                                                End If
                                            End If
                                            intErrNumber = Err.Number      'Added - 11/28/16
                                            strErrDescription = Err.Description        'Added - 11/28/16
                                            GoTo ExitFunction      'Changed - 11/28/16
                                    End Select

                                ' Mirror of MouseDown using the enmMouseUp click type, with the
                                ' same focus handling, point rule and MOUSEBUTTON read.
                                Case GalvoTra.genmAction.enmAction_MouseUp

                                    'Diagnostics code
                                    If Not mobjDiagnostics Is Nothing Then
                                        If mobjDiagnostics.IsTraceOn Then
                                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "enmAction_MouseUp -> Execute 'Mouse Up' on Browser Target")
                                        End If
                                    End If

                                    'Diagnostics code
                                    If Not mobjDiagnostics Is Nothing Then
                                        If mobjDiagnostics.IsTraceOn Then
                                            'Changed - 10/24/16
                                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Use Mouse > BEFORE calling IHTMLElement.Focus()")
                                        End If
                                    End If

                                    '.focus() raises an error for invisible elements.
                                    On Error Resume Next
                                    If venmBringTopMostBehavior = GalvoTra.genmBringTopMostBehavior.enmBringScriptAppForwardAfterLaunch Or _
                                            venmBringTopMostBehavior = GalvoTra.genmBringTopMostBehavior.enmBringTargetAppTopMostBeforeAction Then
                                        CType(objHTMLElem, mshtml.IHTMLElement2).focus()
                                    End If

                                    ' As for MouseDown, there is no invisible-element case, and
                                    ' only a zero error number leads to the mouse.
                                    Select Case Err.Number
                                        Case 0
                                            On Error GoTo ErrHandler

                                            'Diagnostics code
                                            If Not mobjDiagnostics Is Nothing Then
                                                If mobjDiagnostics.IsTraceOn Then
                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The Target Element is VISIBLE. Use the Mouse Buffer to CLICK the Target Element.")

                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Retrieve Target Element's: <1> Parent IE Window Handle <2> Screen Rect")
                                                End If
                                            End If

                                            rectScreenElemRect = New FTWin32.CRect()

                                            'Get the handle to the target Elements parent IE window.
                                            Call GetElemsInfo(objHTMLElem, True, hwndElemsParentIE, True, rectScreenElemRect, False)

                                            'Ensure we have a valid window handle.
                                            If hwndElemsParentIE = IntPtr.Zero Then
                                                'Diagnostics code
                                                If Not mobjDiagnostics Is Nothing Then
                                                    If mobjDiagnostics.IsTraceOn Then
                                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "FAILED to obtain hwndElemsParentIE -> Abort -> Return False!")
                                                    End If
                                                End If

                                                GoTo ExitFunction
                                            End If

                                            ' Same offset formula as MouseDown, so a matching pair
                                            ' lands on one point.
                                            With pntMousePos
                                                '***************************
                                                'Get target mouse position
                                                .X = rectScreenElemRect.Left + objAction.MouseX       'Changed - 03/20/13
                                                .Y = rectScreenElemRect.Top + objAction.MouseY

                                                'Diagnostics code
                                                If Not mobjDiagnostics Is Nothing Then
                                                    If mobjDiagnostics.IsTraceOn Then
                                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Action Version=" & objAction.Version & "." & objAction.VersionMinor & "." & objAction.VersionRevision)

                                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "pntElemMousePos(X,Y)=(" & .X & "," & .Y & ")")
                                                    End If
                                                End If

                                            End With

                                            '************************
                                            'Get Mouse Button Type
                                            enmMouseButton = .ExtProp.Value("MOUSEBUTTON")

                                            'Call function to execute MOUSE UP at location
                                            Call mobjTargetHelper.Execute_MouseAction( _
                                                                                        hwndElemsParentIE, _
                                                                                        pntMousePos.X, _
                                                                                        pntMousePos.Y, _
                                                                                        GalvoTra.genmClickType.enmMouseUp, _
                                                                                        venmBringTopMostBehavior, _
                                                                                        , _
                                                                                        , _
                                                                                        enmMouseButton)

                                        ' Focus failure ends MouseUp with False, and no button
                                        ' release is sent.
                                        Case Else
                                            'Diagnostics code
                                            If Not mobjDiagnostics Is Nothing Then
                                                If mobjDiagnostics.IsTraceOn Then
                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                                "Error " & Err.Number & " [" & Err.Description & "] occurred in '" & System.Reflection.MethodBase.GetCurrentMethod.ToString & "'.", _
                                                                                0, , False, , True)
                                                End If
                                            End If
                                            intErrNumber = Err.Number      'Added - 11/28/16
                                            strErrDescription = Err.Description        'Added - 11/28/16
                                            GoTo ExitFunction      'Changed - 11/28/16
                                    End Select

                                ' Moves the cursor to the element without pressing any button.
                                Case GalvoTra.genmAction.enmAction_MoveMouse

                                    'Diagnostics code
                                    If Not mobjDiagnostics Is Nothing Then
                                        If mobjDiagnostics.IsTraceOn Then
                                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "enmAction_MoveMouse -> Execute 'Move Mouse' on Browser Target")
                                        End If
                                    End If

                                    'Diagnostics code
                                    If Not mobjDiagnostics Is Nothing Then
                                        If mobjDiagnostics.IsTraceOn Then
                                            'Changed - 10/24/16
                                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Use Mouse > BEFORE calling IHTMLElement.Focus()")
                                        End If
                                    End If

                                    '.focus() raises an error for invisible elements.
                                    On Error Resume Next
                                    ' MoveMouse is the only action that calls focus() whatever
                                    ' venmBringTopMostBehavior is. Here the focus attempt always
                                    ' doubles as the visibility check, and any focus error, 2110
                                    ' included, ends the action with False.
                                    CType(objHTMLElem, mshtml.IHTMLElement2).focus()

                                    Select Case Err.Number
                                        Case 0
                                            On Error GoTo ErrHandler

                                            'Diagnostics code
                                            If Not mobjDiagnostics Is Nothing Then
                                                If mobjDiagnostics.IsTraceOn Then
                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The Target Element is VISIBLE. Use the Mouse Buffer to CLICK the Target Element.")

                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Retrieve Target Element's: <1> Parent IE Window Handle <2> Screen Rect")
                                                End If
                                            End If

                                            rectScreenElemRect = New FTWin32.CRect()

                                            'Get the handle to the target Elements parent IE window.
                                            Call GetElemsInfo(objHTMLElem, True, hwndElemsParentIE, True, rectScreenElemRect, False)

                                            'Ensure we have a valid window handle.
                                            If hwndElemsParentIE = IntPtr.Zero Then
                                                'Diagnostics code
                                                If Not mobjDiagnostics Is Nothing Then
                                                    If mobjDiagnostics.IsTraceOn Then
                                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "FAILED to obtain hwndElemsParentIE -> Abort -> Return False!")
                                                    End If
                                                End If

                                                GoTo ExitFunction
                                            End If

                                            ' Offset form only, as for the other non-click
                                            ' actions.
                                            With pntMousePos
                                                '***************************
                                                'Get target mouse position
                                                .X = rectScreenElemRect.Left + objAction.MouseX       'Changed - 03/20/13
                                                .Y = rectScreenElemRect.Top + objAction.MouseY

                                                'Diagnostics code
                                                If Not mobjDiagnostics Is Nothing Then
                                                    If mobjDiagnostics.IsTraceOn Then
                                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "pntElemMousePos(X,Y)=(" & .X & "," & .Y & ")")
                                                    End If
                                                End If

                                            End With

                                            'Call function to execute MOVE MOUSE to location
                                            Call mobjTargetHelper.Execute_MouseAction( _
                                                                                        hwndElemsParentIE, _
                                                                                        pntMousePos.X, _
                                                                                        pntMousePos.Y, _
                                                                                        GalvoTra.genmClickType.enmMouseMove, _
                                                                                        venmBringTopMostBehavior)


                                        ' Any focus error ends MoveMouse with False and keeps the
                                        ' details for the trace.
                                        Case Else
                                            'Diagnostics code
                                            If Not mobjDiagnostics Is Nothing Then
                                                If mobjDiagnostics.IsTraceOn Then
                                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                                "Error " & Err.Number & " [" & Err.Description & "] occurred in '" & System.Reflection.MethodBase.GetCurrentMethod.ToString & "'.", _
                                                                                0, , False, , True)
                                                End If
                                            End If
                                            intErrNumber = Err.Number      'Added - 11/28/16
                                            strErrDescription = Err.Description        'Added - 11/28/16
                                            GoTo ExitFunction      'Changed - 11/28/16
                                    End Select

                                    ' Traces the checkbox state after a move, which sends no
                                    ' click, so the value should match the state before the
                                    ' action.
                                    If Not mobjDiagnostics Is Nothing Then
                                        If mobjDiagnostics.IsTraceOn Then
                                            'Added - 3/29/13
                                            If mobjTargetBrowserHelper.GetHTMLElemType(objHTMLElem) = GalvoTra.genmHtmlElemType.enmHTMLCheckBoxElem Then
                                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                              "Target is a CHECKBOX > Checkstate AFTER the Click (which may or may NOT have been applied) > " & _
                                                                              mobjTargetBrowserHelper.GetElemAttribute(objHTMLElem, GalvoTra.genmElemAttribute.enmElemAttribute_Checked))
                                            End If
                                        End If
                                    End If
                            End Select

                        End With

                        '*******************
                        'Added - 9/12/16 - Flags that a click was executed.
                        blnResult = True

                    End If      'Can it be clicked??

            End Select

        End If      'Is an action object passed??


        '*******************
        '*******************
ExitFunction:
        ' Every outcome arrives here, early jumps included. Resume Next turns each cleanup step
        ' into a best effort, so a failure in one cannot prevent the return value from being set.
        On Error Resume Next
        ' A fixed 400 ms settle after every outcome, success or failure, before waiting on the
        ' browser.
        objTimer.Pause(400)

        'Added - 11/22/16
        'Get action's extprop setting for also doing an additional wait for the page to load after the action
        'if the action's Timing/Timeout ExtProp is set.
        blnUseAddlWait = False
        ' Examples: BROWSER_TIMING_TIMEOUT true with BROWSER_TIMING_TIMEOUT_SECS set to 12 waits
        ' with 12. True without the seconds property uses 5. False or absent passes False and 0 to
        ' the event.
        If objAction.ExtProp.PropertyExists("BROWSER_TIMING_TIMEOUT") Then
            If CBool(objAction.ExtProp.Value("BROWSER_TIMING_TIMEOUT")) = True Then
                blnUseAddlWait = True
                If objAction.ExtProp.PropertyExists("BROWSER_TIMING_TIMEOUT_SECS") Then
                    ' Assigned through an implicit conversion. A value that cannot become an
                    ' Integer raises an error that Resume Next skips, leaving intWaitTimeout at 0
                    ' while the wait flag stays True.
                    intWaitTimeout = objAction.ExtProp.Value("BROWSER_TIMING_TIMEOUT_SECS")
                Else
                    intWaitTimeout = 5
                End If
            End If
        End If

        'Added - 6/27/14
        mobjRunSettings.RaiseEvent_WaitUntilBrowserIsReady(blnUseAddlWait, intWaitTimeout)

        ' The browser-ready event above is raised for every outcome, and the local references are
        ' released only after it, so the element stays referenced while the page settles.
        objTimer = Nothing
        objHTMLElemExt = Nothing
        objHTMLElem = Nothing
        rectScreenElemRect = Nothing

        'Initialized at beginning: blnResult = False
        hwndFoundTarget = hwndElemsParentIE

        ' hwndFoundTarget was assigned just above. It is non-zero only when a mouse path called
        ' GetElemsInfo and got a window back, and it is zero after bypass clicks, fired-event
        ' fallbacks and early failures.
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then

                ' The final trace reports success or failure from blnResult, so a skipped checkbox
                ' click is reported as success.
                If blnResult = False Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "FAILED to 'Click' the Target Element!")
                Else
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "SUCCESSFULLY executed the CLICK.")
                End If

                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)
            End If
        End If

        ' The return value is the flag set at the end of the element block, or its initial False.
        Execute_Click = blnResult
        ' Leaves here so that ErrHandler, below, is never entered by falling through.
        Exit Function


        '******************
ErrHandler:
        ' Entered only while On Error GoTo ErrHandler is active, that is outside the focus checks
        ' and before ExitFunction; it keeps the error number and text for the trace.
        intErrNumber = Err.Number
        strErrDescription = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrNumber, strErrDescription)
            End If
        End If
        ' Resume Next continues at the statement after the one that failed, so an error inside a
        ' branch does not abort it. The remaining steps still run, and if the branch reaches its
        ' end the result is set True.
        Resume Next

    End Function

End Class
