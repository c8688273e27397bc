' Handles the browser-target steps of this partial class: typing a string into an HTML element
' with fixed send options, bringing a browser's host window to the foreground and giving it
' keyboard focus, and deciding what happens when a target element or window was not found.
' SetFocus_Browser attaches this app's window thread input to the target window's thread so the
' Win32 foreground and focus calls take effect, polls with short pauses inside a time budget, then
' detaches. SetSLI and SetSLI_Wnd read the current action's ERRORHANDLING extended property from
' mobjStack to choose stop, continue or pass-through. Stop aborts and reports through FTError with
' location text. Stop and continue return False; pass-through and the no-error case return True.
' The public methods trace any runtime error and resume at the next statement, while the private
' send method raises it again to its caller.
Imports mshtml

Partial Public Class CTarget_Browser

#Region " Class-level Variables Used to Improve Performance "

	' *** User Settings ***

	' *** Win32 ***
	' *** END Win32 ***

	' *** Stack ***
	' *** END Stack ***

	' *** Scripts ***
	' *** END Scripts ***

	' *** Runtime ***
	' *** END Runtime ***

	' ***Commands (Scripts) ***
	' *** END Commands (Scripts) ***

#End Region 'Class-level Variables Used to Improve Performance

#Region "Private Functions"

	''' <summary>
	''' Returns True only when SendDataToBrowser reports success. Every send option is fixed here:
	''' no trim, no case adjustment, refresh send behavior, keyboard override set to send, and
	''' simple keyboard mode, with objAction passed through. A Nothing element returns False without
	''' calling SendDataToBrowser or HandleErrorCondition.
	''' </summary>
	Private Function SendDataToBrowser_SimpleKeystroke(ByVal objTargetElem As IHTMLElement,
				  ByRef strOutputString As String,
				  Optional ByRef objAction As FTScriptProject.CAction = Nothing) _
				  As Boolean

		' Unlike the public methods, errors here go to a handler that raises them again, so the
		' caller sees the failure.
		On Error GoTo ErrorHandler

		' The trace entry records the whole output string, which can make traces large for long
		' input.
		If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
			mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod())
			mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
								"strOutputString = '" & strOutputString & "'")
		End If

		' Defaulting to False means the early exit for a Nothing element reports failure.
		SendDataToBrowser_SimpleKeystroke = False
		Dim intErrNumber As Integer
		Dim strErrDescription As String

		' *** If the objTargetElem is Nothing, exit ***
		If objTargetElem Is Nothing Then GoTo ExitProc

		' *** Send the data to the target object ***
		SendDataToBrowser_SimpleKeystroke = SendDataToBrowser(objTargetElem, strOutputString,
								False,
								GalvoTra.genmTrim.CommonTrim_Inline_Off, GalvoTra.genmCaseAdjustment.CommonCaseAdj_Inline_Off,
								GalvoTra.genmSendBehavior.CommonSendBehavior_Refresh, GalvoTra.genmSendKeyboardOverride.SendKeyboardOverride_Send, GalvoTra.genmSendKeyboard.SendKeyboard_Simple, False,
								False, objAction)

		' *** Handle failures in sending the data to the element ***
		If Not SendDataToBrowser_SimpleKeystroke Then HandleErrorCondition("Failed to send the data.")

' Both the normal path and the Nothing-element exit arrive here. Resume Next stops a failing trace
' call from raising out of the exit code.
ExitProc:
		' *** Exit procedure ***
		On Error Resume Next
		If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
			mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod())
		Exit Function

' The number and description are copied into locals before tracing, so the raise below reuses the
' original values, with the current method as the source.
ErrorHandler:
		' *** Default the return value to failure ***
		SendDataToBrowser_SimpleKeystroke = False

		intErrNumber = Err.Number
		strErrDescription = Err.Description
		If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
			mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
									"Error " & CStr(intErrNumber) & ": '" & strErrDescription)

		Err.Raise(intErrNumber, System.Reflection.MethodBase.GetCurrentMethod().ToString, strErrDescription)

		GoTo ExitProc

	End Function

#End Region 'Private Functions
#Region "Public Subroutines"

	''' <summary>
	''' Looks up the browser by its control handle in mobjBrowsers and stores it as the current
	''' target. If the lookup raises, the error is traced and the assignment is skipped, so
	''' mobjCurTargetBrowser keeps its previous value.
	''' </summary>
	Public Sub SetCurTargetBrowser(ByVal hwndIEControl As IntPtr)

		On Error GoTo ErrorHandler

		mobjCurTargetBrowser = mobjBrowsers.FindBrowser(hwndIEControl)

		On Error Resume Next
		Exit Sub

' Resume Next continues after the failing statement, which here leads straight to the exit.
ErrorHandler:
		Dim intErrNumber As Integer = Err.Number
		Dim strErrDescription As String = Err.Description
		If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
			mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), _
			   intErrNumber, strErrDescription)
		Resume Next

	End Sub


#End Region 'Public Subroutines
#Region "Public Functions"

	''' <summary>
	''' A zero hwndIEServer returns False after a trace warning. Otherwise it returns True once the
	''' sequence completes, even when the foreground or focus attempts time out, because those
	''' failures are only traced. The sequence resolves the top parent when none is given, restores
	''' it if minimized, attaches thread input, loops until the top parent is foreground, and then,
	''' except for title-bar targets, loops until hwndIEServer has focus. It then detaches and
	''' pauses 200 ms.
	''' </summary>
	Public Function SetFocus_Browser(ByVal hwndIEServer As IntPtr,
								   ByVal HwndTopParentWindow As IntPtr,
								   ByVal blnTargetIsTitlebar As Boolean) As Boolean

		Dim lngIETargetThreadID As Integer
		Dim lngIETargetThreadProcID As Integer
		Dim lngFTThreadID As Integer
		Dim lngFTThreadProcID As Integer
		' Tracks whether a detach is still owed. It is set after a successful attach and cleared
		' after the normal detach, so the cleanup block detaches only when this flag is still set.
		Dim blnThreadsAttached As Boolean

		On Error GoTo ErrorHandler

		' *** Assume Failure until Proven Success ***
		SetFocus_Browser = False

		Dim blnAttachedThreads As Boolean
		Dim hwndCurForegroundWindow As IntPtr, hwndCurFocus As IntPtr

		Dim objControlWaitTime As FTTimer.CHighPerformanceTimer

		' objControlWaitTime measures the 3000 ms budgets of both loops, and objTimeWaitTime is
		' used only for fixed pauses.
		Dim objTimeWaitTime As New FTTimer.CHighPerformanceTimer
		objControlWaitTime = New FTTimer.CHighPerformanceTimer

		If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
			mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 2)
		End If

		Dim intErrNumber As Integer
		Dim strErrDescription As String

		' With no target window, nothing is attached or changed, and the False default stands.
		If hwndIEServer = IntPtr.Zero Then
			If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
				mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
										"WARNING -> hwndIEServer = 0 -> Failed to Give Focus to Target Window!", 2)
		Else

			' *** Get the handle to the TopParent Window ***
			If HwndTopParentWindow = IntPtr.Zero _
			Then _
				HwndTopParentWindow = _
				mobjFTWin32.GetTopParentWindow(hwndIEServer)

			If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
				mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
									"hwndTopParentWindow(" & Hex(HwndTopParentWindow.ToInt32()) & ")) -> ClassName=[" &
									mobjFTWin32.GetWndClassName(HwndTopParentWindow) &
									"] -> Caption=[" &
									mobjFTWin32.GetWndCaption(HwndTopParentWindow) &
									"]", 2)

			'*** If the TopParent Window is Minimized, restore the window ***
			If mobjFTWin32.IsIconic(HwndTopParentWindow) Then
				If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
					mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
									"hwndTopParentWindow(" & Hex(HwndTopParentWindow.ToInt32()) &
									")) is Minimized -> Normalize the Window", 2)

				' The window is restored and given 100 ms before any foreground attempt, so those
				' attempts act on a restored window.
				mobjFTWin32.ShowWindow(HwndTopParentWindow, FenreBex.genmShowWindow.WinShowWindow_SW_RESTORE)
				objTimeWaitTime.Pause(100)
			End If

			' AttachThreadInput works on thread IDs, not window handles. So the thread owning this
			' app's window (mobjSessionSettings.FTAppHandle) and the thread owning the target
			' window are both looked up.
			lngFTThreadID = mobjFTWin32.GetWindowThreadProcessId(mobjSessionSettings.FTAppHandle, lngFTThreadProcID)
			lngIETargetThreadID =
			mobjFTWin32.GetWindowThreadProcessId(hwndIEServer, lngIETargetThreadProcID)

			' Sharing input state with the target thread is what lets SetFocus act on a window
			' owned by that thread. A failed attach is only traced, and the method still makes the
			' attempts below.
			blnAttachedThreads = mobjFTWin32.AttachThreadInput(lngIETargetThreadID, lngFTThreadID, True)

			If blnAttachedThreads Then
				blnThreadsAttached = True
				If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
					mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
									"Call to -> AttachThreadInput(intIEServerThreadID(" & CStr(lngIETargetThreadID) &
									"), intFTThreadID(" &
									CStr(lngFTThreadID) & "), True) -> Succeeded", 2)
			Else
				If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
					mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
									"Call to -> AttachThreadInput(intIEServerThreadID(" & CStr(lngIETargetThreadID) &
									"), intFTThreadID(" &
									CStr(lngFTThreadID) & "), True) -> Failed", 2)
			End If

			' *** Chk if the TopParent Window is already the Foreground Window ***
			hwndCurForegroundWindow = mobjFTWin32.GetForegroundWindow()
			If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
				mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
									"GetForegroundWindow -> Current Foreground Window -> hwndCurForegroundWindow(" &
									Hex(hwndCurForegroundWindow.ToInt32()) & ")) -> ClassName=[" &
									mobjFTWin32.GetWndClassName(hwndCurForegroundWindow) & "] -> Caption=[" &
									mobjFTWin32.GetWndCaption(hwndCurForegroundWindow) & "]", 2)

			' The foreground loop is skipped when the top parent is already foreground, so the
			' extra 100 ms settle pause happens only after an actual change.
			If hwndCurForegroundWindow <> HwndTopParentWindow Then

				' *** Make the TopParent Window the ForegroundWindow ***

				objControlWaitTime.StartTimer()

				' Each pass requests foreground, rereads it, and either pauses 100 ms and exits on
				' a match or pauses 20 ms and retries. For example, success on the third pass
				' costs about 20 + 20 + 100 = 140 ms of pauses, while a failure keeps retrying
				' until more than 3000 ms have elapsed.
				Do While objControlWaitTime.CalculateElapsedTime() <= 3000 'Give the window 3 seconds to become the Foreground APP
					If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
									"Bef -> SetForegroundWindow(hwndTopParentWindow(" &
									Hex(HwndTopParentWindow.ToInt32()) &
									"))", 2)

					mobjFTWin32.SetForegroundWindow(HwndTopParentWindow)

					hwndCurForegroundWindow = mobjFTWin32.GetForegroundWindow()

					If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
									"Aft -> SetForegroundWindow(hwndTopParentWindow(" &
									Hex(HwndTopParentWindow.ToInt32()) & "))", 2)

					If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
									"GetForegroundWindow -> Current Foreground Window -> hwndCurForegroundWindow(" &
									Hex(hwndCurForegroundWindow.ToInt32()) &
									")) -> ClassName=[" & mobjFTWin32.GetWndClassName(hwndCurForegroundWindow) &
									"] -> Caption=[" &
									mobjFTWin32.GetWndCaption(hwndCurForegroundWindow) & "]", 2)

					' The check uses the foreground window read just after the request, so the
					' loop exits only on a confirmed change.
					If hwndCurForegroundWindow = HwndTopParentWindow Then
						If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
							mobjDiagnostics.AddTraceDivider("=", 2)
						If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
									"Successfully made hwndTopParentWindow(" & Hex(HwndTopParentWindow.ToInt32()) &
									") the Foreground Window", 2)
						If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
							mobjDiagnostics.AddTraceItem(
						System.Reflection.MethodBase.GetCurrentMethod(),
						"Pause Additional 100ms to ensure Window COMPLETES becoming the Foreground Window", 2)
						If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
							mobjDiagnostics.AddTraceDivider("=", 2)

						' *** Pause an additional 100ms to ensure the window is FULLY the Foreground Window ***
						objTimeWaitTime.Pause(100)

						Exit Do
					Else
						' *** Not at present, sleep for 20ms and try again ***
						objTimeWaitTime.Pause(20)
					End If
				Loop

				' A timeout is only written to the trace. The method goes on to the focus step and
				' still returns True.
				If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
					If hwndCurForegroundWindow <> HwndTopParentWindow Then
						mobjDiagnostics.AddTraceDivider("<<WARNING>>", 2)
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
									"FAILED to make Top Parent Window (" &
									Hex(HwndTopParentWindow.ToInt32()) & ") the Foreground Window", 2)
						mobjDiagnostics.AddTraceDivider("<<WARNING>>", 2)
					End If
				End If

			End If 'IF hwndCurForegroundWindow <> HwndTopParentWindow THEN

			' *** SetFOCUS to the target IE Server only for NON-title bar actions ***
			If Not blnTargetIsTitlebar Then

				' Title-bar targets need only the foreground change, so keyboard focus is left
				' where it is for them.
				hwndCurFocus = mobjFTWin32.GetFocus()
				If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
					mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
									"GetFocus -> Current Window with Input Focus -> hwndCurFocus(" &
									Hex(hwndCurFocus.ToInt32()) & ")) -> ClassName=[" &
									mobjFTWin32.GetWndClassName(hwndCurFocus) & "] -> Caption=[" &
									mobjFTWin32.GetWndCaption(hwndCurFocus) & "]", 2)

				' When the target already has focus, the loop is skipped and only the 100 ms
				' settle pause in the Else branch applies.
				If (hwndCurFocus <> hwndIEServer) Then
					objControlWaitTime.StartTimer()

					' This loop pauses 20 ms before each SetFocus rather than after, so even the
					' first attempt waits. Success adds 100 ms and exits, and a timeout happens
					' only after more than 3000 ms.
					Do While objControlWaitTime.CalculateElapsedTime() <= 3000 'Give the window 3 seconds to receive Input Focus
						If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
										"-> Wait before giving hwndIEServer(" & Hex(hwndIEServer.ToInt32()) &
										")) Input Focus", 2)

						objTimeWaitTime.Pause(20)

						If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
									"Bef -> SetFocusAPI(hwndIEServer(" & Hex(hwndIEServer.ToInt32()) & "))", 2)
						End If

						mobjFTWin32.SetFocus(hwndIEServer)

						' The attached input state lets GetFocus here report the focus window of
						' the target's thread, so the comparison can confirm the SetFocus.
						hwndCurFocus = mobjFTWin32.GetFocus()
						If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
									"Aft -> SetFocusAPI(hwndIEServer(" & Hex(hwndIEServer.ToInt32()) & "))", 2)
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
									"GetFocus -> Current Window with Input Focus -> hwndCurFocus(" &
									Hex(hwndCurFocus.ToInt32()) & ")) -> ClassName=[" &
									mobjFTWin32.GetWndClassName(hwndCurFocus) &
									"] -> Caption=[" & mobjFTWin32.GetWndCaption(hwndCurFocus) & "]", 2)
						End If

						If (hwndCurFocus = hwndIEServer) Then
							If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
								mobjDiagnostics.AddTraceDivider("=", 2)
							If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
								mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
										"Successfully gave 'Internet Explorer_Server' Window (" &
										Hex(hwndCurFocus.ToInt32()) &
										")) Input Focus", 2)
							If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
								mobjDiagnostics.AddTraceItem(
									System.Reflection.MethodBase.GetCurrentMethod(),
									"Pause Additional 100ms to ensure 'Internet Explorer_Server' Window SOLIDLY has Input Focus", 2)
							If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
								mobjDiagnostics.AddTraceDivider("=", 2)

							' *** Pause an additional 100ms to ensure IE server is FULLY ready for input ***
							objTimeWaitTime.Pause(100)

							Exit Do
						End If
					Loop

					If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
						If (hwndCurFocus <> hwndIEServer) Then
							mobjDiagnostics.AddTraceDivider("<<WARNING>>", 2)
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
										"FAILED to give 'Internet Explorer_Server' Window (" & Hex(hwndIEServer.ToInt32()) &
										")) Input Focus", 2)
							mobjDiagnostics.AddTraceDivider("<<WARNING>>", 2)
						End If
					End If

				Else 'ELSE a subsequent SetFocus

					If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
						mobjDiagnostics.AddTraceDivider("=", 2)
					If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
										   "hwndCurFocus = hwndIEServer (" & Hex(hwndCurFocus.ToInt32()) &
										   ") -> hwndIEServer ALREADY has Input Focus!", 2)

					' *** Pause an additional 100ms to ensure IE server is FULLY ready for input ***
					If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
										   "Pause Additional 100ms to ensure 'Internet Explorer_Server' Window SOLIDLY has Input Focus", 2)
					If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
						mobjDiagnostics.AddTraceDivider("=", 2)

					objTimeWaitTime.Pause(100)
				End If 'IF (hwndCurFocus <> hwndIEServer) THEN

			End If 'IF Not blnTargetIsTitlebar THEN

			' *** End threads temporarily ***
			blnAttachedThreads = mobjFTWin32.AttachThreadInput(lngIETargetThreadID, lngFTThreadID, False)
			' The normal detach has just run, so clearing the flag keeps the cleanup block from
			' detaching a second time.
			blnThreadsAttached = False

			If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
				mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
										"Pause an additional 200ms to WAIT for IE to become FULLY READY for Input", 2)

			' Worked total: for a non-title-bar target that is already foreground and already
			' focused, the fixed pauses are 100 + 200 = 300 ms. For a title-bar target that is
			' already foreground, they are 200 ms, plus 100 ms more if the window had to be
			' restored.
			objTimeWaitTime.Pause(200)

			' Success here means only that the sequence ran. It does not mean foreground or focus
			' was confirmed.
			SetFocus_Browser = True

		End If 'IF hwndIEServer = 0 THEN

		' Both the zero-handle path and the full path end here. Resume Next keeps the release, the
		' conditional detach and the exit trace from raising.
		On Error Resume Next
		' *** Release Objects ***
		objControlWaitTime = Nothing
		objTimeWaitTime = Nothing

		' *** End threads temporarily ***
		If blnThreadsAttached Then _
			blnAttachedThreads = mobjFTWin32.AttachThreadInput(lngIETargetThreadID, lngFTThreadID, False)

		' *** Exit procedure ***
		If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
			mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 1)
		Exit Function

' Because of Resume Next, a failing Win32 or timer call is traced and execution carries on with
' the following statement, including inside the polling loops.
ErrorHandler:
		intErrNumber = Err.Number
		strErrDescription = Err.Description
		If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
			mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), _
							   intErrNumber, strErrDescription)
		Resume Next

	End Function


	''' <summary>
	''' The trimmed custom message takes precedence over a missing element. When the message is
	''' blank and the element is not Nothing, there is no error and the result is True. When there
	''' is an error, the action's ERRORHANDLING value decides the outcome: stop aborts, reports, and
	''' returns False; continue returns False silently; any other value returns True with no action.
	''' </summary>
	Public Function SetSLI(Optional ByVal objHTMLElem As IHTMLElement = Nothing, _
					   Optional ByVal strCustomMessage As String = "") As Boolean

		' *** SetSLI 
		' *** S - Sets Error Message
		' *** L - Sets ErrorLevel
		' *** I - Has Been Run

		Dim strMessage As String = ""

		' Errors are traced and skipped by Resume Next, so an error inside the Stop branch can
		' leave the message or the abort partly done.
		On Error GoTo ErrorHandler

		' *** Assume Stop Error ***
		SetSLI = True

		' *** Default to True - an Error has occurred ***
		Dim blnError As Boolean = True

		' *** Check if an Error Condition exists ***
		If Trim$(strCustomMessage) <> "" Then
			' *** Custom Message Error ***
			strMessage = strCustomMessage
		ElseIf objHTMLElem Is Nothing Then
			' This default text is used only when no custom message was given.
			strMessage = "The target was not found."
		Else
			' *** NO Error Condition Exists ***
			blnError = False
		End If

		Dim intErrNumber As Integer
		Dim strErrDescription As String

		If blnError Then

			' *** Handle the error ***
			Select Case DirectCast(mobjStack.GetCurrentActionToExecute().ExtProp.Value("ERRORHANDLING"), GalvoTra.genmActionErrorHandlingOptions)

				Case GalvoTra.genmActionErrorHandlingOptions.genmActionErrorHandlingOptions_Stop
					SetSLI = False

					' The stopped prefix is added only when the run is not already in the Stop
					' state.
					If mobjRunSettings.RunState <> GalvoTra.genmRunState.genmRunState_Stop Then _
						strMessage = "The script has been stopped.  " & strMessage

					' The abort reason is chosen in priority order: a clicked break button first,
					' then the paused run state, and otherwise an error condition.
					If mobjRunSettings.BreakButtonClicked Then
						mobjAbort.AbortScript(GalvoTra.genmAbortCondition.genmAbortCondition_UsersRequest)
						If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
												"User ABORTED the current execution by clicking the BREAK button!")
					ElseIf mobjRunSettings.RunState = GalvoTra.genmRunState.genmRunState_Pause Then
						mobjAbort.AbortScript(GalvoTra.genmAbortCondition.genmAbortCondition_User_Paused_Execution)
						If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
												"User ABORTED the current execution by clicking the PAUSE button!")
					Else
						mobjAbort.AbortScript(GalvoTra.genmAbortCondition.genmAbortCondition_Error)
						If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
												"The current execution HAS ABORTED with an ERROR CONDITION!")
					End If

					With mobjStack
						If .GetCurrentTaskTypeToExecute = GalvoTra.genmTaskType.genmTaskType_MouseSequence _
					Then

							If .StackType = GalvoTra.genmStackType.genmStackType_Regular Then
								strMessage = strMessage & vbCrLf & vbCrLf &
											 "The problem occurred " &
											 "on step " & CStr(.GetTopStackItem().ActionPointer) &
											 " of the " & mobjActionDefs.RetrieveActionNameFromActionType(
								GalvoTra.genmAction.genmAction_Default_CallMouseSequence) &
											 " on line " &
											 CStr(.StackItems(.StackItems.StackCount - 1).ActionPointer - 1) &
											 " in the task named " &
											 mobjFTWin32.QuoteWrap(.StackItems(.StackItems.StackCount - 1).TaskName, True) &
											 "."
							ElseIf .StackType = GalvoTra.genmStackType.genmStackType_MouseSequence Then
								strMessage = strMessage & vbCrLf & vbCrLf &
										"The problem occurred on step " & CStr(.GetTopStackItem().ActionPointer) &
										" of the Mouse Sequence."
							End If

						Else

							' Outside mouse sequences, the line and task name are appended only
							' when the run is not already stopped.
							If mobjRunSettings.RunState <> GalvoTra.genmRunState.genmRunState_Stop Then _
							strMessage = strMessage & vbCrLf & vbCrLf &
										"The problem occurred " &
										"on line " & CStr(.GetTopStackItem().ActionPointer) &
										" in the task named " &
										mobjFTWin32.QuoteWrap(.GetTopStackItem.TaskName, True) & "."

						End If

					End With 'mobjStack

					' FTError is raised only for an error abort. Break and pause aborts end the
					' run without showing the message. Both And operands are always evaluated.
					If (Not mobjRunSettings.BreakButtonClicked) And (Not mobjRunSettings.RunState = GalvoTra.genmRunState.genmRunState_Pause) Then _
					RaiseEvent FTError(strMessage, "Foxtrot", 0,
									  MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation)

				' Continue reports failure to the caller without an abort, a message or a trace.
				Case GalvoTra.genmActionErrorHandlingOptions.genmActionErrorHandlingOptions_Continue
					SetSLI = False

				' Any other handling option leaves the True default, so the caller sees no stop.
				Case Else 'ActionErrSrchOpts_Goto

			End Select

		End If 'IF blnError THEN

		On Error Resume Next
		Exit Function

ErrorHandler:
		intErrNumber = Err.Number
		strErrDescription = Err.Description
		If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
			mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), _
				intErrNumber, strErrDescription)
		Resume Next

	End Function


	''' <summary>
	''' Follows the same decision as SetSLI, with a zero window handle meaning not found. Its Stop
	''' branch differs: it raises FTAbortProject(True, 999) instead of calling mobjAbort. It always
	''' raises FTError, with no break or pause check. Its location line uses
	''' mobjScriptProject.CurrentTask and has no mouse-sequence detail.
	''' </summary>
	Public Function SetSLI_Wnd(ByVal hwnd As IntPtr, _
					Optional ByVal strCustomMessage As String = "", _
					Optional ByVal blnStopInReadyState As Boolean = False) As Boolean

		' *** SetSLI
		' *** S - Sets Error Message
		' *** L - Sets ErrorLevel
		' *** I - Has Been Run

		Dim strMessage As String = ""

		' Errors are traced and skipped by Resume Next, so an error inside the Stop branch can
		' leave the message or the abort partly done.
		On Error GoTo ErrorHandler

		' *** Assume Stop Error ***
		SetSLI_Wnd = True

		' *** Default to True - an Error has occurred ***
		Dim blnError As Boolean = True

		' *** Check if an Error Condition exists ***
		If Trim$(strCustomMessage) <> "" Then
			' *** Custom Message Error ***
			strMessage = strCustomMessage
		ElseIf hwnd = IntPtr.Zero Then
			strMessage = "The target was not found."
		Else
			' *** NO Error Condition Exists ***
			blnError = False
		End If

		Dim intErrNumber As Integer
		Dim strErrDescription As String

		If blnError Then

			' *** Handle the error ***
			Select Case DirectCast(mobjStack.GetCurrentActionToExecute().ExtProp.Value("ERRORHANDLING"), GalvoTra.genmActionErrorHandlingOptions)

				Case GalvoTra.genmActionErrorHandlingOptions.genmActionErrorHandlingOptions_Stop
					' FTError below is raised for every Stop outcome, so the caller gets both
					' False and a message event.
					SetSLI_Wnd = False
					' When the run is not in the Stop state, or is in it and blnStopInReadyState is
					' set, FTAbortProject is raised before the message is built.
					If (Not mobjRunSettings.RunState = GalvoTra.genmRunState.genmRunState_Stop) Or ((mobjRunSettings.RunState = GalvoTra.genmRunState.genmRunState_Stop) And (blnStopInReadyState)) Then
						RaiseEvent FTAbortProject(True, 999)
						strMessage = "The script has been stopped.  " & strMessage
					End If

					' Worked case: when RunState is Stop and blnStopInReadyState is True, the
					' message gets the stopped prefix but no line or task text. When RunState is
					' Stop and the flag is False, the message gets neither the prefix nor the
					' location.
					If mobjRunSettings.RunState <> GalvoTra.genmRunState.genmRunState_Stop Then _
						strMessage = strMessage & vbCrLf & vbCrLf & _
						"The problem occurred " & _
						"on line " & CStr(mobjStack.GetTopStackItem.ActionPointer) & _
						" in the task named " & _
							mobjFTWin32.QuoteWrap(mobjScriptProject.CurrentTask.TaskName, True) & "."

					RaiseEvent FTError(strMessage, "Foxtrot", 0, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation)

				' Continue reports failure to the caller without an abort or a message.
				Case GalvoTra.genmActionErrorHandlingOptions.genmActionErrorHandlingOptions_Continue
					SetSLI_Wnd = False

				' Any other handling option leaves the True default, so the caller sees no stop.
				Case Else 'ActionErrSrchOpts_Goto

			End Select

		End If 'IF blnError THEN

		On Error Resume Next
		Exit Function

' Errors are traced, and Resume Next continues after the failing statement.
ErrorHandler:
		intErrNumber = Err.Number
		strErrDescription = Err.Description
		If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
			mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription)
		Resume Next

	End Function

#End Region 'Public Functions

End Class
