' Removes browser entries from this collection by removal kind and string key, by window handle,
' by cookie, by object reference or by position. RemoveByCookie builds a key and goes through
' RemoveBrowser, which validates the request, waits up to a fixed limit for
' mblnCurrentlyRemovingBrowser to clear, and then hands off to RemoveBrowser_Immediate.
' RemoveBrowserObject finds an entry by reference and passes its position to RemoveByIndex.
' RemoveByIndex detaches the two browser events, disposes the browser, removes it from the base
' list and drops the cookie's item from the shell-windows event handler threads. RemoveByStringKey
' and RemoveBrowserObject_ByIEServerHandle remove by key directly, and each method traps errors,
' traces them through mobjDiagnostics when tracing is on, and returns a Boolean instead of
' rethrowing.
Option Explicit On
Option Strict On

Imports GalvoTra
Imports JalriRel
Imports FTCollection
Imports FTTimer
Imports FTWin32
Imports mshtml
Imports MSXML2
Imports FTTechBrowser.TechBrowserModule
Imports QuataTia.CBrowserEvents
Imports FenreBex.SystemConstants
Imports FenreBex.OSConstants


Partial Public Class CBrowsers
    Inherits CGeneric_Collection
    Implements IDisposable

#Region "FIELDS"

    'FT155-039
#End Region

#Region "METHODS"

#Region "REMOVE BROWSER (or Some Derivitive) FROM THE BROWSERS COLLECTION"

    ''' <summary>
    ''' Which argument is used depends on the removal kind. Kookie checks only the string key and
    ''' the two hwnd kinds check only the handle. An enum value matched by none of the three Case
    ''' lines skips validation and goes on to the wait and the removal. The result is
    ''' RemoveBrowser_Immediate's Boolean, or False when validation aborts.
    ''' </summary>
    Friend Function RemoveBrowser(ByVal venmRemoveBrowserBy As genmRemoveBrowserBy,
                                  ByVal strBrowserKeyToDelete As String,
                                  ByVal hwndBrowserToDelete As IntPtr) As Boolean

        '*** FT-155-038 Object was Added to Replace the 'While DoEvents' Section
        Dim objWaitRemoveBrowser As CHighPerformanceTimer = Nothing
        ' Used only for its short Pause between polls, while objWaitRemoveBrowser measures the
        ' total time spent waiting since StartTimer.
        Dim objHighPerformancePauseTimer As CHighPerformanceTimer = Nothing
        ' The error number and description are copied in the handler before tracing, so the trace
        ' call itself cannot overwrite them.
        Dim intErrNumber As Integer = 0
        Dim strErrDescription As String = ""

        ' Because the handler ends with Resume Next, a failing statement is traced and execution
        ' continues with the statement after it, so the method does not stop at the first error.
        ' If the RemoveBrowser_Immediate call is the statement that fails, its assignment never
        ' happens and the result stays False.
        On Error GoTo ErrorHandler

        ' False is the default, so every jump to CleanUp from the validation cases returns False.
        RemoveBrowser = False


        'TRACE ENTER AND INCOMING PARAMETER VALUES
        If mobjDiagnostics IsNot Nothing Then
            ' Every trace call in this file sits behind a Nothing check and IsTraceOn, so with
            ' tracing off none of the trace strings are built.
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(Reflection.MethodBase.GetCurrentMethod(), 0)

                ' Numeric keys are traced in hex through CInt, so key "255" is logged as FF.
                ' Non-numeric keys, such as the "IE_TAB_" keys built by RemoveByCookie, take the
                ' Else branch and are logged as plain text.
                If venmRemoveBrowserBy = genmRemoveBrowserBy.Kookie And IsNumeric(strBrowserKeyToDelete) Then
                    mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(),
                                                 "Incoming: venmRemoveBrowserBy(" & venmRemoveBrowserBy.ToString & ")" &
                                                 " -> " &
                                                 "strBrowserKeyToDelete(" & Hex(CInt(strBrowserKeyToDelete)) & ")" &
                                                 " -> " &
                                                 "hwndBrowserToDelete(" & Hex(hwndBrowserToDelete.ToInt32) & ")")
                Else
                    mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(),
                                                 "Incoming: venmRemoveBrowserBy(" & venmRemoveBrowserBy.ToString & ")" &
                                                 " -> " &
                                                 "strBrowserKeyToDelete(" & strBrowserKeyToDelete & ")" &
                                                 " -> " &
                                                 "hwndBrowserToDelete(" & Hex(hwndBrowserToDelete.ToInt32) & ")")

                End If

            End If
        End If


        ' Validation happens before any timer is created, so a rejected request returns at once
        ' without waiting.
        Select Case venmRemoveBrowserBy
            Case genmRemoveBrowserBy.Kookie
                ' For the key kind the entry must already exist, and the handle argument is not
                ' looked at.
                If Me.ItemExists(strBrowserKeyToDelete) = False Then
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(),
                                        "venmRemoveBrowserBy = " & venmRemoveBrowserBy.ToString &
                                        " -> " &
                                        "CBrowser(" & strBrowserKeyToDelete & ") does NOT exist" &
                                        " -> " &
                                        "Abort and Exit Funct -> Return False", 1)
                        End If
                    End If
                    ' Jumping here skips creating the timers, so both are still Nothing when
                    ' CleanUp clears them.
                    GoTo CleanUp
                End If

            Case genmRemoveBrowserBy.hwndIEServer, genmRemoveBrowserBy.hwndWebBrowser
                ' For the handle kinds only a zero handle is rejected here, and this method does
                ' not check whether the handle belongs to the collection.
                If hwndBrowserToDelete = IntPtr.Zero Then
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(),
                                        "venmRemoveBrowserBy = " & venmRemoveBrowserBy.ToString &
                                        " -> " &
                                        "hwndBrowserToDelete = 0" &
                                        " -> " &
                                        "Abort and Exit Funct -> Return False", 1)
                        End If
                    End If
                    GoTo CleanUp
                End If 'hwndBrowserToDelete = IntPtr.Zero

            ' None always aborts with False, whatever the key and handle hold.
            Case genmRemoveBrowserBy.None
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(),
                                    "venmRemoveBrowserBy = Unknown" &
                                    " -> " &
                                    "Unspecified Browser Removal Type" &
                                    " -> " &
                                    "Abort and Exit Function" &
                                    " -> " &
                                    "Return False", 1)
                    End If
                End If
                GoTo CleanUp
        End Select


        'FT155-038: REPLACE 'Do while DoEvents' and REPLACE WITH THIS>

        '*** FT-155-038 Instantiate an object to time how long we are willing to wait before bailing
        objWaitRemoveBrowser = New CHighPerformanceTimer
        ' Two separate timers are used: one keeps counting the whole wait, and the other only
        ' pauses between polls.
        objHighPerformancePauseTimer = New CHighPerformanceTimer

        ' This is the upper bound on the wait, in the units of CalculateElapsedTime, which the
        ' trace labels as ms. With a 10 ms pause per poll this allows roughly 500 polls before
        ' giving up.
        Const cintMaximumWaitTime As Integer = 5000
        objWaitRemoveBrowser.StartTimer()              '*** FT-155-038


        'Time to give some time so that any current synchronous process can be finished by the User, FIRST!   If they are being called back, then time to HANG FT!
        '*** FT-155-038 Allow some time to process/deal with these browsers BEFORE we begin to kill these guys!!
        Do
            ' The flag is only read in this method and never set or cleared here. The loop can
            ' therefore end early only when other code clears the flag; otherwise it runs until
            ' the timeout. For example, if the flag clears after about 30 ms, the loop pauses
            ' three or four times and then leaves through Exit Do.
            If mblnCurrentlyRemovingBrowser = True Then

                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        If venmRemoveBrowserBy = genmRemoveBrowserBy.Kookie And IsNumeric(strBrowserKeyToDelete) Then
                            mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(),
                                                         "WAIT" &
                                                         " -> " &
                                                         "mblnCurrentlyRemovingBrowser = True" &
                                                         " -> " &
                                                         "venmRemoveBrowserBy(" & venmRemoveBrowserBy.ToString & ")" &
                                                         " -> " &
                                                         "strBrowserKeyToDelete(" & Hex(CInt(strBrowserKeyToDelete)) & ")" &
                                                         " -> " &
                                                         "hwndBrowserToDelete(" & Hex(hwndBrowserToDelete.ToInt32) & ")")
                        Else
                            mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(),
                                                         "WAIT" &
                                                         " -> " &
                                                         "mblnCurrentlyRemovingBrowser = True" &
                                                         " -> " &
                                                         "venmRemoveBrowserBy(" & venmRemoveBrowserBy.ToString & ")" &
                                                         " -> " &
                                                         "strBrowserKeyToDelete(" & strBrowserKeyToDelete & ")" &
                                                         " -> " &
                                                         "hwndBrowserToDelete(" & Hex(hwndBrowserToDelete.ToInt32) & ")")
                        End If
                    End If
                End If

                'For the Dev who is handling the CBrowserEvents Call, Give THEM a Little Time...
                '*** FT155: Replaced DoEvents with 10ms non-locking pause.
                objHighPerformancePauseTimer.Pause(10)

            Else

                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        If venmRemoveBrowserBy = genmRemoveBrowserBy.Kookie And IsNumeric(strBrowserKeyToDelete) Then
                            mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(),
                                                         "STOP WAITING" &
                                                         " -> " &
                                                         "mblnCurrentlyRemovingBrowser = False" &
                                                         " -> " &
                                                         "venmRemoveBrowserBy(" & venmRemoveBrowserBy.ToString & ")" &
                                                         " -> " &
                                                         "strBrowserKeyToDelete(" & Hex(CInt(strBrowserKeyToDelete)) & ")" &
                                                         " -> " &
                                                         "hwndBrowserToDelete(" & Hex(hwndBrowserToDelete.ToInt32) & ")")
                        Else
                            mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(),
                                                         "STOP WAITING" &
                                                         " -> " &
                                                         "mblnCurrentlyRemovingBrowser = False" &
                                                         " -> " &
                                                         "venmRemoveBrowserBy(" & venmRemoveBrowserBy.ToString & ")" &
                                                         " -> " &
                                                         "strBrowserKeyToDelete(" & strBrowserKeyToDelete & ")" &
                                                         " -> " &
                                                         "hwndBrowserToDelete(" & Hex(hwndBrowserToDelete.ToInt32) & ")")

                        End If
                    End If
                End If

                ' Leaving as soon as the flag is seen False means removal starts without waiting
                ' out the rest of the limit.
                Exit Do
            End If

        Loop Until objWaitRemoveBrowser.CalculateElapsedTime(False) > cintMaximumWaitTime


        'FT155-038
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                ' Elapsed time is measured again here to tell a timeout apart from a normal exit.
                ' This check only adds a trace line, and removal goes ahead either way.
                If objWaitRemoveBrowser.CalculateElapsedTime(False) > cintMaximumWaitTime Then
                    If venmRemoveBrowserBy = genmRemoveBrowserBy.Kookie And IsNumeric(strBrowserKeyToDelete) Then
                        mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(),
                                                     "Reached TIMEOUT(" & cintMaximumWaitTime & "ms)" &
                                                     " -> " &
                                                     "mblnCurrentlyRemovingBrowser REMAINS => True" &
                                                     " -> " &
                                                     "venmRemoveBrowserBy(" & venmRemoveBrowserBy.ToString & ")" &
                                                     " -> " &
                                                     "strBrowserKeyToDelete(" & Hex(CInt(strBrowserKeyToDelete)) & ")" &
                                                     " -> " &
                                                     "hwndBrowserToDelete(" & Hex(hwndBrowserToDelete.ToInt32) & ")")
                    Else
                        mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(),
                                                     "Reached TIMEOUT(" & cintMaximumWaitTime & "ms)" &
                                                     " -> " &
                                                     "mblnCurrentlyRemovingBrowser REMAINS => True" &
                                                     " -> " &
                                                     "venmRemoveBrowserBy(" & venmRemoveBrowserBy.ToString & ")" &
                                                     " -> " &
                                                     "strBrowserKeyToDelete(" & strBrowserKeyToDelete & ")" &
                                                     " -> " &
                                                     "hwndBrowserToDelete(" & Hex(hwndBrowserToDelete.ToInt32) & ")")
                    End If
                End If
            End If
        End If

        'Run the Shared Function that Deals with the Browser Removal.  It is Important that this function is SHARED because it will be called from the CBrowserEvents module as well.
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceDivider("-", 1)

                If venmRemoveBrowserBy = genmRemoveBrowserBy.Kookie And IsNumeric(strBrowserKeyToDelete) Then
                    mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(),
                                        "BEF Call -> RemoveBrowser_Immediate(" & venmRemoveBrowserBy.ToString & ", '" & Hex(CInt(strBrowserKeyToDelete)) & "', " & Hex(hwndBrowserToDelete.ToInt32) & ")")
                Else
                    mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(),
                                        "BEF Call -> RemoveBrowser_Immediate(" & venmRemoveBrowserBy.ToString & ", '" & strBrowserKeyToDelete & "', " & Hex(hwndBrowserToDelete.ToInt32) & ")")

                End If

                mobjDiagnostics.AddTraceDivider("-", 1)
            End If
        End If

        ' The removal runs whether the wait ended because the flag cleared or because the limit
        ' ran out, so a flag still set after 5000 does not block it.
        RemoveBrowser = RemoveBrowser_Immediate(venmRemoveBrowserBy, strBrowserKeyToDelete, hwndBrowserToDelete)

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceDivider("-", 1)

                If venmRemoveBrowserBy = genmRemoveBrowserBy.Kookie And IsNumeric(strBrowserKeyToDelete) Then
                    ' The AFT trace line carries the Boolean just returned, so the trace shows the
                    ' method's result before the exit line.
                    mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(),
                                        "AFT Call -> RemoveBrowser_Immediate(" & venmRemoveBrowserBy.ToString & ", '" & Hex(CInt(strBrowserKeyToDelete)) & "', " & Hex(hwndBrowserToDelete.ToInt32) & ") -> Return " & RemoveBrowser, 0)
                Else
                    mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(),
                                        "AFT Call -> RemoveBrowser_Immediate(" & venmRemoveBrowserBy.ToString & ", '" & strBrowserKeyToDelete & "', " & Hex(hwndBrowserToDelete.ToInt32) & ") -> Return " & RemoveBrowser, 0)

                End If

                mobjDiagnostics.AddTraceDivider("-", 1)

            End If
        End If

' CleanUp is reached by normal flow and by the validation jumps. Resume Next here keeps the exit
' trace and the releases from raising further errors.
CleanUp:
        'GARBAGE COLLECTION
        On Error Resume Next

        ' The timer references are released here. On the early validation exits they are already
        ' Nothing.
        objWaitRemoveBrowser = Nothing
        objHighPerformancePauseTimer = Nothing


        'TRACE EXIT
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(Reflection.MethodBase.GetCurrentMethod, 0)
            End If
        End If

        ' Without this exit, control would fall through into ErrorHandler.
        Exit Function

ErrorHandler:
        intErrNumber = Err.Number
        strErrDescription = Err.Description
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.Red)
            End If
        End If
        ' Control returns to the statement after the one that failed, which may be inside the wait
        ' loop or a trace block. The method then carries on rather than going to CleanUp.
        Resume Next

    End Function


    ''' <summary>
    ''' Matches by object reference rather than by key, and removes only the first match through
    ''' RemoveByIndex. It returns False when the argument is Nothing, when no entry matches, or when
    ''' an error occurs. The ByRef argument is never reassigned here.
    ''' </summary>
    Public Function RemoveBrowserObject(ByRef objBrowserToDelete As CBrowser) As Boolean

        Dim intErrNumber As Integer = 0
        Dim strErrDescription As String = ""

        On Error GoTo ErrorHandler

        RemoveBrowserObject = False

        If objBrowserToDelete Is Nothing Then GoTo CleanUp

        ' Counts the 1-based position of the current item. It is incremented before the
        ' comparison, so the first item yields 1, and that position is what RemoveByIndex passes
        ' to Me.Browser and MyBase.RemoveAt.
        Dim inti As Integer = 0

        For Each objBrowser As CBrowser In Me
            inti = inti + 1
            ' Is compares references, so a different CBrowser object with the same key or cookie
            ' is not matched.
            If objBrowser Is objBrowserToDelete Then
                RemoveBrowserObject = Me.RemoveByIndex(inti)
                ' Leaving right after the removal stops the For Each from going on over a
                ' collection that has just changed, and it means only one entry is ever removed.
                Exit For
            End If
        Next

CleanUp:
        On Error Resume Next
        Exit Function

ErrorHandler:
        intErrNumber = Err.Number
        strErrDescription = Err.Description
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.Red)
            End If
        End If
        ' The handler goes to CleanUp, so after an error the result keeps its last assignment,
        ' which is False unless RemoveByIndex had already returned.
        GoTo CleanUp

    End Function


    ''' <summary>
    ''' The entry is keyed by the decimal text of the handle and is removed only if the window's
    ''' class name matches. After a removal, a Browsing status is reset to Ready. The result comes
    ''' from Me.Remove, or is False for a zero handle, a wrong class, an absent key or an error. The
    ''' ByRef handle is not reassigned.
    ''' </summary>
    Public Function RemoveBrowserObject_ByIEServerHandle(ByRef hwndIEServer As IntPtr) As Boolean

        Dim intErrNumber As Integer = 0
        Dim strErrDescription As String = ""

        On Error GoTo ErrorHandler

        'TRACE ENTER
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(Reflection.MethodBase.GetCurrentMethod(), 1)
            End If
        End If


        RemoveBrowserObject_ByIEServerHandle = False

        ' A zero handle leaves at once, with no trace line explaining why.
        If hwndIEServer = IntPtr.Zero Then GoTo CleanUp
        ' A window of any other class is rejected even if its key is in the collection. The class
        ' name is read again for the trace message.
        If mobjFTWin32.GetWndClassName(hwndIEServer) <> "Internet Explorer_Server" Then


            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(),
                                             "hwndIEServer(" & Hex(hwndIEServer.ToInt32).ToString &
                                             ") has INVALID ClassName='" & mobjFTWin32.GetWndClassName(hwndIEServer) & "'" &
                                             " -> " &
                                             "EXIT Function!", 2)
                End If
            End If

        Else

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(),
                                           "hwndIEServer(" & Hex(hwndIEServer.ToInt32).ToString &
                                           ") has VALID ClassName='" & mobjFTWin32.GetWndClassName(hwndIEServer) & "'" & "!",
                                           2)
                End If
            End If

            ' The key is built with CInt then CStr, so handle &H1A2B becomes "6699". Keys built
            ' any other way, such as "IE_TAB_42", never match here.
            If MyBase.ItemExists(CStr(CInt(hwndIEServer))) Then

                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceDivider("*", 2)
                        mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(),
                                             "REMOVE Browser object (HwndIEServer=" & Hex(hwndIEServer.ToInt32).ToString & ") from the Collection!!", 2)
                        mobjDiagnostics.AddTraceDivider("*", 2)
                    End If
                End If

                ' This path calls Me.Remove directly and, within this method, does not detach the
                ' browser events or call Dispose the way RemoveByIndex and RemoveByStringKey do.
                RemoveBrowserObject_ByIEServerHandle = Me.Remove(CStr(CInt(hwndIEServer)))


                ' The status reset depends only on the key having been found, not on what Remove
                ' returned. Only Browsing is changed to Ready; any other status is left alone.
                If mobjRunSettings.BrowserStatus = genmBrowserStatus.Browsing Then

                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceDivider("*", 2)
                            mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(),
                                    "Update Browser Status" &
                                    " -> " &
                                    "mobjSession.Run.BrowserStatus = genmBrowserStatus.Ready")
                            mobjDiagnostics.AddTraceDivider("*", 2)
                        End If
                    End If

                    mobjRunSettings.BrowserStatus = genmBrowserStatus.Ready
                End If

            Else

                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(),
                                        "IE Window(" & Hex(hwndIEServer.ToInt32).ToString & ")" &
                                        " -> " &
                                        "does NOT exist in the Collection", 1)
                    End If
                End If

            End If

        End If

CleanUp:
        On Error Resume Next

        'TRACE EXIT
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(Reflection.MethodBase.GetCurrentMethod, 1)
            End If
        End If

        Exit Function

ErrorHandler:
        intErrNumber = Err.Number
        strErrDescription = Err.Description
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.Red)
            End If
        End If
        GoTo CleanUp

    End Function


    ''' <summary>
    ''' Turns a cookie into the collection key and removes it through RemoveBrowser, so the removal
    ''' also gets RemoveBrowser's wait on mblnCurrentlyRemovingBrowser. It returns False when no
    ''' entry has that key.
    ''' </summary>
    Public Function RemoveByCookie(ByVal intCookie As Integer) As Boolean

        'TT441-485
        Dim strKey As String = ""
        Dim intErrNumber As Integer = 0
        Dim strErrDescription As String = ""

        On Error GoTo ErrorHandler

        RemoveByCookie = False

        ' The key is "IE_TAB_" followed by the cookie's decimal text, so cookie 42 gives
        ' "IE_TAB_42". Because this key is not numeric, RemoveBrowser traces it as text.
        strKey = ("IE_TAB_" & intCookie)

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(Reflection.MethodBase.GetCurrentMethod(), "Cookie(" & intCookie & "),", 1)
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Cookie(" & intCookie & "): Remove CBrowser from Collection with Key -> '" & strKey & "'", 1)
            End If
        End If

        'TT441-2619: PATCH MERGE: v6.3.5.F->19.1.1.1->20.0.2.0 (09/19/2019->06/02/2021)
        'TT441-2619: PATCH MERGE: v6.3.5.F->22.1.0.0 (09/19/2019->05/16/2022)
        'TT441-2619: PATCH MERGE: v6.3.5.F->23.2.1.0 (09/19/2019->04/29/2024)
        If MyBase.ItemExists(strKey) Then
            ' The handle is passed as zero because the key kind uses only the string.
            ' RemoveBrowser checks that the key exists again before it waits.
            RemoveByCookie = RemoveBrowser(genmRemoveBrowserBy.Kookie, strKey, IntPtr.Zero)
        Else
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Cookie(" & intCookie & "): CBrowser object does NOT exist with Collection Key -> '" & strKey & "' -> Nothing to remove! -> Exit Funct -> Return False", 1)
                End If
            End If
        End If

CleanUp:
        On Error Resume Next

        'TRACE EXIT
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(Reflection.MethodBase.GetCurrentMethod, "Cookie(" & intCookie & ")", 1)
            End If
        End If

        Exit Function

ErrorHandler:
        intErrNumber = Err.Number
        strErrDescription = Err.Description
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.Red)
            End If
        End If
        GoTo CleanUp

    End Function


    ''' <summary>
    ''' The position is 1-based, as produced by RemoveBrowserObject. The method detaches events,
    ''' disposes the browser, removes it from the base list, then drops the cookie's shell-windows
    ''' thread item. It returns False when Me.Browser gives Nothing or when an error occurs before
    ''' RemoveAt.
    ''' </summary>
    Public Function RemoveByIndex(ByVal intPositionIndex As Integer) As Boolean

        Dim objBrowser As CBrowser = Nothing
        Dim intErrNumber As Integer = 0
        Dim strErrDescription As String = ""

        On Error GoTo ErrorHandler

        'Initialize Values
        RemoveByIndex = False


        'Call our own Default Collection Method
        objBrowser = Me.Browser(intPositionIndex)


        'If we got the objBrowser Object like we should have, then proceed
        If objBrowser IsNot Nothing Then

            ' The cookie and key are copied before Dispose because the object reference is dropped
            ' next, while the cookie is still needed for the thread removal and the trace.
            Dim intTempBrowserCookie As Integer = objBrowser.Cookie
            Dim strTempBrowserKey As String = objBrowser.Key

            'Shut off the Events that were being tracked within this Browser.Dispose.Application_Events Class
            RemoveHandler objBrowser.RefindHwndIEServer, AddressOf RefindHwndIEServer_EventHandler
            ' Both handlers are detached before Dispose, so this collection no longer receives
            ' these two events from the browser being discarded.
            RemoveHandler objBrowser.FindElementsParentDoc, AddressOf FindElementsParentDoc_EventHandler
            objBrowser.Dispose()
            objBrowser = Nothing

            'Now call the Base Remove Method
            MyBase.RemoveAt(intPositionIndex)
            ' True is set as soon as RemoveAt succeeds. An error in the later thread removal goes
            ' to the handler and the method still returns True.
            RemoveByIndex = True


            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(),
                                        "After removing" &
                                        " " &
                                        "CBrowser(" & strTempBrowserKey & ")" &
                                        " " &
                                        "->" &
                                        " " &
                                        "Cookie(" & intTempBrowserCookie & ")", 0)


                    mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(),
                                                 "Bef Call -> CShellWindowsEventHandlerThreads.RemoveItem" &
                                                 "(" &
                                                 intTempBrowserCookie &
                                                 ", " &
                                                 "WindowRegistered" & "" &
                                                 ")" &
                                                 " " &
                                                 "->" &
                                                 " " &
                                                 "To Stop STA Thread and Dispose of Thread Object", 0)
                End If
            End If

            ' Drops the item registered for this cookie under the WindowRegistered event type. The
            ' trace text describes this call as stopping that item's STA thread.
            mobjShellWindowsEventHandler.ShellWindowsEventHandlerThreads.RemoveItem(intTempBrowserCookie, genmShellWindowsEventType.WindowRegistered)

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(),
                                                 "Aft Call -> CShellWindowsEventHandlerThreads.RemoveItem" &
                                                 "(" &
                                                 intTempBrowserCookie &
                                                 ", " &
                                                 "WindowRegistered" & "" &
                                                 ")" &
                                                 " " &
                                                 "->" &
                                                 " " &
                                                 "To Stop STA Thread and Dispose of Thread Object", 0)
                End If
            End If

        End If

CleanUp:
        'This may not be needed.  Brought over from 6.0.  TT441-582
        On Error Resume Next
        ' CleanUp is also reached from the handler, so the reference is cleared here as well as in
        ' the normal path.
        objBrowser = Nothing
        Exit Function

ErrorHandler:
        intErrNumber = Err.Number
        strErrDescription = Err.Description
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.Red)
            End If
        End If
        GoTo CleanUp

    End Function


    ''' <summary>
    ''' With blnDisposeBrowser True the browser's events are detached and it is disposed before the
    ''' key is removed. With False the entry is only taken out of the list, so the object stays
    ''' undisposed with its handlers attached for the caller to keep. Unlike RemoveByIndex, neither
    ''' path removes a shell-windows thread item.
    ''' </summary>
    Public Function RemoveByStringKey(ByVal strKey As String,
                                      Optional blnDisposeBrowser As Boolean = True) As Boolean

        Dim objTempBrowser As CBrowser = Nothing
        Dim intErrNumber As Integer = 0
        Dim strErrDescription As String = ""

        On Error GoTo ErrorHandler

        'Initialization
        RemoveByStringKey = False


        'Conditionally remove the element from our collection
        If MyBase.ItemExists(strKey) Then
            'Ok then, first try to dispose of the Browser, HERE
            If blnDisposeBrowser = True Then
                ' If the lookup returns Nothing, nothing is removed and the method returns False
                ' even though the key exists.
                objTempBrowser = Me.Browser(strKey)
                If objTempBrowser IsNot Nothing Then
                    'Shut off the Events that were being tracked within this Browser.Dispose.Application_Events Class
                    RemoveHandler objTempBrowser.RefindHwndIEServer, AddressOf RefindHwndIEServer_EventHandler
                    RemoveHandler objTempBrowser.FindElementsParentDoc, AddressOf FindElementsParentDoc_EventHandler
                    objTempBrowser.Dispose()
                    objTempBrowser = Nothing
                    ' The base Remove result becomes the return value only after Dispose has run
                    ' without error.
                    RemoveByStringKey = MyBase.Remove(strKey)
                End If
            Else
                ' No lookup, unhooking or Dispose happens on this path; only the list entry goes.
                RemoveByStringKey = MyBase.Remove(strKey)
            End If
        End If

CleanUp:
        'This may not be needed.  Brought over from 6.0.  TT441-582
        On Error Resume Next
        objTempBrowser = Nothing
        Exit Function

ErrorHandler:
        intErrNumber = Err.Number
        strErrDescription = Err.Description
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.Red)
            End If
        End If
        ' After an error the result keeps its last assignment, so a failure before MyBase.Remove
        ' returns False.
        GoTo CleanUp

    End Function

#End Region


#End Region

End Class
