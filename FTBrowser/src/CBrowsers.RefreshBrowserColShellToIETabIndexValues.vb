' Partial class CBrowsers adds three refresh routines to the browser collection.
' RefreshBrowserCol_Shell wraps the WebBrowser and cookie it is given in a new CBrowser and
' classifies it by the Win32 class name of its window. Only an "IEFrame" window is handed to
' AddBrowser_Shell; in every other case the new CBrowser is disposed.
' RefreshBrowserCol_TridentDlgFrame walks the top-level "Internet Explorer_TridentDlgFrame"
' windows and registers each one's "Internet Explorer_Server" child through
' AddBrowser_NonIEWindow. RefreshBrowserIETabIndexValues gathers the distinct main IE frame
' handles of browsers already in the collection and has RefreshBrowserIETabIndexValues_ByIEFrame
' renumber the tabs of each, with retries.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports System.Threading
Imports mshtml
Imports SHDocVw
Imports JalriRel
Imports GalvoTra
Imports FTTimer
Imports EvlaRo
Imports FTCollection
Imports FTWin32
Imports FenreBex
Imports CyleNo

Partial Public Class CBrowsers
	Inherits CGeneric_Collection
	Implements IDisposable
	
	'################################# CBROWSERS CLASS VARIABLES ##################################
	'############################# END OF CBROWSERS CLASS VARIABLES ###############################
	
	Private Function RefreshBrowserCol_Shell(ByVal intCookie As Integer, ByRef objNewWebBrowser As WebBrowser) As Boolean
		
		' Any runtime error jumps to ErrorHandler, which traces it and resumes at the following
		' statement, so a failure part-way through setup does not stop the function from reaching
		' its cleanup section.
		On Error GoTo ErrorHandler
		
		Dim objNewBrowser As CBrowser = Nothing
		' Set True when assigning the WebBrowser to the new CBrowser took more than 700 ms, and
		' passed on to AddBrowser_Shell.
		Dim blnConcerningElapsedTime As Boolean
		Dim objHighPerformanceTimer As CHighPerformanceTimer = Nothing
		Dim dblElapsedMS As Double
		
		Dim strTemp As String = String.Empty
		Dim intTemp As Integer = 0
		Dim strTempMsg As String = String.Empty
		
		Dim strResult As String = String.Empty
		
		Dim strClassName As String = String.Empty
		
		Dim objTemp As Object
		
		If Not mobjDiagnostics Is Nothing Then
			If mobjDiagnostics.IsTraceOn = True Then
				mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), "Thread = " & Thread.CurrentThread.GetApartmentState.ToString)
			End If
		End If
		
		'Initialise
		RefreshBrowserCol_Shell = False
		' Marks a refresh in progress; the cleanup section below resets it to False, including
		' after the early exit when mobjShellWindows is Nothing.
		mblnRefreshing = True
		
		blnConcerningElapsedTime = False
		
		' Without a ShellWindows object no CBrowser is created and the function returns False;
		' otherwise mobjShellWindows is only read for its Count in trace text, because the
		' WebBrowser comes from the objNewWebBrowser argument.
		If mobjShellWindows Is Nothing Then
			If Not mobjDiagnostics Is Nothing Then
				If mobjDiagnostics.IsTraceOn = True Then
					mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Cookie(" & CStr(intCookie) & "): mobjShellWindows Is Nothing -> EXIT the Sub EARLY.")
				End If
			End If
		Else
			
			'Create the High-Performance Timer
			objHighPerformanceTimer = New CHighPerformanceTimer
			
			If Not mobjDiagnostics Is Nothing Then
				If mobjDiagnostics.IsTraceOn = True Then
					mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Cookie(" & CStr(intCookie) & "): mobjShellWindows.Count = " & mobjShellWindows.Count)
				End If
			End If
			
			If Not mobjDiagnostics Is Nothing Then
				If mobjDiagnostics.IsTraceOn = True Then
					mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Cookie(" & CStr(intCookie) & "): Bef -> objNewBrowser = New FTBrowser.CBrowser")
				End If
			End If
			
			'Instantiate a new Browser object
			objNewBrowser = New CBrowser
			
			'Assign Cookie
			With objNewBrowser
				' The same cookie is passed separately to AddBrowser_Shell below, so the two
				' always match.
				.Cookie = intCookie
			End With
			
			If Not mobjDiagnostics Is Nothing Then
				If mobjDiagnostics.IsTraceOn = True Then
					mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Cookie(" & CStr(intCookie) & "): Bef -> objNewBrowser.LocalBrowserStatus = genmLocalBrowserStatus.Uninitialized")
				End If
			End If
			
			'Assign LocalBrowserStatus
			objNewBrowser.LocalBrowserStatus = genmLocalBrowserStatus.Uninitialized
			
			If Not mobjDiagnostics Is Nothing Then
				If mobjDiagnostics.IsTraceOn = True Then
					mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Cookie(" & CStr(intCookie) & "): Bef -> objNewBrowser.Diagnostics = mobjDiagnostics")
				End If
			End If
			
			'Assign Diagnostics
			objNewBrowser.Diagnostics = mobjDiagnostics
			
			If Not mobjDiagnostics Is Nothing Then
				If mobjDiagnostics.IsTraceOn = True Then
					mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Cookie(" & CStr(intCookie) & "): Bef -> objNewBrowser.RunSettings = mobjRunSettings")
				End If
			End If
			
			'Assign RunSettings
			objNewBrowser.RunSettings = mobjRunSettings
			
			If Not mobjDiagnostics Is Nothing Then
				If mobjDiagnostics.IsTraceOn = True Then
					mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Cookie(" & CStr(intCookie) & "): Bef Extract LAST Item in Collection -> Set objNewBrowser.WebBrowser = mobjShellWindows.Item(" & mobjShellWindows.Count - 1 & ")")
				End If
			End If
			
			'Start the High-Performance Timer & Assign the WebBrowser object
			objHighPerformanceTimer.StartTimer()
			
			' The timer brackets only this assignment, so dblElapsedMS measures how long the
			' CBrowser.WebBrowser setter takes, and strTemp receives that time as text for the
			' trace.
			objNewBrowser.WebBrowser = objNewWebBrowser
			
			'Check Elapsed MS
			dblElapsedMS = objHighPerformanceTimer.CalculateElapsedTime(True, strTemp)
			
			' A Nothing WebBrowser leaves the type UNDEFINED and the result False, so the cleanup
			' section disposes the new CBrowser.
			If objNewBrowser.WebBrowser Is Nothing Then
				If Not mobjDiagnostics Is Nothing Then
					If mobjDiagnostics.IsTraceOn = True Then
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Cookie(" & CStr(intCookie) & "): objNewBrowser.WebBrowser Is Nothing -> Failed to obtain WebBrowser object from -> mobjShellWindows.Item(" & mobjShellWindows.Count - 1 & ") -> ABORT!")
					End If
				End If
				objNewBrowser.BrowserType = genmBrowserType.UNDEFINED
			Else
				
				'Get ClassName
				strClassName = mobjFTWin32.GetWndClassName(New System.IntPtr(objNewBrowser.WebBrowser.HWND))
				
				' From here strClassName, compared case-insensitively through UCase, picks the
				' branch: "IEFrame" is added to the collection, while "CabinetWClass" and any
				' other class are rejected and disposed.
				If Not mobjDiagnostics Is Nothing Then
					If mobjDiagnostics.IsTraceOn = True Then
						
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Cookie(" & CStr(intCookie) & "): Aft Call -> Set objNewBrowser.WebBrowser = mobjShellWindows.Item(" & mobjShellWindows.Count - 1 & ") -> objNewBrowser.WebBrowser.HWND(" & Hex(objNewBrowser.WebBrowser.HWND) & ") -> Tot Time Elapsed = " & strTemp & "ms")
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Cookie(" & CStr(intCookie) & "): ClassName(objNewBrowser.WebBrowser.HWND(" & Hex(objNewBrowser.WebBrowser.HWND) & ")) = '" & strClassName & "'")
					End If
				End If
				
				'Determine the BrowserType of the WebBrowser object
				If UCase(strClassName) = UCase("IEFrame") Then
					
					'TRACE
					If Not mobjDiagnostics Is Nothing Then
						If mobjDiagnostics.IsTraceOn = True Then
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Cookie(" & CStr(intCookie) & "): Detected an 'IE' Window (ClassName = 'IEFrame') -> Set -> objNewBrowser.BrowserType = genmBrowserType.IEBrowserTab")
						End If
					End If
					'IE TAB Window
					objNewBrowser.BrowserType = genmBrowserType.IEBrowserTab
					
					'Check for an Inaccessible Document
					On Error Resume Next
					' Document is read under Resume Next so that an access error is only traced;
					' the browser is still added, just without a MainHTMLDoc.
					objTemp = objNewBrowser.WebBrowser.Document
					If Err.Number <> 0 Then
						intTemp = Err.Number
						strTempMsg = Err.Description
						If Not mobjDiagnostics Is Nothing Then
							If mobjDiagnostics.IsTraceOn = True Then
								mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Cookie(" & CStr(intCookie) & "): objNewBrowser.WebBrowser.Document Is INACCESSIBLE -> Error " & intTemp & ": '" & strTempMsg & "'")
							End If
						End If
						Err.Clear()
						' The main error handler is restored only after Err is cleared, so the
						' trapped error is not seen again.
						On Error GoTo ErrorHandler
					Else
						On Error GoTo ErrorHandler
						
						' A Nothing Document also leaves MainHTMLDoc unset, and the browser is
						' still added.
						If objNewBrowser.WebBrowser.Document Is Nothing Then
							If Not mobjDiagnostics Is Nothing Then
								If mobjDiagnostics.IsTraceOn = True Then
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Cookie(" & CStr(intCookie) & "): objNewBrowser.WebBrowser.Document Is Nothing")
								End If
							End If
						Else
							
							'TRACE
							If Not mobjDiagnostics Is Nothing Then
								If mobjDiagnostics.IsTraceOn = True Then
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Cookie(" & CStr(intCookie) & "): objNewBrowser.WebBrowser.Document Is SOMETHING -> Store in objNewBrowser.MainHTMLDoc")
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Cookie(" & CStr(intCookie) & "): objNewBrowser.WebBrowser.Document.URL -> (" & CType(objNewBrowser.WebBrowser.Document, HTMLDocument).url & ")")
								End If
							End If
							
							'Assign MainHTMLDoc from Document property
							objNewBrowser.MainHTMLDoc = objNewBrowser.WebBrowser.Document
						End If
					End If
					
					'TRACE
					If Not mobjDiagnostics Is Nothing Then
						If mobjDiagnostics.IsTraceOn = True Then
							With objNewBrowser.WebBrowser
								mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Cookie(" & CStr(intCookie) & "): objNewBrowser.WebBrowser: LocationName(" & .LocationName & ")")
								mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Cookie(" & CStr(intCookie) & "): objNewBrowser.WebBrowser: LocationURL(" & .LocationURL & ")")
								mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Cookie(" & CStr(intCookie) & "): objNewBrowser.WebBrowser: Name(" & .Name & ")")
								mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Cookie(" & CStr(intCookie) & "): objNewBrowser.WebBrowser: ReadyState(" & .ReadyState.ToString & ") -> RegisterAsBrowser(" & .RegisterAsBrowser & ") -> RegisterAsDropTarget(" & .RegisterAsDropTarget & ") -> Silent(" & .Silent & ") -> Visible(" & .Visible & ")")
								
								' Type is read under Resume Next because it can fail; on success
								' it is read again for the trace on the line below.
								On Error Resume Next
								strTemp = objNewBrowser.WebBrowser.Type
								If Err.Number <> 0 Then
									intTemp = Err.Number
									strTempMsg = Err.Description
									If Not mobjDiagnostics Is Nothing Then
										If mobjDiagnostics.IsTraceOn = True Then
											mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Cookie(" & CStr(intCookie) & "): objNewBrowser.WebBrowser.Type Is INACCESSIBLE -> Error " & intTemp & ": '" & strTempMsg & "'")
										End If
									End If
									Err.Clear()
									On Error GoTo ErrorHandler
								Else
									On Error GoTo ErrorHandler
									
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Cookie(" & CStr(intCookie) & "): objNewBrowser.WebBrowser: Type(" & .Type & ")")
								End If
							End With
						End If
					End If
					
					'''''''''''''''''''''''''''''''''''''''''''
					'Check whether an Excessive Delay has occurred when extracting the WebBrowser object from the ShellWindows object
					If dblElapsedMS > 700 Then
						If Not mobjDiagnostics Is Nothing Then
							If mobjDiagnostics.IsTraceOn = True Then
								mobjDiagnostics.AddTraceDivider("*", 1, 100)
								mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Cookie(" & CStr(intCookie) & "): DETECTED SIGNIFICANT DELAY while Obtaining WebBrowser Object via Call -> Set objWebBrowser = mobjShellWindows.Item(" & mobjShellWindows.Count - 1 & ")", 1)
								mobjDiagnostics.AddTraceDivider("*", 1, 100)
							End If
						End If
						' For example, dblElapsedMS = 850 sets the flag True, while exactly 700
						' leaves it False because the test is strictly greater than 700.
						blnConcerningElapsedTime = True
					Else
						blnConcerningElapsedTime = False
					End If
					'''''''''''''''''''''''''''''''''''''''''''
					
					'Add the browser to the collection class
					
					If Not mobjDiagnostics Is Nothing Then
						If mobjDiagnostics.IsTraceOn = True Then
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Cookie(" & CStr(intCookie) & "): ADD Browser to Collection -> Bef -> AddBrowser_Shell")
						End If
					End If
					
					' This is the only place the new CBrowser goes into the collection; the
					' cleanup section disposes it unless the result has been set True.
					AddBrowser_Shell(objNewBrowser, intCookie, blnConcerningElapsedTime)
					
					If Not mobjDiagnostics Is Nothing Then
						If mobjDiagnostics.IsTraceOn = True Then
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Cookie(" & CStr(intCookie) & "): After -> AddBrowser_Shell")
						End If
					End If
					
					' Setting the result True tells the cleanup section to keep the object rather
					' than dispose it.
					RefreshBrowserCol_Shell = True
					
				ElseIf UCase(strClassName) = UCase("CabinetWClass") Then
					
					'TRACE
					If Not mobjDiagnostics Is Nothing Then
						If mobjDiagnostics.IsTraceOn = True Then
							' ShellWindows also lists Windows Explorer folder windows, which are
							' marked as such and not added.
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Cookie(" & CStr(intCookie) & "): Detected a 'Windows Explorer' Window (ClassName = 'CabinetWClass') -> Exit Funct!")
						End If
					End If
					'Windows Explorer Window
					objNewBrowser.BrowserType = genmBrowserType.WindowsExplorer
					
				Else
					
					'For browser object (or ProgID below) the ClassName is NOT "IEFrame" = This is NOT an 'IE' Browser Window
					objNewBrowser.BrowserType = genmBrowserType.UNDEFINED
				End If
				
			End If
			
		End If
		
		' From here on, errors are ignored so that the flag reset, the disposal and the exit trace
		' all run.
		On Error Resume Next
		
		mblnRefreshing = False
		
		' Any CBrowser not handed to AddBrowser_Shell, whether through rejection, a Nothing
		' WebBrowser or errors, is disposed here.
		If RefreshBrowserCol_Shell = False Then
			If Not objNewBrowser Is Nothing Then
				If Not mobjDiagnostics Is Nothing Then
					If mobjDiagnostics.IsTraceOn = True Then
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Cookie(" & CStr(intCookie) & "): objNewBrowser NOT Added to Collection -> Call -> objNewBrowser.Dispose")
					End If
				End If
				objNewBrowser.Dispose()
			End If
		End If
		
		objNewBrowser = Nothing
		objHighPerformanceTimer = Nothing
		
		If mobjDiagnostics Is Nothing Then Exit Function
		If mobjDiagnostics.IsTraceOn = True Then
			mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)
		End If
		
		Exit Function
		
' Resume Next continues after the failing statement, so the function returns whatever result it
' has set by the time it exits, which is False unless the IEFrame path completed.
ErrorHandler: 
		Dim intError As Integer
		Dim strError As String
		intError = Err.Number
		strError = Err.Description
		If Not mobjDiagnostics Is Nothing Then
			If mobjDiagnostics.IsTraceOn = True Then
				mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intError, strError)
			End If
		End If
		Resume Next
	End Function
	
	''' <summary>
	''' Scans every top-level window of class "Internet Explorer_TridentDlgFrame" and registers the
	''' IE server child of each as a non-IE browser entry, passing the frame handle with it.
	''' </summary>
	Public Sub RefreshBrowserCol_TridentDlgFrame()
		
		On Error GoTo ErrorHandler
		
		Dim hwndTridentDlgFrame As IntPtr
		Dim hwndIEServer As IntPtr
		
		If Not mobjDiagnostics Is Nothing Then
			If mobjDiagnostics.IsTraceOn = True Then
				mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod)
			End If
		End If
		
		' With a parent of IntPtr.Zero, FindWindowEx searches the top-level windows; the second
		' argument is the window to search after, so the loop moves from one match to the next
		' until it returns zero.
		hwndTridentDlgFrame = FindWindowEx(IntPtr.Zero, IntPtr.Zero, "Internet Explorer_TridentDlgFrame", vbNullString)
		Do While hwndTridentDlgFrame <> IntPtr.Zero
			
			If Not mobjDiagnostics Is Nothing Then
				If mobjDiagnostics.IsTraceOn = True Then
					mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Found 'Internet Explorer_TridentDlgFrame' Window -> hwndTridentDlgFrame=" & Hex(hwndTridentDlgFrame.ToInt32).ToString)
				End If
			End If
			
			'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
			'Extract the IE Server Window handle from the TridentDlgFrame
			'parent Window
			'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
			
			'Locate the Child Window of class "Internet Explorer_Server"
			hwndIEServer = FindWindowEx(hwndTridentDlgFrame, IntPtr.Zero, "Internet Explorer_Server", vbNullString)
			' A frame without an "Internet Explorer_Server" child is skipped, and the scan moves
			' on to the next frame.
			If hwndIEServer <> IntPtr.Zero Then
				
				If Not mobjDiagnostics Is Nothing Then
					If mobjDiagnostics.IsTraceOn = True Then
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Found TridentDlgFrame IE Window's IE Server Window -> hwndIEServer=" & Hex(hwndIEServer.ToInt32).ToString)
					End If
				End If
				
				' The server handle is what gets registered, typed TridentDlgFrame, with the frame
				' handle passed as the last argument.
				AddBrowser_NonIEWindow(hwndIEServer, genmBrowserType.TridentDlgFrame, True, hwndTridentDlgFrame)
			End If
			
			' Passing the current frame as the starting point continues the search after it, so
			' each frame is visited once.
			hwndTridentDlgFrame = FindWindowEx(IntPtr.Zero, hwndTridentDlgFrame, "Internet Explorer_TridentDlgFrame", vbNullString)
		Loop 
		
		On Error Resume Next
		
		'End of function
		If mobjDiagnostics Is Nothing Then Exit Sub
		If mobjDiagnostics.IsTraceOn = True Then
			mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)
		End If
		Exit Sub
		
ErrorHandler: 
		Dim intError As Integer
		Dim strError As String
		intError = Err.Number
		strError = Err.Description
		If Not mobjDiagnostics Is Nothing Then
			If mobjDiagnostics.IsTraceOn = True Then
				mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intError, strError)
			End If
		End If
		' Errors are traced and the scan continues with the next statement, so one failing window
		' does not end the enumeration.
		Resume Next
	End Sub
	
	''' <summary>
	''' Collects each distinct HwndMainIEFrame among the stored browsers, then asks
	''' RefreshBrowserIETabIndexValues_ByIEFrame to refresh the tab index values for each frame,
	''' making up to five attempts per frame.
	''' </summary>
	Public Function RefreshBrowserIETabIndexValues() As Boolean
		
		On Error GoTo ErrorHandler
		
		Dim objBrowser As CBrowser
		Dim ahwndBrowserKnownIEServers() As IntPtr
		Dim blnIEServerNotYetKnown As Boolean
		Dim intArrayUpperBound As Integer
		Dim intOuterCount As Integer
		Dim intCounter As Integer
		Dim intPointer As Integer
		Dim blnSuccess As Boolean
		Dim intError As Integer
		Dim strError As String
		
		'Initialise
		RefreshBrowserIETabIndexValues = False
		
		'Initialise
		ReDim ahwndBrowserKnownIEServers(0)
		
		'Iterate thru collection -> Extracting an Array of the Known Browser IE Servers
		For Each objBrowser In Me
			
			'Initialise
			blnIEServerNotYetKnown = True
			
			'Iterate thru Known Browser IE Server Array
			For intCounter = 1 To UBound(ahwndBrowserKnownIEServers)
				' Index 0 of the array is never filled; handles start at index 1, so UBound equals
				' the number of distinct frames. For example, browsers with frames A, B, A produce
				' entries 1 = A and 2 = B, and UBound is 2. This linear search skips duplicates.
				If objBrowser.HwndMainIEFrame = ahwndBrowserKnownIEServers(intCounter) Then
					'Browser IE Server handle ALREADY stored
					blnIEServerNotYetKnown = False
					Exit For
				End If
			Next 
			
			If blnIEServerNotYetKnown = True Then
				'Browser Server handle NOT YET stored
				'Increase the Array size
				intArrayUpperBound = UBound(ahwndBrowserKnownIEServers) + 1
				' Preserve keeps the handles already stored while the array grows by one slot.
				ReDim Preserve ahwndBrowserKnownIEServers(intArrayUpperBound)
				'Store new Browser Server handle in the Array
				ahwndBrowserKnownIEServers(intArrayUpperBound) = objBrowser.HwndMainIEFrame
			End If
		Next 
		
		'Iterate thru Known Browser IE Server Array
		For intOuterCount = 1 To UBound(ahwndBrowserKnownIEServers)
			
			'Initialise
			blnSuccess = False
			' intPointer counts attempts for this frame: the loop stops at the first True or after
			' attempt 5, and the frame is then left as it is.
			intPointer = 1
			
			Do While blnSuccess = False And intPointer <= 5
				
				'Refresh the ID property for all Tab Window_Internet_Document objects stored in this Server Window
				blnSuccess = RefreshBrowserIETabIndexValues_ByIEFrame(ahwndBrowserKnownIEServers(intOuterCount))
				
				intPointer = intPointer + 1
			Loop 
			
		Next 
		
		' True is returned once both loops finish, even if a frame never succeeded in five
		' attempts or errors were traced along the way.
		RefreshBrowserIETabIndexValues = True
		
		On Error Resume Next
		
		Exit Function
		
ErrorHandler: 
		intError = Err.Number
		strError = Err.Description
		If Not mobjDiagnostics Is Nothing Then
			If mobjDiagnostics.IsTraceOn = True Then
				mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intError, strError)
			End If
		End If
		
		' Resumes after the failing statement, so a single failing browser or frame does not end
		' the refresh.
		Resume Next
		
	End Function
	
End Class
