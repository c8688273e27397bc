' Registers embedded HTML browser controls that sit outside a normal tabbed browser frame into the
' CBrowsers keyed collection, and records the window handles of newly created frame tabs.
' AddBrowser_NonIEWindow validates an IE server window handle, may refine the browser type from
' the caption of its dialog-frame parent, and builds a CBrowser wired with the collection's shared
' settings and event flags. It fetches the page's HTML document and adds the object under the
' handle's decimal string key, but only when the document was obtained and the window still
' exists. AddNewFrameTabWindowHandle appends to maryHwndNewFrameTabWindows and moves the shared
' run-settings BrowserStatus to PreparingToAddIEFrameTabHostedWindow, a state that
' AddBrowser_NonIEWindow returns to Ready after it handles a dialog-frame browser. Both methods
' trace errors through the diagnostics object and carry on rather than throwing.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports QuataTia
Imports EvlaRo
Imports GalvoTra
Imports FTCollection
Imports JalriRel
Imports FTSendInput
Imports CyleNo
Imports FTTimer
Imports FTWin32
Imports FenreBex


Partial Public Class CBrowsers
	Inherits CGeneric_Collection
	Implements IDisposable

#Region "CBrowsers Class - Member variables"
#End Region

#Region "CBrowsers Class - Object Property Settings"
#End Region

	''' <summary>
	''' Returns True only when a new CBrowser was added to the collection. It returns False for an
	''' Unknown type, a zero handle, a window of another class, a key that is already present, a
	''' missing HTML document or a window that has closed. hwndTridentDlgFrame is read only when the
	''' type is TridentDlgFrame, and intDelay_Milliseconds only when blnApplyDelay is True.
	''' </summary>
	Public Function AddBrowser_NonIEWindow(ByVal hwndIEServer As IntPtr,
																					ByVal venmBrowserType As genmBrowserType,
																					ByVal blnApplyDelay As Boolean,
																					ByVal hwndTridentDlgFrame As IntPtr,
																					Optional ByVal intDelay_Milliseconds As Integer = 3000) As Boolean

		Dim mobjNewBrowser As CBrowser
		Dim mobjHTMLDoc As mshtml.HTMLDocument
		Dim mstrCaption As String
		' These three browser interfaces are passed to GetSHDocVwBrowserFromHandle together with
		' the document, but only the document is read afterwards.
		Dim mobjIE As SHDocVw.InternetExplorer
		Dim mobjWebBrowser As SHDocVw.WebBrowser
		Dim mobjWebBrowserV1 As SHDocVw.WebBrowser_V1

		' # Setup Local ERROR handler.
		On Error GoTo ErrHandler

		' # Trace message.
		If mobjDiagnostics IsNot Nothing Then
			' The enter trace is paired with the exit trace near the end. Rejected input falls
			' through to that common tail instead of leaving early, so both traces are always
			' written.
			If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter( _
					System.Reflection.MethodInfo.GetCurrentMethod(), _
					1, genmTraceLineColor.Black)
		End If

		' # Init Default return value.
		AddBrowser_NonIEWindow = False

		' >> start code portion
		If venmBrowserType = genmBrowserType.Unknown Then
			' The type is checked before the handle, so an Unknown type is rejected without any
			' window calls being made.
			If mobjDiagnostics IsNot Nothing Then
				If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem( _
						System.Reflection.MethodInfo.GetCurrentMethod(), _
						"venmBrowserType = genmBrowserType.Unknown -> Unspecified Browser Type -> Exit Function!", _
						1, 0, False, genmTraceLineColor.Black, True, False)
			End If

		ElseIf hwndIEServer = IntPtr.Zero Then
			' A zero handle cannot name a window, so the class-name lookup below is skipped for
			' it.
			If mobjDiagnostics IsNot Nothing Then
				If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem( _
						System.Reflection.MethodInfo.GetCurrentMethod(), _
						"hwndIEServer = 0 -> Invalid Handle -> Exit Function!", _
						1, 0, False, genmTraceLineColor.Black, True, False)
			End If

		ElseIf mobjFTWin32.GetWndClassName(hwndIEServer) <> "Internet Explorer_Server" Then
			' The handle must belong to the HTML rendering child window itself. A handle to a
			' frame or a dialog window fails here, and its actual class name is logged so the
			' caller's mistake can be seen.
			If mobjDiagnostics IsNot Nothing Then
				If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem( _
						System.Reflection.MethodInfo.GetCurrentMethod(), _
						"hwndIEServer(" + Hex(hwndIEServer.ToInt32).ToString _
				+ ") does NOT have ClassName 'Internet Explorer_Server' -> ClassName='" _
				+ mobjFTWin32.GetWndClassName(hwndIEServer) + "'", _
					1, 0, False, genmTraceLineColor.Black, True, False)
			End If

		Else

			' # Only applies to TridentDlgFrame...
			If venmBrowserType = genmBrowserType.TridentDlgFrame Then

				' Only the dialog-frame type reads the parent window's caption. All other types go
				' straight to the collection check below.
				If mobjDiagnostics IsNot Nothing Then
					If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem( _
							System.Reflection.MethodInfo.GetCurrentMethod(), _
							"venmBrowserType = genmBrowserType.TridentDlgFrame -> hwndIEServer(" _
					+ Hex(hwndIEServer.ToInt32).ToString + ") is HOSTED in a 'Internet Explorer_TridentDlgFrame' Window (" _
					+ Hex(hwndTridentDlgFrame.ToInt32).ToString + ")", _
						1, 0, False, genmTraceLineColor.Black, True, False)
				End If

				' # Get Caption from Parent Trident Window.
				mstrCaption = mobjFTWin32.GetWndCaption(hwndTridentDlgFrame, _
						False, genmGetWindowCaptionMethod.FromWindowText)

				' InStr returns a 1-based position, or 0 when the text is absent, and
				' CompareMethod.Text ignores letter case. Any caption that contains the text
				' anywhere therefore promotes the type. Because venmBrowserType is ByVal, the new
				' type affects only this call: the new browser's BrowserType, the trace wording
				' and the status reset at the end.
				If InStr(1, mstrCaption, "AMISYS Advance", CompareMethod.Text) > 0 Then
					venmBrowserType = genmBrowserType.AmisysTridentDlgFrame

					If mobjDiagnostics IsNot Nothing Then
						If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem( _
								System.Reflection.MethodInfo.GetCurrentMethod(), _
								"hwndIEServer(" + Hex(hwndIEServer.ToInt32).ToString _
						+ ") -> Parent 'Internet Explorer_TridentDlgFrame' Window (" _
						+ Hex(hwndTridentDlgFrame.ToInt32).ToString + ") Caption = '" + mstrCaption _
						+ "' -> Set venmBrowserType = genmBrowserType.AmisysTridentDlgFrame", _
							1, 0, False, genmTraceLineColor.Black, True, False)
					End If
				Else
					' The type stays TridentDlgFrame, which still qualifies for the status reset
					' at the end.
					If mobjDiagnostics IsNot Nothing Then
						If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem( _
								System.Reflection.MethodInfo.GetCurrentMethod(), _
								"hwndIEServer(" + Hex(hwndIEServer.ToInt32).ToString _
						+ ") -> Parent 'Internet Explorer_TridentDlgFrame' Window (" _
						+ Hex(hwndTridentDlgFrame.ToInt32).ToString + ") Caption = '" + mstrCaption _
						+ "' -> NOT an Amisys TridentDlgFrame Window", _
							1, 0, False, genmTraceLineColor.Black, True, False)
					End If
				End If 'If InStr(1, mstrCaption, "AMISYS Advance", vbTextCompare) > 0 Then

			End If 'If venmBrowserType = genmbrowsertype.TridentDlgFrame Then

			' # If the IEServer does NOT exist - add it to the Collection.
			If Not MyBase.ItemExists(CStr(CInt(hwndIEServer))) Then
				' The lookup key is the handle converted to Integer and then to a decimal string.
				' A handle that already exists is never added twice.
				If mobjDiagnostics IsNot Nothing Then
					If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem( _
							System.Reflection.MethodInfo.GetCurrentMethod(), _
							"IE Control (" + Hex(hwndIEServer.ToInt32).ToString _
					+ ") does NOT exist in Collection -> Add it to Collection", _
						1, 0, False, genmTraceLineColor.Black, True, False)
				End If

				' # Create a new instance
				mobjNewBrowser = New CBrowser

				' # Populate the new object's Properties.
				With mobjNewBrowser
					' The key must be built exactly as in the ItemExists check, or duplicates
					' would slip through. For example, handle &H4A2B6 becomes the key "303798".
					.Key = CStr(CInt(hwndIEServer))
					.BrowserType = venmBrowserType
					' Each new browser is given the same diagnostics, settings, input and helper
					' objects that the collection holds.
					.Diagnostics = mobjDiagnostics
					.SessionSettings = mobjSessionSettings
					.RunSettings = mobjRunSettings
					.FTSendInput = mobjFTSendInput
					.TargetBrowserHelper = mobjTargetBrowserHelper
					.TargetHelper = mobjTargetHelper

					' # Apply the collection's Browser Event settings.
					.HandleHTMLDocEvent(genmHTMLEventType.OnClick) = mblnHandleOnClick
					' The event flags are copied as Boolean values when the browser is created.
					' Changing an mblnHandle field later does not alter browsers that were already
					' added by this method.
					.HandleHTMLDocEvent(genmHTMLEventType.OnFocusIn) = mblnHandleOnFocusIn
					.HandleHTMLDocEvent(genmHTMLEventType.OnFocusOut) = mblnHandleOnFocusOut
					.HandleHTMLDocEvent(genmHTMLEventType.OnKeyDown) = mblnHandleOnKeyDown
					.HandleHTMLDocEvent(genmHTMLEventType.OnKeyPress) = mblnHandleOnKeyPress
					.HandleHTMLDocEvent(genmHTMLEventType.OnKeyUp) = mblnHandleOnKeyUp
					.HandleHTMLDocEvent(genmHTMLEventType.OnMouseDown) = mblnHandleOnMouseDown
					.HandleHTMLDocEvent(genmHTMLEventType.OnMouseMove) = mblnHandleOnMouseMove
					.HandleHTMLDocEvent(genmHTMLEventType.OnMouseOver) = mblnHandleOnMouseOver
					.HandleHTMLDocEvent(genmHTMLEventType.OnMouseUp) = mblnHandleOnMouseUp

					' # Populate the RefindHwndIEServer Event Handler.
					AddHandler .RefindHwndIEServer, AddressOf RefindHwndIEServer_EventHandler

					' # Populate the FindElementsParentDoc Event Handler
					AddHandler .FindElementsParentDoc, AddressOf FindElementsParentDoc_EventHandler

					' This is the same helper object used below to resolve the HTML document from
					' the handle.
					.FTBrowserIE = mobjFTBrowserIE

					' # Populate the Browser's new object with basic properties.
					.HwndIEServer = hwndIEServer
					' The top parent is derived from the IE server handle itself. For a
					' dialog-frame browser it may differ from hwndTridentDlgFrame.
					.HwndTopParentWindow = mobjFTWin32.GetTopParentWindow(hwndIEServer)

					If mobjDiagnostics IsNot Nothing Then
						If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem( _
								System.Reflection.MethodInfo.GetCurrentMethod(), _
									"objNewBrowser.HwndIEServer = " + Hex(mobjNewBrowser.HwndIEServer.ToInt32) _
						+ " -> objNewBrowser.HwndTopParentWindow = " + Hex(mobjNewBrowser.HwndTopParentWindow.ToInt32), _
							1, 0, False, genmTraceLineColor.Black, True, False)
					End If
					' Zero marks this browser as having no frame tab and no main browser frame,
					' unlike browsers hosted in a tabbed frame.
					.HwndIEFrameTab = IntPtr.Zero
					.HwndMainIEFrame = IntPtr.Zero

					' # Wait (default to 3) seconds to give the page time to finish loading.
					' # Only applies to new Browsers opened par a user Manual Click event.
					If blnApplyDelay Then
						If mobjDiagnostics IsNot Nothing Then
							If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem( _
									System.Reflection.MethodInfo.GetCurrentMethod(), _
                    "Before retrieving HTML Document, WAIT a few Seconds to give the Document time to FINISH Loading.", _
									1, 0, False, genmTraceLineColor.Black, True, False)
						End If 'If mobjDiagnostics IsNot Nothing Then
						' This blocks the calling thread; with the default of 3000 it waits 3
						' seconds before the document is requested. Without the wait, a page that
						' is still loading may not yield a document yet.
						mobjTimer.Pause(intDelay_Milliseconds, 0)
					End If 'If blnApplyDelay Then

					' # Get the Browser's corresponding HTML Document.
          mobjFTBrowserIE.GetSHDocVwBrowserFromHandle(hwndIEServer, _
                  mobjIE, mobjWebBrowser, mobjWebBrowserV1, mobjHTMLDoc)

					' # Verify HTML Document was succesfully retrieved. NOTE: IE Docked PDF documents
					' # result in a failure to retrieve HTML Document when invoked by the clsHTML.vb Timer class.
					If mobjHTMLDoc Is Nothing Then
						' On this path the browser object is discarded without being added, and
						' the return value stays False.
						If mobjDiagnostics IsNot Nothing Then
							If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem( _
									System.Reflection.MethodInfo.GetCurrentMethod(), _
									"FAILED to retrieve HTMLDocument from IE Server Window (" _
							+ Hex(hwndIEServer.ToInt32).ToString + ") -> Do NOT Add the Browser object to the Collection!", _
									1, 0, False, genmTraceLineColor.Black, True, False)
						End If 'If mobjDiagnostics IsNot Nothing Then
					Else
						' The document title is read only for the trace text.
						If mobjDiagnostics IsNot Nothing Then
							If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem( _
									System.Reflection.MethodInfo.GetCurrentMethod(), _
								"SUCCESSFULLY retrieved HTMLDocument from IE Server Window (" _
							+ Hex(hwndIEServer.ToInt32).ToString + ") -> objHTMLDoc.Title='" + mobjHTMLDoc.title + "'", _
									1, 0, False, genmTraceLineColor.Black, True, False)
						End If 'If mobjDiagnostics IsNot Nothing Then

						' # Update TridentHTMLWinID, DocumentID and FrameName properties.
            .RefreshDocuments_IEWindow(mobjHTMLDoc)

						' # Verify the HWND is still in LIVE status.
						' # Applies to TridentDlgFrame & Amisys type Browser objects.
						If Not mobjFTWin32.IsWindow(hwndIEServer) Then
							' The window can close during the delay or the document fetch, so
							' liveness is checked last. A closed window is never added, even
							' though its document was obtained.
							If mobjDiagnostics IsNot Nothing Then
								If mobjDiagnostics.IsTraceOn Then
									mobjDiagnostics.AddTraceDivider("*", 2, 100, genmTraceLineColor.Black)
									mobjDiagnostics.AddTraceItem( _
											System.Reflection.MethodInfo.GetCurrentMethod(), _
										"User CLOSED the IE Window BEFORE getting the chance to Add it to the Collection -> Do NOT Add the Browser object to the Collection!", _
										2, 0, False, genmTraceLineColor.Black, True, False)
									mobjDiagnostics.AddTraceDivider("*", 2, 100, genmTraceLineColor.Black)
								End If 'If mobjDiagnostics.IsTraceOn Then
							End If 'If mobjDiagnostics IsNot Nothing Then
						Else
							' Only this branch reaches the Add and the True result.
							If mobjDiagnostics IsNot Nothing Then
								If mobjDiagnostics.IsTraceOn Then
									mobjDiagnostics.AddTraceDivider("*", 1, 100, genmTraceLineColor.Black)
									mobjDiagnostics.AddTraceItem( _
											System.Reflection.MethodInfo.GetCurrentMethod(), _
										"Add CBrowser to Collection using hwndIEServer for the Key -> '" + CStr(mobjNewBrowser.Key) + "'", _
										1, 0, False, genmTraceLineColor.Black, True, False)
									mobjDiagnostics.AddTraceDivider("*", 1, 100, genmTraceLineColor.Black)
								End If
							End If 'If mobjDiagnostics IsNot Nothing Then

							' # Add the new Browser object to the Browser collection.
							MyBase.Add(mobjNewBrowser, mobjNewBrowser.Key)

							' The branches below choose only the trace wording; the browser has
							' already been added whichever branch runs.
							If mobjDiagnostics IsNot Nothing Then
								If mobjDiagnostics.IsTraceOn Then
									With mobjDiagnostics

										.AddTraceDivider("*", 2, 100, genmTraceLineColor.Black)
										If venmBrowserType = genmBrowserType.TridentDlgFrame _
										Or venmBrowserType = genmBrowserType.AmisysTridentDlgFrame Then

											.AddTraceItem( _
									System.Reflection.MethodInfo.GetCurrentMethod(), _
									"Added TridentDlgFrame (" + Hex(hwndTridentDlgFrame.ToInt32) + ")" _
							 + " Browser to collection -> Use hwndIEServer (" + mobjNewBrowser.Key + ")" _
							 + " as the CBrowser KEY", _
											2, 0, False, genmTraceLineColor.Black, True, False)

										ElseIf venmBrowserType = genmBrowserType.AttachmateReflectionTerminal Then
											.AddTraceItem( _
									System.Reflection.MethodInfo.GetCurrentMethod(), _
									"Added Attachmate Reflection Browser to collection" _
							 + "  -> Use hwndIEServer (" + mobjNewBrowser.Key + ")" _
							 + " as the CBrowser KEY", _
											2, 0, False, genmTraceLineColor.Black, True, False)

										ElseIf venmBrowserType = genmBrowserType.HtmlHta Then
											.AddTraceItem( _
									System.Reflection.MethodInfo.GetCurrentMethod(), _
									"Added HTA hosted Browser to collection" _
							 + "  -> Use hwndIEServer (" + mobjNewBrowser.Key + ")" _
							 + " as the CBrowser KEY", _
											2, 0, False, genmTraceLineColor.Black, True, False)

										ElseIf venmBrowserType = genmBrowserType.Parentless Then
											.AddTraceItem( _
									System.Reflection.MethodInfo.GetCurrentMethod(), _
									"Added PARENTLESS Browser to collection" _
							 + "  -> Use hwndIEServer (" + mobjNewBrowser.Key + ")" _
							 + " as the CBrowser KEY", _
											2, 0, False, genmTraceLineColor.Black, True, False)

										Else
											.AddTraceItem( _
									System.Reflection.MethodInfo.GetCurrentMethod(), _
								"UNRECOGNIZED Browser Type (hwndIEServer=" + Hex(hwndIEServer.ToInt32) + ") -> Do NOT add to Browser collection", _
											2, 0, False, _
									genmTraceLineColor.Black, True, False)

										End If 'If venmbrowsertype = genmbrowsertype.TridentDlgFrame Then
										.AddTraceDivider("*", 2, 100, genmTraceLineColor.Black)
									End With 'With mobjDiagnostics
								End If 'If mobjDiagnostics.IsTraceOn Then
							End If 'If mobjDiagnostics IsNot Nothing Then
							' This is the only place the result becomes True.
							AddBrowser_NonIEWindow = True
						End If 'If Not mobjFTWin32.IsWindow(hwndIEServer) Then
					End If 'If mobjHTMLDoc Is Nothing Then
				End With 'With mobjNewBrowser
			Else
				' The existing entry is left exactly as it is; nothing on it is refreshed and the
				' result stays False.
				If mobjDiagnostics IsNot Nothing Then
					If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem( _
							System.Reflection.MethodInfo.GetCurrentMethod(), _
					"CBrowser obj already EXISTS in the collection -> Do NOT Add it to the Browsers collection!", _
						1, 0, False, genmTraceLineColor.Black, True, False)
				End If

				' # Either the TridentDlgFrame Browser OR an IE Trident Browser hosting an
				' # external ActiveX object REEXISTS in the Browsers collection.

			End If 'If Not MyBase.ItemExists(CStr(CInt(hwndIEServer))) Then
		End If 'If venmBrowserType = genmBrowserType.Unknown Then
		' << end code portion

		' # Suppress local error handler.
		On Error Resume Next

		' # Update Browser Status.
		If venmBrowserType = genmBrowserType.TridentDlgFrame _
		Or venmBrowserType = genmBrowserType.AmisysTridentDlgFrame Then

			' This tail runs for every outcome, including rejected input and failed adds, but only
			' for the two dialog-frame types. For example, AddNewFrameTabWindowHandle sets
			' PreparingToAddIEFrameTabHostedWindow, and a following call here for a dialog-frame
			' browser returns the status to Ready. Any other status is left alone.
			If mobjRunSettings.BrowserStatus = genmBrowserStatus.PreparingToAddIEFrameTabHostedWindow Then

				If mobjDiagnostics IsNot Nothing Then
					If mobjDiagnostics.IsTraceOn Then
						mobjDiagnostics.AddTraceDivider("*", 1, 100, genmTraceLineColor.Black)
						mobjDiagnostics.AddTraceItem( _
								System.Reflection.MethodInfo.GetCurrentMethod(), _
							"Update Browser Status -> mobjSession.Run.BrowserStatus = genmBrowserStatus.Ready", _
							1, 0, False, genmTraceLineColor.Black, True, False)
						mobjDiagnostics.AddTraceDivider("*", 1, 100, genmTraceLineColor.Black)
					End If
				End If 'If mobjDiagnostics IsNot Nothing Then
				mobjRunSettings.BrowserStatus = genmBrowserStatus.Ready
			End If 'If mobjRunSettings.BrowserStatus = genmBrowserStatus.PreparingToAddIEFrameTabHostedWindow Then
		End If 'If venmbrowsertype = genmbrowsertype.TridentDlgFrame Then

		' # Release object references.
		mobjHTMLDoc = Nothing
		' Clearing the local reference does not affect a browser already added, because the
		' collection still holds it.
		mobjNewBrowser = Nothing

		' # Trace message.
		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit( _
					System.Reflection.MethodInfo.GetCurrentMethod(), _
					1, genmTraceLineColor.Black)
		End If

		' This keeps normal flow from falling into the error handler below.
		Exit Function
ErrHandler:
		' Err is captured at once, before any further calls run in the handler.
		Dim errNumber As Integer = Err.Number
		Dim errDescription As String = Err.Description

		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr( _
					System.Reflection.MethodInfo.GetCurrentMethod(), _
							errNumber, errDescription, _
					0, genmTraceLineColor.Red)
		End If
		' Resume Next continues at the statement after the one that failed, so an error is only
		' traced and does not end the method. The remaining steps, including the status reset and
		' the exit trace, still run.
		Resume Next

	End Function

	''' <summary>
	''' Appends hwndFrameTab to maryHwndNewFrameTabWindows, growing the array by one element per
	''' call without checking for duplicates. The array must already be dimensioned, because UBound
	''' is taken on it. For example, an array dimensioned with a single slot 0 has UBound 0, so the
	''' first handle lands at index 1.
	''' </summary>
	Public Sub AddNewFrameTabWindowHandle(ByVal hwndFrameTab As IntPtr)
		' # Manages the aggregation the Array of Window handles for new Frame Tabs.
		Dim i As Integer

		' # Setup Local ERROR handler.
		On Error GoTo ErrHandler

		' # Detect when a new Browser Window is open after having read the Session file.
		If mobjRunSettings.BrowserStatus <> genmBrowserStatus.FoundNewBrowser_ProcessingFrameset Then
			' Any status other than FoundNewBrowser_ProcessingFrameset is overwritten, for example
			' Ready becomes PreparingToAddIEFrameTabHostedWindow. AddBrowser_NonIEWindow later
			' returns this state to Ready after it handles a dialog-frame browser.
			mobjRunSettings.BrowserStatus = genmBrowserStatus.PreparingToAddIEFrameTabHostedWindow
			If mobjDiagnostics IsNot Nothing Then
				If mobjDiagnostics.IsTraceOn Then
					mobjDiagnostics.AddTraceDivider("*", 1, 100, genmTraceLineColor.Black)
					mobjDiagnostics.AddTraceItem( _
							System.Reflection.MethodInfo.GetCurrentMethod(), _
                    "Detected Creation of 'Frame Tab' Window (" + Hex(hwndFrameTab.ToInt32) _
						+ ") -> Update Browser Status -> mobjRunSettings.BrowserStatus = " _
						+ mobjRunSettings.BrowserStatus.ToString, _
						1, 0, False, genmTraceLineColor.Black, True, False)
					mobjDiagnostics.AddTraceDivider("*", 1, 100, genmTraceLineColor.Black)
				End If
			End If 'If mobjDiagnostics IsNot Nothing Then
		Else
			' While a frameset is being processed, the status is left untouched and only the
			' handle is recorded.
			If mobjDiagnostics IsNot Nothing Then
				If mobjDiagnostics.IsTraceOn Then
					mobjDiagnostics.AddTraceDivider("-", 1, 100, genmTraceLineColor.Black)
					mobjDiagnostics.AddTraceItem( _
							System.Reflection.MethodInfo.GetCurrentMethod(), _
                "Detected Creation of 'Frame Tab' Window (" + Hex(hwndFrameTab.ToInt32) _
						+ ") -> LEAVE Browser Status -> Current Value -> mobjRunSettings.BrowserStatus = " _
						+ mobjRunSettings.BrowserStatus.ToString, _
						1, 0, False, genmTraceLineColor.Black, True, False)
					mobjDiagnostics.AddTraceDivider("-", 1, 100, genmTraceLineColor.Black)
				End If
			End If 'If mobjDiagnostics IsNot Nothing Then
		End If

		' # Add the new Window Handle to the array.
		ReDim Preserve maryHwndNewFrameTabWindows(UBound(maryHwndNewFrameTabWindows, 1) + 1)
		' The new handle always goes into the last slot, just created by the ReDim Preserve above.
		maryHwndNewFrameTabWindows(UBound(maryHwndNewFrameTabWindows, 1)) = hwndFrameTab
		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn Then

				mobjDiagnostics.AddTraceDivider("+", 1, 100, genmTraceLineColor.Black)
				mobjDiagnostics.AddTraceItem( _
						System.Reflection.MethodInfo.GetCurrentMethod(), _
					"Aft ADDING Window Handle to maryHwndNewFrameTabWindows[]", _
					1, 0, False, genmTraceLineColor.Black, True, False)
				' When tracing is on, the whole array is dumped on every call, so the trace output
				' grows with the number of handles stored.
				For i = 0 To UBound(maryHwndNewFrameTabWindows, 1)
					mobjDiagnostics.AddTraceItem( _
							System.Reflection.MethodInfo.GetCurrentMethod(), _
						"maryHwndNewFrameTabWindows[" + CStr(i) + "] = " _
						+ Hex(maryHwndNewFrameTabWindows(i).ToInt32), _
						2, 0, False, genmTraceLineColor.Black, True, False)
				Next 'For i = 0 To UBound(maryHwndNewFrameTabWindows, 1)
				mobjDiagnostics.AddTraceDivider("+", 1, 100, genmTraceLineColor.Black)
			End If
		End If 'If mobjDiagnostics IsNot Nothing Then

		' # Suppress local error handler.
		On Error Resume Next

		' This keeps normal flow from falling into the error handler below.
		Exit Sub
ErrHandler:
		' Err is captured before anything else runs in the handler.
		Dim errNumber As Integer = Err.Number
		Dim errDescription As String = Err.Description

		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr( _
					System.Reflection.MethodInfo.GetCurrentMethod(), _
							errNumber, errDescription, _
					0, genmTraceLineColor.Red)
		End If
		' Execution resumes after the failing statement, so for example a failed ReDim is traced
		' and the method still completes without throwing.
		Resume Next

	End Sub

End Class
