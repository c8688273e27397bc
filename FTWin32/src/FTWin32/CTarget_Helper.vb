' Finds windows by class name and caption, computes title-bar offsets, and forwards mouse,
' keyboard and browser input requests as events that an attached handler must carry out.
' FindMatchingWnd first shortens AFX, ATL, Windows Forms or double-semicolon class names through
' NormalizeClassName. MyFindWindowEx then walks the parent's direct children and, when similar
' captions are allowed, scores them with GetBestStringMatch, which runs GetMatchingChars in both
' directions. The constructors create the two helper objects the window methods call and register
' the message number PostFindListenerWndMsg sends. Most methods log a failure to the shared
' Diagnostics object and resume at the next statement instead of throwing.
Imports System.Reflection
Imports FTWin32.modAPI_Windows
Imports GalvoTra
Imports FTWin32.modMouseEventFlags
Imports FTWin32.modConstants_Integers
Imports FTWin32.modConstants_Numerics
Imports FTWin32.CWin32Helper_Friend
Imports EvlaRo.modConstants_Strings
Imports EvlaRo.CDiag_Friend
Imports FTWin32.modConstants_Strings

Imports mshtml

Namespace FTWin32
<ComClass()>
Partial Public Class CTarget_Helper

    ''' <summary>
    ''' Trace sink for every error handler and trace line in the class. Each use first checks it for
    ''' Nothing and IsTraceOn, so leaving it unset silences all logging without changing any result.
    ''' </summary>
    Private mobjDiagnostics As EvlaRo.CDiag
    ''' <summary>
    ''' Helper used for class names, captions, parent and sibling lookups, message registration and
    ''' the OS/theme checks. Only the constructors create it; after New(False) it stays Nothing, and
    ''' calls through it fail into the error handlers.
    ''' </summary>
    Private mobjFTWin32 As CWin32Helper

    ''' <summary>
    ''' Each public forwarding method below raises one of these events with its arguments unchanged.
    ''' When no handler is attached, RaiseEvent does nothing and the method returns its default
    ''' result.
    ''' </summary>
    Public Event ExecuteMouseActionEvent(ByVal hWndTarget As System.IntPtr, ByVal intMouseScreenX As Integer, ByVal intMouseScreenY As Integer, ByVal venmClickType As genmClickType, ByVal venmBringTopMostBehavior As genmBringTopMostBehavior, ByVal intRefreshWaitInMilliseconds As Integer, ByVal intHoverSecs As Integer, ByVal venmMouseButton As genmMouseButton, ByVal intClickCount As Integer, ByVal intClickRepeatSpeed As Integer, ByVal intClickSpeed As Integer, ByVal venmTargetTechnology As genmTechnology)
    Public Event ExecuteSendDataBehaviorEvent(ByVal venmSendBehavior As genmSendBehavior, ByVal venmKeyboardSpeed As genmSendKeyboard, ByVal blnSlowestOverride As Boolean)
    ''' <summary>
    ''' Both parameters are ByRef, so the handler can hand back the computed center point. It may
    ''' also replace the rectangle the caller passed in.
    ''' </summary>
    Public Event GetCenterPositionInScreenRectEvent(ByRef objScreenRect As CRect, ByRef objReturnCenterPos As CPointApi)
    ''' <summary>
    ''' blnReturn is the only channel through which the handler reports success back to
    ''' MySendInput_Browser.
    ''' </summary>
    Public Event MySendInputBrowserEvent(ByVal hwndIEControl As System.IntPtr, ByVal objTargetElem As IHTMLElement, ByVal strSource As String, ByVal blnEncrypted As Boolean, ByVal venmTrim As genmTrim, ByVal venmCase As genmCaseAdjustment, ByVal venmSendBehavior As genmSendBehavior, ByVal blnValidateKeyUpEvent As Boolean, ByVal blnTabOutAfterSend As Boolean, ByRef blnReturn As Boolean)
    Public Event SendKeyboardCharsEvent(ByVal strChars As String, ByVal venmKeyboardSpeed As genmSendKeyboard, ByVal blnSlowestOverride As Boolean)

    Private maryWinCandidates() As System.IntPtr
    ''' <summary>
    ''' Number obtained by registering the name WM_FIND_LISTENER_WINDOW in the constructors. It
    ''' keeps its default value when New(False) is used or registration fails.
    ''' PostFindListenerWndMsg sends it as the wParam of every message it posts.
    ''' </summary>
    Private muintWM_FIND_LISTENER_WINDOW As UInteger
    ' get "GetSystemMetrics" independently of CWin32Helper object
    Public Declare Auto Function GetSystemMetrics Lib "user32.dll" (ByVal smIndex As Integer) As Integer

    ''' <summary>
    ''' Exposes the trace object and keeps both helpers in step with it, so trace lines from this
    ''' class and from the helpers end up in the same log.
    ''' </summary>
    Public Property Diagnostics() As EvlaRo.CDiag
        Get
            Diagnostics = mobjDiagnostics
        End Get
        Set(ByVal value As EvlaRo.CDiag)
            mobjDiagnostics = value
            ' The helpers exist only after a constructor that creates them; with New(False) the
            ' value is stored here and passed on to nothing.
            If Me.mobjFTWin32 IsNot Nothing Then
                Me.mobjFTWin32.Diagnostics = value
            End If
            If Me.mobjFenreBex IsNot Nothing Then
                Me.mobjFenreBex.Diagnostics = value
            End If
        End Set
    End Property

    Public ReadOnly Property WM_FIND_LISTENER_WINDOW As UInteger
        Get
            WM_FIND_LISTENER_WINDOW = Me.muintWM_FIND_LISTENER_WINDOW
        End Get
    End Property

    ''' <summary>
    ''' Creates both helpers and then registers the message name; registration must come second
    ''' because it calls through mobjFTWin32. Any exception is swallowed, so a failure part way
    ''' leaves the remaining fields unset. For example, if the CWin32Helper constructor throws,
    ''' neither helper is assigned and the message number keeps its default.
    ''' </summary>
    Sub New()

        Try

            Me.mobjFTWin32 = New CWin32Helper
            Me.mobjFenreBex = New FenreBex.CWin32APIHelper

            Me.muintWM_FIND_LISTENER_WINDOW = Me.mobjFTWin32.RegisterWndMsg("WM_FIND_LISTENER_WINDOW")

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' With blnInitializeObjects False nothing is created. The event-forwarding and string-matching
    ''' methods still work. Window-search and title-bar methods fail at their first helper call,
    ''' log, and resume, so MyFindWindowEx, for instance, returns an array holding only the unused
    ''' slot 0.
    ''' </summary>
    Sub New(ByVal blnInitializeObjects As Boolean)

        Try

            If blnInitializeObjects Then

                Me.mobjFTWin32 = New CWin32Helper
                Me.mobjFenreBex = New FenreBex.CWin32APIHelper

                Me.muintWM_FIND_LISTENER_WINDOW = Me.mobjFTWin32.RegisterWndMsg("WM_FIND_LISTENER_WINDOW")

            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Passes every argument straight to ExecuteMouseActionEvent, including the defaults (400 ms
    ''' refresh wait, left button, zero click counts and speeds); this class does no clicking
    ''' itself. An exception thrown inside the handler comes back through RaiseEvent, is logged, and
    ''' the method still returns normally.
    ''' </summary>
    Public Sub Execute_MouseAction(ByVal hWndTarget As System.IntPtr, ByVal intMouseScreenX As Integer, ByVal intMouseScreenY As Integer, ByVal venmClickType As genmClickType, ByVal venmBringTopMostBehavior As genmBringTopMostBehavior, Optional ByVal intRefreshWaitInMilliseconds As Integer = 400, Optional ByVal intHoverSecs As Integer = 0, Optional ByVal venmMouseButton As genmMouseButton = genmMouseButton.MouseButtonLeft, Optional ByVal intClickCount As Integer = 0, Optional ByVal intClickRepeatSpeed As Integer = 0, Optional ByVal intClickSpeed As Integer = 0, Optional ByVal venmTargetTechnology As genmTechnology = genmTechnology.TechnologyDefault)

        ' The same pattern repeats in most methods. On an error, the handler copies Err and writes
        ' a red trace line when tracing is on. Resume Next then continues at the statement after
        ' the one that failed, so callers never see the exception.
        On Error GoTo ErrorHandler

        RaiseEvent ExecuteMouseActionEvent(hWndTarget, intMouseScreenX, intMouseScreenY, venmClickType, venmBringTopMostBehavior, intRefreshWaitInMilliseconds, intHoverSecs, venmMouseButton, intClickCount, intClickRepeatSpeed, intClickSpeed, venmTargetTechnology)

        On Error Resume Next
        Exit Sub

ErrorHandler:

        ' Err is copied before any trace call runs, so the values logged are those of the original
        ' failure.
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Not Me.mobjDiagnostics Is Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngErrNum, strErrDescription, 0, genmTraceLineColor.Red)
            End If
        End If

        ' Here the next statement is the On Error Resume Next/Exit Sub pair, so a failing handler
        ' simply ends the call.
        Resume Next
    End Sub

    ''' <summary>
    ''' Forwards the send behavior to ExecuteSendDataBehaviorEvent; by default the handler receives
    ''' SpeedSlow and no slowest-speed override.
    ''' </summary>
    Public Sub Execute_SendData_Behavior(ByVal venmSendBehavior As genmSendBehavior, Optional ByVal venmKeyboardSpeed As genmSendKeyboard = genmSendKeyboard.SpeedSlow, Optional blnSlowestOverride As Boolean = False)

        On Error GoTo ErrorHandler

        RaiseEvent ExecuteSendDataBehaviorEvent(venmSendBehavior, venmKeyboardSpeed, blnSlowestOverride)

        On Error Resume Next
        Exit Sub

ErrorHandler:

        Dim lngErrNum As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Not Me.mobjDiagnostics Is Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngErrNum, strErrDescription, 0, genmTraceLineColor.Red)
            End If
        End If

        Resume Next
    End Sub

    ''' <summary>
    ''' Normalizes the target class name, then hands the sibling scan to MyFindWindowEx. Unlike a
    ''' direct MyFindWindowEx call, similar captions are allowed by default here. Partial class
    ''' matching is switched on whenever NormalizeClassName recognised one of its class-name forms.
    ''' MyFindWindowEx rebuilds the result array, with candidates starting at index 1.
    ''' </summary>
    Public Sub FindMatchingWnd(ByVal hParentWnd As System.IntPtr, ByVal strTargetClassName As String, ByVal strTargetCaption As String, ByRef aryHwndWindowsFound() As System.IntPtr, Optional ByVal bAllowSimilarCaption As Boolean = True, Optional ByVal intLeadingCaptionLen As Integer = -1, Optional blnMinimizeAfxClassNameMatch As Boolean = False)
        '*  DESCRIPTION:
        '*      This function will find a window for the passed parameters and return the hWnd of it. This
        '*      serves as a wrapper around the FindWindowEx Function. FindWindowEx actually calls the
        '*      FindWindow function under the covers, but really helps if you want the handle to a child
        '*      window whose parent has mutliple child windows of the same class type.
        '*  PARAMETERS:
        '*      hParentWnd          - If searching for a Top-Level Parent window, then this should be 0. If
        '*                                looking for a child window, then this should be the handle to the parent window.
        '*      strTargetClassName  - ClassName of the window to look for, returns the handle of the first window
        '*                                that matches the className and WindowName (caption) passed in.
        '*      strTargetCaption    - Caption of the window to look for, returns the handle of the first window
        '*                                that matches the className and WindowName (caption) passed in.
        '*      aryHwndWindowsFound()       - Will be the array used to return the handle to the window if one matching.

        On Error GoTo ErrorHandler

        ' Holds an untouched copy of the requested name and serves as the input to normalization,
        ' so the ByRef output can overwrite strTargetClassName itself.
        Dim strAdjustedClassName As String = strTargetClassName
        Dim blnAllowPartialClassName As Boolean = False

        ' Normalize passed ClassName by removing unwanted stuff (if found)
        '       e.g. "AFX Dynamic Class Names" contains internal Unique Codes that change every time the APP is executed
        blnAllowPartialClassName = NormalizeClassName(strAdjustedClassName, strTargetClassName, blnMinimizeAfxClassNameMatch)

        ' strTargetClassName was passed ByRef as the normalization output, so it now holds the
        ' shortened name. For example, 'WindowsForms10.Window.8.app.0.3371e4d_r6_ad1' arrives here
        ' as 'WindowsForms10.Window.8.app' with partial matching on, and any visible child whose
        ' class starts with that text qualifies. With blnMinimizeAfxClassNameMatch, an AFX name
        ' arrives as just 'AFX:'.
        MyFindWindowEx(hParentWnd, strTargetClassName, strTargetCaption, aryHwndWindowsFound, blnAllowPartialClassName, bAllowSimilarCaption, intLeadingCaptionLen)

        Exit Sub

ErrorHandler:

        Dim lngErrNum As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Not Me.mobjDiagnostics Is Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngErrNum, strErrDescription, 0, genmTraceLineColor.Red)
            End If
        End If

        Resume Next
    End Sub

    ''' <summary>
    ''' Collects, depth first, every descendant of hParentWnd whose class name matches, not only
    ''' direct children. The array is never cleared: existing entries are kept and every recursive
    ''' call appends to the same array. Pass an empty or single-slot array to get a list whose first
    ''' handle is at index 1.
    ''' </summary>
    Public Sub FindMatchingWindows_ByClassName(ByVal hParentWnd As System.IntPtr, ByVal strTargetClassName As String, ByVal blnAllowPartialClassName As Boolean, ByVal blnRequireVisibleWindows As Boolean, ByRef aryMatchingWindows() As System.IntPtr)
        '*  DESCRIPTION:
        '*      This function will find all windows below the parent window (recursively) whose ClassName
        '*      matches the passed ClassName and return their handles.
        '*  PARAMETERS:
        '*      hParentWnd          - If searching for a Top-Level Parent window, then this should be 0. If
        '*                                looking for a child window, then this should be the handle to the parent window.
        '*      strTargetClassName  - ClassName of the windows to look for.
        '*      aryMatchingWindows()    - Will be the array used to return the handles to the matching windows.

        On Error GoTo ErrorHandler

        ' Only the outermost call can see zero, since each recursive call passes a real child
        ' handle.
        If hParentWnd = IntPtr.Zero Then
            hParentWnd = GetDesktopWindow
        End If

        Dim hwndWindow As System.IntPtr
        hwndWindow = Me.mobjFenreBex.GetWindow_API(hParentWnd, FenreBex.genmGetWindowRelationship.GW_ChildFirst)

        Dim blnGo As Boolean
        Dim strWindowClassName As String
        Dim blnClassNameMatch As Boolean
        Dim intNextArrayIndex As Integer

        While hwndWindow <> IntPtr.Zero

            ' The visibility filter decides only whether this window is compared; its children are
            ' still searched below.
            blnGo = False
            If blnRequireVisibleWindows Then
                If IsWindowVisible(hwndWindow) Then
                    blnGo = True
                End If
            Else
                blnGo = True
            End If

            If blnGo Then

                strWindowClassName = Me.mobjFTWin32.GetWndClassName(hwndWindow)

                ' Does this specified window have a matching ClassName?
                blnClassNameMatch = False
                If blnAllowPartialClassName Then
                    ' Partial means the target must be a prefix of the window's class, compared
                    ' without case. A target of 'AFX:' matches 'AFX:00400000:8:0', but 'Edit' does
                    ' not match 'RichEdit', where it is found at position 5.
                    If InStr(1, UCase(strWindowClassName), UCase(strTargetClassName), CompareMethod.Text) = 1 Then
                        blnClassNameMatch = True

                    End If

                Else
                    If UCase(strWindowClassName) = UCase(strTargetClassName) Then
                        blnClassNameMatch = True

                    End If

                End If


                If blnClassNameMatch Then
                    ' From here on, this call ignores errors for the rest of its loop instead of
                    ' logging them. Each recursive call starts again with the logging handler.
                    On Error Resume Next

                    ' Preset to 1 because UBound raises on an array that was never dimensioned.
                    ' That error is skipped, 1 survives, and ReDim Preserve creates the array with
                    ' the handle at index 1. An array passed in as (0) also gives 1, so slot 0
                    ' stays unused either way.
                    intNextArrayIndex = 1
                    intNextArrayIndex = UBound(aryMatchingWindows) + 1

                    On Error Resume Next

                    ' ReDim Preserve copies the existing handles into the grown array, so earlier
                    ' matches are kept, including those added by recursive calls.
                    ReDim Preserve aryMatchingWindows(intNextArrayIndex)
                    aryMatchingWindows(intNextArrayIndex) = hwndWindow

                End If
            End If

            ' Check if this window has grandchildren (regardless if it is visible or matches!)
            FindMatchingWindows_ByClassName(hwndWindow, strTargetClassName, blnAllowPartialClassName, blnRequireVisibleWindows, aryMatchingWindows)

            ' The walk ends when there is no next sibling and the call returns zero.
            hwndWindow = Me.mobjFenreBex.GetWindow_API(hwndWindow, FenreBex.genmGetWindowRelationship.GW_HwndNext)
        End While

        On Error Resume Next
        Exit Sub

ErrorHandler:

        Dim lngErrNum As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Not Me.mobjDiagnostics Is Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngErrNum, strErrDescription, 0, genmTraceLineColor.Red)
            End If
        End If

        Resume Next
    End Sub

    ''' <summary>
    ''' Scores how alike two strings are by running GetMatchingChars in both directions, since the
    ''' in-order match of A within B can differ from B within A. Returns the length of the longer
    ''' match, writes that match to strMatch, and sets intUnmatchedCharCount to the longer input's
    ''' length minus the match length. For example, 'ABC' against 'XABC' gives 'ABC' both ways, so
    ''' the result is 3 with 1 unmatched char.
    ''' </summary>
    Public Function GetBestStringMatch(ByVal strA As String, ByVal strB As String, Optional ByRef strMatch As String = "", Optional ByRef intUnmatchedCharCount As Integer = 0) As Integer
        Dim aryTemp() As String
        Dim strCaptionMatchFront As String = String.Empty
        Dim strCaptionMatchRear As String = String.Empty

        On Error GoTo ErrorHandler

        GetBestStringMatch = 0
        strMatch = ""
        ' Each direction gets a fresh list holding only the unused slot 0, so matches collected in
        ' the first scan cannot be picked as the longest in the second.
        ReDim aryTemp(0)

        ' Find best match scanning strA against strB, then strB against strA
        Dim intMatchLen As Integer = Me.GetMatchingChars(strA, strB, aryTemp, strCaptionMatchFront, intUnmatchedCharCount)
        GetBestStringMatch = intMatchLen

        ReDim aryTemp(0)
        ' The reverse scan overwrites intUnmatchedCharCount, which is recomputed below anyway.
        intMatchLen = Me.GetMatchingChars(strB, strA, aryTemp, strCaptionMatchRear, intUnmatchedCharCount)

        ' Return the longer of both matches
        If Len(strCaptionMatchFront) > Len(strCaptionMatchRear) Then
            ' When both matches have the same length, the reverse-direction match is kept.
            strMatch = strCaptionMatchFront
        Else
            strMatch = strCaptionMatchRear
        End If

        ' intUnmatchedCharCount is the difference in Length between the longer string and the length of the Match
        If Len(strA) > Len(strB) Then
            ' Measured against the longer input: a 7-char match between a 10-char and a 12-char
            ' string leaves 12 - 7 = 5.
            intUnmatchedCharCount = Len(strA) - Len(strMatch)
        Else
            intUnmatchedCharCount = Len(strB) - Len(strMatch)
        End If

        ' Replaces the first-direction length stored earlier with the length of the chosen match.
        GetBestStringMatch = Len(strMatch)

        On Error Resume Next
        Exit Function

ErrorHandler:

        Dim lngErrNum As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Not Me.mobjDiagnostics Is Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngErrNum, strErrDescription, 0, genmTraceLineColor.Red)
            End If
        End If

        Resume Next
    End Function

    ''' <summary>
    ''' Delegates the center computation to GetCenterPositionInScreenRectEvent. Returns Nothing when
    ''' no handler is attached or the handler leaves the point unset.
    ''' </summary>
    Public Function GetCenterPositionInScreenRect(ByRef objScreenRect As CRect) As CPointApi
        Dim objCenterPosReturn As CPointApi = Nothing

        On Error GoTo ErrorHandler

        GetCenterPositionInScreenRect = Nothing

        RaiseEvent GetCenterPositionInScreenRectEvent(objScreenRect, objCenterPosReturn)

        On Error Resume Next
        ' After a handler error, the method still reaches this line through Resume Next. It
        ' returns whatever objCenterPosReturn holds, which is Nothing unless the handler had
        ' already set it.
        GetCenterPositionInScreenRect = objCenterPosReturn
        Exit Function

ErrorHandler:

        Dim lngErrNum As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Not Me.mobjDiagnostics Is Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngErrNum, strErrDescription, 0, genmTraceLineColor.Red)
            End If
        End If

        Resume Next
    End Function

    ''' <summary>
    ''' Finds the longest case-insensitive run of strA's characters that appear in strB in the same
    ''' order, not necessarily adjacent. The outer call (both start indexes 1) scans greedily.
    ''' Whenever a match lands further right in strB than its position in strA, it re-scans later
    ''' start points through one level of recursive calls. Every distinct string found goes into
    ''' aryMatches from index 1, and the outer call returns the longest.
    ''' </summary>
    Public Function GetMatchingChars(ByVal strA As String, ByVal strB As String, ByRef aryMatches() As String, Optional ByRef strMatch As String = "", Optional ByRef intUnmatchedCharCount As Integer = 0, Optional ByVal intShortString_StartIndex As Integer = 1, Optional ByVal intLongString_StartIndex As Integer = 1, Optional ByVal strRecursiveMatch As String = "") As Integer
        '*  DESCRIPTION:
        '*      Returns the length of the longest in-order character match of strA found in strB
        '*      (case-insensitive); all unique matches are collected in aryMatches

        On Error GoTo ErrorHandler

        GetMatchingChars = 0
        Dim intIndex As Integer
        Dim intIndexA As Integer
        Dim intIndexB As Integer
        Dim strCharA As String
        Dim blnIsFirstCall As Boolean
        Dim intFirstExpectedMatchIndex As Integer
        Dim strMatchMetaData_NEW(,) As String

        ' Recursive calls always pass a short-string start of 2 or more, so only the outer call
        ' takes this branch and sets blnIsFirstCall.
        If intShortString_StartIndex = 1 And intLongString_StartIndex = 1 Then
            blnIsFirstCall = True
            strMatch = ""
            ' Uppercasing the locals once here is enough, because recursive calls receive these
            ' already uppercased copies.
            strA = UCase(strA)
            strB = UCase(strB)

            ' Equal strings return their full length with zero unmatched chars and leave
            ' aryMatches untouched.
            If strA = strB Then
                ' String are identical. So no need to do all the calculations.
                intUnmatchedCharCount = 0
                strMatch = strA
                GetMatchingChars = Len(strMatch)
                GoTo ExitFunction

            End If

            ' Row 1 holds a matched character and row 2 its position in strB. Column 0 is never
            ' filled, so entries run from 1.
            ReDim strMatchMetaData_NEW(2, 0)
        Else
            blnIsFirstCall = False
            ' A recursive call starts from the prefix its caller built, recording positions 1..n
            ' rather than real strB positions. Only the characters are used afterwards, since
            ' recursive calls never recurse again.
            ReDim strMatchMetaData_NEW(2, Len(strRecursiveMatch))
            ' DON'T initialize the array b/c we DON'T want to reset the match characters and index
            For intIndex = 1 To Len(strRecursiveMatch)
                strMatchMetaData_NEW(1, intIndex) = Mid(strRecursiveMatch, intIndex, 1)
                strMatchMetaData_NEW(2, intIndex) = intIndex
            Next intIndex
        End If

        intIndexA = intShortString_StartIndex
        ' Greedy scan: each char of strA takes its first occurrence in strB after the previous
        ' match; a char with no such occurrence is skipped and the strB start does not move. For
        ' 'ABC' in 'XABC', 'A' is found at 2, ahead of its own position 1, so a recursive call
        ' from the second char records 'BC'. 'B' at 3 triggers one more from the third char,
        ' recording 'C'. The outer scan ends with 'ABC', so aryMatches holds 'BC', 'C', 'ABC' and
        ' the result is 3.
        Do While intIndexA <= Len(strA)
            strCharA = Mid(strA, intIndexA, 1)

            intIndexB = intLongString_StartIndex
            Do While intIndexB <= Len(strB)
                If Mid(strB, intIndexB, 1) = strCharA Then
                    intIndex = UBound(strMatchMetaData_NEW, 2) + 1
                    ReDim Preserve strMatchMetaData_NEW(2, intIndex)
                    strMatchMetaData_NEW(1, intIndex) = strCharA
                    strMatchMetaData_NEW(2, intIndex) = intIndexB

                    ' Only the outer call branches here. A match to the right of intIndexA means
                    ' chars of strB were skipped, so start points after this char are tried
                    ' separately.
                    If intIndexB > intIndexA And blnIsFirstCall Then
                        ' Since match needs to be front-sequenced, once you find the first match AHEAD, the chars
                        '   matched before it must be analyzed again independently of this match

                        ' Collect the matched chars found ahead of the current char of the short string 'A'
                        strRecursiveMatch = ""
                        ' The prefix keeps only the chars already matched at strB positions before
                        ' intIndexA; it is carried into each recursive scan.
                        For intIndex = 1 To UBound(strMatchMetaData_NEW, 2)
                            If CInt(strMatchMetaData_NEW(2, intIndex)) < intIndexA Then
                                strRecursiveMatch = strRecursiveMatch & strMatchMetaData_NEW(1, intIndex)

                            End If

                        Next intIndex

                        ' Analyze the substring 'A' from each of the following chars to find if it repeats itself
                        '   independently of the previous matches

                        If intIndexB > Len(strA) Then
                            ' Caps the last recursive start at the length of strA. For example, a
                            ' match at strB position 9 with a 5-char strA limits the starts to
                            ' intIndexA+1 through 5.
                            intFirstExpectedMatchIndex = Len(strA)
                        Else
                            intFirstExpectedMatchIndex = intIndexB
                        End If
                        ' Reset the index of the short substring when you run through these recursions of new, shorter substrings (intIndexA)
                        For intIndex = intIndexA + 1 To intFirstExpectedMatchIndex
                            ' Each recursive call scans strA from intIndex and strB from
                            ' intIndexA. It adds its own string to aryMatches, but its return
                            ' value is not used here.
                            Call GetMatchingChars(strA, strB, aryMatches, strMatch, intUnmatchedCharCount, intIndex, intIndexA, strRecursiveMatch)

                        Next intIndex

                    End If

                    ' Moving the strB start past this match keeps later chars in order; Exit Do
                    ' then moves on to the next char of strA.
                    intLongString_StartIndex = intIndexB + 1
                    Exit Do

                End If
                intIndexB = intIndexB + 1
            Loop

            intIndexA = intIndexA + 1
        Loop

        ' Assemble the match from the array metadata
        Dim strMatchFound As String
        strMatchFound = ""
        ' Concatenates row 1 of the metadata: the recursive prefix, if any, followed by this
        ' scan's matches.
        For intIndex = 1 To UBound(strMatchMetaData_NEW, 2)
            strMatchFound = strMatchFound & strMatchMetaData_NEW(1, intIndex)
        Next intIndex

        If Len(strMatchFound) > 0 Then
            ' Save matched substring only if UNIQUE
            Dim blnDupe As Boolean
            blnDupe = False
            ' Duplicates are dropped so repeated recursive results do not multiply entries; the
            ' comparison is on the already uppercased text.
            For intIndexA = 1 To UBound(aryMatches)
                If aryMatches(intIndexA) = strMatchFound Then
                    blnDupe = True
                End If
            Next intIndexA

            If blnDupe = False Then
                intIndexA = UBound(aryMatches) + 1
                ReDim Preserve aryMatches(intIndexA)
                aryMatches(intIndexA) = strMatchFound
            End If
        End If

        If blnIsFirstCall Then
            ' Get biggest match from aryMatches
            strMatch = ""
            ' Ties go to the entry stored first, because only a strictly longer string replaces
            ' strMatch.
            For intIndexA = 1 To UBound(aryMatches)
                If Len(aryMatches(intIndexA)) > Len(strMatch) Then
                    strMatch = aryMatches(intIndexA)

                End If

            Next intIndexA

            If Len(strA) > Len(strB) Then
                intUnmatchedCharCount = Len(strA) - Len(strMatch)
            Else
                intUnmatchedCharCount = Len(strB) - Len(strMatch)
            End If

            GetMatchingChars = Len(strMatch)

        Else
            ' Recursive calls report the length of their own string; their callers invoke them
            ' with Call and ignore it.
            GetMatchingChars = Len(strMatchFound)

        End If

ExitFunction:
        On Error Resume Next
        Exit Function

ErrorHandler:

        Dim lngErrNum As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Not Me.mobjDiagnostics Is Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngErrNum, strErrDescription, 0, genmTraceLineColor.Red)
            End If
        End If

        Resume Next
    End Function

    ''' <summary>
    ''' Counts matching characters from the start until the first difference, ignoring case. For
    ''' example, 'Notepad' vs 'NOTES' gives 'Note' (taken from strA, so in strA's case), a result of
    ''' 4, and 7 - 4 = 3 unmatched chars. An empty string on either side gives 0, and the unmatched
    ''' count is then the other string's length.
    ''' </summary>
    Public Function GetMatchingFrontChars(ByVal strA As String, ByVal strB As String, Optional ByRef strMatch As String = "", Optional ByRef intUnmatchedCharCount As Integer = 0) As Integer
        '*  DESCRIPTION:
        '*      Returns the number of leading characters that match in both strings (case-insensitive)

        On Error GoTo ErrorHandler

        GetMatchingFrontChars = 0
        strMatch = ""
        Dim intSmallestStrLen As Integer

        Dim intMatchLen As Integer = 0

        intSmallestStrLen = Math.Min(Len(strA), Len(strB))

        Dim intIndex As Integer
        For intIndex = 1 To intSmallestStrLen
            If UCase(Mid(strA, intIndex, 1)) = UCase(Mid(strB, intIndex, 1)) Then
                strMatch = strMatch & Mid(strA, intIndex, 1)
            Else
                Exit For
            End If
        Next intIndex

        intMatchLen = Len(strMatch)
        ' The unmatched count is taken against the longer string; on equal lengths strA is used,
        ' which gives the same number.
        If Len(strA) >= Len(strB) Then
            intUnmatchedCharCount = Len(strA) - intMatchLen
        Else
            intUnmatchedCharCount = Len(strB) - intMatchLen
        End If

        On Error Resume Next
        GetMatchingFrontChars = intMatchLen
        Exit Function

ErrorHandler:

        Dim lngErrNum As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Not Me.mobjDiagnostics Is Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngErrNum, strErrDescription, 0, genmTraceLineColor.Red)
            End If
        End If

        Resume Next
    End Function

    ''' <summary>
    ''' Mirror of GetMatchingFrontChars, working from the end. For 'report.txt' vs 'data.TXT', the
    ''' last 8 chars 'port.txt' and 'data.TXT' agree on '.txt' from the right and stop at 't'/'a'.
    ''' That gives 4, with 10 - 4 = 6 unmatched.
    ''' </summary>
    Public Function GetMatchingTrailingChars(ByVal strA As String, ByVal strB As String, Optional ByRef strMatch As String = "", Optional ByRef intUnmatchedCharCount As Integer = 0) As Integer
        '*  DESCRIPTION:
        '*      Returns the number of trailing characters that match in both strings (case-insensitive)

        On Error GoTo ErrorHandler

        GetMatchingTrailingChars = 0
        strMatch = ""
        Dim intSmallestStrLen As Integer

        Dim intMatchLen As Integer = 0

        intSmallestStrLen = Math.Min(Len(strA), Len(strB))
        ' Taking the same number of chars from the right of each string lines up the ends, so
        ' index i names the same distance from the end in both.
        Dim strStringA As String = Right(strA, intSmallestStrLen)
        Dim strStringB As String = Right(strB, intSmallestStrLen)
        Dim intIndex As Integer
        For intIndex = intSmallestStrLen To 1 Step -1
            If UCase(Mid(strStringA, intIndex, 1)) = UCase(Mid(strStringB, intIndex, 1)) Then
                ' Chars are prepended, so strMatch reads left to right and keeps strA's case.
                strMatch = Mid(strStringA, intIndex, 1) & strMatch
            Else
                Exit For
            End If
        Next intIndex

        intMatchLen = Len(strMatch)
        If Len(strA) >= Len(strB) Then
            intUnmatchedCharCount = Len(strA) - intMatchLen
        Else
            intUnmatchedCharCount = Len(strB) - intMatchLen
        End If

        On Error Resume Next
        GetMatchingTrailingChars = intMatchLen
        Exit Function

ErrorHandler:

        Dim lngErrNum As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Not Me.mobjDiagnostics Is Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngErrNum, strErrDescription, 0, genmTraceLineColor.Red)
            End If
        End If

        Resume Next
    End Function

    ''' <summary>
    ''' Estimates a slot in the target window's title bar. intSnapTop and intSnapHeight come from
    ''' frame and caption metrics chosen by the window's style. intSnapRight is the distance from
    ''' the right edge that clears the frame and any system buttons. All values come directly from
    ''' pixel-based system metrics.
    ''' </summary>
    Public Sub GetTitlebarButtonSnapDefaults(ByVal hwndTarget As System.IntPtr, ByRef intSnapTop As Integer, ByRef intSnapRight As Integer, ByRef intSnapHeight As Integer, Optional ByVal blnInTwips As Boolean = True)

        On Error GoTo ErrorHandler

        Dim lngStyleParent As Integer = GetWindowLong(hwndTarget, GWL_STYLE)
        Dim lngStyleExParent As Integer = GetWindowLong(hwndTarget, GWL_EXSTYLE)

        ' The extended style is tested before WS_THICKFRAME, so a resizable tool window uses the
        ' tool-window metrics.
        If (lngStyleExParent And WS_EX_TOOLWINDOW) > 0 Then
            ' ToolWindow

            intSnapTop = GetSystemMetrics(33) + GetSystemMetrics(51) + 1        ' SM_CYFRAME + SM_CYSMCAPTION

            ' For tool windows, the height comes from the framework's tool-window caption height
            ' rather than from GetSystemMetrics.
            intSnapHeight = System.Windows.Forms.SystemInformation.ToolWindowCaptionHeight

            intSnapRight = GetSystemMetrics(32) + 1                              ' SM_CXFRAME

        ElseIf (lngStyleParent And &H40000) > 0 Then
            ' Resizable frame border (WS_THICKFRAME)

            intSnapTop = GetSystemMetrics(33) + 2                                ' SM_CYFRAME

            ' Height is the caption height less 5, so a 23-pixel caption gives 18.
            intSnapHeight = GetSystemMetrics(4) - 4 - 1                          ' SM_CYCAPTION

            intSnapRight = GetSystemMetrics(32) + 2                              ' SM_CXFRAME

        Else
            ' Fixed frame border

            intSnapTop = GetSystemMetrics(8) + 2                                 ' SM_CYFIXEDFRAME
            intSnapHeight = GetSystemMetrics(4) - 4 - 1                          ' SM_CYCAPTION
            intSnapRight = GetSystemMetrics(7) + 2                               ' SM_CXFIXEDFRAME

        End If

        Dim blnDoConvertPixelsToTwips As Boolean
        blnDoConvertPixelsToTwips = False

        ' Not applies to the whole comparison, so the adjustment runs when the OS check is not
        ' WINXP_or_LATER or when the XP theme is off.
        If Not Me.mobjFTWin32.GetOperatingSystem = genmOperatingSystem.WINXP_or_LATER Or Not Me.mobjFTWin32.IsXPTheme() Then
            blnDoConvertPixelsToTwips = True
        End If

        If blnDoConvertPixelsToTwips Then
            ' This is the flag's only effect: height grows by 2 and the top moves up by 1, so 18
            ' becomes 20.
            intSnapHeight = intSnapHeight + 2
            intSnapTop = intSnapTop - 1
        End If

        ' Tool windows keep just the frame offset on the right; no button widths are added for
        ' them.
        If (lngStyleExParent And WS_EX_TOOLWINDOW) > 0 Then
            ' ToolWindow --- DONE!

        Else

            ' Add the width of visible buttons to intSnapRight b/c the other pre-existing buttons decide the width
            Dim intSnapBtnWidth As Integer
            ' Button width is derived from the final height, so it already includes the adjustment
            ' above: height 18 gives 20, or 22 after the adjustment.
            intSnapBtnWidth = intSnapHeight + 2

            If (lngStyleParent And WS_SYSMENU) > 0 Then
                intSnapRight = intSnapRight + intSnapBtnWidth
                ' With WS_SYSMENU, one button width is always added. Either or both of the
                ' minimize and maximize boxes add two more, and the help style one more. For a
                ' sizable window with a 4-pixel frame, min/max boxes and an 18-pixel height: 6 +
                ' 20 + 40 + 3 = 69.
                If (lngStyleParent And WS_MINIMIZEBOX) > 0 Or (lngStyleParent And WS_MAXIMIZEBOX) > 0 Then
                    intSnapRight = intSnapRight + (intSnapBtnWidth * 2)
                End If
                If (lngStyleExParent And WS_EX_CONTEXTHELP) > 0 Then
                    ' HelpWindow
                    intSnapRight = intSnapRight + intSnapBtnWidth
                End If
                intSnapRight = intSnapRight + 3 ' 3 pixels from right


            End If

        End If
        Exit Sub

ErrorHandler:

        Dim lngErrNum As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Not Me.mobjDiagnostics Is Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngErrNum, strErrDescription, 0, genmTraceLineColor.Red)
            End If
        End If

        Resume Next
    End Sub

    ''' <summary>
    ''' Scans only the direct children of hParentWnd (no recursion), keeping visible windows whose
    ''' class matches exactly, or by prefix with blnAllowPartialClassName. The caption then decides.
    ''' With no target caption, every class match is kept. In similar-caption mode, only windows
    ''' tied for the longest GetBestStringMatch result are kept. Otherwise, the whole caption, or
    ''' its first intLeadingCaptionLen chars, must equal the target, ignoring case.
    ''' </summary>
    Public Sub MyFindWindowEx(ByVal hParentWnd As System.IntPtr, ByVal strTargetClassName As String, ByVal strTargetCaption As String, ByRef aryHwndWindowsFound() As System.IntPtr, Optional ByVal blnAllowPartialClassName As Boolean = False, Optional ByVal blnAllowSimilarCaption As Boolean = False, Optional ByVal intLeadingCaptionLen As Integer = -1)
        '*  DESCRIPTION:
        '*      This function will find a window for the passed parameters and return the hWnd of it. This
        '*      serves as a wrapper around the FindWindowEx Function. FindWindowEx actually calls the
        '*      FindWindow function under the covers, but really helps if you want the handle to a child
        '*      window whose parent has mutliple child windows of the same class type.
        '*  PARAMETERS:
        '*      hParentWnd          - If searching for a Top-Level Parent window, then this should be 0. If
        '*                                looking for a child window, then this should be the handle to the parent window.
        '*      strTargetClassName  - ClassName of the window to look for, returns the handle of the first window
        '*                                that matches the className and WindowName (caption) passed in.
        '*      strTargetCaption    - Caption of the window to look for, returns the handle of the first window
        '*                                that matches the className and WindowName (caption) passed in.
        '*      aryHwndWindowsFound()   - Will be the array used to return the handle(s) to the window if one matching.

        Dim intUnmatchedCharCount As Integer
        Dim intNextArrayIndex As Integer
        Dim strWindowCaption As String
        Dim strWindowClassName As String = String.Empty
        Dim blnClassNameMatch As Boolean
        Dim strCaptionMatch As String = String.Empty

        On Error GoTo ErrorHandler

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "<<<<----------------  ENTER Function ----------------<<<<", 1, 0, False, genmTraceLineColor.Black, True, False)
                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "ENTERING MyFindWindowEX(hParentWnd = " & Hex(hParentWnd.ToInt32) & "; strTargetClassName = '" & strTargetClassName & "'; strTargetCaption = '" & strTargetCaption & "'; blnAllowPartialClassName = " & blnAllowPartialClassName & "; blnAllowSimilarCaption = " & blnAllowSimilarCaption & "; intLeadingCaptionLen = " & intLeadingCaptionLen & ")", 1, 0, False, genmTraceLineColor.Black, True, False)
            End If
        End If

        ' Zero means the top-level windows are searched, as children of the desktop.
        If hParentWnd = IntPtr.Zero Then

            ' hParentWnd of zero means start with the DESKTOP window
            hParentWnd = GetDesktopWindow
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "hParentWnd = 0 -> Start with Desktop Window => " & Hex(hParentWnd.ToInt32), 1, 0, False, genmTraceLineColor.Black, True, False)
                End If
            End If

        End If

        Dim blnCaptionOK As Boolean
        Dim hwndWindow As System.IntPtr
        hwndWindow = Me.mobjFTWin32.GetWindow(hParentWnd, FenreBex.genmGetWindowRelationship.GW_ChildFirst)

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceDivider("-", 1, 100, genmTraceLineColor.Black)
                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "First DIRECT child window -> hWnd = " & Hex(hwndWindow.ToInt32), 1, 0, False, genmTraceLineColor.Black, True, False)
            End If
        End If

        Dim intCaptionMatchLen As Integer
        ' Best caption score seen so far in similar-caption mode; it only grows during the scan.
        Dim intMaxCaptionMatchLen As Integer
        intMaxCaptionMatchLen = 0

        ' The caller's array is always replaced, so results from earlier calls never carry over.
        ' UBound 0 afterwards means nothing matched.
        ReDim aryHwndWindowsFound(0)

        ' Invisible children are skipped entirely, even if their class and caption would match.
        While hwndWindow <> IntPtr.Zero

            ' List all child windows IF they are VISIBLE
            If IsWindowVisible(hwndWindow) Then

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Window (" & Hex(hwndWindow.ToInt32) & ") is VISIBLE.", 1, 0, False, genmTraceLineColor.Black, True, False)
                    End If
                End If

                strWindowCaption = Me.mobjFTWin32.GetWndCaption(hwndWindow, False, genmGetWindowCaptionMethod.CaptionMethodDefault)
                strWindowClassName = Me.mobjFTWin32.GetWndClassName(hwndWindow)

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, Hex(hwndWindow.ToInt32) & " -> Window Caption => '" & strWindowCaption & "'", 2, 0, False, genmTraceLineColor.Black, True, False)
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, Hex(hwndWindow.ToInt32) & " -> Window ClassName => '" & strWindowClassName & "'", 2, 0, False, genmTraceLineColor.Black, True, False)
                    End If
                End If

                ' Does this specified window have a matching ClassName and WindowName?
                blnClassNameMatch = False
                If blnAllowPartialClassName Then
                    ' Because FindMatchingWnd switches on partial matching for normalized names, a
                    ' target of 'ATL:' matches any visible class starting with 'ATL:' here.
                    If InStr(1, UCase(strWindowClassName), UCase(strTargetClassName), CompareMethod.Text) = 1 Then
                        ' Match: the Window ClassName starts with same text as Target ClassName
                        ' REQUIRE the matched substring found to be Leading on Both ClassNames, or you may match up with the wrong window class
                        blnClassNameMatch = True
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, Hex(hwndWindow.ToInt32) & " -> Window ClassName ('" & strWindowClassName & "') -> Target ClassName ('" & strTargetClassName & "') -> Found PARTIAL Match", 2, 0, False, genmTraceLineColor.Black, True, False)
                            End If
                        End If

                    End If

                Else
                    If UCase(strWindowClassName) = UCase(strTargetClassName) Then
                        blnClassNameMatch = True
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, Hex(hwndWindow.ToInt32) & " -> Window ClassName ('" & strWindowClassName & "') -> Target ClassName ('" & strTargetClassName & "') -> Found EXACT Match", 2, 0, False, genmTraceLineColor.Black, True, False)
                            End If
                        End If

                    End If

                End If

                If blnClassNameMatch Then
                    ' VB string comparison treats Nothing and an empty string alike, so either one
                    ' selects this branch and every class match is collected.
                    If strTargetCaption = vbNullString Then
                        ' caller wants first classname match regardless of the caption

                        intNextArrayIndex = UBound(aryHwndWindowsFound) + 1
                        ReDim Preserve aryHwndWindowsFound(intNextArrayIndex)
                        aryHwndWindowsFound(intNextArrayIndex) = hwndWindow
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceDivider("*", 2, 100, genmTraceLineColor.Black)
                                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "strTargetCaption = vbNullString; IGNORE the Caption => Found CANDIDATE Window! aryHwndWindowsFound[" & intNextArrayIndex & "]=" & Hex(hwndWindow.ToInt32) & "; Window's Caption='" & strWindowCaption & "'", 2, 0, False, genmTraceLineColor.Black, True, False)
                                mobjDiagnostics.AddTraceDivider("*", 2, 100, genmTraceLineColor.Black)
                            End If
                        End If

                    Else
                        If blnAllowSimilarCaption Then
                            If Not mobjDiagnostics Is Nothing Then
                                If mobjDiagnostics.IsTraceOn Then
                                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Allow SIMILAR Caption", 2, 0, False, genmTraceLineColor.Black, True, False)
                                End If
                            End If

                            ' Won't find the exact window, so use the best caption match irregardless of leading chars
                            intCaptionMatchLen = Me.GetBestStringMatch(strWindowCaption, strTargetCaption, strCaptionMatch, intUnmatchedCharCount)

                            If Not mobjDiagnostics Is Nothing Then
                                If mobjDiagnostics.IsTraceOn Then
                                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, Hex(hwndWindow.ToInt32) & " -> Window Caption ('" & strWindowCaption & "') -> Target Caption ('" & strTargetCaption & "') -> Caption Match ('" & strCaptionMatch & "') -> intCaptionMatchLen = " & intCaptionMatchLen & " -> intUnmatchedCharCount = " & intUnmatchedCharCount, 2, 0, False, genmTraceLineColor.Black, True, False)
                                End If
                            End If

                            ' intMaxCaptionMatchLen starts at 0, so windows sharing no chars with
                            ' the target (score 0) are collected as tied candidates until a
                            ' positive score appears. The first positive score discards them.
                            If intCaptionMatchLen > intMaxCaptionMatchLen Then
                                intMaxCaptionMatchLen = intCaptionMatchLen
                                ' ReDim without Preserve drops every earlier candidate and leaves
                                ' slot 0 empty, so the new best window starts the list at index 1.
                                ReDim aryHwndWindowsFound(1)
                                aryHwndWindowsFound(1) = hwndWindow

                                If Not mobjDiagnostics Is Nothing Then
                                    If mobjDiagnostics.IsTraceOn Then
                                        mobjDiagnostics.AddTraceDivider("*", 2, 100, genmTraceLineColor.Black)
                                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "blnAllowSimilarCaption=TRUE; Found Target Window for BEST Caption match so far; Found CANDIDATE Window => CLEAR array and set aryHwndWindowsFound[1]=" & Hex(hwndWindow.ToInt32) & "; Target Caption='" & strTargetCaption & "'; Window's Caption='" & strWindowCaption & "'; intCaptionMatchLen=" & intCaptionMatchLen & "; strCaptionMatch='" & strCaptionMatch & "'", 2, 0, False, genmTraceLineColor.Black, True, False)
                                        mobjDiagnostics.AddTraceDivider("*", 2, 100, genmTraceLineColor.Black)
                                    End If
                                End If

                            ElseIf intCaptionMatchLen = intMaxCaptionMatchLen Then

                                ' Same length as the best caption match so far, so add this window as another candidate
                                intNextArrayIndex = UBound(aryHwndWindowsFound) + 1
                                ReDim Preserve aryHwndWindowsFound(intNextArrayIndex)
                                aryHwndWindowsFound(intNextArrayIndex) = hwndWindow
                                If Not mobjDiagnostics Is Nothing Then
                                    If mobjDiagnostics.IsTraceOn Then
                                        mobjDiagnostics.AddTraceDivider("*", 2, 100, genmTraceLineColor.Black)
                                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "blnAllowSimilarCaption=TRUE; Found Target Window that EQUALS the number of chars for best Caption match so far; Found CANDIDATE Window => aryHwndWindowsFound[" & intNextArrayIndex & "]=" & Hex(hwndWindow.ToInt32) & "; Target Caption='" & strTargetCaption & "'; Window's Caption='" & strWindowCaption & "'; intCaptionMatchLen=" & intCaptionMatchLen & "; strCaptionMatch='" & strCaptionMatch & "'", 2, 0, False, genmTraceLineColor.Black, True, False)
                                        mobjDiagnostics.AddTraceDivider("*", 2, 100, genmTraceLineColor.Black)
                                    End If
                                End If

                            Else
                                ' No match

                            End If

                        Else
                            ' Find the EXACT window caption (or its leading chars)
                            blnCaptionOK = False

                            ' -1 requests a comparison of the whole caption, ignoring case.
                            If intLeadingCaptionLen = -1 And UCase(strWindowCaption) = UCase(strTargetCaption) Then
                                blnCaptionOK = True
                            ElseIf intLeadingCaptionLen >= 0 Then
                                ' Any length of 0 or more compares leading chars: with 6, 'Report
                                ' 1' matches a target of 'REPORT FINAL', and 0 accepts every
                                ' caption. Values below -1 reach neither branch, so nothing
                                ' matches.
                                If UCase(Left(strWindowCaption, intLeadingCaptionLen)) = UCase(Left(strTargetCaption, intLeadingCaptionLen)) Then
                                    blnCaptionOK = True
                                End If
                            End If

                            If blnCaptionOK Then

                                If Not mobjDiagnostics Is Nothing Then
                                    If mobjDiagnostics.IsTraceOn Then
                                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, Hex(hwndWindow.ToInt32) & " -> Window Caption ('" & strWindowCaption & "') -> Target Caption ('" & strTargetCaption & "') -> intLeadingCaptionLen (" & intLeadingCaptionLen & ") -> Found EXACT Match!", 2, 0, False, genmTraceLineColor.Black, True, False)
                                    End If
                                End If

                                intNextArrayIndex = UBound(aryHwndWindowsFound) + 1
                                ReDim Preserve aryHwndWindowsFound(intNextArrayIndex)
                                aryHwndWindowsFound(intNextArrayIndex) = hwndWindow

                                If Not mobjDiagnostics Is Nothing Then
                                    If mobjDiagnostics.IsTraceOn Then
                                        mobjDiagnostics.AddTraceDivider("*", 2, 100, genmTraceLineColor.Black)
                                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "blnAllowSimilarCaption=FALSE; Find EXACT Caption Match; Found CANDIDATE Window => aryHwndWindowsFound[" & intNextArrayIndex & "]=" & Hex(hwndWindow.ToInt32) & "; Target Caption='" & strTargetCaption & "'; Window's Caption='" & strWindowCaption & "'", 2, 0, False, genmTraceLineColor.Black, True, False)
                                        mobjDiagnostics.AddTraceDivider("*", 2, 100, genmTraceLineColor.Black)
                                    End If
                                End If

                            End If
                        End If

                    End If

                End If

            Else
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Window (" & Hex(hwndWindow.ToInt32) & ") is INvisible .. IGNORE window", 1, 0, False, genmTraceLineColor.Black, True, False)
                    End If
                End If

            End If

            ' Advancing through the siblings of the first child is what keeps the scan at one
            ' level.
            hwndWindow = Me.mobjFTWin32.GetWindow(hwndWindow, FenreBex.genmGetWindowRelationship.GW_HwndNext)

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceDivider("-", 1, 100, genmTraceLineColor.Black)
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Examine NEXT SIBLING Window (" & Hex(hwndWindow.ToInt32) & ")", 1, 0, False, genmTraceLineColor.Black, True, False)
                End If
            End If

        End While

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                ' Slot 0 is never filled, so UBound equals the candidate count.
                If UBound(aryHwndWindowsFound) = 0 Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "NO matching candidates found!", 1, 0, False, genmTraceLineColor.Black, True, False)
                Else
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "FOUND " & UBound(aryHwndWindowsFound) & " candidate windows (Target Caption='" & strTargetCaption & "'):", 1, 0, False, genmTraceLineColor.Black, True, False)
                    ' aryHwndWindowsFound is 1-based
                    For intNextArrayIndex = 1 To UBound(aryHwndWindowsFound)
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Candidate #" & intNextArrayIndex & ":  " & Hex(aryHwndWindowsFound(intNextArrayIndex).ToInt32), 2, 0, False, genmTraceLineColor.Black, True, False)
                    Next intNextArrayIndex
                End If
                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "<<<<----------------  EXIT Function ----------------<<<<", 1, 0, False, genmTraceLineColor.Black, True, False)
            End If
        End If
        Exit Sub

ErrorHandler:

        Dim lngErrNum As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Not Me.mobjDiagnostics Is Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngErrNum, strErrDescription, 0, genmTraceLineColor.Red)
            End If
        End If

        Resume Next
    End Sub

    ''' <summary>
    ''' Hands the whole send request to MySendInputBrowserEvent and returns the handler's blnReturn.
    ''' With no handler, or if the handler throws before setting it, the result is False.
    ''' </summary>
    Public Function MySendInput_Browser(ByVal hwndIEControl As System.IntPtr, ByRef objTargetElem As IHTMLElement, ByVal strSource As String, Optional ByVal blnEncrypted As Boolean = False, Optional ByVal venmTrim As genmTrim = genmTrim.TrimNone, Optional ByVal venmCase As genmCaseAdjustment = genmCaseAdjustment.CaseCurrent, Optional ByVal venmSendBehavior As genmSendBehavior = genmSendBehavior.SendBehaviorOptimized, Optional ByVal blnValidateKeyUpEvent As Boolean = True, Optional blnTabOutAfterSend As Boolean = False) As Boolean
        Dim blnReturn As Boolean = False

        On Error GoTo ErrorHandler

        ' venmTrim Parameters:
        '       0       No Trim (default)
        '       1       Left Trim
        '       2       Right Trim
        '       3       Both Left and Right Trim

        ' venmCase Parameters:
        '       0       No Case Adj (default)
        '       1       UCase
        '       2       LCase

        MySendInput_Browser = False

        ' objTargetElem is ByRef on this method but ByVal in the event, so a handler cannot
        ' replace the caller's element reference.
        RaiseEvent MySendInputBrowserEvent(hwndIEControl, objTargetElem, strSource, blnEncrypted, venmTrim, venmCase, venmSendBehavior, blnValidateKeyUpEvent, blnTabOutAfterSend, blnReturn)

        On Error Resume Next
        MySendInput_Browser = blnReturn
        Exit Function

ErrorHandler:

        Dim lngErrNum As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Not Me.mobjDiagnostics Is Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngErrNum, strErrDescription, 0, genmTraceLineColor.Red)
            End If
        End If

        Resume Next
    End Function

    ''' <summary>
    ''' Checks the class name against four forms in a fixed order (AFX, Windows Forms, ATL, double
    ''' semicolon) and writes the shortened form of the first that applies to strNewClassName.
    ''' Returns True whenever a form is recognised, which callers use to switch on prefix matching.
    ''' This holds even if the name comes back unchanged, as with a bare 'ATL:'. For any other name
    ''' it returns False and strNewClassName equals the original.
    ''' </summary>
    Public Function NormalizeClassName(ByVal strOrigClassName As String, ByRef strNewClassName As String, Optional ByVal blnMinimizeAfxClassNameMatch As Boolean = False) As Boolean
        ' Purpose:      If passed string matches RULES, adjust the ClassName as necessary to shorten the unneeded dynamic complex part of it

        On Error GoTo ErrorHandler

        NormalizeClassName = False

        strNewClassName = strOrigClassName

        ' Uppercasing first makes the test ignore case. With blnMinimizeAfxClassNameMatch the
        ' result is just 'AFX:', so prefix matching then accepts every AFX class; otherwise
        ' GetAfxClassName keeps more of the name.
        If strOrigClassName.ToUpper.StartsWith("AFX:") Then
            ' e.g. "AFX:00400000:8:00010011:00000010:005008C1"

            ' The AFX Part is 4 chars; The first colon is at the 4th char
            If blnMinimizeAfxClassNameMatch Then
                ' Simply match on the 4-char 'AFX:' only (to avoid dups, etc) so the ClassName PARTIAL match code can do a LeftTrim match
                strNewClassName = strOrigClassName.Substring(0, 4)

            Else
                ' Strip the dynamic trailing part of the AFX ClassName
                strNewClassName = GetAfxClassName(strOrigClassName)
            End If

            If Not Me.mobjDiagnostics Is Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then
                    ' These normalization trace lines also require LogHookedMsgs, unlike the error
                    ' traces, which need only IsTraceOn.
                    If mobjDiagnostics.LogHookedMsgs Then
                        Me.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Detected Dynamic AFX ClassName -> Orig ClassName='" & strOrigClassName & "'; Adjusted ClassName='" & strNewClassName & "'", 0, 0, False, genmTraceLineColor.Black, True, False)
                    End If
                End If
            End If
            NormalizeClassName = True

        ElseIf IsDotNetClassName(strOrigClassName) Then
            ' Dot.Net
            strNewClassName = GetDotNetClassName(strOrigClassName)

            ' "WindowsForms10.TextBoxBase.app.0.2cea363_r10_ad1"
            If Not Me.mobjDiagnostics Is Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then
                    If mobjDiagnostics.LogHookedMsgs Then
                        Me.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Detected Dynamic Dot.Net ClassName -> Orig ClassName='" & strOrigClassName & "'; Adjusted ClassName='" & strNewClassName & "'", 0, 0, False, genmTraceLineColor.Black, True, False)
                    End If
                End If
            End If
            NormalizeClassName = True

        ElseIf IsATLClassName(strOrigClassName) Then
            ' "ATL:00d91708" //remove specific hex values
            strNewClassName = GetATLClassName(strOrigClassName)

            If Not Me.mobjDiagnostics Is Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then
                    If mobjDiagnostics.LogHookedMsgs Then
                        Me.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Detected Dynamic 'ATL' ClassName -> Orig ClassName='" & strOrigClassName & "'; Adjusted ClassName='" & strNewClassName & "'", 0, 0, False, genmTraceLineColor.Black, True, False)
                    End If
                End If
            End If
            NormalizeClassName = True

            ' "TOP;ELEMENT"
            '  - may match ClassName of element that has children elements (like Taskbar, parent Toolbar)
        ElseIf IsDoubleSemicolonClassName(strOrigClassName) Then
            ' For example, 'A;B;C' becomes 'A;B;', as traced in GetDoubleSemicolonClassName.
            strNewClassName = GetDoubleSemicolonClassName(strOrigClassName)

            If Not Me.mobjDiagnostics Is Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then
                    If mobjDiagnostics.LogHookedMsgs Then
                        Me.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Detected Double Semicolon ClassName -> Orig ClassName='" & strOrigClassName & "'; Adjusted ClassName='" & strNewClassName & "'", 0, 0, False, genmTraceLineColor.Black, True, False)
                    End If
                End If
            End If
            NormalizeClassName = True
        End If

        Exit Function

ErrorHandler:

        Dim lngErrNum As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Not Me.mobjDiagnostics Is Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngErrNum, strErrDescription, 0, genmTraceLineColor.Red)
            End If
        End If

        Resume Next
    End Function

    ''' <summary>
    ''' Convenience overload that returns the normalized name and discards the flag; AFX names are
    ''' always shortened by GetAfxClassName here, never to 'AFX:'. If the Boolean overload fails,
    ''' strNewClassName still holds the original name, and that is what is returned.
    ''' </summary>
    Public Function NormalizeClassName(ByVal strOrigClassName As String) As String
        Dim strNewClassName As String = strOrigClassName

        On Error GoTo ErrorHandler

        NormalizeClassName(strOrigClassName, strNewClassName, False)

        On Error Resume Next
        NormalizeClassName = strNewClassName
        Exit Function

ErrorHandler:

        Dim lngErrNum As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Not Me.mobjDiagnostics Is Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngErrNum, strErrDescription, 0, genmTraceLineColor.Red)
            End If
        End If

        Resume Next
    End Function

    ''' <summary>
    ''' Posts the registered message to hwndParent and each of its following siblings, and
    ''' recursively to their children, visiting only visible windows; an invisible window's whole
    ''' subtree is skipped. The walk starts with hwndParent itself rather than its first child. So
    ''' passing one top-level window also reaches every top-level window after it in the sibling
    ''' order.
    ''' </summary>
    Public Sub PostFindListenerWndMsg(ByVal hwndParent As System.IntPtr, ByVal hwndListener As System.IntPtr)

        On Error GoTo ErrorHandler

        Dim hwndWindow As System.IntPtr
        hwndWindow = hwndParent

        Dim hwndChild As System.IntPtr

        While hwndWindow <> IntPtr.Zero

            If IsWindowVisible(hwndWindow) Then

                ' The message id comes from the FenreBex WM_FIND_LISTENER_WINDOW enum value. The
                ' number registered in the constructor travels as wParam, and the listener handle
                ' as lParam.
                Call Me.mobjFenreBex.PostMessage_API(hwndWindow, FenreBex.genmWndMsg.WM_FIND_LISTENER_WINDOW, New System.IntPtr(muintWM_FIND_LISTENER_WINDOW), hwndListener)

                ' See if this window has any child windows
                hwndChild = Me.mobjFTWin32.GetWindow(hwndWindow, FenreBex.genmGetWindowRelationship.GW_ChildFirst)

                ' If it does, recursively list them.
                If hwndChild <> IntPtr.Zero Then
                    ' Each recursive call walks its own sibling chain, starting at this window's
                    ' first child.
                    Call PostFindListenerWndMsg(hwndChild, hwndListener)
                End If

            End If

            ' Now go to the next sibling window...
            hwndWindow = Me.mobjFTWin32.GetWindow(hwndWindow, FenreBex.genmGetWindowRelationship.GW_HwndNext)

        End While

        Exit Sub

ErrorHandler:

        Dim lngErrNum As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Not Me.mobjDiagnostics Is Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngErrNum, strErrDescription, 0, genmTraceLineColor.Red)
            End If
        End If

        Resume Next
    End Sub

    ''' <summary>
    ''' Forwards the characters to SendKeyboardCharsEvent; sending them is left entirely to the
    ''' handler, at SpeedSlow by default.
    ''' </summary>
    Public Sub SendKeyboardChars(ByVal strChars As String, Optional ByVal venmKeyboardSpeed As genmSendKeyboard = genmSendKeyboard.SpeedSlow, Optional ByVal blnSlowestOverride As Boolean = False)
        ' Purpose:      Send a string of data after expanded mnemonics to be sent KeyStroke by KeyStroke

        On Error GoTo ErrorHandler

        RaiseEvent SendKeyboardCharsEvent(strChars, venmKeyboardSpeed, blnSlowestOverride)

        On Error Resume Next
        Exit Sub

ErrorHandler:

        Dim lngErrNum As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Not Me.mobjDiagnostics Is Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngErrNum, strErrDescription, 0, genmTraceLineColor.Red)
            End If
        End If

        Resume Next
    End Sub

    ''' <summary>
    ''' Keeps the class name through its third colon plus one more character. For
    ''' 'AFX:00400000:8:00010011:00000010:005008C1', the first three colons add 'AFX:', '00400000:'
    ''' and '8:', the fourth adds '0', and the result is 'AFX:00400000:8:0'. 'AFX:a:b:c' ends as
    ''' 'AFX:a:b' once the trailing colon is removed. 'AFX:a:b' is kept whole, and 'AFX:abc' becomes
    ''' 'AFX'.
    ''' </summary>
    Private Function GetAfxClassName(ByVal strAfxClassName As String) As String
        ' Purpose:      Return the AFX ClassName without its dynamic trailing parts

        On Error GoTo ErrorHandler

        Dim strTemp As String
        Dim intColonPos As Integer
        Dim strNewAfxClassName As String
        Dim intColonCount As Integer

        strTemp = strAfxClassName
        strNewAfxClassName = ""

        intColonCount = 0
        Do While Len(strTemp) > 0
            intColonPos = InStr(1, strTemp, ":", CompareMethod.Text)
            If intColonPos > 0 Then
                intColonCount = intColonCount + 1
                ' The fourth-colon branch appends one char but does not advance strTemp. The next
                ' pass finds the same colon, counts it as the fifth and leaves the loop, which is
                ' what limits the tail to one character.
                If intColonCount <= 3 Then
                    ' Keep the parts up to the 3rd colon
                    strNewAfxClassName = strNewAfxClassName & Mid(strTemp, 1, intColonPos)
                    strTemp = Mid(strTemp, intColonPos + 1)
                ElseIf intColonCount = 4 Then
                    ' Keep only the first char after the 3rd colon
                    strNewAfxClassName = strNewAfxClassName & Mid(strTemp, 1, 1)
                Else
                    ' No 5th colon allowed
                    Exit Do
                End If

            ElseIf intColonCount = 2 Then
                ' AFX name without a 3rd colon keeps its remainder
                strNewAfxClassName = strNewAfxClassName & strTemp
                Exit Do
            Else
                Exit Do
            End If

        Loop

        ' A trailing colon remains when the loop stopped right after the first or third colon with
        ' no remainder appended.
        If Mid(strNewAfxClassName, Len(strNewAfxClassName), 1) = ":" Then
            ' Strip off last colon
            strNewAfxClassName = Mid(strNewAfxClassName, 1, Len(strNewAfxClassName) - 1)
        End If

        GetAfxClassName = strNewAfxClassName

        Exit Function

ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Not Me.mobjDiagnostics Is Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngErrNum, strErrDescription, 0, genmTraceLineColor.Red)
            End If
        End If

        Resume Next

    End Function

    ''' <summary>
    ''' 'ATL:00d91708' becomes 'ATL:' because the remainder reads as a hex number. 'ATL:Foo', a bare
    ''' 'ATL:', and any name without the prefix come back unchanged.
    ''' </summary>
    Private Function GetATLClassName(ByVal strClassName As String) As String
        ' Purpose:      If ClassName is "ATL:" followed by a hex number, return "ATL:" only

        On Error GoTo ErrorHandler

        GetATLClassName = strClassName

        If UCase(Left(strClassName, 4)) <> "ATL:" Then
            ' Class DOESN'T start with ATL:, so do not change the original ClassName
            Exit Function

        End If

        Dim strAtlClassNamePart As String

        strAtlClassNamePart = Mid(strClassName, 5)

        If Len(strAtlClassNamePart) > 0 Then
            ' Prefixing '&h' makes IsNumeric accept the remainder only when it forms a hexadecimal
            ' literal.
            If IsNumeric("&h" & strAtlClassNamePart) Then
                ' If numeric, then classname changes so take generic text to match on instead
                GetATLClassName = "ATL:"

            Else
                ' Not ATL class because it's not pure number after 'ATL:', so do no change the original ClassName
                GetATLClassName = strClassName

            End If

        End If

        On Error Resume Next
        Exit Function

ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Not Me.mobjDiagnostics Is Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngErrNum, strErrDescription, 0, genmTraceLineColor.Red)
            End If
        End If

        Resume Next

    End Function

    ''' <summary>
    ''' For 'WindowsForms10.Window.8.app.0.3371e4d_r6_ad1', InStr finds '.app' at 24, and Mid keeps
    ''' 24 + 3 = 27 chars, ending on the last 'p' of '.app'. The search ignores case, so '.APP' is
    ''' found as well.
    ''' </summary>
    Private Function GetDotNetClassName(ByVal strDotNetClassName As String) As String
        ' Purpose:      Truncate a Dot.Net ClassName after '.app' to drop its dynamic parts
        '       e.g. WindowsForms10.Window.8.app.0.3371e4d_r6_ad1  ->  WindowsForms10.Window.8.app

        On Error GoTo ErrorHandler

        GetDotNetClassName = strDotNetClassName
        Dim intEndSemicolon1Pos As Integer

        If UCase(Left(strDotNetClassName, Len("WindowsForms"))) <> "WINDOWSFORMS" Then
            ' Not a dot.Net Class so exit
            Exit Function
        End If

        intEndSemicolon1Pos = InStr(1, strDotNetClassName, ".app", CompareMethod.Text)
        ' Position 1 cannot occur once the 'WindowsForms' prefix is confirmed, so this test only
        ' rules out a missing '.app' (0).
        If intEndSemicolon1Pos > 1 Then
            ' found end of 1st section
            GetDotNetClassName = Mid(strDotNetClassName, 1, intEndSemicolon1Pos + 3)
        End If

        On Error Resume Next
        Exit Function

ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Not Me.mobjDiagnostics Is Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngErrNum, strErrDescription, 0, genmTraceLineColor.Red)
            End If
        End If
        Resume Next

    End Function

    ''' <summary>
    ''' Cuts the name just after its second semicolon: 'A;B;C' gives 'A;B;', and 'A;B;' stays as it
    ''' is. Names with fewer than two semicolons are returned unchanged.
    ''' </summary>
    Private Function GetDoubleSemicolonClassName(ByVal strClassName As String) As String
        Dim intSecondSemicolonPos As Integer = -1

        ' Purpose:  Allow a 2-part ClassName as child to parent be compared to double-semicolon ClassNames only
        '               e.g  "TOP;ELEMENT"
        '           Only ClassNames with a parent-child hierarchy within them, CAN match them
        On Error GoTo ErrorHandler

        GetDoubleSemicolonClassName = strClassName

        If IsDoubleSemicolonClassName(strClassName, intSecondSemicolonPos) = False Then
            ' This ClassName is NOT what we have been searching for!
            Exit Function

        End If

        Dim strResult As String
        ' intSecondSemicolonPos is zero-based, hence the + 1 so that the Substring length includes
        ' the semicolon itself.
        strResult = strClassName.Substring(0, intSecondSemicolonPos + 1)

        GetDoubleSemicolonClassName = strResult

        On Error Resume Next
        Exit Function

ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Not Me.mobjDiagnostics Is Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngErrNum, strErrDescription, 0, genmTraceLineColor.Red)
            End If
        End If
        Resume Next

    End Function

    ''' <summary>
    ''' Only the 'ATL:' prefix is tested, ignoring case. Whether the rest is hex is left to
    ''' GetATLClassName, so NormalizeClassName reports True for any such name.
    ''' </summary>
    Private Function IsATLClassName(ByVal strClassName As String) As Boolean
        ' Purpose:      Checks for ClassName starting with 'ATL:' (e.g. "ATL:00d91708")

        On Error GoTo ErrorHandler

        IsATLClassName = False

        If UCase(Left(strClassName, 4)) = "ATL:" Then
            IsATLClassName = True
        End If

        On Error Resume Next
        Exit Function

ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Not Me.mobjDiagnostics Is Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngErrNum, strErrDescription, 0, genmTraceLineColor.Red)
            End If
        End If

        Resume Next

    End Function

    ''' <summary>
    ''' Requires both the 'WindowsForms' prefix and a '.app' marker, ignoring case. The prefix
    ''' alone, as in 'WindowsForms10.Window', does not qualify.
    ''' </summary>
    Private Function IsDotNetClassName(ByVal strDotNetClassName As String) As Boolean
        ' Purpose:      Checks for a Dot.Net ClassName that starts with "WindowsForms" and contains ".app"
        '       e.g. WindowsForms10.Window.8.app.0.3371e4d_r6_ad1

        On Error GoTo ErrorHandler

        Dim intEndSemicolon1Pos As Integer

        IsDotNetClassName = False

        If UCase(Left(strDotNetClassName, Len("WindowsForms"))) <> "WINDOWSFORMS" Then
            ' Not a dot.NET Class so exit
            Exit Function

        End If

        intEndSemicolon1Pos = InStr(1, strDotNetClassName, ".app", CompareMethod.Text)
        If intEndSemicolon1Pos > 1 Then
            IsDotNetClassName = True

        End If

        On Error Resume Next
        Exit Function

ErrorHandler:

        Dim lngErrNum As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Not Me.mobjDiagnostics Is Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngErrNum, strErrDescription, 0, genmTraceLineColor.Red)
            End If
        End If

        Resume Next
    End Function

    ''' <summary>
    ''' Finds the zero-based position of the second semicolon in the whole string. For 'A;B;C', the
    ''' first is at 1 and the remainder 'B;C' has its semicolon at 1, so 1 + 1 + 1 = 3 is returned
    ''' through intRetSecondSemicolonPos. A name ending right after its first semicolon, such as
    ''' 'A;', stops at the empty-remainder check.
    ''' </summary>
    Private Function IsDoubleSemicolonClassName(ByVal strClassName As String, Optional ByRef intRetSecondSemicolonPos As Integer = -1) As Boolean
        Dim strTempClassName As String = String.Empty
        Dim intFirstSemicolonPos As Integer = -1
        Dim intSecondSemicolonPos As Integer = -1

        ' Purpose:  Allow a 2-part ClassName as child to parent be compared to double-semicolon ClassNames only
        '               e.g  "TOP;ELEMENT"
        '           Only ClassNames with a parent-child hierarchy within them, CAN match them
        On Error GoTo ErrorHandler

        IsDoubleSemicolonClassName = False
        intRetSecondSemicolonPos = -1

        strTempClassName = strClassName

        intFirstSemicolonPos = strTempClassName.IndexOf(";")

        If intFirstSemicolonPos <> -1 Then

            strTempClassName = strTempClassName.Substring(intFirstSemicolonPos + 1)
            If strTempClassName <> String.Empty Then
                intSecondSemicolonPos = strTempClassName.IndexOf(";")
                If intSecondSemicolonPos <> -1 Then
                    ' Adding 1 accounts for the first semicolon dropped by the Substring, turning
                    ' the remainder's index back into an index into the whole name.
                    intRetSecondSemicolonPos = intFirstSemicolonPos + intSecondSemicolonPos + 1
                    IsDoubleSemicolonClassName = True

                End If
            End If

        Else
            ' not double semicolon window ClassName; function is irrelevant
        End If

        On Error Resume Next
        Exit Function

ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Not Me.mobjDiagnostics Is Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngErrNum, strErrDescription, 0, genmTraceLineColor.Red)
            End If
        End If
        Resume Next

    End Function

    ''' <summary>
    ''' Returns True only when the target, its parent and its grandparent each have the expected
    ''' class name and caption from MiraRex. Any mismatch, a zero or dead handle, or an error
    ''' returns False.
    ''' </summary>
    Public Function IsProgramManagerWindow(ByVal hwndTarget As System.IntPtr) As Boolean
        ' Purpose:      return True if the target is the desktop's list view window below the Program Manager

        Dim hwndParent As System.IntPtr
        Dim strClassName As String
        Dim strCaption As String

        On Error GoTo ErrorHandler

        ' Starts as False. Every failed check jumps to ExitFunction with that value, and only
        ' passing all six class and caption comparisons reaches the True at the end.
        IsProgramManagerWindow = False

        ' Must be in the 'SysListView32' Window

        If hwndTarget = IntPtr.Zero Then
            GoTo ExitFunction

        End If

        ' Class and caption lookups run only after IsWindow confirms the target handle; the parent
        ' and grandparent handles are used without that check.
        If Not Me.mobjFTWin32.IsWindow(hwndTarget) Then
            ' Not a valid window so do NOT endanger the App with any further API calls
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn And mobjDiagnostics.LogHookedMsgs Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "IsWindow(" & Hex(hwndTarget.ToInt32).ToString & ") = 0 -> Return FALSE", 1, 0, False, genmTraceLineColor.Black, True, False)
                End If
            End If
            GoTo ExitFunction

        End If

        ' Checks run in order (target, parent, grandparent), each class before its caption, so the
        ' first mismatch decides and no later lookup is made.
        strClassName = Me.mobjFTWin32.GetWndClassName(hwndTarget)

        ' Is the current window the Window ListView Child Window?
        If strClassName <> MiraRex.modConstants_Strings.gstrWindowListViewClassName Then
            ' Not a child window of Prog Manager!
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn And mobjDiagnostics.LogHookedMsgs Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "hwndTarget(" & Hex(hwndTarget.ToInt32).ToString & ") does NOT have ClassName '" & MiraRex.modConstants_Strings.gstrWindowListViewClassName & "' -> ClassName='" & strClassName & "' -> Return FALSE", 1, 0, False, genmTraceLineColor.Black, True, False)
                End If
            End If
            GoTo ExitFunction

        End If

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn And mobjDiagnostics.LogHookedMsgs Then
                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "hwndTarget (" & Hex(hwndTarget.ToInt32).ToString & ") ->  ClassName = '" & strClassName & "'", 1, 0, False, genmTraceLineColor.Black, True, False)
            End If
        End If

        strCaption = Me.mobjFenreBex.GetWindowCaption(hwndTarget)
        If strCaption <> MiraRex.modConstants_Strings.gstrWindowListViewCaption Then
            'Test has to match A-OK up to this position
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn And mobjDiagnostics.LogHookedMsgs Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "hwndTarget(" & Hex(hwndTarget.ToInt32).ToString & ") does NOT have Window caption of  '" & MiraRex.modConstants_Strings.gstrWindowListViewCaption & "' -> Caption='" & strCaption & "' -> Return FALSE", 1, 0, False, genmTraceLineColor.Black, True, False)
                End If
            End If
            GoTo ExitFunction

        End If

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn And mobjDiagnostics.LogHookedMsgs Then
                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "hwndTarget (" & Hex(hwndTarget.ToInt32).ToString & ") -> Caption = '" & strCaption & "'", 1, 0, False, genmTraceLineColor.Black, True, False)

            End If
        End If

        ' Is the parent window of target the Shelldll_DefView parent window?
        hwndParent = Me.mobjFTWin32.MyGetParent(hwndTarget)

        ' The grandparent checked further down is found by applying MyGetParent again, this time
        ' to this parent.
        strClassName = Me.mobjFTWin32.GetWndClassName(hwndParent)
        If strClassName <> MiraRex.modConstants_Strings.gstrSHELLDLL_DefViewClassName Then
            ' Not a PM Parent ==> GoBack
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn And mobjDiagnostics.LogHookedMsgs Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Parent Window (" & Hex(hwndParent.ToInt32).ToString & ") is NOT a '" & MiraRex.modConstants_Strings.gstrSHELLDLL_DefViewClassName & "' Window -> ClassName='" & strClassName & "' -> Return FALSE", 1, 0, False, genmTraceLineColor.Black, True, False)
                End If
            End If
            GoTo ExitFunction

        End If

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn And mobjDiagnostics.LogHookedMsgs Then
                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Parent Window (" & Hex(hwndParent.ToInt32).ToString & ") -> ClassName = '" & strClassName & "'", 1, 0, False, genmTraceLineColor.Black, True, False)
            End If
        End If

        strCaption = Me.mobjFenreBex.GetWindowCaption(hwndParent)


        If strCaption <> MiraRex.modConstants_Strings.gstrSHELLDLL_DEFViewCaption Then
            'Test has to match A-OK up to this position
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn And mobjDiagnostics.LogHookedMsgs Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "hwndTarget(" & Hex(hwndTarget.ToInt32).ToString & ") does NOT have Window caption of  '" & MiraRex.modConstants_Strings.gstrSHELLDLL_DEFViewCaption & "' -> Caption='" & strCaption & "' -> Return FALSE", 1, 0, False, genmTraceLineColor.Black, True, False)
                End If
            End If
            GoTo ExitFunction

        End If

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn And mobjDiagnostics.LogHookedMsgs Then
                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "hwndTarget (" & Hex(hwndTarget.ToInt32).ToString & ") -> Caption = '" & strCaption & "'", 1, 0, False, genmTraceLineColor.Black, True, False)

            End If
        End If

        ' Is the GrandParent window of target the "Program Manager" window?
        hwndParent = Me.mobjFTWin32.MyGetParent(hwndParent)

        strClassName = Me.mobjFTWin32.GetWndClassName(hwndParent)
        If strClassName <> MiraRex.modConstants_Strings.gstrProgmanClassName Then
            ' Not a Prog Manager Class Name GrandParent ==> Exit
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn And mobjDiagnostics.LogHookedMsgs Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Parent Window (" & Hex(hwndParent.ToInt32).ToString & ") is NOT a '" & MiraRex.modConstants_Strings.gstrProgmanClassName & "' Window -> ClassName='" & strClassName & "' -> Return FALSE", 1, 0, False, genmTraceLineColor.Black, True, False)
                End If
            End If
            GoTo ExitFunction

        End If

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn And mobjDiagnostics.LogHookedMsgs Then
                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Parent Window (" & Hex(hwndParent.ToInt32).ToString & ") -> ClassName = '" & strClassName & "'", 1, 0, False, genmTraceLineColor.Black, True, False)
            End If
        End If

        strCaption = Me.mobjFenreBex.GetWindowCaption(hwndParent)

        If strCaption <> MiraRex.modConstants_Strings.gstrProgmanCaption Then
            'Test has to match A-OK up to this position
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn And mobjDiagnostics.LogHookedMsgs Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "hwndTarget(" & Hex(hwndTarget.ToInt32).ToString & ") does NOT have Window caption of  '" & MiraRex.modConstants_Strings.gstrProgmanCaption & "' -> Caption='" & strCaption & "' -> Return FALSE", 1, 0, False, genmTraceLineColor.Black, True, False)
                End If
            End If
            GoTo ExitFunction

        End If

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn And mobjDiagnostics.LogHookedMsgs Then
                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "hwndTarget (" & Hex(hwndTarget.ToInt32).ToString & ") -> Caption = '" & strCaption & "'", 1, 0, False, genmTraceLineColor.Black, True, False)

            End If
        End If

        IsProgramManagerWindow = True

ExitFunction:

        On Error Resume Next
        Exit Function
ErrorHandler:

        Dim lngErrNum As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngErrNum, strErrDescription, 0, genmTraceLineColor.Red)
            End If
        End If

        ' Unlike the other handlers, this one does not resume. Any error ends the checks and
        ' returns False, since the True assignment comes last.
        GoTo ExitFunction

    End Function

End Class
End Namespace
