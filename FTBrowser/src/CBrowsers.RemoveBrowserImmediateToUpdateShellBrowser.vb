' Removes CBrowser items from this collection and re-attaches a tab's window handles to an
' existing CBrowser item. RemoveBrowser_Immediate deletes items by collection key, by IE server
' handle or by top parent window handle. When anything was removed, it forces a garbage collection
' and moves a Busy browser status to Ready, and it holds mblnCurrentlyRemovingBrowser True while
' it runs. UpdateShellBrowserWithFrameTabAndIEServerHandles first rules out handles that are
' already keys or already held together by an item. It then asks mobjFTBrowserIE for the
' WebBrowser behind the IE server window and copies the new frame tab and server handles onto the
' IE_TAB_ item wrapping that same WebBrowser.
#Region " Assembly and Namespace Imports "

Imports System.Reflection
Imports GalvoTra

#End Region

Partial Public Class CBrowsers
    Inherits FTCollection.CGeneric_Collection

#Region " Class Level Variable Declarations "

#End Region

#Region " Private Functions "

    ''' <summary>
    ''' Returns True only when at least one item was removed. The parameters are read according to
    ''' venmRemoveBrowserBy: the key is used only in Key mode and the handle only in the two handle
    ''' modes. An enum value matching no Case removes nothing, so it returns False after the cleanup
    ''' at ExitProc.
    ''' </summary>
    Private Function RemoveBrowser_Immediate(venmRemoveBrowserBy As genmRemoveBrowserBy, strBrowserKeyToDelete As String, hwndBrowserToDelete As IntPtr) As Boolean

        'Index/Counter variables
        Dim lngIndex As Integer = 0
        'Flag variables
        Dim blnRemovedObject As Boolean = False
        ' Latches True once any removal succeeds, while blnRemovedObject holds only the latest
        ' Remove or RemoveByIndex result. This flag alone decides the forced collection, the
        ' status change and the return value.
        Dim blnDeletedBrowser As Boolean = False
        'Miscellaneous variables
        Dim objBrowser As CBrowser = Nothing

        ' With this handler a failing statement is logged and skipped rather than ending the
        ' function. For example, if Remove raises, blnRemovedObject keeps False and the failure
        ' branch is traced.
        On Error GoTo ErrHandler

        'Initialize Return Value To Not Found status
        RemoveBrowser_Immediate = False

        ' Raised before any work and lowered at ExitProc, which the early GoTo exits also reach,
        ' so the flag stays True only while this call runs.
        mblnCurrentlyRemovingBrowser = True

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.entTraceLineColor_Black)
                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Set -> mblnCurrentlyRemovingBrowser = True", 0, 0, False, genmTraceLineColor.entTraceLineColor_Black, True, False)
                ' Numeric keys are the decimal text of a handle, the same CStr(CInt(handle)) form
                ' the update function checks, so they are traced in hex; key "1234" is logged as
                ' 4D2. The IsNumeric test keeps CInt from failing on text keys such as ones
                ' starting with IE_TAB_.
                If venmRemoveBrowserBy = genmRemoveBrowserBy.entRemoveBrowserBy_Key AndAlso IsNumeric(strBrowserKeyToDelete) Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Incoming: venmRemoveBrowserBy(" & venmRemoveBrowserBy.ToString() & ") -> strBrowserKeyToDelete(" & Hex(CInt(strBrowserKeyToDelete)) & ") -> hwndBrowserToDelete(" & Hex(hwndBrowserToDelete.ToInt32()) & ")", 0, 0, False, genmTraceLineColor.entTraceLineColor_Black, True, False)
                Else
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Incoming: venmRemoveBrowserBy(" & venmRemoveBrowserBy.ToString() & ") -> strBrowserKeyToDelete(" & strBrowserKeyToDelete & ") -> hwndBrowserToDelete(" & Hex(hwndBrowserToDelete.ToInt32()) & ")", 0, 0, False, genmTraceLineColor.entTraceLineColor_Black, True, False)
                End If
            End If
        End If

        ' Exactly one mode runs. Each mode sets blnDeletedBrowser only on a successful removal, so
        ' the shared tail after End Select does its follow-up work once, however many items went.
        Select Case venmRemoveBrowserBy

            Case genmRemoveBrowserBy.entRemoveBrowserBy_Key 'Removing a Specific CBrowser obj (using the CollectionObj Key)

                'Confirm CBrowser obj (specific requested CBrowser obj), actually Exists in the Collection first
                If MyBase.ItemExists(strBrowserKeyToDelete) Then

                    ' Because ItemExists was checked first, Remove is only tried on a key that is
                    ' present, so a False result here is a real removal failure rather than an
                    ' unknown key.
                    blnRemovedObject = Remove(strBrowserKeyToDelete)

                    If blnRemovedObject Then
                        blnDeletedBrowser = True
                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceDivider("-", 1, 100, genmTraceLineColor.entTraceLineColor_Black)
                                If IsNumeric(strBrowserKeyToDelete) Then
                                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Call to -> Remove(" & Hex(CInt(strBrowserKeyToDelete)) & ") -> SUCCESSFULLY REMOVED CBrowser obj from Collection!", 1, 0, False, genmTraceLineColor.entTraceLineColor_Black, True, False)
                                Else
                                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Call to -> Remove(" & strBrowserKeyToDelete & ") -> SUCCESSFULLY REMOVED CBrowser obj from Collection!", 1, 0, False, genmTraceLineColor.entTraceLineColor_Black, True, False)
                                End If
                                mobjDiagnostics.AddTraceDivider("-", 1, 100, genmTraceLineColor.entTraceLineColor_Black)
                            End If
                        End If

                    Else
                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceDivider("-", 1, 100, genmTraceLineColor.entTraceLineColor_Black)
                                If IsNumeric(strBrowserKeyToDelete) Then
                                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Call to -> Remove(" & Hex(CInt(strBrowserKeyToDelete)) & ") -> FAILED to Remove CBrowser obj from Collection!", 1, 0, False, genmTraceLineColor.entTraceLineColor_Black, True, False)
                                Else
                                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Call to -> Remove(" & strBrowserKeyToDelete & ") -> FAILED to Remove CBrowser obj from Collection!", 1, 0, False, genmTraceLineColor.entTraceLineColor_Black, True, False)
                                End If
                                mobjDiagnostics.AddTraceDivider("-", 1, 100, genmTraceLineColor.entTraceLineColor_Black)
                            End If
                        End If
                    End If
                Else
                    ' The key is not in the collection, so nothing is removed and
                    ' blnDeletedBrowser stays False; this path returns False.
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            If IsNumeric(strBrowserKeyToDelete) Then
                                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "The CBrowser object (" & Hex(CInt(strBrowserKeyToDelete)) & ") was DESTROYED by another Process -> NOTHING to remove from the CBrowser Collection! -> Return TRUE", 1, 0, False, genmTraceLineColor.entTraceLineColor_Black, True, False)
                            Else
                                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "The CBrowser object (" & strBrowserKeyToDelete & ") was DESTROYED by another Process -> NOTHING to remove from the CBrowser Collection! -> Return TRUE", 1, 0, False, genmTraceLineColor.entTraceLineColor_Black, True, False)
                            End If
                        End If
                    End If
                End If

            Case genmRemoveBrowserBy.entRemoveBrowserBy_Hwnd  'Removing a CBrowser obj associated with a specific HwndIEServer obj

                ' Rejecting a zero handle keeps the scan from matching items whose HwndIEServer is
                ' still zero; this path returns False.
                If hwndBrowserToDelete = IntPtr.Zero Then
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Invalid Window Handle -> hwndBrowserToDelete = 0", 1, 0, False, genmTraceLineColor.entTraceLineColor_Black, True, False)
                    End If
                    GoTo ExitProc
                End If

                'Search for CBrowser obj associated with requested HwndIEServer obj
                For lngIndex = 1 To Count

                    ' The scan is 1-based, and its upper bound is Count as read when the loop
                    ' started. The loop exits right after a removal, so the shrunken collection is
                    ' never indexed with that old bound.
                    objBrowser = Browser(lngIndex)

                    If objBrowser IsNot Nothing Then

                        ' Only the first item with this IE server handle is removed; any later
                        ' match is left in the collection.
                        If objBrowser.HwndIEServer = hwndBrowserToDelete Then

                            ' The local reference is dropped before removal, so this method holds
                            ' no reference to the item by the time GC.Collect runs.
                            objBrowser = Nothing
                            blnRemovedObject = RemoveByIndex(lngIndex)

                            If blnRemovedObject Then
                                blnDeletedBrowser = True
                                If mobjDiagnostics IsNot Nothing Then
                                    If mobjDiagnostics.IsTraceOn Then
                                        mobjDiagnostics.AddTraceDivider("-", 1, 100, genmTraceLineColor.entTraceLineColor_Black)
                                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Call to -> RemoveByIndex(" & lngIndex & ") -> Returned TRUE -> Successfully REMOVED CBrowser obj (With objBrowser.HwndIEServer(" & Hex(hwndBrowserToDelete.ToInt32()) & ") from Collection!", 1, 0, False, genmTraceLineColor.entTraceLineColor_Black, True, False)
                                        mobjDiagnostics.AddTraceDivider("-", 1, 100, genmTraceLineColor.entTraceLineColor_Black)
                                    End If
                                End If
                            Else
                                If mobjDiagnostics IsNot Nothing Then
                                    If mobjDiagnostics.IsTraceOn Then
                                        mobjDiagnostics.AddTraceDivider("-", 1, 100, genmTraceLineColor.entTraceLineColor_Black)
                                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Call to -> RemoveByIndex(" & lngIndex & ") -> Returned FALSE -> CBrowser obj (With objBrowser.HwndIEServer(" & Hex(hwndBrowserToDelete.ToInt32()) & ") was ALREADY REMOVED from the Collection!", 1, 0, False, genmTraceLineColor.entTraceLineColor_Black, True, False)
                                        mobjDiagnostics.AddTraceDivider("-", 1, 100, genmTraceLineColor.entTraceLineColor_Black)
                                    End If
                                End If
                            End If

                            Exit For

                        End If
                    End If

                    ' Cleared on every non-matching pass too, so no item is still referenced when
                    ' the loop ends.
                    objBrowser = Nothing

                Next lngIndex

            ' Unlike the Hwnd mode, this mode keeps scanning after a removal, so more than one
            ' item with the same top parent window can go in one call.
            Case genmRemoveBrowserBy.entRemoveBrowserBy_hWndTopParentWindow  'Removing a CBrowser obj associated with a specific HwndTopParentWindow obj

                'Search for CBrowser obj associated with requested HwndTopParentWindow obj
                If hwndBrowserToDelete = IntPtr.Zero Then

                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Invalid Window Handle -> hwndBrowserToDelete = 0", 1, 0, False, genmTraceLineColor.entTraceLineColor_Black, True, False)
                    End If
                    GoTo ExitProc
                End If

                ' The outer While re-enters the For from the current index after each removal,
                ' checked against the reduced Count. When a For pass finds no match it leaves
                ' lngIndex at Count + 1, which ends the While.
                lngIndex = 1
                While lngIndex <= Count

                    ' Example with items A(p), B(q), C(p) and handle p. A is removed at index 1,
                    ' and the For restarts at 1 with Count 2. It passes B, removes C at index 2,
                    ' and the While ends because 2 > 1.
                    For lngIndex = lngIndex To Count

                        objBrowser = Browser(lngIndex)

                        If objBrowser IsNot Nothing Then

                            ' Items with another top parent window are passed over and stay in the
                            ' collection.
                            If objBrowser.HwndTopParentWindow = hwndBrowserToDelete Then

                                objBrowser = Nothing
                                blnRemovedObject = RemoveByIndex(lngIndex)

                                If blnRemovedObject Then

                                    blnDeletedBrowser = True

                                    If mobjDiagnostics IsNot Nothing Then
                                        If mobjDiagnostics.IsTraceOn Then
                                            mobjDiagnostics.AddTraceDivider("-", 1, 100, genmTraceLineColor.entTraceLineColor_Black)
                                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Call to -> RemoveByIndex(" & lngIndex & ") -> Returned TRUE -> Successfully REMOVED CBrowser obj (With objBrowser.HwndTopParentWindow(" & Hex(hwndBrowserToDelete.ToInt32()) & ") from Collection!", 1, 0, False, genmTraceLineColor.entTraceLineColor_Black, True, False)
                                            mobjDiagnostics.AddTraceDivider("-", 1, 100, genmTraceLineColor.entTraceLineColor_Black)
                                        End If
                                    End If

                                Else

                                    If mobjDiagnostics IsNot Nothing Then
                                        If mobjDiagnostics.IsTraceOn Then
                                            mobjDiagnostics.AddTraceDivider("-", 1, 100, genmTraceLineColor.entTraceLineColor_Black)
                                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Call to -> RemoveByIndex(" & lngIndex & ") -> Returned FALSE -> CBrowser obj (With objBrowser.HwndTopParentWindow(" & Hex(hwndBrowserToDelete.ToInt32()) & ") was ALREADY REMOVED from the Collection!", 1, 0, False, genmTraceLineColor.entTraceLineColor_Black, True, False)
                                            mobjDiagnostics.AddTraceDivider("-", 1, 100, genmTraceLineColor.entTraceLineColor_Black)
                                        End If
                                    End If

                                End If

                                ' Leaving the For keeps lngIndex on the removed slot. The next
                                ' pass therefore checks whatever item now sits at that index
                                ' instead of moving past it.
                                Exit For

                            End If
                        End If

                        ' Released on each pass, so the reference never outlives the item it was
                        ' read for.
                        objBrowser = Nothing

                    Next lngIndex

                End While

        End Select

        ' Reached with True only after at least one successful removal in whichever mode ran.
        If blnDeletedBrowser Then

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceDivider("-", 1, 100, genmTraceLineColor.entTraceLineColor_Black)
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Successfully Deleted a CBrowser object from the Collection -> Call -> GC.Collect", 1, 0, False, genmTraceLineColor.entTraceLineColor_Black, True, False)
                    mobjDiagnostics.AddTraceDivider("-", 1, 100, genmTraceLineColor.entTraceLineColor_Black)
                End If
            End If

            ' A forced collection followed by waiting for finalizers lets finalizers of the
            ' removed items run before this method returns, provided nothing else still references
            ' them.
            GC.Collect()

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Bef Call -> GC.WaitForPendingFinalizers", 0, 0, False, genmTraceLineColor.entTraceLineColor_Black, True, False)
                End If
            End If

            ' Blocks the calling thread until the finalizer queue is drained, so this call can
            ' take noticeably longer than the removal itself.
            GC.WaitForPendingFinalizers()

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Aft Call -> GC.WaitForPendingFinalizers", 0, 0, False, genmTraceLineColor.entTraceLineColor_Black, True, False)
                End If
            End If

            ' Only a Busy status is changed; any other status is left as it is.
            If mobjRunSettings.BrowserStatus = genmBrowserStatus.entBrowserStatus_Busy Then
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceDivider("*", 1, 100, genmTraceLineColor.entTraceLineColor_Black)
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Update Browser Status -> mobjRunSettings.BrowserStatus = Ready", 1, 0, False, genmTraceLineColor.entTraceLineColor_Black, True, False)
                        mobjDiagnostics.AddTraceDivider("*", 1, 100, genmTraceLineColor.entTraceLineColor_Black)
                    End If
                End If
                mobjRunSettings.BrowserStatus = genmBrowserStatus.entBrowserStatus_Ready
            End If

            ' Set only after the forced collection and the status update, so an error that skips
            ' those steps still reaches this line through Resume Next and returns True.
            RemoveBrowser_Immediate = True

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    ' The collection dump is produced only when tracing is on, using the same
                    ' hex-or-text key choice as the entry trace.
                    If venmRemoveBrowserBy = genmRemoveBrowserBy.entRemoveBrowserBy_Key AndAlso IsNumeric(strBrowserKeyToDelete) Then
                        DiagnosticDump_Browsers(MethodBase.GetCurrentMethod(), "Browsers Collection -> Aft Removing CBrowser -> venmRemoveBrowserBy(" & venmRemoveBrowserBy.ToString() & ") -> strBrowserKeyToDelete(" & Hex(CInt(strBrowserKeyToDelete)) & ") -> hwndBrowserToDelete(" & Hex(hwndBrowserToDelete.ToInt32()) & ")", 1, genmTraceLineColor.entTraceLineColor_Black)
                    Else
                        DiagnosticDump_Browsers(MethodBase.GetCurrentMethod(), "Browsers Collection -> Aft Removing CBrowser -> venmRemoveBrowserBy(" & venmRemoveBrowserBy.ToString() & ") -> strBrowserKeyToDelete(" & strBrowserKeyToDelete & ") -> hwndBrowserToDelete(" & Hex(hwndBrowserToDelete.ToInt32()) & ")", 1, genmTraceLineColor.entTraceLineColor_Black)
                    End If
                End If
            End If

        Else

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "blnDeletedBrowser = False -> Did NOT delete any CBrowser objects from the Collection", 1, 0, False, genmTraceLineColor.entTraceLineColor_Black, True, False)
                End If
            End If

        End If

' Early GoTo exits and the normal flow both end here, so the flag is cleared on each of those
' paths.
ExitProc:
        ' Cleanup runs under Resume Next, so a failing trace call cannot stop the flag from being
        ' cleared.
        On Error Resume Next
        objBrowser = Nothing
        mblnCurrentlyRemovingBrowser = False
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Set -> mblnCurrentlyRemovingBrowser = False", 0, 0, False, genmTraceLineColor.entTraceLineColor_Black, True, False)
                mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.entTraceLineColor_Black)
            End If
        End If
        Exit Function

ErrHandler:
        ' Err is copied first so the trace calls below cannot change the number and description
        ' being recorded.
        Dim lngItemErrNumber As Integer = Err.Number
        Dim strItemErrDescription As String = Err.Description
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), lngItemErrNumber, strItemErrDescription, 0, genmTraceLineColor.entTraceLineColor_Red)
            End If
        End If
        ' Execution returns to the statement after the one that failed, and the return value keeps
        ' whatever it already held. An error before the success assignment therefore leaves the
        ' result False.
        Resume Next

    End Function

    ''' <summary>
    ''' Returns True only when an existing IE_TAB_ item for the same main frame wraps the same
    ''' WebBrowser as hwndIEServer and has had both handles written onto it. Every other outcome
    ''' returns False and changes no item.
    ''' </summary>
    Private Function UpdateShellBrowserWithFrameTabAndIEServerHandles(hwndMainIEFrame As IntPtr, hwndIEFrameTab As IntPtr, hwndIEServer As IntPtr) As Boolean

        Dim objEnumerator As System.Collections.IEnumerator
        Dim objBrowser As CBrowser
        Dim objIWebBrowser As SHDocVw.WebBrowser = Nothing

        On Error GoTo ErrHandler

        ' Stays False on every early exit; only the match inside the second scan sets True.
        UpdateShellBrowserWithFrameTabAndIEServerHandles = False

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.entTraceLineColor_Black)
                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Incoming: hwndIEFrameTab=" & Hex(hwndIEFrameTab.ToInt32()) & " -> hwndIEServer=" & Hex(hwndIEServer.ToInt32()) & " -> hwndMainIEFrame=" & Hex(hwndMainIEFrame.ToInt32()) & ")", 0, 0, False, genmTraceLineColor.entTraceLineColor_Black, True, False)
            End If
        End If

        'Validate incoming parameters
        If ((hwndIEServer = IntPtr.Zero) Or (hwndIEFrameTab = IntPtr.Zero) Or (hwndMainIEFrame = IntPtr.Zero)) Then 'One or more invalid incoming ByVal parameters
            ' All three handles must be non-zero, and a zero in any of them ends the call with
            ' False.
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Invalid Param: hwndIEFrameTab=" & Hex(hwndIEFrameTab.ToInt32()) & " -> hwndIEServer=" & Hex(hwndIEServer.ToInt32()) & " -> hwndMainIEFrame=" & Hex(hwndMainIEFrame.ToInt32()) & ")", 0, 0, False, genmTraceLineColor.entTraceLineColor_Black, True, False)
                End If
            End If
            GoTo ExitProc
        ElseIf MyBase.ItemExists(CStr(CInt(hwndIEFrameTab))) Then 'A Collection obj having this Handle as a Key already Exists
            ' Keys are the decimal text of a handle; handle 0x4D2 gives key "1234". An item keyed
            ' by this frame tab handle means the tab is already tracked under its own key, so no
            ' shell item is updated.
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "CBrowser(" & Hex(hwndIEFrameTab.ToInt32()) & ") already EXISTS in the collection using 'Frame Tab' as its Key -> hwndIEFrameTab(" & Hex(hwndIEFrameTab.ToInt32()) & ") -> LEAVING Function.", 0, 0, False, genmTraceLineColor.entTraceLineColor_Black, True, False)
            End If
            GoTo ExitProc
        ElseIf MyBase.ItemExists(CStr(CInt(hwndIEServer))) Then 'A Collection obj having this Handle as a Key already Exists
            ' The same key test is applied to the IE server handle, giving the same early False.
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "CBrowser(" & Hex(hwndIEServer.ToInt32()) & ") already EXISTS in the collection using 'Internet Explorer_Server' as its Key -> hwndIEFrameTab(" & Hex(hwndIEServer.ToInt32()) & ") -> LEAVING Function.", 0, 0, False, genmTraceLineColor.entTraceLineColor_Black, True, False)
            End If
            GoTo ExitProc
        End If

        'Check if CBrowser obj with IEServer already Exists (for multiple Tabs)
        objEnumerator = GetEnumerator()

        ' This first scan only guards against repeat work. An item already holding all three
        ' handles ends the call with False before the WebBrowser lookup.
        While objEnumerator.MoveNext()

            objBrowser = CType(objEnumerator.Current, CBrowser)

            ' All three handles must match; an item sharing only the main frame or only the tab
            ' does not stop the update.
            If objBrowser.HwndMainIEFrame = hwndMainIEFrame Then
                If objBrowser.HwndIEFrameTab = hwndIEFrameTab Then
                    If objBrowser.HwndIEServer = hwndIEServer Then
                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "CBrowser(" & objBrowser.Key & ") is ALREADY ASSOCIATED with -> hwndIEFrameTab(" & Hex(hwndIEFrameTab.ToInt32()) & ") -> hwndIEServer(" & Hex(hwndIEServer.ToInt32()) & ") -> hwndMainIEFrame(" & Hex(hwndMainIEFrame.ToInt32()) & ") -> LEAVING Function.", 0, 0, False, genmTraceLineColor.entTraceLineColor_Black, True, False)
                            End If
                        End If
                        GoTo ExitProc 'Shell CBrowser already exists in collection
                    End If
                End If
            End If
        End While

        ' The enumerator is disposed when it supports IDisposable, before a fresh one is taken for
        ' the second scan.
        If objEnumerator IsNot Nothing Then
            If TypeOf objEnumerator Is IDisposable Then
                CType((objEnumerator), IDisposable).Dispose()
            End If
        End If

        'Use handles to find associated IWebBrowser object
        If mobjFTBrowserIE.GetSHDocVwBrowserFromHandle(hwndIEServer, Nothing, objIWebBrowser, Nothing, Nothing) Then
            ' objIWebBrowser now holds the WebBrowser for hwndIEServer; the other out arguments of
            ' the lookup are passed Nothing and not used.
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Successfully found WebBrowser object associated with hwndIEServer(" & Hex(hwndIEServer.ToInt32()) & ")", 0, 0, False, genmTraceLineColor.entTraceLineColor_Black, True, False)
                End If
            End If

            'Find the Shell CBrowser obj that holds the same WebBrowser object
            objEnumerator = GetEnumerator()

            While objEnumerator.MoveNext()

                objBrowser = CType(objEnumerator.Current, CBrowser)

                ' Four tests must all pass: the same main frame, the tab browser type, a key that
                ' begins with IE_TAB_, and IsSameWebBrowser. InStr returns 1 only when the prefix
                ' is at the very start.
                If objBrowser.HwndMainIEFrame = hwndMainIEFrame Then
                    If objBrowser.BrowserType = genmBrowserType.entBrowserType_IETab Then
                        If InStr(objBrowser.Key, "IE_TAB_") = 1 Then
                            ' Matching is by the WebBrowser object rather than by handle, since
                            ' the item's stored handles are the ones being replaced.
                            If IsSameWebBrowser(objBrowser, objIWebBrowser) Then

                                ' The item keeps its IE_TAB_ key and only its two handle
                                ' properties change. A repeat call with the same handles is then
                                ' stopped by the first scan, not by the key checks.
                                objBrowser.HwndIEFrameTab = hwndIEFrameTab 'Update the Handle to it's IEFRameTab window
                                objBrowser.HwndIEServer = hwndIEServer 'Update the Handle to it's IEServer window

                                If mobjDiagnostics IsNot Nothing Then
                                    If mobjDiagnostics.IsTraceOn Then
                                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Found Shell CBrowser(" & objBrowser.Key & ") with SAME WebBrowser object as  -> hwndIEServer(" & Hex(hwndIEServer.ToInt32()) & ") -> hwndIEFrameTab(" & Hex(hwndIEFrameTab.ToInt32()) & ") -> hwndMainIEFrame(" & Hex(hwndMainIEFrame.ToInt32()) & ")", 0, 0, False, genmTraceLineColor.entTraceLineColor_Black, True, False)
                                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Update CBrowser(" & objBrowser.Key & ") with -> hwndIEServer(" & Hex(hwndIEServer.ToInt32()) & ") -> hwndIEFrameTab(" & Hex(hwndIEFrameTab.ToInt32()) & ") -> Return True", 0, 0, False, genmTraceLineColor.entTraceLineColor_Black, True, False)
                                    End If
                                End If
                                ' The only place the result becomes True; the first matching item
                                ' is updated and the scan stops there.
                                UpdateShellBrowserWithFrameTabAndIEServerHandles = True
                                GoTo ExitProc

                            End If

                        End If
                    End If
                End If
            End While

            ' Reached only when no item matched, after the whole collection was enumerated.
            If objEnumerator IsNot Nothing Then
                If TypeOf objEnumerator Is IDisposable Then
                    CType((objEnumerator), IDisposable).Dispose()
                End If
            End If

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Failed to find CBrowser object with SAME WebBrowser object as -> hwndIEServer(" & Hex(hwndIEServer.ToInt32()) & ")", 0, 0, False, genmTraceLineColor.entTraceLineColor_Black, True, False)
                End If
            End If

            ' No IE_TAB_ item wraps this WebBrowser, so the result stays False and no handles are
            ' written.
            GoTo ExitProc
        Else
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Failed to find WebBrowser object associated with hwndIEServer(" & Hex(hwndIEServer.ToInt32()) & ")", 0, 0, False, genmTraceLineColor.entTraceLineColor_Black, True, False)
                End If
            End If
            ' Without a WebBrowser for hwndIEServer there is nothing to compare items against, so
            ' the call returns False.
            GoTo ExitProc
        End If

ExitProc:
        ' Runs on every exit, success or not, and releases the WebBrowser reference taken by the
        ' lookup.
        On Error Resume Next
        objIWebBrowser = Nothing
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.entTraceLineColor_Black)
            End If
        End If
        Exit Function

ErrHandler:
        Dim lngItemErrNumber As Integer = Err.Number
        Dim strItemErrDescription As String = Err.Description
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), lngItemErrNumber, strItemErrDescription, 0, genmTraceLineColor.entTraceLineColor_Red)
            End If
        End If
        ' Execution continues after the failing statement, so the result stays False unless the
        ' success assignment had already run.
        Resume Next

    End Function 'UpdateShellBrowserWithFrameTabAndIEServerHandles

#End Region

End Class
