' Manages the CBrowsers collection of browser wrappers for Internet Explorer windows, using the
' SHDocVw shell window list and mshtml documents. TestShellWindowsCollection walks every shell
' window and only writes trace lines: each window's handle, URL and the element count of its
' document, or the error hit on the way. AddBrowser_IEWindow takes the three window handles of one
' IE tab and either skips them, updates an existing CBrowser that already wraps the same
' WebBrowser, or builds, wires up and adds a new CBrowser. RunSettings.BrowserStatus is set to
' Loading while a new CBrowser is built and set back to Ready on exit.
Option Strict On
Option Explicit On

Imports GalvoTra

Partial Public Class CBrowsers
	Inherits FTCollection.CGeneric_Collection

#Region " Private Member Variables "

	'--------------------------------------------------------------------------------------------------

#End Region

#Region " Private Members - Browser Discovery Methods "

	''' <summary>
	''' Diagnostic only: nothing in the collection changes. Every window is reached by index and
	''' traced, and each step that reads its document is checked on its own so one failing window
	''' does not stop the loop.
	''' </summary>
	Public Sub TestShellWindowsCollection()
		On Error GoTo Error_Renamed
		Dim objWebBrowser As SHDocVw.WebBrowser
		Dim objHTMLDoc As mshtml.HTMLDocument
		Dim objHTMLElems As mshtml.IHTMLElementCollection
		Dim lngElemsLength As Integer
		Dim lngErrNumber As Integer
		Dim strErrDesc As String
		Dim iShellWin As Integer

		For iShellWin = 0 To mobjShellWindows.Count - 1 '-1 because .Count is 1 based, but .Item() is 0 based
			objWebBrowser = DirectCast(mobjShellWindows.Item(iShellWin), SHDocVw.WebBrowser)
			If mobjFTWin32.GetWndClassName(CType(objWebBrowser.HWND, IntPtr)) = "CabinetWClass" Then
				'we just need to skip. we expect this. it is the 'Windows Explorer' window which CAN show up in the Collection and then we are reacting to it. so just skip it.
				If Not mobjDiagnostics Is Nothing Then
					If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "mobjShellWindows.Item(" & iShellWin & ") -> Detected a 'Windows Explorer' Window (ClassName = 'CabinetWClass') -> Skip", 0, 0, False, genmTraceLineColor.gTraceLineColor_Black, True, False)
				End If
			Else
				If Not mobjDiagnostics Is Nothing Then
					If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "mobjShellWindows.Item(" & iShellWin & ") -> objWebBrowser.HWND(" & Hex(objWebBrowser.HWND) & ") -> objWebBrowser.LocationURL(" & objWebBrowser.LocationURL & ")", 0, 0, False, genmTraceLineColor.gTraceLineColor_Black, True, False)
				End If

				' From here on, Resume Next replaces the Error_Renamed handler for the rest of the
				' call, so later errors in any pass are skipped silently unless an Err.Number
				' check below catches them.
				On Error Resume Next
				objHTMLDoc = DirectCast(objWebBrowser.Document, mshtml.HTMLDocument)
				' Err.Number is read right after the cast, so the trace names the exact step that
				' failed; a window with no HTML document, for example, fails here and its element
				' count is never read.
				If Err.Number <> 0 Then
					lngErrNumber = Err.Number
					strErrDesc = Err.Description
					If Not mobjDiagnostics Is Nothing Then
						If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "mobjShellWindows.Item(" & iShellWin & ") -> DirectCast(objWebBrowser.Document, mshtml.HTMLDocument) -> Error " & lngErrNumber & ": '" & strErrDesc & "'", 0, 0, False, genmTraceLineColor.gTraceLineColor_Black, True, False)
					End If
					' Clearing Err keeps this window's error from showing up in the Err.Number
					' check of a later window.
					Err.Clear()
				Else
					On Error Resume Next
					objHTMLElems = DirectCast(objHTMLDoc.all, mshtml.IHTMLElementCollection)
					If Err.Number <> 0 Then
						lngErrNumber = Err.Number
						strErrDesc = Err.Description
						If Not mobjDiagnostics Is Nothing Then
							If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "mobjShellWindows.Item(" & iShellWin & ") -> DirectCast(objHTMLDoc.all, mshtml.IHTMLElementCollection) -> Error " & lngErrNumber & ": '" & strErrDesc & "'", 0, 0, False, genmTraceLineColor.gTraceLineColor_Black, True, False)
						End If
						Err.Clear()
					Else
						On Error Resume Next
						' Reset first so that if reading length raises, the variable holds 0 and
						' not the count from an earlier window.
						lngElemsLength = 0
						lngElemsLength = objHTMLElems.length
						If Err.Number <> 0 Then
							lngErrNumber = Err.Number
							strErrDesc = Err.Description
							If Not mobjDiagnostics Is Nothing Then
								If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "mobjShellWindows.Item(" & iShellWin & ") -> objHTMLElems.length -> Error " & lngErrNumber & ": '" & strErrDesc & "'", 0, 0, False, genmTraceLineColor.gTraceLineColor_Black, True, False)
							End If
							Err.Clear()
						Else
							If Not mobjDiagnostics Is Nothing Then
								If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "mobjShellWindows.Item(" & iShellWin & ") -> objHTMLElems.length = " & lngElemsLength, 0, 0, False, genmTraceLineColor.gTraceLineColor_Black, True, False)
							End If
						End If
					End If
				End If
			End If
			' Under Resume Next a failed assignment leaves the old value in place, so these
			' references are cleared on every pass to stop the next window from reusing this
			' window's document objects.
			objHTMLElems = Nothing
			objHTMLDoc = Nothing
			objWebBrowser = Nothing
		Next
		' Exit Sub keeps the normal path from running into the error block below.
		On Error Resume Next '<- just to be flexible with Err handling
		Exit Sub

Error_Renamed:
		lngErrNumber = Err.Number
		strErrDesc = Err.Description
		If Not mobjDiagnostics Is Nothing Then
			If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), lngErrNumber, strErrDesc, 0, genmTraceLineColor.gTraceLineColor_Red)
		End If
		Resume Next
	End Sub

	''' <summary>
	''' Registers one IE tab, given its Internet Explorer_Server, frame-tab and main-frame handles.
	''' Returns True only when a new CBrowser has been added. Any match with an existing entry, a
	''' zero handle, or a failure to attach the control leaves the result False.
	''' </summary>
	Private Function AddBrowser_IEWindow(hwndIEServer As IntPtr, ByVal hwndIEFrameTab As IntPtr, ByVal hwndMainIEFrame As IntPtr, ByVal blnRefreshDocuments As Boolean) As Boolean
		On Error GoTo Error_Renamed
		Dim blnSuccess As Boolean
		Dim objNewBrowser As CBrowser
		Dim objBrowser As CBrowser
		Dim lngErrNumber As Integer
		Dim strErrDesc As String

		If Not mobjDiagnostics Is Nothing Then
			If mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceEnter(Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.gTraceLineColor_Black)
				mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "hwndIEFrameTab=" & Hex(CType(hwndIEFrameTab, Integer)).ToString & " -> hwndIEServer=" & Hex(hwndIEServer.ToInt32).ToString & " -> hwndMainIEFrame=" & Hex(hwndMainIEFrame.ToInt32).ToString & ")", 0, 0, False, genmTraceLineColor.gTraceLineColor_Black, True, False)
			End If
		End If
		' All three handles must be nonzero; Or evaluates every operand, so each handle is
		' compared even when the first is already zero.
		If hwndIEServer = IntPtr.Zero Or hwndIEFrameTab = IntPtr.Zero Or hwndMainIEFrame = IntPtr.Zero Then
			'we sometimes get an null pointer for the hwndIEFrame, possibly due to the CabinetWClass found in the browser object.Title=Explorer
		Else
			' The key is the tab handle written as decimal text, for example handle &H1A2B gives
			' "6699". The same key is used for the new item and for MyBase.Add, so this check
			' stops a duplicate-key add.
			If ItemExists(CStr(CType(hwndIEFrameTab, Integer))) = True Then
				'Don't Re-Add it.  But, highly unlikely that the hwndTAB does match but the IEServer does NOT, how does that tab fail to refresh it's document etc.?
				If Not mobjDiagnostics Is Nothing Then
					If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "CBrowser obj already EXISTS in the collection for hwndIEFrameTab(" & Hex(CType(hwndIEFrameTab, Integer)).ToString & ") -> LEAVING Function.", 0, 0, False, genmTraceLineColor.gTraceLineColor_Black, True, False)
				End If
			Else
				' A second guard: any entry whose three handles all match this tab is treated as
				' already present, even if its Key is not the tab-handle text.
				For Each objBrowser In Me
					If objBrowser.HwndMainIEFrame = hwndMainIEFrame Then
						If objBrowser.HwndIEFrameTab = hwndIEFrameTab Then
							If objBrowser.HwndIEServer = hwndIEServer Then
								If Not mobjDiagnostics Is Nothing Then
									If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "CBrowser(" & objBrowser.Key & ") is ALREADY ASSOCIATED with -> hwndIEFrameTab(" & Hex(CType(hwndIEFrameTab, Integer)) & ") -> hwndIEServer(" & Hex(hwndIEServer.ToInt32) & ") -> hwndMainIEFrame(" & Hex(hwndMainIEFrame.ToInt32) & ") -> LEAVING Function.", 0, 0, False, genmTraceLineColor.gTraceLineColor_Black, True, False)
								End If
								GoTo Leave_Function
							End If
						End If
					End If
				Next
				' Loading is set before the new CBrowser is built. Leave_Function turns any
				' Loading status back to Ready, whichever path reaches it.
				mobjRunSettings.BrowserStatus = genmBrowserStatus.gBrowserStatus_Loading
				If Not mobjDiagnostics Is Nothing Then
					If mobjDiagnostics.IsTraceOn Then
						mobjDiagnostics.AddTraceDivider("*", 1, 100, genmTraceLineColor.gTraceLineColor_Black)
						mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Before Adding NEW CBrowser object for 'Internet Explorer_Server' Window (" & Hex(hwndIEServer.ToInt32).ToString & ") -> Update Browser Status -> mobjSession.Run.BrowserStatus = genmBrowserStatus.Loading", 1, 0, False, genmTraceLineColor.gTraceLineColor_Black, True, False)
						mobjDiagnostics.AddTraceDivider("*", 1, 100, genmTraceLineColor.gTraceLineColor_Black)
					End If
				End If
				' Shared session objects and helpers are assigned to the new object before
				' SetIEControlFromEmbeddedBrowserHandle is called on it.
				objNewBrowser = New FTBrowser.CBrowser
				With objNewBrowser
					.Key = CStr(CType(hwndIEFrameTab, Integer))
					.BrowserType = genmBrowserType.gBrowserType_IE
					.Diagnostics = mobjDiagnostics
					.SessionSettings = mobjSessionSettings
					.RunSettings = mobjRunSettings
					.FTSendInput = mobjFTSendInput
					.TargetBrowserHelper = mobjTargetBrowserHelper
					.TargetHelper = mobjTargetHelper
					.FTBrowserIE = mobjFTBrowserIE
					' If this returns False, or raises (the handler resumes at the next line and
					' blnSuccess keeps its default False), the half-built object is disposed and
					' never added.
					blnSuccess = .SetIEControlFromEmbeddedBrowserHandle(hwndIEServer)
					If blnSuccess = False Then
						objNewBrowser.Dispose()
						GoTo Leave_Function
					End If
					'2015-09-16: Due to Foxtrot12.exe (SCORM Browser) existing with 2 CBrowser objects (hwndIEFrameTab1 -> hwndIEFrameTab2),
					' and IE10 and newer implements a new Frame Window above the Main IEFrame Window (hwndGrandma), we need to add an additional
					' check to see if the current hwndGrandMa WebBrowser Document URL matches a Tab already in the collection, and if matched
					' then replace the WebBrowser Control on the matched Tab and delete the incoming new SendInputHelper and Tab object.  When
					' we make it through the entire collection of This.ALL and get No Match, then we perform the Add new Tab logic.
					For Each objBrowser In Me
						'2015-09-17: TypeOf() is BAD here because it True for IE_Window and IE_TAB Browser types. And DirectCast() WILL cause an Inv Cast error if we break once again.
						If objBrowser.HwndMainIEFrame = hwndMainIEFrame Then
							' Only IE-type entries under the same main frame whose Key starts with
							' "IE_TAB_" are compared; InStr returns 1 only when the prefix begins
							' the key. Entries keyed by this method hold only digits, so they
							' never match here.
							If objBrowser.BrowserType = genmBrowserType.gBrowserType_IE Then
								If InStr(objBrowser.Key, "IE_TAB_") = 1 Then
									' This comparison needs the WebBrowser control that
									' SetIEControlFromEmbeddedBrowserHandle just attached, which
									' is why the duplicate search runs after that call and not
									' before it.
									If IsSameWebBrowser(objBrowser, objNewBrowser.WebBrowser) = True Then
										If Not mobjDiagnostics Is Nothing Then
											If mobjDiagnostics.IsTraceOn Then
												mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "IsSameWebBrowser() = True -> FrameTab(" & Hex(CType(hwndIEFrameTab, Integer)) & ") -> ALREADY EXISTS in Collection as -> CBrowser: Key(" & objBrowser.Key & "), Cookie(" & CStr(objBrowser.Cookie) & "), BrowserType(" & objBrowser.BrowserType.ToString & "), HwndMainIEFrame(" & Hex(CType(objBrowser.HwndMainIEFrame, Integer)) & "), HwndIEFrameTab(" & Hex(CType(objBrowser.HwndIEFrameTab, Integer)) & "), HwndIEServer(" & Hex(CType(objBrowser.HwndIEServer, Integer)) & ")", 1, 0, False, genmTraceLineColor.gTraceLineColor_Black, True, False)
												mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Update CBrowser(" & objBrowser.Key & ") with -> hwndIEServer(" & Hex(hwndIEServer.ToInt32) & ") -> hwndIEFrameTab(" & Hex(CType(hwndIEFrameTab, Integer)) & ") -> Return True", 0, 0, False, genmTraceLineColor.gTraceLineColor_Black, True, False)
											End If
										End If
										' The matched entry takes the new tab and server handles,
										' and the temporary object is disposed without being
										' added, so the collection size stays the same.
										objBrowser.HwndIEFrameTab = hwndIEFrameTab
										objBrowser.HwndIEServer = hwndIEServer
										objNewBrowser.Dispose()
										objNewBrowser = Nothing
										GoTo Leave_Function
									End If
								End If
							End If
						End If
						' This line is traced for every entry that does not match, including
						' entries skipped by the frame, type or key tests above.
						If Not mobjDiagnostics Is Nothing Then
							If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "IsSameWebBrowser() = False -> FrameTab(" & Hex(CType(hwndIEFrameTab, Integer)) & ") -> does NOT match -> CBrowser: Key(" & objBrowser.Key & "), Cookie(" & CStr(objBrowser.Cookie) & "), BrowserType(" & objBrowser.BrowserType.ToString & "), HwndMainIEFrame(" & Hex(CType(objBrowser.HwndMainIEFrame, Integer)) & "), HwndIEFrameTab(" & Hex(CType(objBrowser.HwndIEFrameTab, Integer)) & "), HwndIEServer(" & Hex(CType(objBrowser.HwndIEServer, Integer)) & ")", 1, 0, False, genmTraceLineColor.gTraceLineColor_Black, True, False)
						End If
					Next
					If Not mobjDiagnostics Is Nothing Then
						If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "IsSameWebBrowser() returned False for all existing CBrowser objects -> FrameTab(" & Hex(CType(hwndIEFrameTab, Integer)) & ") does NOT exist in the Collection -> Add it to the Collection!", 1, 0, False, genmTraceLineColor.gTraceLineColor_Black, True, False)
					End If
					' Handles are stored only after the duplicate search has failed. The main
					' frame also serves as the top parent window.
					.HwndIEServer = hwndIEServer
					.HwndIEFrameTab = hwndIEFrameTab
					.HwndTopParentWindow = hwndMainIEFrame
					.HwndMainIEFrame = hwndMainIEFrame
					' The collection-level flags choose which HTML document events the new browser
					' will handle; each of the ten event types is copied one by one.
					.HandleHTMLDocEvent(genmHTMLEventType.gHTMLEventType_OnClick) = mblnHandleOnClick
					.HandleHTMLDocEvent(genmHTMLEventType.gHTMLEventType_OnFocusIn) = mblnHandleOnFocusIn
					.HandleHTMLDocEvent(genmHTMLEventType.gHTMLEventType_OnFocusOut) = mblnHandleOnFocusOut
					.HandleHTMLDocEvent(genmHTMLEventType.gHTMLEventType_OnKeyDown) = mblnHandleOnKeyDown
					.HandleHTMLDocEvent(genmHTMLEventType.gHTMLEventType_OnKeyPress) = mblnHandleOnKeyPress
					.HandleHTMLDocEvent(genmHTMLEventType.gHTMLEventType_OnKeyUp) = mblnHandleOnKeyUp
					.HandleHTMLDocEvent(genmHTMLEventType.gHTMLEventType_OnMouseDown) = mblnHandleOnMouseDown
					.HandleHTMLDocEvent(genmHTMLEventType.gHTMLEventType_OnMouseMove) = mblnHandleOnMouseMove
					.HandleHTMLDocEvent(genmHTMLEventType.gHTMLEventType_OnMouseOver) = mblnHandleOnMouseOver
					.HandleHTMLDocEvent(genmHTMLEventType.gHTMLEventType_OnMouseUp) = mblnHandleOnMouseUp
					' These subscriptions let the browser call back into the collection to find
					' its server window again or to locate an element's parent document.
					AddHandler .RefindHwndIEServer, New CBrowser.RefindHwndIEServerHandler(AddressOf Me.RefindHwndIEServer_EventHandler)
					AddHandler .FindElementsParentDoc, New CBrowser.FindElementsParentDocEventHandler(AddressOf Me.FindElementsParentDoc_EventHandler)
					' The caller decides whether documents are loaded now; when False, the browser
					' is added without refreshing them.
					If blnRefreshDocuments = True Then .RefreshDocuments()
				End With
				If Not mobjDiagnostics Is Nothing Then
					If mobjDiagnostics.IsTraceOn Then
						mobjDiagnostics.AddTraceDivider("*", 1, 100, genmTraceLineColor.gTraceLineColor_Black)
						mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Add CBrowser to Collection using HwndIEFrameTab for the Key -> '" & objNewBrowser.Key & "'", 1, 0, False, genmTraceLineColor.gTraceLineColor_Black, True, False)
						mobjDiagnostics.AddTraceDivider("*", 1, 100, genmTraceLineColor.gTraceLineColor_Black)
					End If
				End If
				MyBase.Add(objNewBrowser, objNewBrowser.Key)
				If Not mobjDiagnostics Is Nothing Then
					If mobjDiagnostics.IsTraceOn Then
						mobjDiagnostics.AddTraceDivider("*", 1, 100, genmTraceLineColor.gTraceLineColor_Black)
						mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Added objNewBrowser to collection -> MyBase.Add(objNewBrowser, " & objNewBrowser.Key & ")", 1, 0, False, genmTraceLineColor.gTraceLineColor_Black, True, False)
						mobjDiagnostics.AddTraceDivider("*", 1, 100, genmTraceLineColor.gTraceLineColor_Black)
					End If
				End If
				' The only assignment of True.
				AddBrowser_IEWindow = True
			End If
		End If
' Every path, including the early skips and failed attaches, joins here for the status reset and
' the exit trace.
Leave_Function:
		On Error Resume Next
		' Only a Loading status is changed, so a status other than Loading is left as it was.
		If mobjRunSettings.BrowserStatus = genmBrowserStatus.gBrowserStatus_Loading Then
			If Not mobjDiagnostics Is Nothing Then
				If mobjDiagnostics.IsTraceOn Then
					mobjDiagnostics.AddTraceDivider("*", 1, 100, genmTraceLineColor.gTraceLineColor_Black)
					mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Update Browser Status -> mobjSession.Run.BrowserStatus = genmBrowserStatus.Ready", 1, 0, False, genmTraceLineColor.gTraceLineColor_Black, True, False)
					mobjDiagnostics.AddTraceDivider("*", 1, 100, genmTraceLineColor.gTraceLineColor_Black)
				End If
			End If
			mobjRunSettings.BrowserStatus = genmBrowserStatus.gBrowserStatus_Ready
		End If
		' Only the local reference is cleared; an added browser stays reachable through the
		' collection.
		objNewBrowser = Nothing
		If Not mobjDiagnostics Is Nothing Then
			If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.gTraceLineColor_Black)
		End If
		' Exit Function keeps the normal path from running into the error block.
		Exit Function

' Logs the error, and Resume Next continues at the statement after the one that failed. Because of
' this, a failure partway through still runs the later steps and then Leave_Function.
Error_Renamed:
		lngErrNumber = Err.Number
		strErrDesc = Err.Description
		If Not mobjDiagnostics Is Nothing Then
			If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), lngErrNumber, strErrDesc, 0, genmTraceLineColor.gTraceLineColor_Red)
		End If
		Resume Next
	End Function

#End Region

End Class
