' Removes CBrowser entries from this collection once the Internet Explorer or shell windows behind
' them are gone, and prunes stale HTML documents held by the remaining entries. RemoveIEWindow
' reacts to one destroyed window handle. It matches the handle first as a collection key, then
' against each entry's HwndIEServer or HwndTopParentWindow, and either removes the entry at once
' through RemoveBrowser or hands it to mobjBrowserRemovalThreads for delayed removal.
' RemoveStaleBrowserObjects and RemoveStaleDocuments sweep every entry, while
' RemoveStaleBrowserObjects_Shell compares the shell CBrowser keys with the live mobjShellWindows
' list and removes the keys that no live window claims. All four share the collection itself,
' mobjFTWin32 for window checks, and mobjDiagnostics, which is written to only when it exists and
' its trace is on.
#Region "Imports"
Imports vb = Microsoft.VisualBasic
Imports SHDocVw
Imports EvlaRo.mdlGeneral
Imports GalvoTra
Imports FTTimer.CTimer
Imports FTTimer.CTimers
Imports FTTimer.mdlTimerFunctions
Imports FTWin32.CWin32Helper
Imports FTSendInput.CSendInput
Imports mshtml
#End Region    'Imports


Partial Public Class CBrowsers
   Inherits FTCollection.CGeneric_Collection

#Region "CBrowsers:Class Variables and Dependent Objects"


   'Class Variable Declarations:


#End Region    'CBrowsers:Class Variables and Dependent Objects

   ''' <summary>
   ''' Returns True only when the removal call that was made reports success. It stays False for a
   ''' zero handle, for a handle that matches nothing, and when an error reaches ErrorHandler before
   ''' a result is set. The handle is tried first as a collection key, then against each entry's
   ''' HwndIEServer and HwndTopParentWindow, and at most one entry is acted on per call. With
   ''' blnApplyDelay left True, the removal is deferred by the default 2000 ms instead of done now.
   ''' </summary>
   Public Function RemoveIEWindow(ByRef hwndDestroyedWindow As IntPtr, Optional ByVal blnApplyDelay As Boolean = True, Optional ByVal intDelay_Milliseconds As Int32 = 2000) As Boolean
      'Purpose:  Called when a designated IE Window Handle is Destroyed 'OnExit', or when an ShellBrowserWindow is Closed (i.e. IE and Windows Explorer).
      ' ********* NOTE: blnApplyDelay is True ==> intDelay_Milliseconds is used.
      '           hwndDestroyedWindow can be any one of the following:
      '             - The Collection Key of a CBrowser object
      '             - CBrowser.HwndIEServer = The 'Internet Explorer_Server' Window of the current WebBrowser
      '             - CBrowser.HwndTopParentWindow   = the Top Parent IE Frame Window, or a DialogHost Window
      '           Use the Parameters 'hwndDestroyedWindow' and 'blnApplyDelay' to remove a CBrowser from the CBrowsers Collection that is Void!
      Dim objBrowser As CBrowser

      ' Any runtime error jumps to ErrorHandler, which traces it and goes to ExitRoutine without
      ' resuming, so the rest of the lookup is abandoned and the value held so far is returned.
      On Error GoTo ErrorHandler

      RemoveIEWindow = False

      ' A zero handle takes the empty branch and falls through to return False; no lookup is
      ' attempted.
      If (hwndDestroyedWindow = IntPtr.Zero) Then
        '-Exit if no WindowHandle was supplied:
      Else
         '-Process the supplied WindowHandle:
         If (MyBase.ItemExists(CStr(CInt(hwndDestroyedWindow)))) Then
            'The Supplied WindowHandle is the CollectionKey():
            If Not (mobjDiagnostics Is Nothing) Then
               ' Trace text is built only when a diagnostics object exists and tracing is on, so
               ' the Hex and string work costs nothing otherwise; the same guard wraps every trace
               ' call in this class part.
               If (mobjDiagnostics.IsTraceOn) Then
                  mobjDiagnostics.AddTraceDivider("<>", 1, 100, genmTraceLineColor.tlcBlack)
                  mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "ItemExists(" & Hex(hwndDestroyedWindow.ToInt32) & ") = True -> Window being Destroyed IS in the CBrowser Collection!", 1, 0, False, genmTraceLineColor.tlcBlack, True, False)
                  mobjDiagnostics.AddTraceDivider("<>", 1, 100, genmTraceLineColor.tlcBlack)
               End If    '-mobjDiagnostics.IsTraceOn
            End If    '-Not (mobjDiagnostics Is Nothing)
            ' The delay branch defers the removal to mobjBrowserRemovalThreads and the other
            ' branch removes now; in both, the called method's Boolean becomes this function's
            ' result.
            If blnApplyDelay Then
               'APPLY a Time Delay (intDelay_Milliseconds):
               If Not (mobjDiagnostics Is Nothing) Then
                  If (mobjDiagnostics.IsTraceOn) Then
                     mobjDiagnostics.AddTraceDivider("++>>", 1, 100, genmTraceLineColor.tlcBlack)
                     mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "BEF Calling -> AddBrowserForRemoval(genmRemoveBrowserBy.CollectionKey, '" & Hex(hwndDestroyedWindow.ToInt32) & "', IntPtr.Zero, " & CStr(intDelay_Milliseconds) & "ms)", 1, 0, False, genmTraceLineColor.tlcBlack, True, False)
                     mobjDiagnostics.AddTraceDivider("++>>", 1, 100, genmTraceLineColor.tlcBlack)
                  End If    '-mobjDiagnostics.IsTraceOn
               End If    '-Not (mobjDiagnostics Is Nothing)
               ' The key is the handle's value as a decimal string: a handle of &H1A2B becomes
               ' CInt 6699 and the key "6699", the same text ItemExists was given above, while Hex
               ' in the trace shows it as 1A2B. IntPtr.Zero goes in the handle argument because
               ' removal here is by key alone.
               RemoveIEWindow = mobjBrowserRemovalThreads.AddBrowserForRemoval(genmRemoveBrowserBy.CollectionKey, CStr(CInt(hwndDestroyedWindow)), IntPtr.Zero, intDelay_Milliseconds)
               If Not (mobjDiagnostics Is Nothing) Then
                  If (mobjDiagnostics.IsTraceOn) Then
                     mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "AFT Calling -> AddBrowserForRemoval(genmRemoveBrowserBy.CollectionKey, '" & Hex(hwndDestroyedWindow.ToInt32) & "', IntPtr.Zero, " & CStr(intDelay_Milliseconds) & "ms) -> Return " & CStr(RemoveIEWindow), 1, 0, False, genmTraceLineColor.tlcBlack, True, False)
                  End If    '-mobjDiagnostics.IsTraceOn
               End If    '-Not (mobjDiagnostics Is Nothing)
            Else
               'REMOVE IMMEDIATELY (intDelay_Milliseconds = 0; No Delay)
               If Not (mobjDiagnostics Is Nothing) Then
                  If (mobjDiagnostics.IsTraceOn) Then
                     mobjDiagnostics.AddTraceDivider("++>>", 1, 100, genmTraceLineColor.tlcBlack)
                     mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "BEF Calling -> RemoveBrowser(genmRemoveBrowserBy.CollectionKey, '" & Hex(hwndDestroyedWindow.ToInt32) & "', IntPtr.Zero)", 1, 0, False, genmTraceLineColor.tlcBlack, True, False)
                     mobjDiagnostics.AddTraceDivider("++>>", 1, 100, genmTraceLineColor.tlcBlack)
                  End If    '-mobjDiagnostics.IsTraceOn
               End If    '-Not (mobjDiagnostics Is Nothing)
               ' Immediate removal through RemoveBrowser by collection key; intDelay_Milliseconds
               ' plays no part on this path.
               RemoveIEWindow = RemoveBrowser(genmRemoveBrowserBy.CollectionKey, CStr(CInt(hwndDestroyedWindow)), IntPtr.Zero)
               If Not (mobjDiagnostics Is Nothing) Then
                  If (mobjDiagnostics.IsTraceOn) Then
                     mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "AFT Calling -> RemoveBrowser(genmRemoveBrowserBy.CollectionKey, '" & Hex(hwndDestroyedWindow.ToInt32) & "', IntPtr.Zero) -> Return " & CStr(RemoveIEWindow), 1, 0, False, genmTraceLineColor.tlcBlack, True, False)
                  End If    '-mobjDiagnostics.IsTraceOn
               End If    '-Not (mobjDiagnostics Is Nothing)
            End If    '-blnApplyDelay
         Else
            'We will need to Remove the CBrowser by HwndIEServer or HwndTopParentWindow
            For Each objBrowser In Me
               ' Each entry is tested against HwndIEServer before HwndTopParentWindow, and the
               ' loop stops at the first entry matching either. When two entries share the handle,
               ' only the earlier one in enumeration order is acted on. If nothing matches, the
               ' loop ends without setting the result and False is returned.
               If (objBrowser.HwndIEServer = hwndDestroyedWindow) Then
                  '1st Check involves the 'Internet Explorer_Server' Window Navigated to by one or more Frame Tabs!
                  If Not (mobjDiagnostics Is Nothing) Then
                     If (mobjDiagnostics.IsTraceOn) Then
                        mobjDiagnostics.AddTraceDivider("<>", 1, 100, genmTraceLineColor.tlcBlack)
                        mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "hwndDestroyedWindow(" & Hex(hwndDestroyedWindow.ToInt32) & ") MATCHES -> objBrowser.hwndIEServer -> REMOVE it from the Collection!", 1, 0, False, genmTraceLineColor.tlcBlack, True, False)
                        mobjDiagnostics.AddTraceDivider("<>", 1, 100, genmTraceLineColor.tlcBlack)
                     End If    '-mobjDiagnostics.IsTraceOn
                  End If    '-Not (mobjDiagnostics Is Nothing)
                  If blnApplyDelay Then
                     'APPLY a Time Delay (intDelay_Milliseconds):
                     If Not (mobjDiagnostics Is Nothing) Then
                        If (mobjDiagnostics.IsTraceOn) Then
                           mobjDiagnostics.AddTraceDivider("++>>", 1, 100, genmTraceLineColor.tlcBlack)
                           mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "BEF Calling -> AddBrowserForRemoval(genmRemoveBrowserBy.HwndIEServer, '', " & Hex(hwndDestroyedWindow.ToInt32) & ", " & CStr(intDelay_Milliseconds) & "ms)", 1, 0, False, genmTraceLineColor.tlcBlack, True, False)
                           mobjDiagnostics.AddTraceDivider("++>>", 1, 100, genmTraceLineColor.tlcBlack)
                        End If    '-mobjDiagnostics.IsTraceOn
                     End If    '-Not (mobjDiagnostics Is Nothing)
                     ' Removal by HwndIEServer passes an empty key and the handle itself, so the
                     ' entry is identified by the handle rather than by the key of the objBrowser
                     ' found here.
                     RemoveIEWindow = mobjBrowserRemovalThreads.AddBrowserForRemoval(genmRemoveBrowserBy.HwndIEServer, "", hwndDestroyedWindow, intDelay_Milliseconds)
                     If Not (mobjDiagnostics Is Nothing) Then
                        If (mobjDiagnostics.IsTraceOn) Then
                           mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "AFT Calling -> AddBrowserForRemoval(genmRemoveBrowserBy.HwndIEServer, '', " & Hex(hwndDestroyedWindow.ToInt32) & ", " & CStr(intDelay_Milliseconds) & "ms) -> Return " & CStr(RemoveIEWindow), 1, 0, False, genmTraceLineColor.tlcBlack, True, False)
                        End If    '-mobjDiagnostics.IsTraceOn
                     End If    '-Not (mobjDiagnostics Is Nothing)
                  Else
                     'REMOVE IMMEDIATELY (intDelay_Milliseconds = 0; No Delay)
                     If Not (mobjDiagnostics Is Nothing) Then
                        If (mobjDiagnostics.IsTraceOn) Then
                           mobjDiagnostics.AddTraceDivider("++>>", 1, 100, genmTraceLineColor.tlcBlack)
                           mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "BEF Calling -> RemoveBrowser(genmRemoveBrowserBy.HwndIEServer, '', " & Hex(hwndDestroyedWindow.ToInt32) & ")", 1, 0, False, genmTraceLineColor.tlcBlack, True, False)
                           mobjDiagnostics.AddTraceDivider("++>>", 1, 100, genmTraceLineColor.tlcBlack)
                        End If    '-mobjDiagnostics.IsTraceOn
                     End If    '-Not (mobjDiagnostics Is Nothing)
                     ' Immediate removal by HwndIEServer, again identified by the handle and not
                     ' by objBrowser's key.
                     RemoveIEWindow = RemoveBrowser(genmRemoveBrowserBy.HwndIEServer, "", hwndDestroyedWindow)
                     If Not (mobjDiagnostics Is Nothing) Then
                        If (mobjDiagnostics.IsTraceOn) Then
                           mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "AFT Calling -> RemoveBrowser(genmRemoveBrowserBy.HwndIEServer, '', " & Hex(hwndDestroyedWindow.ToInt32) & ") -> Return " & CStr(RemoveIEWindow), 1, 0, False, genmTraceLineColor.tlcBlack, True, False)
                        End If    '-mobjDiagnostics.IsTraceOn
                     End If    '-Not (mobjDiagnostics Is Nothing)
                  End If    '-blnApplyDelay
                  ' Leaving the loop here stops the enumeration after the one removal request, so
                  ' no second entry is acted on for the same handle.
                  Exit For
               ElseIf (objBrowser.HwndTopParentWindow = hwndDestroyedWindow) Then
                  'The 2nd Check involves identifying the Top Parent Window Handle Navigated to by a 'DialogHost' CBrowser, BUT not by the CBrowser.HwndIEServer Window!
                  If Not (mobjDiagnostics Is Nothing) Then
                     If (mobjDiagnostics.IsTraceOn) Then
                        mobjDiagnostics.AddTraceDivider("<>", 1, 100, genmTraceLineColor.tlcBlack)
                        mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "hwndDestroyedWindow(" & Hex(hwndDestroyedWindow.ToInt32) & ") MATCHES -> objBrowser.HwndTopParentWindow -> REMOVE it from the Collection!", 1, 0, False, genmTraceLineColor.tlcBlack, True, False)
                        mobjDiagnostics.AddTraceDivider("<>", 1, 100, genmTraceLineColor.tlcBlack)
                     End If    '-mobjDiagnostics.IsTraceOn
                  End If    '-Not (mobjDiagnostics Is Nothing)
                  ' Same delay choice as above, with removal by HwndTopParentWindow; this branch
                  ' is reached only when the entry's HwndIEServer differs from the handle.
                  If blnApplyDelay Then
                     'APPLY a Time Delay (intDelay_Milliseconds):
                     If Not (mobjDiagnostics Is Nothing) Then
                        If (mobjDiagnostics.IsTraceOn) Then
                           mobjDiagnostics.AddTraceDivider("++>>", 1, 100, genmTraceLineColor.tlcBlack)
                           mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "BEF Calling -> AddBrowserForRemoval(genmRemoveBrowserBy.HwndTopParentWindow, '', " & Hex(hwndDestroyedWindow.ToInt32) & ", " & CStr(intDelay_Milliseconds) & "ms)", 1, 0, False, genmTraceLineColor.tlcBlack, True, False)
                           mobjDiagnostics.AddTraceDivider("++>>", 1, 100, genmTraceLineColor.tlcBlack)
                        End If    '-mobjDiagnostics.IsTraceOn
                     End If    '-Not (mobjDiagnostics Is Nothing)
                     ' Deferred removal by handle: the key argument is empty and the destroyed top
                     ' parent handle identifies the entry.
                     RemoveIEWindow = mobjBrowserRemovalThreads.AddBrowserForRemoval(genmRemoveBrowserBy.HwndTopParentWindow, "", hwndDestroyedWindow, intDelay_Milliseconds)
                     If Not (mobjDiagnostics Is Nothing) Then
                        If (mobjDiagnostics.IsTraceOn) Then
                           mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "AFT Calling -> AddBrowserForRemoval(genmRemoveBrowserBy.HwndTopParentWindow, '', " & Hex(hwndDestroyedWindow.ToInt32) & ", " & CStr(intDelay_Milliseconds) & "ms) -> Return " & CStr(RemoveIEWindow), 1, 0, False, genmTraceLineColor.tlcBlack, True, False)
                        End If    '-mobjDiagnostics.IsTraceOn
                     End If    '-Not (mobjDiagnostics Is Nothing)
                  Else
                     'REMOVE IMMEDIATELY (intDelay_Milliseconds = 0; No Delay)
                     If Not (mobjDiagnostics Is Nothing) Then
                        If (mobjDiagnostics.IsTraceOn) Then
                           mobjDiagnostics.AddTraceDivider("++>>", 1, 100, genmTraceLineColor.tlcBlack)
                           mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "BEF Calling -> RemoveBrowser(genmRemoveBrowserBy.HwndTopParentWindow, '', " & Hex(hwndDestroyedWindow.ToInt32) & ")", 1, 0, False, genmTraceLineColor.tlcBlack, True, False)
                           mobjDiagnostics.AddTraceDivider("++>>", 1, 100, genmTraceLineColor.tlcBlack)
                        End If    '-mobjDiagnostics.IsTraceOn
                     End If    '-Not (mobjDiagnostics Is Nothing)
                     ' Immediate removal identified by the top parent handle, with no delay
                     ' applied.
                     RemoveIEWindow = RemoveBrowser(genmRemoveBrowserBy.HwndTopParentWindow, "", hwndDestroyedWindow)
                     If Not (mobjDiagnostics Is Nothing) Then
                        If (mobjDiagnostics.IsTraceOn) Then
                           mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "AFT Calling -> RemoveBrowser(genmRemoveBrowserBy.HwndTopParentWindow, '', " & Hex(hwndDestroyedWindow.ToInt32) & ") -> Return " & CStr(RemoveIEWindow), 1, 0, False, genmTraceLineColor.tlcBlack, True, False)
                        End If    '-mobjDiagnostics.IsTraceOn
                     End If    '-Not (mobjDiagnostics Is Nothing)
                  End If    '-blnApplyDelay
                  ' Same single-match exit as the HwndIEServer branch, so at most one entry is
                  ' acted on.
                  Exit For
               End If    '-objBrowser.hwndIEServer = hwndDestroyedWindow
            Next objBrowser    '-In Me


         End If    '-MyBase.ItemExists(hwndDestroyedWindow)
      End If    '-hwndDestroyedWindow = 0

' Both the normal path and the error path end here; On Error Resume Next switches off the
' ErrorHandler jump so nothing after this label can loop back into it.
ExitRoutine:
      '-Quit Processing on this Error:
      On Error Resume Next

      Return RemoveIEWindow

' The error number and text are captured before the trace call so they are logged as raised.
' Control then goes to ExitRoutine rather than resuming, so the function returns whatever
' RemoveIEWindow held when the error occurred: False unless a removal call had already returned.
ErrorHandler:
      Dim intErrNum As Integer = Err.Number
      Dim strErrDesc As String = Err.Description
      If Not (mobjDiagnostics Is Nothing) Then
         If (mobjDiagnostics.IsTraceOn) Then
            mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod, intErrNum, strErrDesc, 0, genmTraceLineColor.tlcRed)
         End If     '-mobjDiagnostics.IsTraceOn
      End If    '-Not (mobjDiagnostics Is Nothing)
      GoTo ExitRoutine


   End Function    'RemoveIEWindow


   ''' <summary>
   ''' Sweeps every entry and removes those whose cached window is no longer a live window,
   ''' returning True if at least one was removed. Only one handle is tested per entry, chosen in
   ''' the order HwndIEFrameTab, HwndIEServer, HwndMainIEFrame; a nonzero frame tab handle decides
   ''' alone even when the other handles are also set. An entry with none of the three set is probed
   ''' through its WebBrowser.HWND instead.
   ''' </summary>
   Public Function RemoveStaleBrowserObjects() As Boolean
      'Purpose:  Called by the Timer associated with removing objects whose references have not been cleared by OnExit.api.
      Dim hwndIEServerHwnd As IntPtr
      Dim objBrowser As CBrowser

      ' ErrorHandler ends in Resume Next, so an error on one entry is traced and the sweep
      ' continues with the statement after the one that failed instead of returning.
      On Error GoTo ErrorHandler

      RemoveStaleBrowserObjects = False

         '-Step Through the Collection of CBrowsers:
      For Each objBrowser In Me
         ' Example: an entry with HwndIEFrameTab &H2040 and HwndIEServer &H3050 is removed if
         ' IsWindow(&H2040) is False, and kept otherwise even if &H3050 has already been
         ' destroyed.
         If (objBrowser.HwndIEFrameTab <> IntPtr.Zero) Then
            '1st Check involves the IEFrameTab, Cached in the CBrowser Object!
            If Not (mobjFTWin32.IsWindow(objBrowser.HwndIEFrameTab)) Then
               If Not (mobjDiagnostics Is Nothing) Then
                  If (mobjDiagnostics.IsTraceOn) Then
                     mobjDiagnostics.AddTraceDivider("*** >>>", 0, 100, genmTraceLineColor.tlcBlack)
                     mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "*** -> Found CBrowser(" & CStr(objBrowser.Key) & ") associated with a Terminated 'Frame Tab' Window (" & Hex(objBrowser.HwndIEFrameTab.ToInt32) & ") -> REMOVE from collection!", 2, 0, False, genmTraceLineColor.tlcBlack, True, False)
                     mobjDiagnostics.AddTraceDivider("*** >>>", 0, 100, genmTraceLineColor.tlcBlack)
                  End If     '-mobjDiagnostics.IsTraceOn
               End If    '-Not (mobjDiagnostics Is Nothing)
               ' RemoveBrowserObject receives the object itself rather than a key or handle, and
               ' the result is set to True for each removal.
               RemoveBrowserObject(objBrowser)
               RemoveStaleBrowserObjects = True
            End If    '-Not (mobjFTWin32.IsWindow(objBrowser.HwndIEFrameTab))
         ElseIf (objBrowser.HwndIEServer <> IntPtr.Zero) Then
            '2nd Check involves the IEServer Window, Cached in the CBrowser Object!
            If Not (mobjFTWin32.IsWindow(objBrowser.HwndIEServer)) Then
               If Not (mobjDiagnostics Is Nothing) Then
                  If (mobjDiagnostics.IsTraceOn) Then
                     mobjDiagnostics.AddTraceDivider("*** >>>", 0, 100, genmTraceLineColor.tlcBlack)
                     mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "*** -> Found CBrowser(" & CStr(objBrowser.Key) & ") associated with a Terminated 'Internet Explorer_Server' Window (" & Hex(objBrowser.HwndIEServer.ToInt32) & ") -> REMOVE from collection!", 2, 0, False, genmTraceLineColor.tlcBlack, True, False)
                     mobjDiagnostics.AddTraceDivider("*** >>>", 0, 100, genmTraceLineColor.tlcBlack)
                  End If     '-mobjDiagnostics.IsTraceOn
               End If    '-Not (mobjDiagnostics Is Nothing)
               ' Reached only when HwndIEFrameTab is zero; the entry is removed the same way as in
               ' the frame tab case.
               RemoveBrowserObject(objBrowser)
               RemoveStaleBrowserObjects = True
            End If
         ElseIf (objBrowser.HwndMainIEFrame <> IntPtr.Zero) Then
            '3rd Check involves the MainIEFrame Window, Cached in the CBrowser Object!
            If Not (mobjFTWin32.IsWindow(objBrowser.HwndMainIEFrame)) Then
               If Not (mobjDiagnostics Is Nothing) Then
                  If mobjDiagnostics.IsTraceOn Then
                     mobjDiagnostics.AddTraceDivider("*** >>>", 0, 100, genmTraceLineColor.tlcBlack)
                     mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "*** -> Found CBrowser(" & CStr(objBrowser.Key) & ") associated with a Terminated 'IEFrame' Window (" & Hex(objBrowser.HwndMainIEFrame.ToInt32) & ") -> REMOVE from collection!", 2, 0, False, genmTraceLineColor.tlcBlack, True, False)
                     mobjDiagnostics.AddTraceDivider("*** >>>", 0, 100, genmTraceLineColor.tlcBlack)
                  End If     '-mobjDiagnostics.IsTraceOn
               End If    '-Not (mobjDiagnostics Is Nothing)
               ' Reached only when both HwndIEFrameTab and HwndIEServer are zero.
               RemoveBrowserObject(objBrowser)
               RemoveStaleBrowserObjects = True
            End If
         Else
            '4th Check involves attempting to access the CBrowser.WebBrowser.HWND Read/Write Property
            On Error Resume Next
            ' Clearing the handle before the read matters. With On Error Resume Next in force, a
            ' WebBrowser that throws when HWND is read, or one that is Nothing, leaves the value
            ' at zero. The entry is then treated as stale and removed, just as when HWND itself
            ' reads back as zero.
            hwndIEServerHwnd = IntPtr.Zero
            hwndIEServerHwnd = New IntPtr(objBrowser.WebBrowser.HWND)
            If (hwndIEServerHwnd = IntPtr.Zero) Then
               If Not (mobjDiagnostics Is Nothing) Then
                  If mobjDiagnostics.IsTraceOn Then
                     mobjDiagnostics.AddTraceDivider("*** >>>", 0, 100, genmTraceLineColor.tlcBlack)
                     mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "*** -> Found CBrowser(" & CStr(objBrowser.Key) & ") associated with a Terminated IE Window (objBrowser.hwndIEServer=" & Hex(objBrowser.HwndIEServer.ToInt32) & ", objBrowser.hwndIEFrameTab=" & Hex(objBrowser.HwndIEFrameTab.ToInt32) & ", objBrowser.hwndMainIEFrame=" & Hex(objBrowser.HwndMainIEFrame.ToInt32) & ", objBrowser.ParentAppHwnd=" & Hex(objBrowser.HwndTopParentWindow.ToInt32) & ") -> REMOVE from collection!", 2, 0, False, genmTraceLineColor.tlcBlack, True, False)
                     mobjDiagnostics.AddTraceDivider("*** >>>", 0, 100, genmTraceLineColor.tlcBlack)
                  End If     '-mobjDiagnostics.IsTraceOn
               End If    '-Not (mobjDiagnostics Is Nothing)
               RemoveBrowserObject(objBrowser)
               RemoveStaleBrowserObjects = True
            End If    '-hwndIEServerHwnd = IntPtr.Zero
            ' Restores the normal handler so that errors on later entries are again routed to
            ' ErrorHandler.
            On Error GoTo ErrorHandler
         End If    '-objBrowser.HwndIEFrameTab <> IntPtr.Zero
      Next 'objBrowser


' Reached by falling out of the loop; errors resume inline rather than jumping here.
ExitFunction:
      '-Allow Processing to RESUME on this Error:
      On Error Resume Next
      Return RemoveStaleBrowserObjects

' Err values are captured before tracing, and Resume Next then returns to the statement after the
' failure, so a single failing entry does not stop the sweep.
ErrorHandler:
      Dim intErrNum As Integer = Err.Number
      Dim strErrDesc As String = Err.Description
      If Not (mobjDiagnostics Is Nothing) Then
         If (mobjDiagnostics.IsTraceOn) Then
            mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod, intErrNum, strErrDesc, 0, genmTraceLineColor.tlcRed)
         End If     '-mobjDiagnostics.IsTraceOn
      End If    '-Not (mobjDiagnostics Is Nothing)
      Resume Next


   End Function    'RemoveStaleBrowserObjects

   ''' <summary>
   ''' Compares the shell CBrowsers known to this collection with the windows now in
   ''' mobjShellWindows, and removes each shell CBrowser that no live window matches, returning True
   ''' if any was removed. The key list acts as a worklist: a key is blanked as soon as a live
   ''' window is matched to it, so keys still non-blank at the end are the stale ones.
   ''' </summary>
   Public Function RemoveStaleBrowserObjects_Shell() As Boolean
      'Purpose:  Checks for 'Stale' ShellBrowser Objects, i.e. WebBrowser Objects that have not been Released after Closing the Client.
      Dim lstShellBrowserKeys As List(Of String) = New List(Of String)
      Dim objWebBrowser As SHDocVw.WebBrowser = Nothing
      Dim objBrowser As CBrowser = Nothing
      Dim blnIsBrowserKey As Boolean = False
      Dim strLocationURL As String = String.Empty
      Dim lngErrNum As Integer = 0
      Dim strErrDesc As String = String.Empty

      ' ErrorHandler resumes at the next statement, so an error on one window or key is traced and
      ' the scan goes on.
      On Error GoTo ErrorHandler
      RemoveStaleBrowserObjects_Shell = False

      '-TRACE: Document the Enter:
      If Not (mobjDiagnostics Is Nothing) Then
         If (mobjDiagnostics.IsTraceOn) Then
            mobjDiagnostics.AddTraceEnter(Reflection.MethodBase.GetCurrentMethod, 0, genmTraceLineColor.tlcBlack)
         End If     '-mobjDiagnostics.IsTraceOn
      End If    '-Not (mobjDiagnostics Is Nothing)

      ' GetShellBrowserKeys fills lstShellBrowserKeys. When it returns False, the window scan is
      ' skipped and the removal loop below works on whatever the list then holds.
      If (Me.GetShellBrowserKeys(lstShellBrowserKeys) = True) Then
         If Not (mobjDiagnostics Is Nothing) Then
            If (mobjDiagnostics.IsTraceOn) Then
               mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "mobjShellWindows.Count = " & CStr(mobjShellWindows.Count), 0, 0, False, genmTraceLineColor.tlcBlack, True, False)
            End If     '-mobjDiagnostics.IsTraceOn
         End If    '-Not (mobjDiagnostics Is Nothing)
         ' Indexes run from 0 to Count - 1, and each index is passed to Item as an Object because
         ' the shell window collection takes its index as a Variant.
         For lngIndex As Integer = 0 To mobjShellWindows.Count - 1
            objWebBrowser = CType(mobjShellWindows.Item(CObj(lngIndex)), SHDocVw.WebBrowser)
            ' A slot that yields Nothing is skipped without clearing any key.
            If (objWebBrowser Is Nothing) Then
               If Not (mobjDiagnostics Is Nothing) Then
                  If (mobjDiagnostics.IsTraceOn) Then
                     mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "mobjShellWindows(" & CStr(lngIndex) & ") -> objWebBrowser Is Nothing -> Skip and Examine Next WebBrowser", 0, 0, False, genmTraceLineColor.tlcBlack, True, False)
                  End If     '-mobjDiagnostics.IsTraceOn
               End If    '-Not (mobjDiagnostics Is Nothing)
            Else
               If Not (mobjDiagnostics Is Nothing) Then
                  If (mobjDiagnostics.IsTraceOn) Then
                     ' The class name is read twice: once for this trace and once for the test
                     ' that follows.
                     mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "mobjShellWindows(" & CStr(lngIndex) & ") -> ClassName(objWebBrowser.HWND(" & Hex(objWebBrowser.HWND) & ")) = '" & mobjFTWin32.GetWndClassName(New IntPtr(objWebBrowser.HWND)) & "'", 0, 0, False, genmTraceLineColor.tlcBlack, True, False)
                  End If     '-mobjDiagnostics.IsTraceOn
               End If    '-Not (mobjDiagnostics Is Nothing)
               'TEST the WebBrowser ClassName:
               If (mobjFTWin32.GetWndClassName(New IntPtr(objWebBrowser.HWND)) = "CabinetWClass") Then
                  '-Skip the Windows Explorer Window!
                  If Not (mobjDiagnostics Is Nothing) Then
                     ' A Windows Explorer window ('CabinetWClass') is never compared with the
                     ' keys, so it cannot keep a shell CBrowser alive.
                     If (mobjDiagnostics.IsTraceOn) Then
                        mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "mobjShellWindows(" & CStr(lngIndex) & ") -> Detected a 'Windows Explorer' Window (ClassName = 'CabinetWClass') -> Skip and Examine Next WebBrowser", 0, 0, False, genmTraceLineColor.tlcBlack, True, False)
                     End If     '-mobjDiagnostics.IsTraceOn
                  End If    '-Not (mobjDiagnostics Is Nothing)
               Else
                  ' LocationURL is read under On Error Resume Next so that a shell window unable
                  ' to report its URL is skipped instead of going to ErrorHandler. Such a window
                  ' clears no key, so a CBrowser that only it could have matched stays in the list
                  ' and is removed as stale later in this call.
                  On Error Resume Next
                  strLocationURL = objWebBrowser.LocationURL
                  If (Err.Number <> 0) Then
                     '-An Execption Occurred when trying to get the LocationURL Property: An error Window has been Displayed by a Shell WebBrowser object
                     '    and/or the IE Error Dialog Box has been Displayed.
                     lngErrNum = Err.Number
                     strErrDesc = Err.Description
                     If Not (mobjDiagnostics Is Nothing) Then
                        If (mobjDiagnostics.IsTraceOn) Then
                           mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "WebBrowser(" & CStr(lngIndex) & ").LocationURL Is NOT accessible -> SKIP this WebBrowser object -> Error " & CStr(lngErrNum) & ": '" & strErrDesc & "'", 0, 0, False, genmTraceLineColor.tlcBlack, True, False)
                        End If     '-mobjDiagnostics.IsTraceOn
                     End If    '-Not (mobjDiagnostics Is Nothing)
                     ' Err.Clear resets the error before the normal handler is restored, so the
                     ' next window's Err.Number test starts from zero.
                     Err.Clear()
                     On Error GoTo ErrorHandler
                  Else
                     On Error GoTo ErrorHandler
                     ' A window on about:blank is not compared with the keys either, so it cannot
                     ' mark a CBrowser as alive.
                     If (strLocationURL = "about:blank") Then
                        '-SKIP this WebBrowser object if it is a Blank Browser Window:
                        If Not (mobjDiagnostics Is Nothing) Then
                           If (mobjDiagnostics.IsTraceOn) Then
                              mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "WebBrowser(" & CStr(lngIndex) & ").LocationURL = '" & strLocationURL & "' -> Skip this WebBrowser object", 0, 0, False, genmTraceLineColor.tlcBlack, True, False)
                           End If     '-mobjDiagnostics.IsTraceOn
                        End If    '-Not (mobjDiagnostics Is Nothing)
                     Else
                        If Not (mobjDiagnostics Is Nothing) Then
                           If (mobjDiagnostics.IsTraceOn) Then
                              mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "WebBrowser(" & CStr(lngIndex) & ").LocationURL = '" & strLocationURL & "' -> Examine this WebBrowser object", 0, 0, False, genmTraceLineColor.tlcBlack, True, False)
                           End If     '-mobjDiagnostics.IsTraceOn
                        End If    '-Not (mobjDiagnostics Is Nothing)
                        ' Each remaining key is tried against this one window; a blank key has
                        ' already been matched by an earlier window and is not tried again.
                        For lngKeyIndex As Integer = 0 To lstShellBrowserKeys.Count - 1
                           If (lstShellBrowserKeys.Item(lngKeyIndex) <> "") Then
                              ' The entry is looked up afresh for every key. An entry with no
                              ' WebBrowser cannot be matched, so its key stays in the list and it
                              ' counts as stale.
                              objBrowser = Me.Browser(lstShellBrowserKeys.Item(lngKeyIndex))
                              If Not (objBrowser Is Nothing) _
                                      AndAlso Not (objBrowser.WebBrowser Is Nothing) Then
                                 If Not (mobjDiagnostics Is Nothing) Then
                                    If (mobjDiagnostics.IsTraceOn) Then
                                       mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Compare mobjShellWindows(" & CStr(lngIndex) & ") -> With -> Shell CBrowser(" & lstShellBrowserKeys.Item(lngKeyIndex) & ")", 0, 0, False, genmTraceLineColor.tlcBlack, True, False)
                                    End If     '-mobjDiagnostics.IsTraceOn
                                 End If    '-Not (mobjDiagnostics Is Nothing)
                                 ' IsSameWebBrowser decides whether the CBrowser wraps this shell
                                 ' window. On a match, its key is blanked and the search for this
                                 ' window stops, so one window clears at most one key. Example:
                                 ' keys 'A', 'B', 'C' with live windows matching 'A' and 'C' leave
                                 ' 'B' as the only stale key.
                                 If (Me.IsSameWebBrowser(objBrowser, objWebBrowser) = True) Then
                                    If Not (mobjDiagnostics Is Nothing) Then
                                       If (mobjDiagnostics.IsTraceOn) Then
                                          mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "mobjShellWindows(" & CStr(lngIndex) & ") -> MATCHES CBrowser(" & lstShellBrowserKeys.Item(lngKeyIndex) & ") -> Clear its entry in lstShellBrowserKeys[" & CStr(lngKeyIndex) & "]", 0, 0, False, genmTraceLineColor.tlcBlack, True, False)
                                       End If     '-mobjDiagnostics.IsTraceOn
                                    End If    '-Not (mobjDiagnostics Is Nothing)
                                    lstShellBrowserKeys(lngKeyIndex) = ""
                                    Exit For
                                 End If    '-(Me.IsSameWebBrowser(objBrowser, objWebBrowser) = True)
                              End If    '-Not (objBrowser Is Nothing)
                              ' Releases the reference before the next key is tried.
                              objBrowser = Nothing
                           End If    '-lstShellBrowserKeys.Item(lngKeyIndex) <> ""
                        Next lngKeyIndex
                        'Cleanup current ShellWebBrowser Document:
                        objBrowser = Nothing
                        ' The window reference is released here, before the early-exit check
                        ' below.
                        objWebBrowser = Nothing
                        ' The flag becomes True only if some non-blank key still names an entry in
                        ' the collection.
                        blnIsBrowserKey = False
                        For lngKeyIndex As Integer = 0 To lstShellBrowserKeys.Count - 1
                           If (lstShellBrowserKeys.Item(lngKeyIndex) <> "") Then
                              ' Keys whose CBrowser has already left the collection do not count
                              ' as pending.
                              If Me.ItemExistsByKey(lstShellBrowserKeys.Item(lngKeyIndex)) Then
                                 blnIsBrowserKey = True
                                 Exit For
                              End If    '-Me.ItemExistsByKey(lstShellBrowserKeys.Item(lngKeyIndex))
                           End If    '-lstShellBrowserKeys.Item(lngKeyIndex) <> ""
                        Next lngKeyIndex
                        ' When no pending key is left, further windows could not change the
                        ' outcome and the removal loop would find nothing. Control therefore jumps
                        ' straight to ExitFunction with the result still False.
                        If (blnIsBrowserKey = False) Then
                           '-If no 'Known' CBrowsers have already been processed or have an unique key, then EXIT FUNCTION!
                           If Not (mobjDiagnostics Is Nothing) Then
                              If (mobjDiagnostics.IsTraceOn) Then
                                 mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "lstShellBrowserKeys[] has NO Browser Keys associated with a STALE WebBrowser object -> Exit Function", 0, 0, False, genmTraceLineColor.tlcBlack, True, False)
                              End If     '-mobjDiagnostics.IsTraceOn
                           End If    '-Not (mobjDiagnostics Is Nothing)
                           GoTo ExitFunction
                        End If    '-Not (blnIsBrowserKey)
                     End If    '-strLocationURL = "about:blank"
                  End If     'Err.Number <> 0
               End If    '-mobjFTWin32.GetWndClassName(objWebBrowser.HWND) = "CabinetWClass"
            End If    '-(objWebBrowser Is Nothing)
         Next     'lngIndex = 0 To mobjShellWindows.Count - 1
      End If     '-Me.GetShellBrowserKeys(lstShellBrowserKeys)

      ' Blank entries are listed too, which shows which keys were matched to live windows.
      If Not (mobjDiagnostics Is Nothing) Then
         If (mobjDiagnostics.IsTraceOn) Then
            mobjDiagnostics.AddTraceDivider("+", 1, 100, genmTraceLineColor.tlcBlack)
            mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "List of STALE Shell CBrowser Keys:", 1, 0, False, genmTraceLineColor.tlcBlack, True, False)
            For lngIndex As Integer = 0 To lstShellBrowserKeys.Count - 1
               mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "lstShellBrowserKeys[" & CStr(lngIndex) & "] = '" & lstShellBrowserKeys.Item(lngIndex).ToString & "'", 2, 0, False, genmTraceLineColor.tlcBlack, True, False)
            Next lngIndex
            mobjDiagnostics.AddTraceDivider("+", 1, 100, genmTraceLineColor.tlcBlack)
         End If     '-mobjDiagnostics.IsTraceOn
      End If    '-Not (mobjDiagnostics Is Nothing)
      ' Every key that is still non-blank and still in the collection is removed with
      ' RemoveByStringKey, and the result turns True only when a removal reports success. With the
      ' keys 'A', 'B', 'C' above, the list now reads '', 'B', '' and only 'B' is removed.
      For lngIndex As Integer = 0 To lstShellBrowserKeys.Count - 1
         If (lstShellBrowserKeys.Item(lngIndex) <> "") Then
            If Me.ItemExistsByKey(lstShellBrowserKeys.Item(lngIndex)) Then
               If (Me.RemoveByStringKey(lstShellBrowserKeys.Item(lngIndex), True) = True) Then
                  If Not (mobjDiagnostics Is Nothing) Then
                     If (mobjDiagnostics.IsTraceOn) Then
                        mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "lstShellBrowserKeys[" & CStr(lngIndex) & "] = '" & lstShellBrowserKeys.Item(lngIndex) & "' -> Represents STALE WebBrowser Object -> REMOVED CBrowser('" & lstShellBrowserKeys.Item(lngIndex) & "') from Collection!", 0, 0, False, genmTraceLineColor.tlcBlack, True, False)
                     End If     '-mobjDiagnostics.IsTraceOn
                  End If    '-Not (mobjDiagnostics Is Nothing)
                  RemoveStaleBrowserObjects_Shell = True
               End If    '-Me.RemoveByStringKey(lstShellBrowserKeys.Item(lngIndex), True)
            End If    '-Me.ItemExistsByKey(lstShellBrowserKeys.Item(lngIndex))
         End If    '-lstShellBrowserKeys.Item(lngIndex) <> ""
      Next lngIndex

' Reached by the early exit and by normal completion; local references are released and the exit
' is traced before returning.
ExitFunction:
      '-Clean Up Local Objects:
      On Error Resume Next
      objBrowser = Nothing
      objWebBrowser = Nothing
      If Not (mobjDiagnostics Is Nothing) Then
         If (mobjDiagnostics.IsTraceOn) Then
            mobjDiagnostics.AddTraceExit(Reflection.MethodBase.GetCurrentMethod, 0, genmTraceLineColor.tlcBlack)
         End If     '-mobjDiagnostics.IsTraceOn
      End If    '-Not (mobjDiagnostics Is Nothing)
      Return RemoveStaleBrowserObjects_Shell

' Error values are copied before tracing, and Resume Next continues with the statement after the
' failure, so a failed comparison or removal does not end the scan.
ErrorHandler:
      Dim intErrNum As Integer = Err.Number
      Dim strErrDescription As String = Err.Description
      If Not (mobjDiagnostics Is Nothing) Then
         If (mobjDiagnostics.IsTraceOn) Then
            mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod, intErrNum, strErrDescription, 0, genmTraceLineColor.tlcRed)
         End If     '-mobjDiagnostics.IsTraceOn
      End If    '-Not (mobjDiagnostics Is Nothing)
      Resume Next


   End Function    'RemoveStaleBrowserObjects_Shell


   ''' <summary>
   ''' Asks each entry's HTMLDocs collection to drop its stale documents; the entries themselves
   ''' stay in this collection.
   ''' </summary>
   Public Sub RemoveStaleDocuments()
      'Purpose:  Called by the Timer associated with removing objects whose references have not been cleared by OnExit.api.
      Dim objBrowser As CBrowser

      ' Because ErrorHandler ends in Resume Next, a failure in one entry's HTMLDocs is traced and
      ' the loop moves on to the next entry.
      On Error GoTo ErrorHandler


      '-Step Through the Collection of CBrowsers:
      For Each objBrowser In Me
         '-Remove Stale Documents from the HTML Document Collection:
         objBrowser.HTMLDocs.RemoveStaleDocuments()
      Next 'objBrowser


' Reached after the loop completes; errors resume inline rather than jumping here.
ExitFunction:
      '-Allow Processing to RESUME on this Error:
      On Error Resume Next
      Exit Sub

' Err values are captured before the trace call, and Resume Next then returns to the statement
' after the one that failed.
ErrorHandler:
      Dim intErrNum As Integer = Err.Number
      Dim strErrDesc As String = Err.Description
      If Not (mobjDiagnostics Is Nothing) Then
         If (mobjDiagnostics.IsTraceOn) Then
            mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod, intErrNum, strErrDesc, 0, genmTraceLineColor.tlcRed)
         End If     '-mobjDiagnostics.IsTraceOn
      End If    '-Not (mobjDiagnostics Is Nothing)
      Resume Next

   End Sub    'RemoveStaleDocuments


End Class    'CBrowsers
