' Finds the windows that belong to a package button's target application and checks whether a
' given window is that target. FindMatchingWindowsForPkgBtn clears the shared array
' maryWinCandidates and then calls FindWindowHandle_PackageBtn. That method walks down from the
' desktop through the recorded parent chain, using MyFindWindowEx_PackageBtn to scan each level's
' children by class name and caption rules, and appends every window that passes
' WindowMatchesTargetExe. IsTargetWindow_PackageBtn works the other way: it climbs from a window
' through its parents and checks each level with FoundMatchingWnd_PackageBtn. Class and caption
' rules come from the CAction object and its ExtProp values, and all tracing goes through the
' optional Diagnostics object.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports FTWin32
Imports FTTimer

''' <summary>
''' ComClass exposes this class's public members to COM, and COM clients create it through the
''' parameterless New, so the helper objects it needs are created there.
''' </summary>
<ComClass()> _
Public Class CPackage_Helper

    ''' <summary>
    ''' Optional trace sink; every trace call in this class checks IsNot Nothing and IsTraceOn
    ''' first, so leaving it unset only turns tracing off.
    ''' </summary>
    Private mobjDiagnostics As EvlaRo.CDiag

    ''' <summary>
    ''' Window utilities used for class names, captions, parent lookup and exe information; created
    ''' in New and also given the Diagnostics object by the property setter.
    ''' </summary>
    Private mobjFTWin32 As FTWin32.CWin32Helper
    ''' <summary>
    ''' Supplies class-name normalization, best-caption matching and the parent-level window search
    ''' used by FindWindowHandle_PackageBtn.
    ''' </summary>
    Private mobjTarget_Helper As FTWin32.CTarget_Helper

    ''' <summary>
    ''' Result accumulator shared by FindMatchingWindowsForPkgBtn and the recursive
    ''' FindWindowHandle_PackageBtn. It is 1-based: slot 0 is left unused, so UBound equals the
    ''' number of windows found, and each match is appended with ReDim Preserve.
    ''' </summary>
    Private maryWinCandidates() As IntPtr

    ''' <summary>
    ''' Win32 GetSystemMetrics declaration.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("user32.dll", CharSet:=Runtime.InteropServices.CharSet.Auto, SetLastError:=True)> _
    Public Shared Function GetSystemMetrics(ByVal smIndex As Integer) As Integer
    End Function

    ''' <summary>
    ''' Win32 GetWindow; MyFindWindowEx_PackageBtn calls it with uCmd 5 to get a parent's first
    ''' child and with 2 to step to the next sibling, and stops when it returns IntPtr.Zero.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("user32.dll", CharSet:=System.Runtime.InteropServices.CharSet.Auto, SetLastError:=True)> _
    Public Shared Function GetWindow(ByVal hwnd As IntPtr, ByVal uCmd As Integer) As IntPtr
    End Function

    ''' <summary>
    ''' Integer-handle form of PostMessage; the DllImport below is an overload that takes IntPtr
    ''' handles, and VB chooses between them by the argument types at each call.
    ''' </summary>
    Declare Auto Function PostMessage Lib "user32.dll" (ByVal hwnd As Integer, ByVal Msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer

    <DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Public Shared Function PostMessage(ByVal hWnd As IntPtr, ByVal Msg As UInt32, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' Setting Diagnostics also hands the same object to both helper classes, so their traces go to
    ''' the same place.
    ''' </summary>
    Public Property Diagnostics() As EvlaRo.CDiag
        Get
            Return mobjDiagnostics
        End Get
        Set(ByVal Value As EvlaRo.CDiag)
            ' The setter dereferences mobjFTWin32 and mobjTarget_Helper, so it relies on New
            ' having created both; assigning Nothing turns tracing off here and in both helpers.
            mobjDiagnostics = Value

            'Filter down to friend classes
            mobjFTWin32.Diagnostics = Value
            mobjTarget_Helper.Diagnostics = Value
        End Set
    End Property

    ''' <summary>
    ''' Creates the two helper objects. Any exception during creation is caught and discarded, so a
    ''' failed creation leaves the matching field Nothing, and any later member access through that
    ''' field fails.
    ''' </summary>
    Public Sub New()
        Try
            mobjFTWin32 = New FTWin32.CWin32Helper

            mobjTarget_Helper = New FTWin32.CTarget_Helper

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Entry point for a package button: returns the number of windows that match its TargetAppInfo
    ''' and fills aryMatchingWindows with them from index 1, leaving slot 0 unused. For example, two
    ''' matches give an array with UBound 2 and a return value of 2; no matches give a one-slot
    ''' array and 0. blnVerboseDiagnostics and blnMinimizeAfxClassNameMatch are passed through to
    ''' the search unchanged.
    ''' </summary>
    Public Function FindMatchingWindowsForPkgBtn(ByRef objPkgBtn As CPackage_Button, ByRef aryMatchingWindows() As IntPtr, _
                                    blnVerboseDiagnostics As Boolean, ByVal blnMinimizeAfxClassNameMatch As Boolean) As Integer
        ' Any runtime error is traced and execution resumes at the statement after the failing
        ' one, so a failure part way through still returns whatever the later statements produce.
        On Error GoTo ErrHandler

        ' The return value starts at 0, so a failure before the count is taken reports no matches.
        FindMatchingWindowsForPkgBtn = 0
        Dim lngIndex As Integer
        Dim intTopParentIndex As Integer
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod)
            End If
        End If
        ' The top parent index is how many recorded parent levels sit above the target window; 0
        ' means the search starts directly from the target's own level under the desktop.
        intTopParentIndex = objPkgBtn.TargetAppInfo.FindTopParentIndex()
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "FindTopParentIndex()=" & intTopParentIndex)
            End If
        End If

        ' Resets the shared accumulator before the search. FindWindowHandle_PackageBtn only ever
        ' appends to it, so without this reset the results of an earlier search would be returned
        ' again.
        ReDim maryWinCandidates(0)

        ' Both branches start at the desktop window. They differ in the index passed and in
        ' blnTargetMainWindow: with index 0 the target is searched for directly among the
        ' desktop's children, while a positive index first descends through the recorded parents.
        ' The omitted argument keeps blnFirstEntry at its default of True.
        If intTopParentIndex = 0 Then
            Dim hParentWinFT As IntPtr = FTWin32.modAPI_Windows.GetDesktopWindow
            FindWindowHandle_PackageBtn(hParentWinFT, objPkgBtn.TargetAppInfo, 0, True, blnVerboseDiagnostics, , blnMinimizeAfxClassNameMatch)
        Else
            'TOP parent is NOT the desktop
            Dim hParentWinFT As IntPtr = FTWin32.modAPI_Windows.GetDesktopWindow
            ' A positive index descends one parent level per recursion. For example, index 2
            ' matches parent 2 among the desktop's children, then parent 1 among those windows'
            ' children, then the target among the next level's children.
            FindWindowHandle_PackageBtn(hParentWinFT, objPkgBtn.TargetAppInfo, intTopParentIndex, False, blnVerboseDiagnostics, , blnMinimizeAfxClassNameMatch)
        End If

        ' Copies the accumulator into the caller's array, keeping the same 1-based layout with
        ' slot 0 empty.
        ReDim aryMatchingWindows(UBound(maryWinCandidates))
        For lngIndex = 1 To UBound(maryWinCandidates)
            aryMatchingWindows(lngIndex) = maryWinCandidates(lngIndex)
        Next

        ' The UBound of the copy is the match count because slot 0 is never filled.
        FindMatchingWindowsForPkgBtn = UBound(aryMatchingWindows)
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                ' Builds a trace list of the hex handles, with a comma separator after every
                ' handle except the last.
                Dim str As String = ""
                For lngIndex = 1 To UBound(aryMatchingWindows)
                    str = str & Hex(aryMatchingWindows(lngIndex).ToInt32)
                    If lngIndex < UBound(aryMatchingWindows) Then
                        str = str & ", "
                    End If
                Next
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Exiting function -> Found " & FindMatchingWindowsForPkgBtn & " MATCHING Windows for the Package Button -> " & objPkgBtn.ButtonDescription & " -> " & str)
            End If
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)
            End If
        End If

        Exit Function
' Trace the error, then continue with the next statement.
ErrHandler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'")
        End If
        Resume Next
    End Function

    ''' <summary>
    ''' Works out how the target class name should be compared, then scans the immediate children of
    ''' hParentWnd for target windows. NormalizeClassName's Boolean result selects prefix matching
    ''' (True) or exact matching (False) inside MyFindWindowEx_PackageBtn. Results come back through
    ''' aryHwndWindowsFound in the same 1-based layout.
    ''' </summary>
    Private Sub FindMatchingWnd_PackageBtn(ByVal hParentWnd As IntPtr, ByRef objTarget As CAction, ByVal strTargetClassName As String, _
                                           ByRef aryHwndWindowsFound() As IntPtr, ByVal blnVerboseDiagnostics As Boolean, ByVal blnMinimizeAfxClassNameMatch As Boolean)
        On Error GoTo ErrHandler

        ' Kept separately because NormalizeClassName takes both the original name and the working
        ' name.
        Dim strOriginalClassName As String = strTargetClassName
        Dim blnTargetClassNameAllowsPartialMatch = mobjTarget_Helper.NormalizeClassName(strOriginalClassName, strTargetClassName, blnMinimizeAfxClassNameMatch)

        ' Whatever form of strTargetClassName remains after NormalizeClassName is the name
        ' MyFindWindowEx_PackageBtn compares against.
        Me.MyFindWindowEx_PackageBtn(hParentWnd, objTarget, strTargetClassName, aryHwndWindowsFound, blnTargetClassNameAllowsPartialMatch, blnVerboseDiagnostics)
        Exit Sub
ErrHandler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'")
        End If
        Resume Next
    End Sub

    ''' <summary>
    ''' Recursive descent that turns the recorded parentage into window handles. At index 0, or when
    ''' blnTargetMainWindow is set, it looks for the target among hParentWnd's children and appends
    ''' each window that passes WindowMatchesTargetExe to maryWinCandidates. At a positive index it
    ''' finds the children that match that parent's class and caption, then recurses into each of
    ''' them with the index one lower. As a result, the target is only searched for beneath a full
    ''' chain of matching parents.
    ''' </summary>
    Public Sub FindWindowHandle_PackageBtn(ByVal hParentWnd As IntPtr, ByRef objTarget As CAction, ByVal intParentIndex As Integer, _
                                 ByVal blnTargetMainWindow As Boolean, ByVal blnVerboseDiagnostics As Boolean, _
                                 Optional ByVal blnFirstEntry As Boolean = True, _
                                 Optional ByVal blnMinimizeAfxClassNameMatch As Boolean = False)
        'FindWindowHandle = library function that is called recursively to find matching children
        'hParentWnd = Handle of HWND of the parent window
        'blnVerboseDiagnostics = Switch to trigger the diagnostics trace entries at the beginning of each enumeration
        On Error GoTo ErrHandler

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceDivider("=", 0, 100)
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "ENTERING FindWindowHandle_PackageBtn(hParentWnd = " & Hex(hParentWnd.ToInt32) & "; Caption = '" & mobjFTWin32.GetWndCaption(hParentWnd, False) & "'; intParentIndex = " & intParentIndex & "; blnTargetMainWindow = " & blnTargetMainWindow & "; blnFirstEntry = " & blnFirstEntry)
            End If
        End If

        ' The raw class name is read here; normalization happens later, inside
        ' FindMatchingWnd_PackageBtn.
        Dim strTargetClassName As String = objTarget.ClassName
        Dim intUBoundFound As Integer
        Dim hCandidateHwnd() As IntPtr
        Dim blnMatchesTargetExe As Boolean
        ' 1-based candidate list for this level only; slot 0 is unused, so an empty result has
        ' UBound 0 and the loops below do not run.
        ReDim hCandidateHwnd(0)

        ' Either a non-positive index or the main-window flag ends the descent at this level; Or
        ' evaluates both sides.
        If intParentIndex <= 0 Or blnTargetMainWindow Then
            FindMatchingWnd_PackageBtn(hParentWnd, objTarget, strTargetClassName, hCandidateHwnd, blnVerboseDiagnostics, blnMinimizeAfxClassNameMatch)
            ' Every class and caption match is also checked against the target executable before
            ' it is kept, so windows of other programs with the same class and caption are
            ' dropped.
            For lngListIndex As Integer = 1 To UBound(hCandidateHwnd)
                'REV 1.1.1.0 => ADDED THIS CHECK.  WindowMatchesTargetExe()
                If WindowMatchesTargetExe(hCandidateHwnd(lngListIndex), objTarget:=objTarget) Then
                    ' Appends to the shared accumulator, growing it by one slot for each match.
                    intUBoundFound = UBound(maryWinCandidates) + 1
                    ReDim Preserve maryWinCandidates(intUBoundFound)
                    maryWinCandidates(intUBoundFound) = hCandidateHwnd(lngListIndex)
                End If
            Next
        ElseIf intParentIndex >= 1 Then
            ' Finds the children of hParentWnd that match the class name and caption recorded for
            ' this parent level; the remaining arguments are passed to
            ' CTarget_Helper.FindMatchingWnd as given.
            mobjTarget_Helper.FindMatchingWnd(hParentWnd, _
              objTarget.GetParentClassName(intParentIndex), _
              objTarget.GetParentCaption(intParentIndex), _
              hCandidateHwnd, _
              True, _
              -1, _
              blnMinimizeAfxClassNameMatch)

            For lngListIndex As Integer = 1 To UBound(hCandidateHwnd)
                ' Defaults to True, so deeper levels, where blnFirstEntry is False, skip the exe
                ' check; only the outermost call tests its candidates against the target
                ' executable.
                blnMatchesTargetExe = True

                ' On the first entry the candidates are children of the starting window. Testing
                ' the executable here drops whole branches that belong to other programs before
                ' any descent into them.
                If blnFirstEntry Then
                    'Need to confirm this HWND is part of the AppInfo process
                    If WindowMatchesTargetExe(hCandidateHwnd(lngListIndex), objTarget:=objTarget) Then
                        blnMatchesTargetExe = True
                    Else
                        blnMatchesTargetExe = False
                    End If
                End If

                If blnMatchesTargetExe Then
                    ' Recurses one level down with the current candidate as the new parent.
                    ' Verbose tracing is switched off for deeper levels, and the Afx option is
                    ' carried through unchanged.
                    FindWindowHandle_PackageBtn(hParentWnd:=hCandidateHwnd(lngListIndex), objTarget:=objTarget, _
                                     intParentIndex:=intParentIndex - 1, blnTargetMainWindow:=False, blnVerboseDiagnostics:=False, _
                                     blnFirstEntry:=False, blnMinimizeAfxClassNameMatch:=blnMinimizeAfxClassNameMatch)
                End If
            Next
        End If

        Exit Sub
' Trace and continue; an error inside a loop skips only the failing statement.
ErrHandler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'")
        End If
        Resume Next
    End Sub

#Region "CODE TO CONFIRM A MATCHING WINDOW"

    ''' <summary>
    ''' Checks one window against one level of the target's recorded parentage: index 0 is the
    ''' target window itself, and 1 to ParentageDepth are its parents. The class name must match
    ''' first, either exactly or as a prefix depending on NormalizeClassName. After that, a parent
    ''' level needs a best caption match of at least 3 characters, while the target level follows
    ''' the caption validation settings in its ExtProps. An index above ParentageDepth, or a Nothing
    ''' target, returns False.
    ''' </summary>
    Public Function FoundMatchingWnd_PackageBtn(ByVal hwndCandidate As IntPtr, ByRef objTarget As CAction, ByVal intParentIndex As Integer, _
                                                ByVal blnMinimizeAfxClassNameMatch As Boolean) As Boolean
        'Returns TRUE if the Candidate Hwnd, Classname and Caption MATCHES the Parent's Classname and Caption or the Target Window's ClassName and Caption
        'If Index = 0 >>>>>> CALLED FROM IsTargetWindow for the Actual TARGET Window
        '      - Classname matches the Target's Classname and Caption matches Target's Caption
        'If 0 < Index =< intParentIndex - Verify that the candidate Hwnd matches the corresponding Parent's parentage

        On Error GoTo ErrHandler

        'Return Value
        FoundMatchingWnd_PackageBtn = False

        Dim strCandidateClassName As String = String.Empty
        Dim strOriginalClassName As String = String.Empty
        Dim blnAllowPartialClassName As Boolean
        Dim blnCandidateClassNameMatches As Boolean

        Dim strCandidateClassNameFound As String = String.Empty

        Dim strCandidateCaptionFound As String = String.Empty

        Dim intCaptionMatchLen As Integer
        Dim strCaptionMatch As String = String.Empty
        Dim intUnmatchedCharCount As Integer
        Dim strTargetCaption As String = String.Empty
        Dim blnCaptionMatched As Boolean
        ' Caption validation mode read from the target's CAPTION_VALIDATION ExtProp; only the
        ' target level (index 0) uses it.
        Dim enumCaptionValidation As GalvoTra.genmCaptionValidation
        ' The leading and trailing counts are filled only for their own mode and stay 0 otherwise.
        Dim intLeadingCharCount As Integer
        Dim intTrailingCharCount As Integer

        ' Counts the Pause(10) waits while the code below waits for an invisible window to become
        ' visible; intMaxDelayMS is the cap on that count, not a time.
        Dim intStartLoc As Integer
        Dim intMaxDelayMS As Integer
        Dim objTimer As FTTimer.CHighPerformanceTimer

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "<<<<----------------  ENTER Function ----------------<<<<", 1)
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "ENTERING FoundMatchingWnd_PackageBtnhwndCandidate = " & Hex(hwndCandidate.ToInt32) & "; intParentIndex = " & intParentIndex, 1)
            End If
        End If

        If Not (objTarget Is Nothing) Then
            ' An out-of-range index leaves the return value False. A negative index passes this
            ' test and, if its class lookup succeeds, ends at the Exit While with False.
            If intParentIndex > objTarget.ParentageDepth Then
                'Invalid intIndex => Out of range
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "intParentIndex(" & intParentIndex & ") is OUT OF RANGE!", 1)
                End If
            Else
                'Determine the Target ClassName
                If intParentIndex = 0 Then
                    'Target Window
                    strCandidateClassName = objTarget.ClassName
                Else
                    'Parent Window
                    strCandidateClassName = objTarget.GetParentClassName(intParentIndex)
                End If

                'Invoke CTarget_Helper's NormalizeClassName function to determine if the Target ClassName allows for a Partial Match
                'Note: NormalizeClassName() may strip off trailing reserved characters that indicate a partial match
                strOriginalClassName = strCandidateClassName
                ' True means the stored class name only has to be a prefix of the window's actual
                ' class name.
                blnAllowPartialClassName = mobjTarget_Helper.NormalizeClassName(strOriginalClassName, strCandidateClassName, blnMinimizeAfxClassNameMatch)

                'Get the Actual ClassName for the CanDidate Hwnd
                strCandidateClassNameFound = mobjFTWin32.GetWndClassName(hwndCandidate)

                blnCandidateClassNameMatches = False
                If blnAllowPartialClassName Then
                    ' Prefix test: InStr returning 1 means the window's class starts with the
                    ' target class, ignoring case. For example, the target 'MyWnd' accepts
                    ' 'MyWnd:12' but not 'XMyWnd'.
                    If InStr(1, UCase(strCandidateClassNameFound), UCase(strCandidateClassName), CompareMethod.Text) = 1 Then
                        blnCandidateClassNameMatches = True
                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, Hex(hwndCandidate.ToInt32) & " -> Candidate ClassName ('" & strCandidateClassNameFound & "') -> Target ClassName ('" & strCandidateClassName & "') -> Found PARTIAL Match", 2)
                            End If
                        End If
                    End If
                ElseIf UCase(strCandidateClassNameFound) = UCase(strCandidateClassName) Then
                    blnCandidateClassNameMatches = True
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, Hex(hwndCandidate.ToInt32) & " -> Candidate ClassName ('" & strCandidateClassNameFound & "') -> Target ClassName ('" & strCandidateClassName & "') -> Found EXACT Match", 2)
                        End If
                    End If
                End If

                If blnCandidateClassNameMatches = False Then
                    'THE ACTUAL CLASS NAME FOR THE CANDIDATE HWND DOES NOT MATCH THE TARGET CLASS NAME
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, Hex(hwndCandidate.ToInt32) & " -> Candidate ClassName ('" & strCandidateClassNameFound & "') -> Target ClassName ('" & strCandidateClassName & "') -> Does NOT match!!", 2)
                        End If
                    End If
                Else
                    'THE ACTUAL CLASS NAME FOR THE CANDIDATE HWND MATCHES THE TARGET CLASS NAME!!!!
                    'DETERMINE WHETHER THE ACTUAL CAPTION FOR THE CANDIDATE HWND REQUIRES VALIDATION (CaptionValidation >0) OR IF ANY CAPTION IS ACCEPTABLE (CaptionValidation = 0)
                    While True
                        ' The caption is read again on every pass, so after waiting for an
                        ' invisible window to appear, the retry sees its current caption.
                        strCandidateCaptionFound = mobjFTWin32.GetWndCaption(hwndCandidate, False)

                        ' Parent levels always use best-string matching, whatever the target's
                        ' caption validation settings, and always leave the loop after one pass,
                        ' whether they match or not.
                        If intParentIndex > 0 Then
                            'PARENT WINDOW 
                            'ALWAYS REQUIRES PARTIAL CAPTION MATCH  - (MINIMUM OF 3 CHARS + (...) OR IELLIPSE)
                            strTargetCaption = objTarget.GetParentCaption(intParentIndex)

                            If mobjDiagnostics IsNot Nothing Then
                                If mobjDiagnostics.IsTraceOn Then
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Parent Window -> Require PARTIAL Caption Match -> Must match at least 3 chars", 2)
                                End If
                            End If
                            ' GetBestStringMatch returns the matched length and fills the matched
                            ' text and the unmatched character count through its other arguments;
                            ' only the length decides the result here.
                            intCaptionMatchLen = mobjTarget_Helper.GetBestStringMatch(strCandidateCaptionFound, strTargetCaption, strCaptionMatch, intUnmatchedCharCount)

                            If mobjDiagnostics IsNot Nothing Then
                                If mobjDiagnostics.IsTraceOn Then
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, Hex(hwndCandidate.ToInt32) & " -> Candidate Caption ('" & strCandidateCaptionFound & "') -> Target Caption ('" & strTargetCaption & "') -> Caption Match ('" & strCaptionMatch & "') -> intCaptionMatchLen = " & intCaptionMatchLen & " -> intUnmatchedCharCount = " & intUnmatchedCharCount, 2)
                                End If
                            End If

                            ' 3 is the minimum accepted overlap: a length of 3 passes and 2 fails.
                            If intCaptionMatchLen >= 3 Then
                                'FOUND MATCHING Hwnd, ClassName and needs Partial Caption Match
                                FoundMatchingWnd_PackageBtn = True

                                If mobjDiagnostics IsNot Nothing Then
                                    If mobjDiagnostics.IsTraceOn Then
                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Candidate Window (" & Hex(hwndCandidate.ToInt32) & ") MATCHES Partial Caption of Parent Window -> " & _
                                               "intParentIndex=" & intParentIndex & " -> Target Caption='" & strTargetCaption & "'; Candidate's Caption='" & strCandidateCaptionFound & "'; intCaptionMatchLen=" & intCaptionMatchLen & "; strCaptionMatch='" & strCaptionMatch & "'", 2)
                                    End If
                                End If
                            Else
                                If mobjDiagnostics IsNot Nothing Then
                                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Candidate Window (" & Hex(hwndCandidate.ToInt32) & ") does NOT Match (Best Match) Target Window Caption; Target Caption='" & strTargetCaption & "'; Candidate's Caption='" & strCandidateCaptionFound & "'; intCaptionMatchLen=" & intCaptionMatchLen & "; strCaptionMatch='" & strCaptionMatch & "'", 2)
                                End If
                            End If
                            ' Leaves the retry loop; parent windows never get the visibility wait.
                            GoTo ExitFunction

                        ElseIf intParentIndex = 0 Then
                            'TARGET WINDOW
                            With objTarget
                                ' Despite its name, blnCaptionMatched holds the
                                ' USE_CAPTION_VALIDATION flag: False means any caption is
                                ' accepted.
                                strTargetCaption = .Caption
                                'Determing Caption Validation Requirements and RegEx Pattern from the ExtProps taht are part of the AppInfo TARGET Window
                                blnCaptionMatched = CBool(.ExtProp.Value("USE_CAPTION_VALIDATION"))

                                ' The stored value must unbox to the enum type; a value that
                                ' cannot raises an error, which ends the call with False through
                                ' ErrHandler.
                                enumCaptionValidation = DirectCast(.ExtProp.Value("CAPTION_VALIDATION"), GalvoTra.genmCaptionValidation)
                                If enumCaptionValidation = GalvoTra.genmCaptionValidation.genmCaptionValidationLeading Then
                                    ' CAPTION_VALIDATION_CHAR_COUNT is read into whichever count
                                    ' the selected mode uses.
                                    intLeadingCharCount = CInt(.ExtProp.Value("CAPTION_VALIDATION_CHAR_COUNT"))
                                ElseIf enumCaptionValidation = GalvoTra.genmCaptionValidation.genmCaptionValidationTrailing Then
                                    intTrailingCharCount = CInt(.ExtProp.Value("CAPTION_VALIDATION_CHAR_COUNT"))
                                End If

                            End With

                            ' With validation turned off, a class-name match alone is enough.
                            If Not blnCaptionMatched Then
                                'No need to perform Caption Validation
                                FoundMatchingWnd_PackageBtn = True

                                If mobjDiagnostics IsNot Nothing Then
                                    If mobjDiagnostics.IsTraceOn Then
                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Candidate Window (" & Hex(hwndCandidate.ToInt32) & ") MATCHES (NO Caption Validation) Target Window; Target Caption='" & strTargetCaption & "'; Candidate's Caption='" & strCandidateCaptionFound & "'", 2)
                                    End If
                                End If
                                GoTo ExitFunction
                            Else
                                ' Best-match mode applies the same 3-character minimum as parent
                                ' levels. On failure it falls through to the visibility check
                                ' instead of returning at once.
                                If enumCaptionValidation = GalvoTra.genmCaptionValidation.genmCaptionValidationBestMatch Then
                                    'Need to find the BEST MATCHING Caption 
                                    If mobjDiagnostics IsNot Nothing Then
                                        If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Target Window -> BEST Caption Match -> Must match at least 3 chars", 2)
                                    End If

                                    intCaptionMatchLen = mobjTarget_Helper.GetBestStringMatch(strCandidateCaptionFound, strTargetCaption, strCaptionMatch, intUnmatchedCharCount)

                                    If mobjDiagnostics IsNot Nothing Then
                                        If mobjDiagnostics.IsTraceOn Then
                                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, Hex(hwndCandidate.ToInt32) & " -> Candidate Caption ('" & strCandidateCaptionFound & "') -> Target Caption ('" & strTargetCaption & "') -> Caption Match ('" & strCaptionMatch & "') -> intCaptionMatchLen = " & intCaptionMatchLen & " -> intUnmatchedCharCount = " & intUnmatchedCharCount, 2)
                                        End If
                                    End If

                                    If intCaptionMatchLen >= 3 Then
                                        FoundMatchingWnd_PackageBtn = True
                                        If mobjDiagnostics IsNot Nothing Then
                                            If mobjDiagnostics.IsTraceOn Then
                                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Candidate Window (" & Hex(hwndCandidate.ToInt32) & ") MATCHES (BEST Match) Target Window Caption; Target Caption='" & strTargetCaption & "'; Candidate's Caption='" & strCandidateCaptionFound & "'; intCaptionMatchLen=" & intCaptionMatchLen & "; strCaptionMatch='" & strCaptionMatch & "'", 2)
                                            End If
                                        End If
                                        GoTo ExitFunction
                                    Else
                                        If mobjDiagnostics IsNot Nothing Then
                                            If mobjDiagnostics.IsTraceOn Then
                                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Candidate Window (" & Hex(hwndCandidate.ToInt32) & ") does NOT Match (Best Match) Target Window Caption; Target Caption='" & strTargetCaption & "'; Candidate's Caption='" & strCandidateCaptionFound & "'; intCaptionMatchLen=" & intCaptionMatchLen & "; strCaptionMatch='" & strCaptionMatch & "'", 2)
                                            End If
                                        End If
                                    End If
                                Else
                                    'Validation Works on the assumption that if it's already confirmed to have gotten the Hwnd and ClassName of the parent,
                                    '                                      then if CaptionValidation is requested, it should be the only Caption on the screen for the window
                                    If enumCaptionValidation = GalvoTra.genmCaptionValidation.genmCaptionValidationComplete And UCase(strCandidateCaptionFound) = UCase(strTargetCaption) Then
                                        'FOUND MATCHING WINDOW
                                        FoundMatchingWnd_PackageBtn = True
                                        ' Complete mode needs the whole caption to be equal,
                                        ' ignoring case.
                                        If mobjDiagnostics IsNot Nothing Then
                                            If mobjDiagnostics.IsTraceOn Then
                                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Candidate Window (" & Hex(hwndCandidate.ToInt32) & ") MATCHES (Complete Caption) Target Window -> Window Caption ('" & strCandidateCaptionFound & "') -> Target Caption ('" & strTargetCaption & "')", 2)
                                            End If
                                        End If
                                        GoTo ExitFunction
                                    ElseIf enumCaptionValidation = GalvoTra.genmCaptionValidation.genmCaptionValidationLeading And UCase(Left(strCandidateCaptionFound, intLeadingCharCount)) = UCase(Left(strTargetCaption, intLeadingCharCount)) Then
                                        'FOUND MATCHING WINDOW
                                        FoundMatchingWnd_PackageBtn = True
                                        ' Leading mode compares the first intLeadingCharCount
                                        ' characters of both captions, ignoring case. With a count
                                        ' of 6, 'Report - Q1' and 'REPORT list' both give 'REPORT'
                                        ' and match. A count of 0 makes both sides empty, so any
                                        ' caption matches.
                                        If mobjDiagnostics IsNot Nothing Then
                                            If mobjDiagnostics.IsTraceOn Then
                                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Candidate Window (" & Hex(hwndCandidate.ToInt32) & ") MATCHES Leading " & intLeadingCharCount & " Chars of Target Window -> Window Caption ('" & strCandidateCaptionFound & "') -> Target Caption ('" & strTargetCaption & "')", 2)
                                            End If
                                        End If
                                        GoTo ExitFunction
                                    ElseIf enumCaptionValidation = GalvoTra.genmCaptionValidation.genmCaptionValidationTrailing And UCase(Right(strCandidateCaptionFound, intTrailingCharCount)) = UCase(Right(strTargetCaption, intTrailingCharCount)) Then
                                        'FOUND MATCHING WINDOW
                                        FoundMatchingWnd_PackageBtn = True
                                        ' Trailing mode does the same with the last
                                        ' intTrailingCharCount characters, using Right. With 4,
                                        ' 'Sales.xlsx' and 'Q1.XLSX' both end in 'XLSX' and match.
                                        If mobjDiagnostics IsNot Nothing Then
                                            If mobjDiagnostics.IsTraceOn Then
                                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Candidate Window (" & Hex(hwndCandidate.ToInt32) & ") MATCHES Trailing " & intTrailingCharCount & " Chars of Target Window -> Window Caption ('" & strCandidateCaptionFound & "') -> Target Caption ('" & strTargetCaption & "')", 2)
                                            End If
                                        End If
                                        GoTo ExitFunction
                                    Else
                                        'Cannot confirm that the Window matches!!
                                        If mobjDiagnostics IsNot Nothing Then
                                            If mobjDiagnostics.IsTraceOn Then
                                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Candidate Window (" & Hex(hwndCandidate.ToInt32) & ") does NOT match Target Window Caption -> Window Caption ('" & strCandidateCaptionFound & "') -> Target Caption ('" & strTargetCaption & "')", 2)
                                            End If
                                        End If
                                    End If

                                End If
                            End If

                            ' Reached only when the target level failed caption validation. An
                            ' invisible window is given time to become visible and is then checked
                            ' again from the top of the loop; a window that is already visible
                            ' fails at once.
                            If FTWin32.modAPI_Windows.IsWindowVisible(hwndCandidate) = 0 Then
                                'REV 2.1.6.0: Added the check for IsWindowVisible()
                                'Wait for the window to become visible
                                objTimer = New FTTimer.CHighPerformanceTimer
                                ' The cap is 500 waits of Pause(10) each, which is the 5000 ms the
                                ' trace reports.
                                intMaxDelayMS = 500
                                intStartLoc = 0
                                If mobjDiagnostics IsNot Nothing Then
                                    If mobjDiagnostics.IsTraceOn Then
                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Candidate Window (" & Hex(hwndCandidate.ToInt32) & ") is INvisible -> Wait up to " & _
                                        (500 * 10) & "ms (in " & 10 & "ms intervals) for Window to become Visible", 2)
                                    End If
                                End If
                                ' Checks visibility after each pause; once the window is visible,
                                ' the While True loop repeats with a fresh caption. If a retry
                                ' fails and the window has become invisible again, another wait
                                ' starts.
                                While FTWin32.modAPI_Windows.IsWindowVisible(hwndCandidate) = 0
                                    objTimer.Pause(10)
                                    intStartLoc += 1
                                    ' Gives up once the cap is reached; the return value is still
                                    ' False at this point.
                                    If intStartLoc >= intMaxDelayMS Then
                                        If mobjDiagnostics IsNot Nothing Then
                                            If mobjDiagnostics.IsTraceOn Then
                                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Reached MAXIMUM WAIT time (" & (500 * 10) & "ms) for Candidate Window (" & Hex(hwndCandidate.ToInt32) & ") to become VISIBLE -> Return FALSE", 2)
                                            End If
                                        End If
                                        GoTo ExitFunction
                                    End If
                                End While

                                If mobjDiagnostics IsNot Nothing Then
                                    If mobjDiagnostics.IsTraceOn Then
                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Candidate Window (" & Hex(hwndCandidate.ToInt32) & ") has BECOME VISIBLE -> RETRY Caption Validation", 2)
                                    End If
                                End If
                            Else
                                If mobjDiagnostics IsNot Nothing Then
                                    If mobjDiagnostics.IsTraceOn Then
                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Candidate Window (" & Hex(hwndCandidate.ToInt32) & ") is ALREADY VISIBLE -> Caption Validation FAILED!", 2)
                                    End If
                                End If
                                GoTo ExitFunction
                            End If

                        Else
                            ' Only a negative index reaches here, and leaving the loop returns
                            ' False.
                            Exit While
                        End If
                    End While
                End If
            End If
        End If

ExitFunction:
        ' Errors during the exit trace are ignored, so the computed result is still returned.
        On Error Resume Next
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "<<<<----------------  EXIT Function ----------------<<<<", 1)
        End If
        Exit Function
' Any error during matching is traced, and the function returns its current value, which is False
' unless a match had already been recorded.
ErrHandler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                Dim lngErr = Err.Number
                Dim strErr = Err.Description
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Err: " & lngErr & "; Err Desc: '" & strErr & "'")
            End If
        End If
        GoTo ExitFunction
    End Function

    ''' <summary>
    ''' Walks upward from a window to check that it and each of its ancestors match the target's
    ''' recorded parentage. It calls FoundMatchingWnd_PackageBtn for the current level and, on
    ''' success, recurses on MyGetParent of the window with the index one higher. Once the index
    ''' passes ParentageDepth the chain must end there: the handle must be IntPtr.Zero, so a window
    ''' with more ancestors than were recorded is rejected.
    ''' </summary>
    Public Function IsTargetWindow_PackageBtn(ByVal hwndParent As IntPtr, ByRef objTarget As CAction, _
                                              Optional ByVal intParentIndex As Integer = 0, _
                                              Optional ByVal blnMinimizeAfxClassNameMatch As Boolean = False) As Boolean
        On Error GoTo ErrHandler

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceDivider("=", 0, 100)
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "ENTERING IsTargetWindow_PackageBtn(hwndParent = " & Hex(hwndParent.ToInt32) & "; Caption = '" & mobjFTWin32.GetWndCaption(hwndParent, False) & "'; intParentIndex = " & intParentIndex & "; blnMinimizeAfxClassNameMatch = " & blnMinimizeAfxClassNameMatch)
            End If
        End If

        Dim blnIsTargetWindow As Boolean = False
        With objTarget
            ' Example with ParentageDepth 2: the window is checked at index 0, its parent at 1 and
            ' its grandparent at 2, and the next MyGetParent result, at index 3, must be
            ' IntPtr.Zero.
            If intParentIndex = 0 Then
                ' Any level that fails returns False at once; a True result only comes from the
                ' ending case below and passes back up through each level.
                If Me.FoundMatchingWnd_PackageBtn(hwndParent, objTarget, intParentIndex, blnMinimizeAfxClassNameMatch) Then
                    blnIsTargetWindow = Me.IsTargetWindow_PackageBtn(mobjFTWin32.MyGetParent(hwndParent), objTarget, intParentIndex + 1, blnMinimizeAfxClassNameMatch)
                Else
                    IsTargetWindow_PackageBtn = blnIsTargetWindow
                    Exit Function
                End If
            ElseIf intParentIndex > objTarget.ParentageDepth Then
                ' Index 0 is tested before the depth check, so even with ParentageDepth 0 the
                ' target itself is matched before its parent is required to be IntPtr.Zero.
                If hwndParent = IntPtr.Zero Then
                    'Found entire matching parentage
                    blnIsTargetWindow = True
                Else
                    IsTargetWindow_PackageBtn = blnIsTargetWindow
                    Exit Function
                End If
            Else
                'NOTE: NOT SURE THAT THE PREV GUV3 INFO NEEDS TO BE CHECKED ONCE THIS ROUTINE RETURNS A MATCHING CANDIDATE
                If FoundMatchingWnd_PackageBtn(hwndParent, objTarget, intParentIndex, blnMinimizeAfxClassNameMatch) Then
                    ' Middle levels work like index 0 but compare against that parent's class and
                    ' caption.
                    blnIsTargetWindow = Me.IsTargetWindow_PackageBtn(mobjFTWin32.MyGetParent(hwndParent), objTarget, intParentIndex + 1, blnMinimizeAfxClassNameMatch)
                Else
                    IsTargetWindow_PackageBtn = blnIsTargetWindow
                    Exit Function
                End If
            End If
        End With

        IsTargetWindow_PackageBtn = blnIsTargetWindow
        Exit Function
' Errors are traced and execution resumes with the next statement.
ErrHandler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'")
        End If
        Resume Next
    End Function
#End Region

    ''' <summary>
    ''' Scans only the immediate children of hParentWnd, in Z order, and returns the class-name
    ''' matches that also meet the target's caption rule, 1-based from index 1. The caption rule
    ''' comes from the target's ExtProps. With no validation, every class match is kept; best match
    ''' keeps only the windows that share the highest caption overlap of at least 3; complete,
    ''' leading and trailing keep each window whose caption passes that comparison. With objTarget
    ''' Nothing, nothing is scanned and the array is left as the caller passed it.
    ''' </summary>
    Private Sub MyFindWindowEx_PackageBtn(ByVal hParentWnd As IntPtr, ByRef objTarget As CAction, _
                             ByVal strTargetClassName As String, ByRef aryHwndWindowsFound() As IntPtr, _
                             ByVal blnAllowPartialClassName As Boolean, ByVal blnVerboseDiagnostics As Boolean)

        'Parameters:
        '   hParentWnd = Handle of the parent HWND to begin scanning from.  (Continuing down through children)
        '   strTargetClassName = ClassName of the HWND of interest
        '   aryHwndWindowsFound = Passed back as ByRef.
        '   blnVerboseDiagnostics = Switch to trigger the diagnostics trace entries at the beginning of each enumeration
        'Returns:
        '   aryHwndWindowsFound()


        On Error GoTo ErrHandler

        Dim lngNewIndex As Integer
        Dim strCandidateClassName As String
        Dim strCandidateCaption As String

        Dim blnCandidateClassNameMatches As Boolean

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "<<<<----------------  ENTER Function ----------------<<<<", 1)
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "ENTERING MyFindWindowEx_PackageBtnhParentWnd = " & Hex(hParentWnd.ToInt32) & "; strTargetClassName = '" & strTargetClassName & "'; blnAllowPartialClassName = " & blnAllowPartialClassName, 1)
            End If
        End If

        Dim strTargetCaption As String
        ' Holds the USE_CAPTION_VALIDATION flag, not a match result.
        Dim blnCaptionMatched As Boolean
        Dim enumCaptionValidation As GalvoTra.genmCaptionValidation
        Dim intLeadingCharCount As Integer
        Dim intTrailingCharCount As Integer

        If objTarget Is Nothing Then
        Else
            With objTarget
                strTargetCaption = .Caption
                'Determing Caption Validation Requirements and RegEx Pattern from the ExtProps taht are part of the AppInfo TARGET Window
                blnCaptionMatched = CBool(.ExtProp.Value("USE_CAPTION_VALIDATION"))
                enumCaptionValidation = DirectCast(.ExtProp.Value("CAPTION_VALIDATION"), GalvoTra.genmCaptionValidation)
                If enumCaptionValidation = GalvoTra.genmCaptionValidation.genmCaptionValidationLeading Then
                    intLeadingCharCount = CInt(.ExtProp.Value("CAPTION_VALIDATION_CHAR_COUNT"))
                ElseIf enumCaptionValidation = GalvoTra.genmCaptionValidation.genmCaptionValidationTrailing Then
                    intTrailingCharCount = CInt(.ExtProp.Value("CAPTION_VALIDATION_CHAR_COUNT"))
                End If
            End With

            'Determine the best Window Caption match
            Dim intCaptionMatchLen As Integer
            Dim strCaptionMatch As String = String.Empty
            Dim intUnmatchedCharCount As Integer

            ' A zero parent means the scan starts from the desktop, so callers can pass
            ' IntPtr.Zero for a top-level search.
            If hParentWnd = IntPtr.Zero Then
                'Grab the handle for the Desktop window
                hParentWnd = FTWin32.modAPI_Windows.GetDesktopWindow
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "hParentWnd = 0 -> Start with Desktop Window => " & Hex(hParentWnd.ToInt32), 1)
                    End If
                End If
            End If

            'Get the Window with the FIRST Z Order compared to the parent Window Handle passed in (GW_CHILD)
            Dim hWinCandidate As IntPtr = GetWindow(hParentWnd, 5)

            ' Running best-match threshold, starting at the 3-character minimum; only the
            ' best-match branch reads or raises it.
            Dim intNumMatchingChars As Integer = 3
            ' Cleared here so the result holds only this scan; slot 0 stays unused.
            ReDim aryHwndWindowsFound(0)
            While hWinCandidate <> IntPtr.Zero
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        If blnVerboseDiagnostics Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Process -> " & Hex(hWinCandidate.ToInt32), 1)
                        End If
                    End If
                End If
                strCandidateClassName = mobjFTWin32.GetWndClassName(hWinCandidate)

                blnCandidateClassNameMatches = False

                If blnAllowPartialClassName Then
                    ' Prefix test: the window's class must start with the target class, ignoring
                    ' case, so 'MyWnd' accepts 'MyWnd:12' but not 'XMyWnd'.
                    If InStr(1, UCase(strCandidateClassName), UCase(strTargetClassName), CompareMethod.Text) = 1 Then
                        blnCandidateClassNameMatches = True
                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, Hex(hWinCandidate.ToInt32) & " -> Window ClassName ('" & strCandidateClassName & "') -> Target ClassName ('" & strTargetClassName & "') -> Found PARTIAL Match", 2)
                            End If
                        End If
                    End If
                ElseIf UCase(strCandidateClassName) = UCase(strTargetClassName) Then
                    blnCandidateClassNameMatches = True
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, Hex(hWinCandidate.ToInt32) & " -> Window ClassName ('" & strCandidateClassName & "') -> Target ClassName ('" & strTargetClassName & "') -> Found EXACT Match", 2)
                        End If
                    End If
                End If

                If blnCandidateClassNameMatches = False Then
                    'hWinCandidate is NOT the right class
                Else
                    'ClassName matches, rank the caption match, etc.
                    'Get the Window Caption
                    strCandidateCaption = mobjFTWin32.GetWndCaption(hWinCandidate, False)

                    ' With USE_CAPTION_VALIDATION off, every class match is kept, in Z order.
                    If Not blnCaptionMatched Then
                        'No Caption Validation required - Add the Candidate to the aryHwndWindowsFound Array
                        lngNewIndex = UBound(aryHwndWindowsFound) + 1
                        ReDim Preserve aryHwndWindowsFound(lngNewIndex)
                        aryHwndWindowsFound(lngNewIndex) = hWinCandidate

                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceDivider("*", 2, 100)
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "IGNORE the Caption => Found CANDIDATE Window! aryHwndWindowsFound[" & lngNewIndex & "]=" & Hex(hWinCandidate.ToInt32) & "; Window's Caption='" & strCandidateCaption & "'", 2)
                                mobjDiagnostics.AddTraceDivider("*", 2, 100)
                            End If
                        End If

                    ElseIf enumCaptionValidation = GalvoTra.genmCaptionValidation.genmCaptionValidationBestMatch Then
                        'FIND BEST Caption
                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Find BEST Match", 2)
                            End If
                        End If

                        ' Only the returned match length is used for ranking; the other outputs
                        ' feed the trace.
                        intCaptionMatchLen = mobjTarget_Helper.GetBestStringMatch(strCandidateCaption, strTargetCaption, strCaptionMatch, intUnmatchedCharCount)
                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, Hex(hWinCandidate.ToInt32) & " -> Window Caption ('" & strCandidateCaption & "') -> Target Caption ('" & strTargetCaption & "') -> Caption Match ('" & strCaptionMatch & "') -> intCaptionMatchLen = " & intCaptionMatchLen & " -> intUnmatchedCharCount = " & intUnmatchedCharCount, 2)
                            End If
                        End If

                        ' A strictly longer match replaces the whole list with this window, and an
                        ' equal match is appended. For example, lengths 4, 6 and 6 in Z order give
                        ' [A], then [B], then [B, C]. Lengths 2 then 3 leave the list empty and
                        ' then hold only the second window, because the threshold starts at 3 and
                        ' equality is enough.
                        If intCaptionMatchLen > intNumMatchingChars Then
                            'Caption Match Length is GREATER than the overall Total of Matching Chars - Reset the aryHwndWindowsFound array
                            intNumMatchingChars = intCaptionMatchLen
                            ' ReDim without Preserve discards the earlier entries and leaves slot
                            ' 0 empty again.
                            ReDim aryHwndWindowsFound(1)
                            aryHwndWindowsFound(1) = hWinCandidate

                            If mobjDiagnostics IsNot Nothing Then
                                If mobjDiagnostics.IsTraceOn Then
                                    mobjDiagnostics.AddTraceDivider("*", 2, 100)
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Found Target Window for BEST Caption match so far; Found CANDIDATE Window => CLEAR array and set aryHwndWindowsFound[1]=" & Hex(hWinCandidate.ToInt32) & "; Target Caption='" & strTargetCaption & "'; Window's Caption='" & strCandidateCaption & "'; intCaptionMatchLen=" & intCaptionMatchLen & "; strCaptionMatch='" & strCaptionMatch & "'", 2)
                                    mobjDiagnostics.AddTraceDivider("*", 2, 100)
                                End If
                            End If
                        ElseIf intCaptionMatchLen = intNumMatchingChars Then
                            'Add the Hwnd to in Sequence of the windows that have the same num of matching chars
                            lngNewIndex = UBound(aryHwndWindowsFound) + 1
                            ReDim Preserve aryHwndWindowsFound(lngNewIndex)
                            aryHwndWindowsFound(lngNewIndex) = hWinCandidate

                            If mobjDiagnostics IsNot Nothing Then
                                If mobjDiagnostics.IsTraceOn Then
                                    mobjDiagnostics.AddTraceDivider("*", 2, 100)
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Found Target Window that EQUALS the number of chars for BEST Caption match so far; Found CANDIDATE Window => aryHwndWindowsFound[" & lngNewIndex & "]=" & Hex(hWinCandidate.ToInt32) & "; Target Caption='" & strTargetCaption & "'; Window's Caption='" & strCandidateCaption & "'; intCaptionMatchLen=" & intCaptionMatchLen & "; strCaptionMatch='" & strCaptionMatch & "'", 2)
                                    mobjDiagnostics.AddTraceDivider("*", 2, 100)
                                End If
                            End If
                        End If

                    Else
                        'FIND List of All Windows with matching Class and matching Leading/Trailing Caption Characters
                        Dim blnSubCaptionMatch As Boolean = False
                        ' Complete mode needs the whole caption to be equal, ignoring case;
                        ' leading and trailing modes compare the first or last character counts
                        ' read above, with Left and Right.
                        If enumCaptionValidation = GalvoTra.genmCaptionValidation.genmCaptionValidationComplete And UCase(strCandidateCaption) = UCase(strTargetCaption) Then
                            'COMPLETE WINDOWS CAPTION MATCHES the TARGET's Parent-Relative Caption
                            blnSubCaptionMatch = True

                            If mobjDiagnostics IsNot Nothing Then
                                If mobjDiagnostics.IsTraceOn Then
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, Hex(hWinCandidate.ToInt32) & " -> Complete Caption MATCH -> Window Caption ('" & strCandidateCaption & "') -> Target Caption ('" & strTargetCaption & "')", 2)
                                End If
                            End If
                        ElseIf enumCaptionValidation = GalvoTra.genmCaptionValidation.genmCaptionValidationLeading And UCase(Left(strCandidateCaption, intLeadingCharCount)) = UCase(Left(strTargetCaption, intLeadingCharCount)) Then
                            'WINDOWS CAPTION starts with the leading Characters of the TARGET's Parent-Relative Caption
                            'FOUND MATCHING WINDOW
                            blnSubCaptionMatch = True

                            If mobjDiagnostics IsNot Nothing Then
                                If mobjDiagnostics.IsTraceOn Then
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, Hex(hWinCandidate.ToInt32) & " -> Leading " & intLeadingCharCount & " chars MATCHES -> Window Caption ('" & strCandidateCaption & "') -> Target Caption ('" & strTargetCaption & "')", 2)
                                End If
                            End If
                        ElseIf enumCaptionValidation = GalvoTra.genmCaptionValidation.genmCaptionValidationTrailing And UCase(Right(strCandidateCaption, intTrailingCharCount)) = UCase(Right(strTargetCaption, intTrailingCharCount)) Then
                            'WINDOWS CAPTION ends with the trailing Characters of the TARGET's Parent-Relative Caption
                            'FOUND MATCHING WINDOW
                            blnSubCaptionMatch = True

                            If mobjDiagnostics IsNot Nothing Then
                                If mobjDiagnostics.IsTraceOn Then
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, Hex(hWinCandidate.ToInt32) & " -> Trailing " & intTrailingCharCount & " chars MATCHES -> Window Caption ('" & strCandidateCaption & "') -> Target Caption ('" & strTargetCaption & "')", 2)
                                End If
                            End If
                        Else
                            'Cannot confirm that the Window matches!!
                            If mobjDiagnostics IsNot Nothing Then
                                If mobjDiagnostics.IsTraceOn Then
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, Hex(hWinCandidate.ToInt32) & " -> Caption does NOT match -> Window Caption ('" & strCandidateCaption & "') -> Target Caption ('" & strTargetCaption & "')", 2)
                                End If
                            End If
                        End If

                        ' A mode that is not complete, leading or trailing never sets the flag, so
                        ' its windows are dropped. Unlike best match, these modes keep every
                        ' window that passes, in Z order.
                        If blnSubCaptionMatch Then
                            'FOUND a MATCHING WINDOW Candidate - Add it to the aryHwndWindowsFound Array
                            lngNewIndex = UBound(aryHwndWindowsFound) + 1
                            ReDim Preserve aryHwndWindowsFound(lngNewIndex)
                            aryHwndWindowsFound(lngNewIndex) = hWinCandidate

                            If mobjDiagnostics IsNot Nothing Then
                                If mobjDiagnostics.IsTraceOn Then
                                    mobjDiagnostics.AddTraceDivider("*", 2, 100)
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Found CANDIDATE Window => aryHwndWindowsFound[" & lngNewIndex & "]=" & Hex(hWinCandidate.ToInt32) & "; Target Caption='" & strTargetCaption & "'; Window's Caption='" & strCandidateCaption & "'", 2)
                                    mobjDiagnostics.AddTraceDivider("*", 2, 100)
                                End If
                            End If
                        End If
                    End If
                End If

                'Get the NEXT Window with the NEXT Z Order compared to the current Window Handle (GW_HWNDNEXT)
                hWinCandidate = GetWindow(hWinCandidate, 2)
            End While

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    ' UBound 0 means the list holds only the unused slot, that is, no matches.
                    If UBound(aryHwndWindowsFound) = 0 Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "NO matching candidates found!", 1)
                    Else
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "FOUND " & UBound(aryHwndWindowsFound) & " candidate windows (Target Caption='" & strTargetCaption & "'):", 1)
                        For lngNewIndex = 1 To UBound(aryHwndWindowsFound)
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Candidate #" & lngNewIndex & ":  " & Hex(aryHwndWindowsFound(lngNewIndex).ToInt32), 2)
                        Next
                    End If
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "<<<<----------------  EXIT Function ----------------<<<<", 1)
                End If
            End If
        End If

ExitSub:
        ' Errors after this point are ignored, so the sub always returns normally.
        On Error Resume Next
        Exit Sub
ErrHandler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                Dim lngErr = Err.Number
                Dim strErr = Err.Description
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error " & lngErr & ": '" & strErr & "'")
            End If
        End If
        GoTo ExitSub
    End Sub

#Region "Match AppInfo ExeInfo Properties"

#Region "Determine if Window Belongs to the AppInfo as being a child"
    ''' <summary>
    ''' Decides whether a window belongs to the target executable by comparing the exe information
    ''' of its top application window with the target's APPNAME and EXEPATH ExtProps. Both the file
    ''' description and the file name must match, ignoring case. A mismatch in either, a Nothing
    ''' target or any error returns False.
    ''' </summary>
    Public Function WindowMatchesTargetExe(ByVal hwndCandidate As IntPtr, ByRef objTarget As CAction) As Boolean
        'Parameters:
        '   hwndCandidate
        '   objTarget

        On Error GoTo ErrHandler
        Dim lngErr As Integer
        Dim strErr As String

        Dim strTargetFileDescription As String = String.Empty
        Dim strCandidateFileDescription As String = String.Empty
        Dim strCandidateFileName As String = String.Empty
        Dim strRelPath As String = String.Empty
        Dim strDrive As String = String.Empty
        Dim strDir As String = String.Empty
        Dim strTargetFileName As String = String.Empty

        WindowMatchesTargetExe = False
        If objTarget Is Nothing Then
            Exit Function
        Else
            ' Replaces the handle with the window GetTopAppWindow returns, so any child window is
            ' judged by that window's exe information.
            hwndCandidate = mobjFTWin32.GetTopAppWindow(hwndCandidate)
            ' GetExeInfoFromHwnd fills strRelPath, the file name and the file description;
            ' strRelPath is then passed again to GetPathElements below.
            mobjFTWin32.GetExeInfoFromHwnd(hwndCandidate, strRelPath, strCandidateFileName, strCandidateFileDescription)
            strTargetFileDescription = CStr(objTarget.ExtProp.Value("APPNAME"))

            ' The target's comparison name is built by joining the strDrive and strDir values that
            ' GetPathElements fills in from EXEPATH.
            mobjFTWin32.GetPathElements(CStr(objTarget.ExtProp.Value("EXEPATH")), strRelPath, strDrive, strDir, "", True)
            strTargetFileName = strDrive & strDir

            ' And evaluates both comparisons; the window matches only when both hold.
            If UCase(strTargetFileDescription) = UCase(strCandidateFileDescription) And UCase(strTargetFileName) = UCase(strCandidateFileName) Then
                WindowMatchesTargetExe = True
            End If
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    If WindowMatchesTargetExe Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Candidate Window MATCHES the Target Exe -> strCandidateFileDescription='" & strCandidateFileDescription & "' -> strTargetFileDescription='" & strTargetFileDescription & "' -> CandidateFileName='" & strCandidateFileName & "' -> Target FileName='" & strTargetFileName & "'", 1)
                    Else
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Candidate Window does NOT match the Target Exe -> strCandidateFileDescription='" & strCandidateFileDescription & "' -> strTargetFileDescription='" & strTargetFileDescription & "' -> CandidateFileName='" & strCandidateFileName & "' -> Target FileName='" & strTargetFileName & "'", 1)
                    End If
                End If
            End If
        End If
ExitFunction:
        On Error Resume Next
        Exit Function
ErrHandler:
        ' Errors are traced through AddTraceErr, and the function returns False unless the match
        ' had already been set.
        lngErr = Err.Number
        strErr = Err.Description
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErr, strErr)
        End If
        GoTo ExitFunction
    End Function

#Region "Calling Function which doesn't have the currently running AppInfo"

    ''' <summary>
    ''' Same comparison as the handle overload, for callers that already have the candidate's file
    ''' name and description instead of a window handle, so no window lookup happens.
    ''' </summary>
    Public Function WindowMatchesTargetExe(ByVal strCandidateFileNameExt As String, ByVal strCandidateFileDescription As String, ByRef objTarget As CAction) As Boolean
        On Error GoTo ErrHandler
        Dim lngErr As Integer
        Dim strErr As String

        Dim strTargetFileDescription As String = String.Empty
        Dim strRelPath As String = String.Empty
        Dim strDrive As String = String.Empty
        Dim strDir As String = String.Empty
        Dim strTargetFileName As String = String.Empty

        WindowMatchesTargetExe = False
        If objTarget Is Nothing Then
            Exit Function
        Else
            strTargetFileDescription = CStr(objTarget.ExtProp.Value("APPNAME"))

            ' Built the same way as in the handle overload, so both overloads agree on what counts
            ' as the target file name.
            mobjFTWin32.GetPathElements(CStr(objTarget.ExtProp.Value("EXEPATH")), strRelPath, strDrive, strDir, "", True)
            strTargetFileName = strDrive & strDir

            ' The candidate file name must equal the joined strDrive and strDir value, ignoring
            ' case, and the description must match as well.
            If UCase(strTargetFileDescription) = UCase(strCandidateFileDescription) And UCase(strTargetFileName) = UCase(strCandidateFileNameExt) Then
                WindowMatchesTargetExe = True
            End If
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    If WindowMatchesTargetExe Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Candidate Window MATCHES the Target Exe -> strCandidateFileDescription='" & strCandidateFileDescription & "' -> strTargetFileDescription='" & strTargetFileDescription & "' -> CandidateFileName='" & strCandidateFileNameExt & "' -> Target FileName='" & strTargetFileName & "'", 1)
                    Else
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Candidate Window does NOT match the Target Exe -> strCandidateFileDescription='" & strCandidateFileDescription & "' -> strTargetFileDescription='" & strTargetFileDescription & "' -> CandidateFileName='" & strCandidateFileNameExt & "' -> Target FileName='" & strTargetFileName & "'", 1)
                    End If
                End If
            End If
        End If
ExitFunction:
        On Error Resume Next
        Exit Function
ErrHandler:
        lngErr = Err.Number
        strErr = Err.Description
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErr, strErr)
        End If
        GoTo ExitFunction
    End Function
#End Region

#End Region

#End Region

End Class
