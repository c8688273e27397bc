Option Strict Off
Option Explicit On

Imports EvlaRo
Imports FTWin32
Imports GalvoTra
Imports FTCollection
Imports JalriRel

<ComClass()>
Partial Public Class CTargetBrowserHelper

#Region "Class Level (Member) Variables"

    ''' <summary>
    ''' Diagnostics may stay Nothing, because every trace call checks it first. FTWin32Helper must
    ''' be assigned before ElemCaptionMatchesString is used, because it is called there without a
    ''' check.
    ''' </summary>
    Private mobjDiagnostics As CDiag
    Private mobjSessionSettings As CSessionSettings
    Private mobjRunSettings As CRunSettings
    Private mobjFTWin32 As CWin32Helper
#End Region

    'A creatable COM class must have a Public Sub New() with no parameters
    Public Sub New()
        MyBase.New()
    End Sub

#Region "Class Level Access (Friend) Property Procedures"
    Public Property Diagnostics() As CDiag
        Get
            Diagnostics = mobjDiagnostics
        End Get
        Set(ByVal Value As CDiag)
            mobjDiagnostics = Value
        End Set
    End Property

    Public Property FTWin32Helper() As CWin32Helper
        Get
            FTWin32Helper = mobjFTWin32
        End Get
        Set(ByVal Value As CWin32Helper)
            mobjFTWin32 = Value
        End Set
    End Property


    Public Property RunSettings() As CRunSettings
        Get
            RunSettings = mobjRunSettings
        End Get
        Set(ByVal Value As CRunSettings)
            mobjRunSettings = Value
        End Set
    End Property

    Public Property SessionSettings() As CSessionSettings
        Get
            SessionSettings = mobjSessionSettings
        End Get
        Set(ByVal Value As CSessionSettings)
            mobjSessionSettings = Value
        End Set
    End Property

#End Region

#Region " Public Functions / Subs (Callable by Other Applications) - Utility Functions "

    ''' <summary>
    ''' Writes several trace lines for one document at intIndentLev: domain, cached and current
    ''' frame name, and nameProp. It then writes url, frames and parentWindow.name one level deeper,
    ''' and each frame name two levels deeper.
    ''' </summary>
    Public Sub AddHTMLDocTraceItem(ByRef objMethodBase As System.Reflection.MethodBase, ByVal strLeadDetail As String, ByRef objHTMLDoc As mshtml.HTMLDocument, Optional ByVal strCachedDocFrameName As String = "", Optional ByVal intIndentLev As Integer = 0, Optional ByVal venmColor As genmTraceLineColor = genmTraceLineColor.NoColor)

        Dim strTraceDetail As String
        Dim strError As String
        Dim intErrNum As Integer
        Dim strErrDesc As String

        On Error GoTo PROC_ERR

        ' Returning early when tracing is off keeps this method from reading any document
        ' property, including frames and parentWindow.
        If mobjDiagnostics Is Nothing OrElse (Not mobjDiagnostics.IsTraceOn) Then
            'DO NOT Add Trace Info...
            Exit Sub
        End If

        strTraceDetail = strLeadDetail

        'Display Document Domain
        strError = " -> Domain[" & objHTMLDoc.domain & "]; "
        strTraceDetail = strTraceDetail & strError

        'Display cached Document Frame Name
        strError = "Cached FrameName[" & strCachedDocFrameName & "]; "
        strTraceDetail = strTraceDetail & strError

        'Display current Document Frame Name
        strError = "FrameName[" & GetFrameName(objHTMLDoc) & "]; "
        strTraceDetail = strTraceDetail & strError

        'Display current Document Name Property
        strError = "NameProp[" & objHTMLDoc.nameProp & "]; "
        strTraceDetail = strTraceDetail & strError

        'Add the above details to the TraceItemCollection()...
        mobjDiagnostics.AddTraceItem(objMethodBase, strTraceDetail, intIndentLev, venmColor, False, genmTraceLineColor.NoColor, True, False)

        ' Reading url can raise an error. The inline Resume Next turns that error into an
        ' "INaccessible" trace line instead of sending it to PROC_ERR.
        On Error Resume Next
        strError = objHTMLDoc.url
        If Err.Number <> 0 Then
            intErrNum = Err.Number
            strErrDesc = Err.Description
            'Add its url cannot be accessed error to the TraceItemCollection()...
            mobjDiagnostics.AddTraceItem(objMethodBase, " -> URL Property is INaccessible -> Error " & intErrNum & ": '" & strErrDesc & "'", intIndentLev + 1, venmColor, False, genmTraceLineColor.NoColor, True, False)
            ' Clearing the error keeps it from being read as a failure of the frames.length read
            ' below.
            Err.Clear()
        Else
            'Add its url to the TraceItemCollection()...
            If Len(strError) > 230 Then
                ' Only the first 230 characters are logged; a 300-character url is logged as its
                ' first 230 characters.
                strTraceDetail = " -> Truncated URL[" & Left(strError, 230) & "]"
            Else
                strTraceDetail = " -> Full URL[" & strError & "]"
            End If
            mobjDiagnostics.AddTraceItem(objMethodBase, strTraceDetail, intIndentLev + 1, venmColor, False, genmTraceLineColor.NoColor, True, False)
        End If
        On Error GoTo PROC_ERR

        On Error Resume Next
        Dim intFramesLength As Integer
        ' If frames.length cannot be read, the count line and the per-frame lines are both
        ' skipped.
        intFramesLength = objHTMLDoc.frames.length
        If Err.Number() = 0 Then

            'Add its child frames to the TraceItemCollection()...
            strTraceDetail = " -> Frames.Length = " & intFramesLength
            mobjDiagnostics.AddTraceItem(objMethodBase, strTraceDetail, intIndentLev + 1, venmColor, False, genmTraceLineColor.NoColor, True, False)

            For iFrame As Integer = 0 To intFramesLength - 1
                strTraceDetail = " -> Frame(" & iFrame & ")  = [" & _
                                 GetFrameName(objHTMLDoc.frames, iFrame) & "]"
                mobjDiagnostics.AddTraceItem(objMethodBase, strTraceDetail, intIndentLev + 2, venmColor, False, genmTraceLineColor.NoColor, True, False)
            Next
        End If
        On Error GoTo PROC_ERR

        'Access objHTMLDoc.parentWindow.name which gives the frame's NAME
        On Error Resume Next
        ' strTraceDetail briefly holds the raw frame name here; it is then wrapped into the
        ' message line below.
        strTraceDetail = objHTMLDoc.parentWindow.name
        If Err.Number <> 0 Then
            intErrNum = Err.Number
            strErrDesc = Err.Description

            'Add its name cannot be accessed error to the TraceItemCollection()...
            mobjDiagnostics.AddTraceItem(objMethodBase, " -> objHTMLDoc.parentWindow.name is INaccessible -> Error " & intErrNum & ": '" & strErrDesc & "'", intIndentLev + 1, venmColor, False, genmTraceLineColor.NoColor, True, False)
        Else
            'Successfully returned .Name value above
            If objHTMLDoc.parentWindow.name Is Nothing Then
                strTraceDetail = " -> objHTMLDoc.parentWindow.name (FrameName) IS Nothing -> Returned Value = [" & strTraceDetail & "]"
            Else
                strTraceDetail = " -> objHTMLDoc.parentWindow.name (FrameName) = [" & strTraceDetail & "]"
            End If
            mobjDiagnostics.AddTraceItem(objMethodBase, strTraceDetail, intIndentLev + 1, venmColor, False, genmTraceLineColor.NoColor, True, False)
        End If
        On Error GoTo PROC_ERR

PROC_EXIT:
        On Error Resume Next
        Exit Sub

PROC_ERR:
        Dim intErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description

        ' Errors here are not traced. Execution continues at the statement after the failing one,
        ' so one unreadable document property never stops the remaining trace lines. A Nothing
        ' objHTMLDoc therefore produces partial output, not an exception.
        Resume Next
    End Sub

    Public Function AdjustURL(ByVal strURL As String) As String

        'Adjusts URL Address
        '   * Removes any possible data following a "?"
        '   * Removes any numeric port number following the server name
        '   * Replaces any spaces (" ") with "%20"...
        '
        'Returns adjusted strURL

        Dim strUpdatedURL As String
        Dim intPosQuestionMark As Integer
        Dim intPosParameterStart As Integer
        Dim intPosColon As Integer
        Dim intPosParameterEnd As Integer
        Dim strParameter As String

        On Error GoTo PROC_ERR

        'Initialize variables...
        AdjustURL = strURL
        strUpdatedURL = strURL

        'Check if strURL contains a "?" designating the beginning of a parameter...If so, remove it...
        intPosQuestionMark = InStr(1, strUpdatedURL, "?", CompareMethod.Text) '1-based position where "?" is found (0 if not found).
        ' The query is cut before the colon scan, so a colon inside a query value, as in
        ' "p.htm?t=10:30", is never taken for a port.
        If intPosQuestionMark > 0 Then strUpdatedURL = Left(strUpdatedURL, intPosQuestionMark - 1)

        'Determine the starting position of the server name
        '   * If no "://" exists, start at 1...
        intPosParameterStart = InStr(1, strUpdatedURL, "://", CompareMethod.Text)
        If intPosParameterStart > 0 Then
            ' Adding 3 starts the scan just past "://", so the scheme's own colon in "http:" is
            ' never treated as a port separator. Without "://" the scan starts at 1, so
            ' "localhost:80/x" still loses ":80".
            intPosParameterStart = intPosParameterStart + 3
        Else
            intPosParameterStart = 1
        End If

        'Locates each ":" to the right of the servername
        '   * Deletes the ":" and all characters between the ":" and the next "/" (if any)
        '     when those characters are numeric (a port number)
        '   * If no "/" exists, the characters between the ":" and the end of the string are used
        '     This is generally for "localhost" calls, which may include ":5537" to start up an instance
        '     of IIS for source browser calls...
        '   * Non-numeric characters are kept, and the search continues one position
        '     to the right of the ":"
        intPosColon = 1
        Do While intPosColon > 0
            'Find starting position of ":", if any exist...
            intPosColon = InStr(intPosParameterStart, strUpdatedURL, ":", CompareMethod.Text)
            If intPosColon > 0 Then
                'Find ending position of "/", if any exist...if none are found, grab the rest of the string...
                intPosParameterEnd = InStr(intPosColon + 1, strUpdatedURL, "/", CompareMethod.Text)

                If (intPosParameterEnd > 0) Then
                    If (intPosParameterEnd = intPosColon + 1) Then
                        ' A colon directly followed by "/" gives an empty segment. IsNumeric("")
                        ' is False, so such a colon is kept and skipped.
                        strParameter = ""
                    Else
                        strParameter = Mid(strUpdatedURL, intPosColon + 1, intPosParameterEnd - (intPosColon + 1))
                    End If
                Else
                    strParameter = Mid(strUpdatedURL, intPosColon + 1, Len(strUpdatedURL) - intPosColon)
                    ' With no "/" left, the segment runs to the end of the string. Setting the end
                    ' to Len + 1 makes the Mid on the removal line return "", so "localhost:5537"
                    ' becomes "localhost".
                    intPosParameterEnd = Len(strUpdatedURL) + 1
                End If
                'Remove all of the characters between the ":" and the next "/" (if any)
                '   * or remove all of the characters up to the end of the string...
                '   * if there are only numeric characters between the same...
                If IsNumeric(strParameter) Then
                    ' The scan is not limited to the host: any ":digits" segment followed by "/"
                    ' or the string end is removed wherever it appears to the right of the start
                    ' position.
                    strUpdatedURL = Left(strUpdatedURL, intPosColon - 1) & _
                                    Mid(strUpdatedURL, intPosParameterEnd)
                Else 'NOT isNumeric(strParameter)
                    '   * DO NOT remove any characters between the ":" and "/", since
                    '   * there IS a Valid character (non-numeric).
                    '   * Continue one position to the right of the ":"...
                    intPosParameterStart = intPosColon + 1
                End If
            End If
        Loop

        'Now replace any spaces in the adjusted string with "%20"
        strUpdatedURL = Replace(strUpdatedURL, " ", "%20", , , CompareMethod.Text)
        ' Spaces are encoded only after the port scan, so "%20" never takes part in the colon or
        ' "/" searches.
        AdjustURL = strUpdatedURL

PROC_EXIT:
        On Error Resume Next
        Exit Function

PROC_ERR:
        Dim intErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description
        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error " & intErrorNumber & ": '" & strErrorDescription, 0, 0, False, genmTraceLineColor.NoColor, True, False)
        Resume Next
    End Function

    ''' <summary>
    ''' The walk starts at objParentElem's first child, so passing the same element for both
    ''' arguments returns False. Only element nodes (nodeType 1) are compared or descended into. The
    ''' search is depth-first and stops at the first match.
    ''' </summary>
    Public Function ContainsElem(ByVal objParentElem As mshtml.IHTMLElement, ByVal objChildElem As mshtml.IHTMLElement) As Boolean

        'Accepts 2 objects, objChildElem and objParentElem
        '
        'ContainsElem returns a boolean denoting whether objChildElem
        'is a sub-node of objParentElem
        'EVEN if it is not the immediate child...

        Dim objHTMLDOMNode_nextSib As mshtml.IHTMLDOMNode
        Dim objHTMLDOMNodeParent As mshtml.IHTMLDOMNode
        Dim objHTMLElemChild As mshtml.IHTMLElement

        On Error GoTo PROC_ERR

        'Initialize Variables
        ContainsElem = False
        objHTMLDOMNode_nextSib = Nothing
        objHTMLDOMNodeParent = Nothing
        objHTMLElemChild = Nothing

        'Verify that passed objChildElem and objParentElem aren't NULL
        If objParentElem Is Nothing Or objChildElem Is Nothing Then Exit Function

        objHTMLDOMNodeParent = CType(objParentElem, mshtml.IHTMLDOMNode)
        objHTMLDOMNode_nextSib = objHTMLDOMNodeParent.firstChild

        'Loop through collection looking for any collection item, including
        'items that are sub-children to any item...
        Do While Not objHTMLDOMNode_nextSib Is Nothing
            If objHTMLDOMNode_nextSib.nodeType = 1 Then
                objHTMLElemChild = CType(objHTMLDOMNode_nextSib, mshtml.IHTMLElement)
                If objHTMLElemChild Is objChildElem Then
                    ContainsElem = True
                    Exit Do
                End If
                ' Written with arguments, ContainsElem here is a recursive call; written without
                ' arguments, it is the return value. The result of each subtree is copied into the
                ' return value and ends the loop when True.
                If Not objHTMLDOMNode_nextSib.firstChild() Is Nothing Then

                    'Recurse this method to analyze children of objHTMLChild...
                    ContainsElem = ContainsElem(CType(objHTMLDOMNode_nextSib, mshtml.IHTMLElement), objChildElem)

                    If ContainsElem Then Exit Do
                End If
            End If
            objHTMLDOMNode_nextSib = objHTMLDOMNode_nextSib.nextSibling
        Loop

PROC_EXIT:
        On Error Resume Next
        'Reset Object
        objHTMLDOMNode_nextSib = Nothing
        objHTMLDOMNodeParent = Nothing
        objHTMLElemChild = Nothing
        Exit Function

PROC_ERR:
        Dim intErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description
        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error " & intErrorNumber & ": '" & strErrorDescription, 0, 0, False, genmTraceLineColor.NoColor, True, False)
        Resume Next
    End Function

    Public Function ConvertSpecialHTMLCharsToText(ByVal strHTML As String) As String

        'Returns the passed HTML with any "Special HTML Character Codes"
        'i.e., the beginning "&xxx" AND terminating ";", converted to their system defined
        'text characters.
        '
        Dim strHTMLUpdate As String
        Dim strCharCode As String
        Dim strTextChar As String

        Dim intPosAmpSymbol As Integer
        Dim intPosSemiColonChar As Integer

        On Error GoTo PROC_ERR

        'Initialize variables...
        ConvertSpecialHTMLCharsToText = ""
        strCharCode = String.Empty
        strTextChar = ""

        'Return the strHTML passed in...
        ConvertSpecialHTMLCharsToText = strHTML

        'Tranfer strHTML to strHTMLUpdate (in our case, no changes will
        'be made to them unless the "&xxx;" is converted..
        strHTMLUpdate = strHTML

        'Look if the strHTML String has any INSTANCES of a "Special
        'HTML Character Code"
        intPosAmpSymbol = InStr(1, strHTMLUpdate, "&", CompareMethod.Binary)

        ' The next search starts one position past where the replacement was inserted, so a
        ' one-character replacement, even an "&", is never decoded a second time.
        Do While intPosAmpSymbol > 0

            'Locates the ";" which terminates all special HTML Characters
            intPosSemiColonChar = InStr(intPosAmpSymbol + 1, strHTMLUpdate, ";", CompareMethod.Binary)

            ' The code is all the text between this "&" and the first ";" after it. An unrelated
            ' "&", as in "a & b; x", yields " b". The text is replaced only when
            ' IsSpecialHTMLCharCode accepts the code; otherwise it is left as is.
            If intPosSemiColonChar > 0 Then

                'Obtains the "xxx" Character Code
                strCharCode = Mid(strHTMLUpdate, intPosAmpSymbol + 1, intPosSemiColonChar - intPosAmpSymbol - 1)

                'Obtains the associated Text Character associated with the
                'passed Code (if any exists)
                If IsSpecialHTMLCharCode(strCharCode, strTextChar) Then
                    'Here, "&" + "xxx" + ";" will be replace by the new,
                    'associated Text Character
                    strHTMLUpdate = Left(strHTMLUpdate, intPosAmpSymbol - 1) & strTextChar & Mid(strHTMLUpdate, intPosSemiColonChar + 1)
                End If

                'Searches for the next "&" starting one position to the right
                'of the current "Ampersand" position...
                intPosAmpSymbol = InStr(intPosAmpSymbol + 1, strHTMLUpdate, "&", CompareMethod.Binary)
            Else
                ' If no ";" follows this "&", none follows any later "&" either, so stopping here
                ' leaves nothing undecoded.
                Exit Do
            End If
        Loop

        'Return the strHTML Update (if any changes exist),
        'else return the original...
        ConvertSpecialHTMLCharsToText = strHTMLUpdate

PROC_EXIT:
        Exit Function

PROC_ERR:
        Dim intErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description
        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error " & intErrorNumber & ": '" & strErrorDescription, 0, 0, False, genmTraceLineColor.NoColor, True, False)
        Resume Next
    End Function

    ''' <summary>
    ''' The element's own caption is tested first. With blnSearchChildElems, each element child is
    ''' then tested the same way, passing the flag on, so the whole subtree is searched depth-first
    ''' and the first match returns True.
    ''' </summary>
    Public Function ElemCaptionMatchesString(ByVal objHTMLElem As mshtml.IHTMLElement, _
                                             ByVal blnSearchChildElems As Boolean, _
                                             ByVal strMatch As String, _
                                             ByVal blnIgnoreBegAndEndSpaces As Boolean, _
                                             ByVal blnIgnoreCase As Boolean, _
                                             ByVal blnAllowPartialMatch As Boolean, _
                                             ByVal blnAllowWildcards As Boolean) _
                                           As Boolean

        'Accepts HTMLElem, strMatch, blnIgnoreBegAndEndSpaces, blnIgnoreCase, blnAllowPartialMatch
        '
        'ElemCaptionMatchesString returns a boolean denoting whether the Caption of <objHTMLElem>
        'matches <strMatch>.  Various tests, <blnIgnoreBegAndEndSpaces>, <blnIgnoreCase>, and
        '<blnAllowPartialMatch> are supported...by calling IsStringMatch in Win32 utilties...

        Dim strElemCaption As String
        Dim objHTMLDOMNode_child As mshtml.IHTMLDOMNode
        Dim objHTMLElemChild As mshtml.IHTMLElement

        On Error GoTo PROC_ERR

        'Initialize Variables
        ElemCaptionMatchesString = False
        strElemCaption = ""
        objHTMLDOMNode_child = Nothing
        objHTMLElemChild = Nothing

        'Verify that passed objHTMLElem isn't NULL
        If objHTMLElem Is Nothing Then Exit Function

        'Get the caption for objHTMLElem.
        strElemCaption = GetElemCaption(objHTMLElem)

        'Check if the caption matches String passed...
        If mobjFTWin32.IsStringMatch(strElemCaption, strMatch, _
                    blnIgnoreBegAndEndSpaces, blnIgnoreCase, _
                    blnAllowPartialMatch, blnAllowWildcards) Then Return True

        'Test if any of the Children have a matching Caption
        If blnSearchChildElems Then

            objHTMLDOMNode_child = CType(objHTMLElem, mshtml.IHTMLDOMNode)

            objHTMLDOMNode_child = objHTMLDOMNode_child.firstChild
            Do While Not objHTMLDOMNode_child Is Nothing
                Select Case objHTMLDOMNode_child.nodeType
                    ' Only element nodes are tested; text and comment children are not matched on
                    ' their own.
                    Case 1
                        objHTMLElemChild = CType(objHTMLDOMNode_child, mshtml.IHTMLElement)

                        'See if objHTMLElemChild matches strMatch
                        'for any of the desired states (begin/end spaces
                        'case, etc.).  
                        '
                        'Assign the recursion back to itself to the Returned boolean value
                        ElemCaptionMatchesString = ElemCaptionMatchesString(objHTMLElemChild, blnSearchChildElems, strMatch, _
                                                               blnIgnoreBegAndEndSpaces, blnIgnoreCase, _
                                                               blnAllowPartialMatch, blnAllowWildcards)

                        'If objHTMLElemChild matches the desired caption state,
                        'kick out...
                        If ElemCaptionMatchesString Then Exit Do
                End Select
                objHTMLDOMNode_child = objHTMLDOMNode_child.nextSibling
            Loop
        End If

PROC_EXIT:
        On Error Resume Next
        'Reset object
        objHTMLDOMNode_child = Nothing
        objHTMLElemChild = Nothing
        Exit Function

PROC_ERR:
        Dim intErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description
        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error " & intErrorNumber & ": '" & strErrorDescription, 0, 0, False, genmTraceLineColor.NoColor, True, False)
        Resume Next
    End Function

    ''' <summary>
    ''' The element itself is never tested, only its ancestors. An element no longer attached under
    ''' an HTML element returns False, and so does the HTML element itself, because its parent is
    ''' the document node (nodeType 9).
    ''' </summary>
    Public Function ElemExists(ByVal objHTMLElem As mshtml.IHTMLElement) As Boolean

        'Accepts 1 object, objHTMLElem
        'ElemExists returns a boolean denoting whether objHTMLElem
        'is a sub-node of a <HTML> tag element...

        Dim objHTMLDOMNode_parent As mshtml.IHTMLDOMNode
        Dim objHTMLDOMNode As mshtml.IHTMLDOMNode
        Dim objHTMLElemParent As mshtml.IHTMLElement

        On Error GoTo PROC_ERR

        'Initialize Variables
        ElemExists = False
        objHTMLElemParent = Nothing
        objHTMLDOMNode = Nothing
        objHTMLDOMNode_parent = Nothing

        'Verify that passed objHTMLElem isn't NULL
        If objHTMLElem Is Nothing Then Exit Function

        'Convert the passed objHTMLElem to an objHTMLDOMNode object..
        objHTMLDOMNode = CType(objHTMLElem, mshtml.IHTMLDOMNode)

        'Move to the parent node of objHTMLDOMNode...
        objHTMLDOMNode_parent = objHTMLDOMNode.parentNode

        'Loop up through the parents until an <HTML> tag is found
        '   (which means the element is an integral part of the HTML tag structure)...
        Do While Not objHTMLDOMNode_parent Is Nothing
            If objHTMLDOMNode_parent.nodeType = 1 Then
                objHTMLElemParent = CType(objHTMLDOMNode_parent, mshtml.IHTMLElement)
                ' UCase makes this test independent of the case in which tagName is reported.
                If UCase(objHTMLElemParent.tagName) = "HTML" Then
                    ElemExists = True
                    Exit Do
                End If
            End If
            objHTMLDOMNode_parent = objHTMLDOMNode_parent.parentNode
        Loop

PROC_EXIT:
        On Error Resume Next
        'Reset Object
        objHTMLElemParent = Nothing
        objHTMLDOMNode = Nothing
        objHTMLDOMNode_parent = Nothing
        Exit Function

PROC_ERR:
        Dim intErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description
        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error " & intErrorNumber & ": '" & strErrorDescription, 0, 0, False, genmTraceLineColor.NoColor, True, False)
        Resume Next
    End Function

    ''' <summary>
    ''' A non-Nothing objHTMLElem always takes priority over intHTMLElemType. The value 0 means no
    ''' type was supplied, so Nothing with 0 returns False.
    ''' </summary>
    Public Function ElemFormatsText(ByVal objHTMLElem As mshtml.IHTMLElement, Optional ByVal intHTMLElemType As genmHtmlElemType = 0) As Boolean

        'Returns True if objHTMLElem is on the list of "Text Formatting Elements"...
        '
        'RETURNS FALSE if objHTMLElem is NOT on the list of Text Formatting
        'Elements.
        '
        'NOTE: This function is called from GetElemCaption...
        '
        'Accepts Parameter objHTMLElem
        '   - If objHTMLElem is Nothing, intHTMLElemType must be provided
        '   - If objHTMLElem is passed, GetHTMLElemType() is used to get the associated
        '     Element Type, else intHTMLElemType is used...
        '
        'Accepts parameter intHTMLElemType - an optional value of the Element Type
        '   enum associated with objHTMLElem, that the caller has already calculated using
        '   the GetHTMLElemType () function.
        '
        'Returns a Boolean Value

        Dim intELemType As genmHtmlElemType

        On Error GoTo PROC_ERR

        'Initialize variables...
        ElemFormatsText = False

        'Determine the Element Type
        If Not objHTMLElem Is Nothing Then
            intELemType = GetHTMLElemType(objHTMLElem, "", "")
        ElseIf objHTMLElem Is Nothing And intHTMLElemType <> 0 Then
            intELemType = intHTMLElemType
        Else
            Exit Function
        End If

        Select Case intELemType
            ' This list decides the result of ElemUsesValueForCaption and whether
            ' FindParentAnchorElem searches at all, so any change here affects both.
            Case genmHtmlElemType.hetRectangle, genmHtmlElemType.hetBLANKIMAGE, genmHtmlElemType.hobUNKNOWN, _
                 genmHtmlElemType.heBUTTON, genmHtmlElemType.heCOLUMN, genmHtmlElemType.heCOMBOBOX, _
                 genmHtmlElemType.heNOTEBOOK, genmHtmlElemType.heEXACTTEXT, genmHtmlElemType.heFONT, _
                 genmHtmlElemType.htMULTILINEEDIT, genmHtmlElemType.htFANCYTILE, genmHtmlElemType.hetTABLECELL, _
                 genmHtmlElemType.hetHEADING, genmHtmlElemType.hetSTRIKEOUT, genmHtmlElemType.hplWORDHYPERLINK, _
                 genmHtmlElemType.hetHTMLDOCREF, genmHtmlElemType.hplUNDERLINE, genmHtmlElemType.hetCOLORIZED, _
                 genmHtmlElemType.hetPARMTEXT, genmHtmlElemType.hetNonBreakingSpace, genmHtmlElemType.hetSAPTextImageNext, _
                 genmHtmlElemType.hetSAPTextImageBefore, genmHtmlElemType.hetSUBSCRIPT
                ElemFormatsText = True
            Case Else
                ElemFormatsText = False
        End Select

PROC_EXIT:
        'ElemFormatsText will return either a True or False value
        Exit Function

PROC_ERR:
        Dim intErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description
        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error " & intErrorNumber & ": '" & strErrorDescription, 0, 0, False, genmTraceLineColor.NoColor, True, False)
        Resume Next
    End Function


    Public Function ElemUsesValueForCaption(ByVal objHTMLElem As mshtml.IHTMLElement) As Boolean

        'Returns True if objHTMLElem is NOT one of the listed input element types
        'and objHTMLElem is NOT a TEXT Formatting Element...
        '
        'Accepts Parameters
        '   - objHTMLElem
        '
        'Returns a Boolean Value

        Dim intELemType As genmHtmlElemType

        On Error GoTo PROC_ERR

        'Initialize variables...
        ElemUsesValueForCaption = False

        If objHTMLElem Is Nothing Then
            Exit Function
        Else
            intELemType = GetHTMLElemType(objHTMLElem, "", "")
            Select Case intELemType
                ' The empty branch leaves the result False for these input types.
                Case genmHtmlElemType.hetCHECKBOX, genmHtmlElemType.netOPTIONBUTTON, _
                        genmHtmlElemType.htTEXTFIELD, genmHtmlElemType.htBUTTON, _
                        genmHtmlElemType.htSUBMITBUTTON
                    'Particularly <INPUT "button", "checkbox", "radiobutton", or "textbox" tags
                Case Else
                    'If the caller passes a TEXT FORMATTING element (i.e., <SPAN>, <DIV>, etc)
                    'return False...
                    If Not ElemFormatsText(objHTMLElem) Then
                        ElemUsesValueForCaption = True
                    End If
            End Select
        End If

PROC_EXIT:
        On Error Resume Next
        Exit Function

PROC_ERR:
        Dim intErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description
        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrorNumber, strErrorDescription, 0, genmTraceLineColor.Red)
        Resume Next
    End Function

    ''' <summary>
    ''' The direct children are checked first. After that, each child is searched in turn, so a
    ''' grandchild under the first child is found before a grandchild under the second child, and so
    ''' is a deeper descendant under the first child.
    ''' </summary>
    Public Function FindChildElemByTagName(ByVal objHTMLElem As mshtml.IHTMLElement, ByVal strTargetTagName As String) As mshtml.IHTMLElement

        'Accepts 2 objects, objHTMLElem and strTargetTagName
        '
        'FindChildElemByTagName will return the 1st child that is associated with
        'Tag <tagName>...Returns NULL if no child tag of <tagName> found
        '
        'Accepts 2 parameters:
        'objHTMLElem          the element we begin our child search with.
        'strTargetTagName     is the tagName that we desire the function to return
        '                     for us, if a child of <objHTMLElem> is
        '                     associated with that Tag Name...

        Dim objHTMLDOMNode_firstChild As mshtml.IHTMLDOMNode
        Dim objHTMLElemChild As mshtml.IHTMLElement

        On Error GoTo PROC_ERR

        'Initialize Variables
        FindChildElemByTagName = Nothing
        objHTMLDOMNode_firstChild = Nothing
        objHTMLElemChild = Nothing

        'Verify that passed objHTMLElem and strTargetTagName aren't NULL
        If objHTMLElem Is Nothing Or strTargetTagName = "" Then Exit Function

        objHTMLDOMNode_firstChild = CType(objHTMLElem, mshtml.IHTMLDOMNode)
        objHTMLDOMNode_firstChild = objHTMLDOMNode_firstChild.firstChild

        'Loop once through the direct children first, in the same
        'manner as web pages are read (i.e., left to right, top to bottom).
        'Then, loop through all the node's grandchildren, and great grand children further
        'down, so on and so forth...
        Do While Not objHTMLDOMNode_firstChild Is Nothing
            If objHTMLDOMNode_firstChild.nodeType = 1 Then
                ' No UCase is applied here. strTargetTagName must be in the same case that tagName
                ' returns, as the "A", "IMG" and "HTML" literals in this class assume.
                objHTMLElemChild = CType(objHTMLDOMNode_firstChild, mshtml.IHTMLElement)
                'Check to see if objHTMLElemChild IS associated to Tag[strTargetTagName]...
                If objHTMLElemChild.tagName = strTargetTagName Then
                    FindChildElemByTagName = objHTMLElemChild
                    GoTo PROC_EXIT
                End If
            End If
            'Update objHTMLDOMNode_firstChild
            objHTMLDOMNode_firstChild = objHTMLDOMNode_firstChild.nextSibling
        Loop

        'If we are this far, strTargetTagName was not a direct child of the node...search to see if
        'it is a child of any of the children...
        objHTMLDOMNode_firstChild = CType(objHTMLElem, mshtml.IHTMLDOMNode)
        objHTMLDOMNode_firstChild = objHTMLDOMNode_firstChild.firstChild

        Do While Not objHTMLDOMNode_firstChild Is Nothing
            If objHTMLDOMNode_firstChild.nodeType = 1 Then
                objHTMLElemChild = CType(objHTMLDOMNode_firstChild, mshtml.IHTMLElement)
                ' Each recursive call checks that child's own children before going deeper, which
                ' gives the order described above.
                FindChildElemByTagName = FindChildElemByTagName(objHTMLElemChild, strTargetTagName)
                'If we find the strTargetTagName child anywhere in this loop, we get
                'out of the routine now...
                If Not (FindChildElemByTagName Is Nothing) Then
                    Exit Do
                End If
            End If
            'Update objHTMLDOMNode_firstChild
            objHTMLDOMNode_firstChild = objHTMLDOMNode_firstChild.nextSibling
        Loop

PROC_EXIT:
        On Error Resume Next
        'Reset Object
        objHTMLElemChild = Nothing
        objHTMLDOMNode_firstChild = Nothing
        Exit Function

PROC_ERR:
        Dim intErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description
        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrorNumber, strErrorDescription, 0, genmTraceLineColor.Red)
        Resume Next
    End Function

    ''' <summary>
    ''' Only siblings after objHTMLElem are searched, up to the last child of the shared parent;
    ''' siblings' descendants are not searched.
    ''' </summary>
    Public Function FindNextSiblingElemByTagName(ByVal objHTMLElem As mshtml.IHTMLElement, ByVal strTargetTagName As String) As mshtml.IHTMLElement

        'Accepts 2 objects, objHTMLElem and strTargetTagName
        '
        'FindNextSiblingElemByTagName will return the first following sibling of <objHTMLElem> 
        'that is associated with Tag <strTargetTagName>.  Returns 
        'an object =NULL if no sibling is associated with that Tag Name...
        '
        'Accepts 2 parameters:
        'objHTMLElem          the element we begin our next Sibling search with.
        'strTargetTagName     is the tagName that we desire the function to return
        '                     for us, if a sibling of <objHTMLElem> is
        '                     associated with that Tag Name...

        Dim objParentNode As mshtml.IHTMLDOMNode
        Dim objHTMLDOMNode_nextSib As mshtml.IHTMLDOMNode
        Dim objHTMLElemChild As mshtml.IHTMLElement

        On Error GoTo PROC_ERR

        'Initialize Variables
        FindNextSiblingElemByTagName = Nothing
        objHTMLElemChild = Nothing
        objHTMLDOMNode_nextSib = Nothing
        objParentNode = Nothing

        'Verify that passed objHTMLElem and strTargetTagName aren't NULL
        If objHTMLElem Is Nothing Or strTargetTagName = "" Then Exit Function

        objParentNode = CType(objHTMLElem, mshtml.IHTMLDOMNode)
        objHTMLDOMNode_nextSib = objParentNode.nextSibling

        Do While Not objHTMLDOMNode_nextSib Is Nothing
            'Check to make sure we are dealing with a Tag (nodeType 1)...
            If objHTMLDOMNode_nextSib.nodeType = 1 Then
                objHTMLElemChild = CType(objHTMLDOMNode_nextSib, mshtml.IHTMLElement)
                'Check to see if objHTMLElemChild IS associated to Tag[strTargetTagName]...
                If objHTMLElemChild.tagName = strTargetTagName Then
                    FindNextSiblingElemByTagName = objHTMLElemChild
                    GoTo PROC_EXIT
                End If
            End If
            objHTMLDOMNode_nextSib = objHTMLDOMNode_nextSib.nextSibling
        Loop

PROC_EXIT:
        On Error Resume Next
        'Reset Object
        objHTMLElemChild = Nothing
        objHTMLDOMNode_nextSib = Nothing
        objParentNode = Nothing
        Exit Function

PROC_ERR:
        Dim intErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description
        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrorNumber, strErrorDescription, 0, genmTraceLineColor.Red)
        Resume Next
    End Function

    ''' <summary>
    ''' Only text-formatting elements and IMG elements are searched for an anchor; any other element
    ''' returns Nothing at once. The nearest "A" ancestor wins.
    ''' </summary>
    Public Function FindParentAnchorElem(ByVal objHTMLElem As mshtml.IHTMLElement, _
                                         Optional ByVal blnLogElemDetails As Boolean = True) As mshtml.IHTMLElement
        'Returns NULL if no parent Anchor tag is found

        Dim objTopParentNode As mshtml.IHTMLDOMNode
        Dim objHTMLDOMNode_parent As mshtml.IHTMLDOMNode
        Dim objHTMLElemParent As mshtml.IHTMLElement

        On Error GoTo PROC_ERR

        'Initialize variables...
        FindParentAnchorElem = Nothing
        objHTMLElemParent = Nothing
        objHTMLDOMNode_parent = Nothing
        objTopParentNode = Nothing

        'Verify that passed objHTMLElem isn't NULL
        If objHTMLElem Is Nothing Then
            Exit Function

            'Only looking for a Parent Anchor Tag if the <objHTMLElem> is
            'a text formatting element or an image.
        ElseIf Not ElemFormatsText(objHTMLElem) And _
              objHTMLElem.tagName <> "IMG" Then
            Exit Function
        End If

        'Get the Parent Node...
        objTopParentNode = CType(objHTMLElem, mshtml.IHTMLDOMNode)
        objHTMLDOMNode_parent = objTopParentNode.parentNode
        Do While Not objHTMLDOMNode_parent Is Nothing
            If objHTMLDOMNode_parent.nodeType = 1 Then
                objHTMLElemParent = CType(objHTMLDOMNode_parent, mshtml.IHTMLElement)
                ' The HTML element bounds the walk, so reaching it means no anchor encloses the
                ' element.
                If objHTMLElemParent.tagName = "HTML" Then
                    If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                        If blnLogElemDetails Then
                            LogElemDetails(objHTMLElem, System.Reflection.MethodBase.GetCurrentMethod, _
                                           "Could NOT resolve to Parent Anchor Element -> " & _
                                           "Details below are for the ORIGINAL HTML Element, objHTMLElem:", 1)
                        Else
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                         "Could NOT resolve to Parent Anchor Element", 0, 0, False, genmTraceLineColor.NoColor, True, False)
                        End If
                    End If
                    Exit Do
                ElseIf objHTMLElemParent.tagName = "A" Then
                    FindParentAnchorElem = objHTMLElemParent

                    If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                        If blnLogElemDetails Then
                            LogElemDetails(objHTMLElemParent, System.Reflection.MethodBase.GetCurrentMethod, _
                                       " ===== FOUND Parent Anchor Element -> objElemParent ===== ", _
                                       1)
                        Else
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                         " ===== FOUND Parent Anchor Element ===== ", 0, 0, False, genmTraceLineColor.NoColor, True, False)
                        End If
                    End If
                    Exit Do
                End If
            End If
            objHTMLDOMNode_parent = objHTMLDOMNode_parent.parentNode
        Loop

PROC_EXIT:
        On Error Resume Next
        'Reset Objects
        objHTMLElemParent = Nothing
        objHTMLDOMNode_parent = Nothing
        objTopParentNode = Nothing
        Exit Function

PROC_ERR:
        Dim intErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description
        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrorNumber, strErrorDescription, 0, genmTraceLineColor.Red)
        Resume Next
    End Function

    ''' <summary>
    ''' The search starts at the parent, so objHTMLElem itself never matches. The walk ends when
    ''' parentNode is Nothing, and the document node (nodeType 9) is passed over, so an "HTML"
    ''' target can still match.
    ''' </summary>
    Public Function FindParentElemByTagName(ByVal objHTMLElem As mshtml.IHTMLElement, ByVal strTargetTagName As String) As mshtml.IHTMLElement

        'Accepts 2 objects, objHTMLElem and strTargetTagName
        '
        'FindParentElemByTagName will return the first parent that is associated with
        'Tag <tagName>...Returns NULL if no parent tag of <tagName> found (includes HTML)
        '
        'Accepts 2 parameters:
        'objHTMLElem          the element we begin our parent search with.
        'strTargetTagName     is the tagName that we desire the function to return
        '                     for us if a parent of <objHTMLElem> is associated
        '                     with that Tag Name...

        Dim objHTMLDOMNode_FirstParent As mshtml.IHTMLDOMNode
        Dim objHTMLDOMNode_nextParent As mshtml.IHTMLDOMNode
        Dim objHTMLElemParent As mshtml.IHTMLElement

        On Error GoTo PROC_ERR

        'Initialize Variables
        FindParentElemByTagName = Nothing
        objHTMLElemParent = Nothing
        objHTMLDOMNode_FirstParent = Nothing
        objHTMLDOMNode_nextParent = Nothing

        'Verify that passed objHTMLElem and strTargetTagName aren't NULL
        If objHTMLElem Is Nothing Or strTargetTagName = "" Then Exit Function

        objHTMLDOMNode_FirstParent = CType(objHTMLElem, mshtml.IHTMLDOMNode)
        objHTMLDOMNode_nextParent = objHTMLDOMNode_FirstParent.parentNode

        Do While Not objHTMLDOMNode_nextParent Is Nothing
            If objHTMLDOMNode_nextParent.nodeType = 1 Then
                objHTMLElemParent = CType(objHTMLDOMNode_nextParent, mshtml.IHTMLElement)
                'Check to see if objHTMLElemParent IS associated to Tag[strTargetTagName]...
                If objHTMLElemParent.tagName = strTargetTagName Then
                    FindParentElemByTagName = objHTMLElemParent
                    GoTo PROC_EXIT
                End If
            End If
            objHTMLDOMNode_nextParent = objHTMLDOMNode_nextParent.parentNode
        Loop

PROC_EXIT:
        On Error Resume Next
        'Reset Object
        objHTMLElemParent = Nothing
        objHTMLDOMNode_FirstParent = Nothing
        objHTMLDOMNode_nextParent = Nothing
        Exit Function

PROC_ERR:
        Dim intErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description
        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrorNumber, strErrorDescription, 0, genmTraceLineColor.Red)
        Resume Next
    End Function

#End Region

End Class
