Option Explicit On
Imports FenreBex.Win32API_PInvoke
Imports FenreBex.PInvoke

Imports FTScriptProject
Imports mshtml
Imports SHDocVw

Partial Public Class CBrowsers
    Inherits FTCollection.CGeneric_Collection

#Region "CBrowsers - PUBLIC TYPES [NONE]"

#End Region


#Region "CBrowsers - PUBLIC CONSTANTS [NONE]"

#End Region


#Region "CBrowsers - PUBLIC VARIABLES [NONE]"

#End Region


#Region "CBrowsers - PRIVATE INSTANCE VARIABLES"
#End Region


#Region "CBrowsers - CONSTRUCTION / DESTRUCTION [NONE]"


#End Region


#Region "Browser[s] - IDISPOSABLE - CLASS MEMBERS [NONE]"

#End Region


#Region "CBrowsers - IDISPOSABLE CLASS MEMBERS [IMPLEMENTATION]"
#End Region


#Region "CBrowsers - PUBLIC INTERFACE [NONE]"

#End Region


#Region "CBrowsers - PUBLIC PROPERTIES [NONE]"

#End Region


#Region "CBrowsers - PUBLIC SUBS and FUNCTIONS [READY / NOT READY / TESTED / NOT TESTED]"


#Region "CBrowsers - PUBLIC SUBS and FUNCTIONS - Helper Functions"

    ''' <summary>
    ''' Empties the collection by removing the last item on each pass until Count is 0, then clears
    ''' the base collection.
    ''' </summary>
    Public Sub ClearCollection()
        'PURPOSE: To Clear/Delete all Object from the Collection; to release them from Memory
        'Accepts:
        'Returns:

        Const cstrFunctionName As String = ""
        Const cblnTraceCom As Boolean = False        'Do a Trace Com Leave Write?


        On Error GoTo ErrorHandler
        ' mobjDiagnostics may be Nothing. Every trace call in this class is guarded by this check
        ' and by IsTraceOn, so tracing is optional.
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod)
            End If
        End If


        'Remove each Browser from the Collection
        Do While Me.Count > 0
            ' Removing from the end keeps the indexes of the remaining items unchanged while the
            ' loop runs.
            Call Me.RemoveByIndex(Me.Count)
        Loop

        'Clear the Collection
        Call MyBase.Clear()


ExitRoutine:
        On Error Resume Next
        'Leave Trace
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)
            End If
        End If
        Exit Sub


ErrorHandler:
        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDesc, 0)
            End If
        End If
        Resume Next
    End Sub

    ''' <summary>
    ''' Calls ClearCurCell on every table of every document of every browser. There is no enter or
    ''' exit trace, and it does not stop at the first failure.
    ''' </summary>
    Public Sub ClearAllTableHighlights()
        'PURPOSE: Clear all current cells across ALL tables in all browsers

        On Error GoTo ErrorHandler
        For Each objTheBrowser As CBrowser In Me
            For Each objHTMLDoc As CHTMLDoc In objTheBrowser.HTMLDocs
                For Each objHTMLTable As CHTMLTable In objHTMLDoc.Tables
                    Call objHTMLTable.ClearCurCell()
                Next 'objHTMLTable
            Next 'objHTMLDoc
        Next 'objTheBrowser

        On Error Resume Next
        Exit Sub


ErrorHandler:
        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDesc, 0)
            End If
        End If
        ' The error is traced and execution resumes after the failing statement, so the remaining
        ' tables are still processed.
        Resume Next
    End Sub

#End Region


#Region "CBrowsers - PUBLIC SUBS and FUNCTIONS - Browser Support Functions"

    ''' <summary>
    ''' Sets IETabIndex to 0 on every browser whose HwndMainIEFrame equals hwndIEFrame. Browsers of
    ''' other frames are untouched. Returns True only if the loop completes.
    ''' </summary>
    Public Function ClearBrowserIETabIndexesForIEFrameWindow(ByVal hwndIEFrame As IntPtr) As Boolean
        'PURPOSE: Iterate thru all Browser's and ZERO Their IETabIndex property

        'DEPENDENCIES: None Known

        Const cstrFunctionName As String = ""

        On Error GoTo ErrorHandler
        ClearBrowserIETabIndexesForIEFrameWindow = False


        'Iterate thru all the Existing Browsers
        For Each objTheBrowser As CBrowser In Me
            'Check if this Browser belongs to this hwndIEFrame
            If objTheBrowser.HwndMainIEFrame = hwndIEFrame Then
                'Clear it's IETabIndex Property
                objTheBrowser.IETabIndex = 0
            End If
        Next 'objTheBrowser

        ' Not reached after an error, because the handler jumps to ExitRoutine, so the function
        ' then returns False.
        ClearBrowserIETabIndexesForIEFrameWindow = True

ExitRoutine:
        On Error Resume Next
        Exit Function

ErrorHandler:
        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDesc, 0)
            End If
        End If

        GoTo ExitRoutine
    End Function

    ''' <summary>
    ''' Searches hwnd and the windows under it for an 'Internet Explorer_Server' window that sits
    ''' directly inside a 'Shell DocObject View' child. When bInitialEntry is True, only hwnd itself
    ''' and its descendants are searched, never hwnd's siblings. Each recursive call passes False,
    ''' so at deeper levels the loop walks the first child and then all of its siblings.
    ''' </summary>
    Public Function ContainsIEServerWindow(ByVal hwnd As IntPtr, ByRef hwndIEServer As IntPtr, Optional ByVal bInitialEntry As Boolean = True) As Boolean
        'PURPOSE: Iterate thru all hWndChilds of this Window -> Look for Child 'Internet Explorer_Server' ->
        '           IF It Exists, THEN:
        '           1. Return True
        '           2. Return the hWnd of this Window thru the ByRef Param -> hwndIEServer

        'CPF: True if a Child Window Handle is 'Internet Explorer_Server'

        Const cstrFunctionName As String = ""


        'Method Vars
        Dim hwndChild As IntPtr

        Dim bFoundIt As Boolean

        On Error GoTo ErrorHandler
        ContainsIEServerWindow = False

        While (hwnd <> System.IntPtr.Zero)

            'Get this Window's hWndChild
            'This hwndChild is the Frame Window for Shared Doc View
            hwndChild = FindWindowEx(hwnd, System.IntPtr.Zero, "Shell DocObject View", vbNullString)
            ' A window that has a 'Shell DocObject View' child but no 'Internet Explorer_Server'
            ' under it is not searched any deeper. The walk jumps straight to its next sibling.
            If hwndChild <> System.IntPtr.Zero Then
                'Get this Window's hWndChild
                hwndChild = FindWindowEx(hwndChild, System.IntPtr.Zero, "Internet Explorer_Server", vbNullString)
                If hwndChild <> System.IntPtr.Zero Then
                    ' hwndIEServer is written only on success. When nothing is found, the caller's
                    ' value is left unchanged, so callers should clear it first or go by the
                    ' return value.
                    hwndIEServer = hwndChild

                    ContainsIEServerWindow = True
                    GoTo ExitRoutine

                Else
                    'Skip the Child Windows -> Go on with the next Sibling
                    GoTo NextSibling
                End If
            End If 'If hwndChild <> 0

            'Get the 1st hWndChild for this Window's hWND (Middle GENERIC Way)
            If mobjFTWin32.GetWindow(hwnd, FenreBex.genmGetWindowRelationship.GW_CHILD) <> System.IntPtr.Zero Then
                'Recursive Call to Itself for this Child Window
                bFoundIt = ContainsIEServerWindow(mobjFTWin32.GetWindow(hwnd, FenreBex.genmGetWindowRelationship.GW_CHILD), hwndIEServer, False)
                If bFoundIt Then
                    ContainsIEServerWindow = True
                    GoTo ExitRoutine
                End If
            End If

NextSibling:
            'Get the next Window Sibling
            If bInitialEntry Then
                ' This exit is what keeps the top-level call from moving on to hwnd's siblings.
                ' Removing it would widen the search to every later window at the caller's level.
                GoTo ExitRoutine
            End If
            ' GW_HWNDNEXT yields Zero after the last sibling, and that ends the While loop.
            hwnd = mobjFTWin32.GetWindow(hwnd, FenreBex.genmGetWindowRelationship.GW_HWNDNEXT)

        End While


ExitRoutine:
        On Error Resume Next
        Exit Function

ErrorHandler:
        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDesc, 0)
            End If
        End If

        ' An error is traced and execution resumes after the failing statement, so the search
        ' carries on instead of returning.
        Resume Next
    End Function
#End Region


#Region "[CBrowsers - PUBLIC SUBS and FUNCTIONS - DIAGNOSTIC FUNCTIONS]"
    ''' <summary>
    ''' Writes nothing unless tracing is on. Each browser dumps itself one indent level deeper under
    ''' a 1-based label. For example, with two browsers the output is "Total Browsers: 2" followed
    ''' by "Browser (1): " and "Browser (2): ", all between two "&lt;&gt;" dividers.
    ''' </summary>
    Public Sub DiagnosticDump_Browsers(ByRef objMethodBase As System.Reflection.MethodBase, _
                                       ByVal strIntroDescriptionLine As String, _
                                      Optional ByVal intIndentLev As Integer = 0, _
                                      Optional ByVal venmColor As GalvoTra.genmTraceLineColor = GalvoTra.genmTraceLineColor.Black)

        Dim strMyName As String = ""

        On Error GoTo ErrorHandler
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                With mobjDiagnostics
                    .AddTraceDivider("<>", intIndentLev, _
                                    100, GalvoTra.genmTraceLineColor.Black)

                    'IntroLine
                    mobjDiagnostics.AddTraceItem(objMethodBase, strIntroDescriptionLine, _
                                                                intIndentLev, venmColor, _
                                                                False, GalvoTra.genmTraceLineColor.Black, True)

                    mobjDiagnostics.AddTraceItem(objMethodBase, "Total Browsers: " & Me.Count(), _
                                                                intIndentLev + 1, venmColor, _
                                                                False, GalvoTra.genmTraceLineColor.Black, True)

                    mobjDiagnostics.AddTraceItem(objMethodBase, "Using For Each Loop", _
                                                                intIndentLev + 1, venmColor, _
                                                                False, GalvoTra.genmTraceLineColor.Black, True)


                    ' The counter starts at 0 and is incremented before use, so the labels start
                    ' at 1.
                    Dim i As Integer = 0
                    For Each objTheBrowser As CBrowser In Me
                        i = i + 1

                        strMyName = "Browser (" & i & "): "
                        objTheBrowser.DiagnosticDump_Browser(objMethodBase, strMyName, intIndentLev + 1, venmColor)
                    Next 'objTheBrowser


                    .AddTraceDivider("<>", intIndentLev, _
                                    100, GalvoTra.genmTraceLineColor.Black)

                End With
            End If
        End If

ExitRoutine:
        On Error Resume Next
        Exit Sub


ErrorHandler:
        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDesc, 0)
            End If
        End If

        ' After an error the dump continues with the next statement, so a failing browser does not
        ' stop the others from being written.
        Resume Next
    End Sub
#End Region

#Region "CBrowsers - PUBLIC SUBS and FUNCTIONS - General/Common Functions"

    ''' <summary>
    ''' Returns the first browser whose HwndTopParentWindow equals hwndIEServer, or for which
    ''' IsChildOf reports hwndIEServer under that window. Returns Nothing when none matches.
    ''' hwndIEServer is passed ByRef but never written.
    ''' </summary>
    Public Function FindBrowser(ByRef hwndIEServer As IntPtr) As CBrowser
        'PURPOSE: To Locate/Find the CBrowser obj that Represents hwndIEServer

        'CPF: A CBrowser object

        Const cstrFunctionName As String = ""


        On Error GoTo ErrorHandler
        FindBrowser = Nothing

        For Each objTheBrowser As CBrowser In Me

            'Check the hWND
            If hwndIEServer = objTheBrowser.HwndTopParentWindow Or _
               mobjFTWin32.IsChildOf(hwndIEServer, objTheBrowser.HwndTopParentWindow) Then
                FindBrowser = objTheBrowser
                Exit For
            End If

        Next 'objTheBrowser


ExitRoutine:
        On Error Resume Next
        Exit Function


ErrorHandler:
        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDesc, 0)
            End If
        End If
        ' On error the function returns whatever was assigned so far, which is Nothing unless a
        ' match had been stored.
        Exit Function
    End Function
    ''' <summary>
    ''' A Nothing element returns Nothing without walking the collection. The first document found
    ''' across all browsers wins.
    ''' </summary>
    Public Function FindElementsParentDoc(ByRef objElem As IHTMLElement) As CHTMLDoc
        'PURPOSE: To Iterate thru All Browsers -> FInd the One with the passed elm
        'CPF: The CHTMLDoc object that holds the element

        Const cstrFunctionName As String = "FindElementsParentDoc"

        On Error GoTo ErrorHandler
        FindElementsParentDoc = Nothing

        If objElem Is Nothing Then
            'Leave
            GoTo ExitRoutine
        End If

        For Each objTheBrowser As CBrowser In Me
            For Each objTheHTMLDoc As CHTMLDoc In objTheBrowser.HTMLDocs
                With objTheHTMLDoc
                    ' A document matches when it is the same object as the element's document, or
                    ' when both documents' firstChild are the same object.
                    Dim blnIsMatch As Boolean = False
                    blnIsMatch = (CType(objElem.document, HTMLDocument) Is .HTMLDoc) OrElse _
                        (CType(objElem.document, HTMLDocument).firstChild Is .HTMLDoc.firstChild)
                    If blnIsMatch Then

                        FindElementsParentDoc = objTheHTMLDoc
                        'Leave
                        GoTo ExitRoutine
                    End If 'If CType(objElem.document, HTMLDocument).firstChild Is .HTMLDoc.firstChild Then
                End With
            Next 'objTheHTMLDoc
        Next 'objTheBrowser


ExitRoutine:
        On Error Resume Next
        Exit Function

ErrorHandler:
        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDesc, 0)
            End If
        End If
        Resume Next
    End Function
#End Region


#Region "CBrowsers - PUBLIC SUBS and FUNCTIONS - TabIndex Functions"

    ''' <summary>
    ''' Returns the first browser in collection order whose HwndMainIEFrame and IETabIndex both
    ''' match, or Nothing. Right after ClearBrowserIETabIndexesForIEFrameWindow, every browser of
    ''' that frame has IETabIndex 0. A call with index 0 then returns the first of them, and any
    ''' other index returns Nothing.
    ''' </summary>
    Public Function GetBrowserByIETabIndex(ByVal hwndIEFrame As IntPtr, ByVal intIETabIndex As Integer) As CBrowser
        'PURPOSE: Iterate thru each Existing CBrowser object =>
        '           Return the CBrowser object of the passed hwndIEFrame, intIETabIndex params

        'DEPENDENCIES: None Known


        On Error GoTo ErrorHandler
        GetBrowserByIETabIndex = Nothing

        'Iterate thru all the Existing Browsers
        For Each objTheBrowser As CBrowser In Me

            'Check if this Browser belongs to this hwndIEFrame
            If objTheBrowser.HwndMainIEFrame = hwndIEFrame Then
                'Check this Browser's Tab Index
                If objTheBrowser.IETabIndex = intIETabIndex Then
                    'Return this CBrowser Object
                    GetBrowserByIETabIndex = objTheBrowser
                    Exit For
                End If
            End If
        Next 'objTheBrowser

ExitRoutine:
        On Error Resume Next
        Exit Function

ErrorHandler:
        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDesc, 0)
            End If
        End If

        ' On error the result is whatever was assigned before the failure, which is Nothing unless
        ' a match was already set.
        GoTo ExitRoutine
    End Function
#End Region


#Region "CBrowsers - PUBLIC SUBS and FUNCTIONS - Currently Visible Tab Functions"
    ''' <summary>
    ''' This is a two-stage search. First it takes the first browser of this frame whose
    ''' HwndIEFrameTab is non-Zero and visible. If none qualifies, it falls back to
    ''' GetTopmostIETabsCBrowserObj. Returns Nothing when both stages fail.
    ''' </summary>
    Public Function GetCurrentlyVisibleBrowser(ByVal hwndIEFrame As IntPtr) As CBrowser
        'PURPOSE: Iterate thru all Browsers of hwndIEFrame -> Return the CBrowser object
        '           of the Currently Visible IE Tab


        Const cstrFunctionName As String = "IsBrowserVisible"


        On Error GoTo ErrorHandler
        GetCurrentlyVisibleBrowser = Nothing

        'Iterate thru all the Existing Browsers
        For Each objTheBrowser As CBrowser In Me
            'Check if this Browser belongs to this hwndIEFrame
            If objTheBrowser.HwndMainIEFrame = hwndIEFrame Then
                'Check if this CBrowser Belongs to a Visible Tab
                If objTheBrowser.HwndIEFrameTab <> System.IntPtr.Zero Then
                    ' Browsers whose HwndIEFrameTab is Zero are skipped by the check above. Only
                    ' their visibility decides this first stage.
                    If mobjFTWin32.IsWindowVisible(objTheBrowser.HwndIEFrameTab) Then
                        'Found It
                        GetCurrentlyVisibleBrowser = objTheBrowser

                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                ' Handles are traced with Hex and no prefix; for example, a handle
                                ' with value 4660 appears as "1234".
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                             "FOUND CBrowser with hwndFrameTab(" & Hex(objTheBrowser.HwndIEFrameTab.ToInt32) & _
                                                             ") for Currently Visible IE Tab of hwndIEFrame(" & Hex(hwndIEFrame.ToInt32) & _
                                                             ")", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True)
                            End If
                        End If
                        'Leave
                        GoTo ExitRoutine
                    End If
                End If
            End If
        Next 'objTheBrowser


        'Report if CBrowser not found through Normal HwndIEFrameTab Method
        If Not mobjDiagnostics Is Nothing Then
            ' This is reached only when no browser matched in the loop, since a match jumps
            ' straight to ExitRoutine.
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                             "Failed to find CBrowser based on 'Frame Tab' for Currently Visible IE Tab of -> hwndIEFrame(" & Hex(hwndIEFrame.ToInt32) & _
                                             ")", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True)
            End If
        End If


        'Try Getting the Top-Most of this IEs CBrowser objects using another method
        If GetCurrentlyVisibleBrowser Is Nothing Then
            ' The fallback result is returned as is, including Nothing.
            GetCurrentlyVisibleBrowser = Me.GetTopmostIETabsCBrowserObj(hwndIEFrame, False)


            'Success or Failure?
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    If Not GetCurrentlyVisibleBrowser Is Nothing Then
                        'Success
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                     "Successfully found CBrowser for Currently Visible IE Tab of -> hwndIEFrame(" & Hex(hwndIEFrame.ToInt32) & ")", _
                                                     0, 0, False, GalvoTra.genmTraceLineColor.Black, True)
                    Else
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                     "Failed to find CBrowser for Currently Visible IE Tab of -> hwndIEFrame(" & Hex(hwndIEFrame.ToInt32) & ")", _
                                                     0, 0, False, GalvoTra.genmTraceLineColor.Black, True)
                    End If 'If Not GetCurrentlyVisibleBrowser Is Nothing Then
                End If
            End If 'If Not mobjDiagnostics Is Nothing Then
        End If 'If GetCurrentlyVisibleBrowser Is Nothing Then


ExitRoutine:
        On Error Resume Next
        Exit Function

ErrorHandler:
        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDesc, 0)
            End If
        End If
        ' On error the result stays Nothing unless a browser had already been assigned before the
        ' failure.
        GoTo ExitRoutine
    End Function

    ''' <summary>
    ''' Returns "" when no visible browser is found or when an error occurs before the URL is read.
    ''' Otherwise it returns MainHTMLDoc.url of the browser chosen by GetCurrentlyVisibleBrowser.
    ''' </summary>
    Public Function GetCurrentlyVisibleBrowsersURL(ByVal hwndIEFrame As IntPtr) As String
        'PURPOSE: Iterate thru all Browsers for the IE Frame ->Find the Visible One -> Get Its visible URL


        Const cstrFunctionName As String = "IsBrowserVisible"


        On Error GoTo ErrorHandler
        GetCurrentlyVisibleBrowsersURL = ""

        'Get the currently visible CBrowser for this IE Frame
        Dim objTheBrowser As CBrowser
        objTheBrowser = Me.GetCurrentlyVisibleBrowser(hwndIEFrame)
        If Not objTheBrowser Is Nothing Then
            'Return the visible URL
            GetCurrentlyVisibleBrowsersURL = objTheBrowser.HTMLDocs.MainHTMLDoc.url
        End If

ExitRoutine:
        On Error Resume Next
        ' Drops the local reference on every exit path.
        objTheBrowser = Nothing
        Exit Function

ErrorHandler:
        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDesc, 0)
            End If
        End If
        GoTo ExitRoutine
    End Function
    Public Function GetCurrentlyVisibleFrameTab(ByVal hwndIEFrame As IntPtr, _
                                                ByRef hwndFrameTab As IntPtr, _
                                                ByRef hwndIEServer As IntPtr _
                                               ) As Boolean
        'PURPOSE: Get the Currently Visible Frame Tab of the passed hwndIEFrame ->
        '   Return the hwndIEFrameTab of that Currently Visible Frame Tab
        'Expects: A hwndIEFrame
        'Returns: The hwndIEFrameTab that is visible for the Passed hwnd


        'Checks both Tabbed Explorers with/without the Tabs visible
        Const cstrFunctionName As String = "GetCurrentlyVisibleFrameTab"

        'Method Vars
        Dim hwndChild As IntPtr
        Dim hwndGen1 As IntPtr
        Dim hwndGen2 As IntPtr

        On Error GoTo ErrorHandler

        'Initialize Function
        GetCurrentlyVisibleFrameTab = False

        'Initialize ByRef Params
        hwndFrameTab = System.IntPtr.Zero
        ' Both ByRef outputs are reset before any check, so every early exit, including a Zero
        ' hwndIEFrame, returns them as Zero.
        hwndIEServer = System.IntPtr.Zero

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn() Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod)
            End If
        End If

        'Initial Check on hwndIEFrame
        If hwndIEFrame = System.IntPtr.Zero Then
            'Leave
            GoTo ExitRoutine
        End If

        'PART 1: Get the FrameTab for this IE Frame (hWndChild1)
        hwndChild = FindWindowEx(hwndIEFrame, System.IntPtr.Zero, "Frame Tab", vbNullString)
        ' Frame Tab children are visited in order by passing the previous one as the child-after
        ' argument. The loop ends when FindWindowEx returns Zero or a visible Frame Tab is found.
        Do While hwndChild <> System.IntPtr.Zero

            'Write Trace
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                 "Found Child 'Frame Tab' Window (" & Hex(hwndChild.ToInt32).ToString & _
                                                 ") of 'IEFrame' Window (" & Hex(hwndIEFrame.ToInt32).ToString & _
                                                 ")", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True)
                End If
            End If

            'Check if this Frame Tab is Visible
            If (mobjFTWin32.IsWindowVisible(hwndChild)) Then
                'Save this FrameTab for Use in the Rest of the Methods Code
                hwndFrameTab = hwndChild

                'IT IS VISIBLE
                GetCurrentlyVisibleFrameTab = True
                'Write Trace
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                     "'Frame Tab' Window (" & Hex(hwndChild.ToInt32).ToString & _
                                                     ") is VISIBLE", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True)
                    End If
                End If

                'PART 2: Get the TabWindowClass Window of the visible FrameTab
                hwndGen1 = FindWindowEx(hwndFrameTab, System.IntPtr.Zero, "TabWindowClass", vbNullString)
                ' The function has already been set to True and hwndFrameTab is set. If
                ' TabWindowClass, Shell DocObject View or Internet Explorer_Server is missing
                ' below this point, it still returns True with hwndIEServer left at Zero. Callers
                ' must check hwndIEServer separately. Only the first visible Frame Tab is
                ' examined, because the Exit Do below ends the loop either way.
                If hwndGen1 <> System.IntPtr.Zero Then
                    'Write Trace
                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                        "Found Child 'TabWindowClass' Window (" & Hex(hwndGen1.ToInt32).ToString & _
                                                        ") of 'Frame Tab' Window (" & Hex(hwndFrameTab.ToInt32).ToString & _
                                                        ")", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True)
                        End If
                    End If

                    'Find the Shell DocObject View Window
                    hwndGen2 = FindWindowEx(hwndGen1, System.IntPtr.Zero, "Shell DocObject View", vbNullString)

                    If hwndGen2 <> System.IntPtr.Zero Then
                        'Write Trace
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                            "Found Child 'Shell DocObject View' Window (" & Hex(hwndGen2.ToInt32).ToString & _
                                                            ") of 'TabWindowClass' Window (" & Hex(hwndGen1.ToInt32).ToString & _
                                                            ")", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True)
                            End If
                        End If

                        'Gen2 is the Shell DocObject View
                        'Find the IEServer Control Window
                        hwndChild = FindWindowEx(hwndGen2, System.IntPtr.Zero, "Internet Explorer_Server", vbNullString)
                        If hwndChild <> System.IntPtr.Zero Then
                            hwndIEServer = hwndChild
                            'Write Trace
                            If Not mobjDiagnostics Is Nothing Then
                                If mobjDiagnostics.IsTraceOn Then
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                "Found Child 'Internet Explorer_Server' Window (" & Hex(hwndIEServer.ToInt32).ToString & _
                                                                ") of 'Shell DocObject View' Window (" & Hex(hwndGen2.ToInt32).ToString & _
                                                                ")", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True)
                                End If
                            End If 'If Not mobjDiagnostics Is Nothing Then

                        Else
                            'Could Not Find the Child Window 'Internet Explorer_Server'
                            'Write Trace
                            If Not mobjDiagnostics Is Nothing Then
                                If mobjDiagnostics.IsTraceOn Then
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                "Could NOT find Child 'Internet Explorer_Server' Window of 'Shell DocObject View' Window (" & Hex(hwndGen2.ToInt32).ToString & ")", _
                                                                 0, 0, False, GalvoTra.genmTraceLineColor.Black, True)
                                End If
                            End If 'If Not mobjDiagnostics Is Nothing Then
                        End If  'If hwndChild <> 0 - InternetExplorerServer Window
                    Else
                        'Could Not Find the Child Window 'Shell DocObject View'
                        'Write Trace
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                            "Could NOT find Child 'Shell DocObject View' Window of 'TabWindowClass' Window (" & Hex(hwndGen1.ToInt32).ToString & ")", _
                                                             0, 0, False, GalvoTra.genmTraceLineColor.Black, True)
                            End If
                        End If 'If Not mobjDiagnostics Is Nothing Then

                    End If 'If hwndGen2 <> 0 - ShellDocObjectView Window
                Else
                    'Could Not Find the Child Window 'TabWindowClass'
                    'Write Trace
                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                         "Could NOT find Child 'TabWindowClass' Window of 'Frame Tab' Window (" & Hex(hwndFrameTab.ToInt32).ToString & ")", _
                                                          0, 0, False, GalvoTra.genmTraceLineColor.Black, True)
                        End If
                    End If 'If Not mobjDiagnostics Is Nothing Then

                End If 'If hwndGen1 <> 0 - TabWindowClass Window

                'The Visible Frame Tab was Found -> Leave the Loop
                Exit Do

                'IT's INVISIBLE
            Else 'IF VISIBLE
                'Write Trace
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                     "'Frame Tab' Window (" & Hex(hwndChild.ToInt32).ToString & _
                                                     ") is INvisible", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True)
                    End If
                End If

            End If 'If Visible or Invisible Frame Tab

            'Get the Next Child Window
            hwndChild = FindWindowEx(hwndIEFrame, hwndChild, "Frame Tab", vbNullString)


        Loop 'Do While hwndChild <> 0

' This exit trace runs on every path, including the Zero-frame exit, so it always pairs with the
' enter trace written above.
ExitRoutine:
        On Error Resume Next
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)
            End If
        End If
        Exit Function


ErrorHandler:
        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDesc, 0)
            End If
        End If
        ' After an error the function resumes at the next statement. The return value and the
        ' ByRef handles then reflect whatever had been set up to that point.
        Resume Next
    End Function

#End Region


#Region "CBrowsers - PUBLIC SUBS and FUNCTIONS - HTML Doc's Parent CBrowser Functions"
    ''' <summary>
    ''' Returns the first browser whose ContainsDoc accepts objHTMLDoc.HTMLDoc, or Nothing if none
    ''' does.
    ''' </summary>
    Public Function GetDocsParentBrowser(ByRef objHTMLDoc As CHTMLDoc) As CBrowser
        'PURPOSE: Iterate thru all the Existing Browsers -> Located the Existing Doc ->
        '           Return the Existing CBrowser Object that Holds the objHTMLDoc Object
        'Expects: The objHTMLDoc Object to Check


        On Error GoTo ErrorHandler
        GetDocsParentBrowser = Nothing

        For Each objTheBrowser As CBrowser In Me
            If objTheBrowser.ContainsDoc(objHTMLDoc.HTMLDoc) Then
                GetDocsParentBrowser = objTheBrowser
                Exit For
            End If
        Next 'objTheBrowser


ExitRoutine:
        On Error Resume Next
        Exit Function

ErrorHandler:
        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDesc, 0)
            End If
        End If
        Resume Next
    End Function
    ''' <summary>
    ''' Returns HwndIEServer of the first browser whose ContainsDoc accepts the document, or
    ''' IntPtr.Zero if none does.
    ''' </summary>
    Public Function GetDocsIEControlHwnd(ByRef objHTMLDoc As CHTMLDoc) As IntPtr
        'PURPOSE: Iterate thru all the Existing Browsers -> Located the Existing Doc ->
        '           Return the hWnd of the CBrowser Object that Holds the objHTMLDoc Object
        'Expects: The objHTMLDoc Object to Check


        On Error GoTo ErrorHandler
        GetDocsIEControlHwnd = System.IntPtr.Zero

        For Each objTheBrowser As CBrowser In Me
            If objTheBrowser.ContainsDoc(objHTMLDoc.HTMLDoc) Then
                GetDocsIEControlHwnd = objTheBrowser.HwndIEServer
                Exit For
            End If
        Next 'objTheBrowser


ExitRoutine:
        On Error Resume Next
        Exit Function

ErrorHandler:
        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDesc, 0)
            End If
        End If
        Resume Next
    End Function
#End Region


#Region "CBrowsers - PUBLIC SUBS and FUNCTIONS - Homeless Functions"
    ''' <summary>
    ''' The frame filter runs before the WebBrowser comparison. A CBrowser from a different IEFrame
    ''' is never returned, even if its WebBrowser would compare equal.
    ''' </summary>
    Public Function GetExistingBrowserByIEServerHandle(ByVal hwndIEFrame As IntPtr, _
                                                   ByVal hwndIEServer As IntPtr _
                                                  ) As CBrowser

        'PURPOSE: Iterate thru all Existing Browser ->
        '           Return the CBrowser Object of the passed hwndIEFrame/hwndIEServer


        Const cstrFunctionName As String = ""
        Dim objTheIEServerSHWebBrowser As SHDocVw.WebBrowser

        On Error GoTo ErrorHandler
        GetExistingBrowserByIEServerHandle = Nothing

        'Initial Check on hwndIEServer
        If hwndIEServer = System.IntPtr.Zero Then
            'Write Trace
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "hwndIEServer = IntPtr.Zero -> Abort! -> Return Nothing", 0, 0, _
                                                    False, GalvoTra.genmTraceLineColor.Black, True)
                End If
            End If
            GoTo ExitRoutine
        End If

        'Get the Real Non-Object Pointer WebBrowser Object Associated with hwndIEServer
        If mobjFTBrowserIE.GetSHDocVwBrowserFromHandle(hwndIEServer, Nothing, objTheIEServerSHWebBrowser, Nothing, Nothing) Then
            'Write Trace
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Successfully found WebBrowser object associated with hwndIEServer(" & Hex(hwndIEServer.ToInt32()) & ")", 0, 0, _
                                                                    False, GalvoTra.genmTraceLineColor.Black, True)
                End If
            End If

            For Each objTheBrowser As CBrowser In Me
                'Iterate thru all Existing Browser Objects
                '           Find hwndIEServer's CBrowser Object

                'If WebBrowser object that is associated with hwndIEServer is in the
                '   CBrowser objects WebBrowser Object, then we have found our CBrowser
                '   object of hwndIEServer

                'But first check that the CBrowser object is for hwndIEFrame
                If objTheBrowser.HwndMainIEFrame = hwndIEFrame Then
                    If IsSameWebBrowser(objTheBrowser, objTheIEServerSHWebBrowser) Then
                        GetExistingBrowserByIEServerHandle = objTheBrowser

                        'Write Trace
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "FOUND CBrowser object with SAME WebBrowser object as hwndIEServer(" & Hex(hwndIEServer.ToInt32()) & ")", 0, 0, _
                                                        False, GalvoTra.genmTraceLineColor.Black, True)
                            End If
                        End If

                        'Leave
                        GoTo ExitRoutine
                    End If 'If IsSameWebBrowser(objTheBrowser, objTheIEServerSHWebBrowser) Then
                End If 'If objTheBrowser.HwndMainIEFrame = hwndIEFrame Then
            Next 'objTheBrowser

            'Write Trace
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Failed to find CBrowser object with SAME WebBrowser object as hwndIEServer(" & Hex(hwndIEServer.ToInt32()) & ")", 0, 0, _
                                                    False, GalvoTra.genmTraceLineColor.Black, True)
                End If
            End If
        Else
            'Write Trace
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Failed to find WebBrowser object associated with hwndIEServer(" & Hex(hwndIEServer.ToInt32()) & ")", 0, 0, _
                                                    False, GalvoTra.genmTraceLineColor.Black, True)
                End If
            End If
        End If 'If mobjFTBrowserIE.GetSHDocVwBrowserFromHandle(...) Then


ExitRoutine:
        On Error Resume Next
        ' Releases the local WebBrowser reference on every exit path, including after an error.
        objTheIEServerSHWebBrowser = Nothing
        Exit Function


ErrorHandler:
        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDesc, 0)
            End If
        End If
        GoTo ExitRoutine
    End Function
#End Region

#End Region

End Class
