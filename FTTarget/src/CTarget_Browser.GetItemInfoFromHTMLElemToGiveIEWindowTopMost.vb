' Reads details of MSHTML elements and their enclosing tables into the program's action objects,
' builds the bracketed column-caption strings used for table targeting, and brings the Internet
' Explorer server window to the top of the Z-order. The methods rely on class-level helpers
' defined elsewhere in the class: mobjTargetBrowserHelper for attribute and table lookups,
' mobjFTWin32 for window calls, and mobjDiagnostics for tracing. Each method traps errors with On
' Error and logs them only when tracing is on. After logging, a handler either resumes at the next
' statement, so later steps still run, or jumps to ExitProc, which ends the method with whatever
' result was built so far. Column headers travel between methods as strings of the form
' "[Caption];[Caption]".
Imports FTWin32.CWin32Helper
Imports FTScriptProject.CProjectHelper
Imports FTTechBrowser.CTargetBrowserHelper
Imports FTScriptProject.CAutomateTemplate
Imports FTScriptProject.CAction
Imports FTScriptProject.CAction_Browser
Imports mshtml
Imports FTWin32
Imports FenreBex.Win32API.APIFunctionsAndSubs_User32
Imports FTTechBrowser.CTargetBrowser
Imports EvlaRo
Imports FTScriptProject
Imports GalvoTra

Partial Public Class CTarget_Browser
    Implements IDisposable


#Region "Class Level Variable Declarations"
    'Contains the Handle to the Active 'Process-Level' Execution Thread Win32Object
#End Region


#Region "Public Subs and Functions"

    ''' <summary>
    ''' Copies identity, geometry and text of one element and its owning document onto objAction.
    ''' Extra data (left-label texts and browser type) goes into the objAction.ExtProp property bag.
    ''' Nothing is returned; objAction is the output.
    ''' </summary>
    Public Sub GetItemInfoFromHTMLElem(ByVal objHTMLElem As IHTMLElement, ByRef objAction As CAction)
        Dim intLeftLabelPosIndex As Integer
        Dim enmBrowserType As GalvoTra.genmBrowserType
        Dim objHTMLElemBrowserDoc As HTMLDocument = Nothing
        Dim strLeftLabelText, strSubSectionText, strMainSectionText As String

        strLeftLabelText = ""
        strSubSectionText = ""
        strMainSectionText = ""

        ' Any failing property read is logged by ErrorHandler, which resumes at the next
        ' statement. One bad read therefore leaves that single field unset and the rest of the
        ' capture continues.
        On Error GoTo ErrorHandler

        ' Both operands are simple Nothing tests, so evaluating both sides with a
        ' non-short-circuit Or cannot dereference a null reference.
        If objHTMLElem Is Nothing Or objAction Is Nothing Then
            Exit Sub
        End If

        'Init Vars
        With objHTMLElem
            ' The document is read once here because the domain, frame name, nameProp and url
            ' fields below all come from it.
            objHTMLElemBrowserDoc = objHTMLElem.document

            'Grab the Target Elem's Info
            objAction.ElemName = mobjTargetBrowserHelper.GetElemAttribute(objHTMLElem, genmElemAttribute.ElemName)
            objAction.ElemTagName = .tagName
            objAction.ElemType = mobjTargetBrowserHelper.GetElemAttribute(objHTMLElem, genmElemAttribute.ElemTypeAttribName)
            objAction.ElemValue = mobjTargetBrowserHelper.GetElemAttribute(objHTMLElem, genmElemAttribute.ElemValueAttribName)
            objAction.HTMLDocDomain = objHTMLElemBrowserDoc.domain
            objAction.HTMLDocFrameName = mobjTargetBrowserHelper.GetFrameName(objHTMLElemBrowserDoc)
            objAction.HTMLDocNameProp = objHTMLElemBrowserDoc.nameProp
            objAction.HTMLDocURL = objHTMLElemBrowserDoc.url
            objAction.ElemClassName = objHTMLElem.className
            objAction.ElemOffsetLeft = objHTMLElem.offsetLeft
            objAction.ElemOffsetTop = objHTMLElem.offsetTop
            objAction.ElemOffsetWidth = objHTMLElem.offsetWidth
            objAction.ElemOffsetHeight = objHTMLElem.offsetHeight
            objAction.ElemClientLeft = CType(objHTMLElem, IHTMLElement2).clientLeft
            objAction.ElemClientTop = CType(objHTMLElem, IHTMLElement2).clientTop
            objAction.ElemClientWidth = CType(objHTMLElem, IHTMLElement2).clientWidth
            objAction.ElemClientHeight = CType(objHTMLElem, IHTMLElement2).clientHeight
            objAction.ElemID = objHTMLElem.id
            objAction.ElemSrcIndex = objHTMLElem.sourceIndex
            objAction.ElemInnerText = objHTMLElem.innerText

            ' The comparison is case-sensitive, so it matches only the upper-case tag names that
            ' MSHTML reports for HTML documents. Any other tag gets no href, alt or src.
            Select Case objHTMLElem.tagName
                Case "A"
                    objAction.ElemHref = mobjTargetBrowserHelper.GetElemAttribute(objHTMLElem, genmElemAttribute.ElemHRefAttribName)
                Case "IMG"
                    objAction.ElemAlt = mobjTargetBrowserHelper.GetElemAttribute(objHTMLElem, genmElemAttribute.ElemAltAttribName)
                    objAction.ElemSrc = mobjTargetBrowserHelper.GetElemAttribute(objHTMLElem, genmElemAttribute.ElemSrcAttribName)
                    objAction.ElemHref = mobjTargetBrowserHelper.GetElemAttribute(objHTMLElem, genmElemAttribute.ElemHRefAttribName)
                Case "INPUT"   'Image Button Input
                    ' UCase makes the type test case-insensitive. An INPUT whose type is anything
                    ' other than image gets no alt or src.
                    If UCase(mobjTargetBrowserHelper.GetElemAttribute(objHTMLElem, genmElemAttribute.ElemTypeAttribName)) = "IMAGE" Then
                        objAction.ElemAlt = mobjTargetBrowserHelper.GetElemAttribute(objHTMLElem, genmElemAttribute.ElemAltAttribName)
                        objAction.ElemSrc = mobjTargetBrowserHelper.GetElemAttribute(objHTMLElem, genmElemAttribute.ElemSrcAttribName)
                    End If
            End Select

            'Capture the 'Main Item Section Label' text, the 'LEFT LABEL Pos Index', & the 'SubSection Label' text
            If IsITIElemWithLeftLabel(objHTMLElem, strLeftLabelText, strSubSectionText, strMainSectionText, intLeftLabelPosIndex) Then
                ' Each property is created before SetValue is called on it, and the name passed to
                ' both calls must match exactly.
                With objAction.ExtProp
                    .CreateProperty("ITI_LEFT_LABEL_TEXT", GalvoTra.genmPropertyDataType.PropDataTypeString)
                    .SetValue("ITI_LEFT_LABEL_TEXT", strLeftLabelText)
                    .CreateProperty("ITI_MAINSECTION_TEXT", GalvoTra.genmPropertyDataType.PropDataTypeString)
                    .SetValue("ITI_MAINSECTION_TEXT", strMainSectionText)
                    .CreateProperty("ITI_SUBSECTION_TEXT", GalvoTra.genmPropertyDataType.PropDataTypeString)
                    .SetValue("ITI_SUBSECTION_TEXT", strSubSectionText)
                    .CreateProperty("ITI_LEFT_LABEL_POS_INDEX", GalvoTra.genmPropertyDataType.PropDataTypeLong)
                    .SetValue("ITI_LEFT_LABEL_POS_INDEX", intLeftLabelPosIndex)
                End With
            End If

            'Get/Assign the Browser-Type into the ExtProp collection
            GetElemsInfo(objHTMLElem, False, IntPtr.Zero, False, Nothing, True, enmBrowserType)
            ' GetElemsInfo is called only so that enmBrowserType gets filled in. The value is then
            ' stored under BROWSERTYPE as a Long, whether or not the left-label properties were
            ' added.
            With objAction.ExtProp
                .CreateProperty("BROWSERTYPE", GalvoTra.genmPropertyDataType.PropDataTypeLong)
                .SetValue("BROWSERTYPE", enmBrowserType)
            End With

        End With

ExitProc:
        On Error Resume Next

        ' ExitProc runs under Resume Next so that releasing the document reference can never raise
        ' a second error.
        objHTMLElemBrowserDoc = Nothing

        Exit Sub

ErrorHandler:
        Dim lngErrNum As Integer
        Dim strErrMsg As String

        lngErrNum = Err.Number
        strErrMsg = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), lngErrNum, strErrMsg)
            End If
        End If

        ' Control returns to the statement after the one that failed. Inside
        ' GetItemInfoFromHTMLElem, that means the capture carries on with the next field.
        Resume Next

    End Sub

    ''' <summary>
    ''' Returns the wrapper for the TABLE that is intParentLev tables up from objElem, with level 1
    ''' being the nearest enclosing table. Example: a TD inside an inner table that is itself inside
    ''' an outer table gives the inner table for level 1, the outer table for level 2, and Nothing
    ''' for level 3.
    ''' </summary>
    Public Function GetTableAtParentLevel(ByVal objElem As IHTMLElement, ByVal intParentLev As Integer) As CHTMLTable
        Dim objHTMLTable As CHTMLTable = Nothing
        Dim objTableNode As IHTMLDOMNode
        Dim objNextNodeUp As IHTMLDOMNode
        Dim intCurrentTableLev As Integer
        Dim objNavHTMLElem As IHTMLElement

        On Error GoTo ErrorHandler

        ' Levels below 1 have no meaning here, so they return Nothing just as a missing element
        ' does.
        If objElem Is Nothing Or intParentLev < 1 Then
            Exit Function
        End If

        intCurrentTableLev = 0
        ' A starting element that is itself a TABLE counts as level 1. Asking for level 1 returns
        ' it directly. For any higher level, the count starts at 1, so the first ancestor table
        ' found becomes level 2.
        If objElem.tagName = "TABLE" Then
            If intParentLev = 1 Then
                objHTMLTable = FindHTMLTableFromElem(objElem)
                GoTo ExitProc
            Else
                intCurrentTableLev = 1
            End If
        End If

        'Init Vars
        objTableNode = objElem
        objNextNodeUp = objTableNode.parentNode

        ' The walk climbs parentNode until the document root runs out (Nothing). It stops early
        ' once the requested level is reached; otherwise the result stays Nothing.
        While Not objNextNodeUp Is Nothing
            ' Node type 1 is the DOM element node. Text, comment and document nodes are skipped
            ' because they have no tagName.
            If objNextNodeUp.nodeType = 1 Then
                'Init Vars
                objNavHTMLElem = objNextNodeUp
                If objNavHTMLElem.tagName = "TABLE" Then
                    intCurrentTableLev = intCurrentTableLev + 1
                    If intCurrentTableLev = intParentLev Then
                        'We found the table at the chosen parent level
                        objHTMLTable = FindHTMLTableFromElem(objNavHTMLElem)
                        Exit While
                    End If
                End If
            End If
            objNextNodeUp = objNextNodeUp.parentNode
        End While

ExitProc:
        On Error Resume Next

        objTableNode = Nothing
        objNextNodeUp = Nothing
        objNavHTMLElem = Nothing

        ' The return value is assigned only here. Every path, including the error path, goes
        ' through ExitProc, so the caller gets either the found table or Nothing.
        GetTableAtParentLevel = objHTMLTable

        Exit Function

ErrorHandler:
        Dim lngErrNum As Integer
        Dim strErrMsg As String

        lngErrNum = Err.Number
        strErrMsg = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), lngErrNum, strErrMsg)
            End If
        End If

        ' Unlike the handlers that resume, this one abandons the search after logging, so an error
        ' mid-walk returns Nothing unless the table had already been found.
        GoTo ExitProc

    End Function


    '// GetTableHdrStrFromColSpecifierStr() was reworked when SUPPORT FOR SUBTABLES 
    '   WAS IMPLEMENTED (in v5.9.3)
    Public Function GetTableHdrStrFromColSpecifierStr_Bef_V5_4_3(ByRef strFullTableHdrCaptions As String, _
                                                                 ByRef strColSpecifier As String) As String
        ' Builds a header string from strFullTableHdrCaptions by pairing each parsed caption with
        ' the character count at the same index of the column specifier. Each caption is cut to
        ' that many characters and re-wrapped in brackets, and columns marked -1 are dropped.
        ' Unlike the _IncludeSubTables method below, it indexes captions by position only and does
        ' not re-walk the header string.
        Dim lngErrNum As Integer
        Dim strErrMsg As String
        Dim strTableHdrCaptions As String = ""

        Dim intColNum As Integer
        Dim intColCharPositions() As Integer
        Dim strColCaptions() As String

        Dim strFinalColCaptions As String = ""

        On Error GoTo ErrorHandler

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod(), intIndentLev:=3)
            End If
        End If

        strTableHdrCaptions = ""

        ' Both arrays start with a single unused slot 0. The parsers fill them, and the loop below
        ' reads only from index 1 upward.
        ReDim intColCharPositions(0)
        ParseTableColSpecifierStr(strColSpecifier, intColCharPositions)

        ReDim strColCaptions(0)
        ParseTableHdrStr(strFullTableHdrCaptions, strColCaptions)
        ' The number of specifier entries drives the loop. When there are more specifier entries
        ' than captions, the extra entries are ignored.
        For intColNum = 1 To UBound(intColCharPositions)
            If intColNum <= UBound(strColCaptions) Then
                ' A -1 entry drops the column entirely: no brackets and no separator are written
                ' for it.
                If intColCharPositions(intColNum) = -1 Then
                    'Skip this column (Applicable when Table has SubTables and column is from a higher-level ancestor Table!)
                    Continue For
                Else
                    ' Mid keeps the first N characters of the caption. Example: captions Name and
                    ' Address with specifier counts 3 and 4 give "[Nam];[Addr]". A count of 0
                    ' gives "[]".
                    strFinalColCaptions = strFinalColCaptions & "[" & _
                                          Mid(strColCaptions(intColNum), 1, intColCharPositions(intColNum)) & "]"
                End If
                ' A separator is added after every column except the last specifier entry. If the
                ' columns that follow are skipped or have no caption, a trailing ";" is left
                ' behind, which is handled below.
                If intColNum < UBound(intColCharPositions) Then
                    strFinalColCaptions = strFinalColCaptions & ";"
                End If

            End If
        Next

        ' Removes the single trailing ";" left when the last written column was followed only by
        ' skipped or caption-less entries. Example: counts 2 and -1 on captions Name and Qty first
        ' build "[Na];" and end as "[Na]".
        If Right(strFinalColCaptions, 1) = ";" Then
            strFinalColCaptions = Microsoft.VisualBasic.Left(strFinalColCaptions, Len(strFinalColCaptions) - 1)
        End If

        strTableHdrCaptions = strFinalColCaptions

ExitProc:
        On Error Resume Next

        GetTableHdrStrFromColSpecifierStr_Bef_V5_4_3 = strTableHdrCaptions

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod())
            End If
        End If

        Exit Function

ErrorHandler:

        lngErrNum = Err.Number
        strErrMsg = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), lngErrNum, strErrMsg)
            End If
        End If

        Resume Next

    End Function

    '// SUPPORT FOR SUBTABLES (v5.9.3)
    'So replacing 'GetTableHdrStrFromColSpecifierStr_Bef_V5_4_3()' (above)
    '   with this func b/c this must CORRECTLY handle the case of when Action_BrowserTable COMMAND
    '   tries to target a GRAND ANCESTOR Table from within a child (or descendant of it) SubTable!!!
    Public Function GetTableHdrStrFromColSpecifierStr_IncludeSubTables(ByRef strFullTableHdrCaptions As String, _
                                                                  ByRef strColSpecifier As String) As String
        ' Rebuilds the header string by scanning strFullTableHdrCaptions bracket pair by bracket
        ' pair. The text between captions (separators and any other markers) is copied through as
        ' it stands, and only the caption text is cut to the specifier's character count. This
        ' keeps nested sub-table markup intact while still dropping columns marked -1.
        Dim strTableHdrCaptions As String = ""

        Dim intColNum As Integer
        Dim intColCharPositions() As Integer
        Dim intStartColCapHdrPosFound As Integer
        Dim intEndColCapHdrPosFound As Integer
        Dim strMainTableHdrToProcess As String
        Dim strCurColCaptionFound As String
        Dim strFinalColCaptions As String


        On Error GoTo ErrorHandler

        strTableHdrCaptions = ""

        ReDim intColCharPositions(0)
        ' intColCharPositions is 1-based to match intColNum, which advances once per bracketed
        ' caption found. The header is expected to hold no more captions than the specifier has
        ' entries.
        ParseTableColSpecifierStr(strColSpecifier, intColCharPositions)

        strMainTableHdrToProcess = strFullTableHdrCaptions
        intColNum = 1
        strFinalColCaptions = ""
        ' Each pass consumes the text up to and including the next "]" from
        ' strMainTableHdrToProcess. The loop ends when the text is used up or no further bracket
        ' pair is found.
        While Len(strMainTableHdrToProcess) > 0
            ' The start and end positions returned are treated as the positions of the "[" and the
            ' "]" of the next caption. Mid(…, 1, start) is the text before the caption plus its
            ' opening bracket.
            If FindNextColumnCaptionInHdrStr(strMainTableHdrToProcess, intStartColCapHdrPosFound, intEndColCapHdrPosFound) Then
                'We found a Column Caption, now process it according to the value of intColCharPositions(intColNum)
                If Microsoft.VisualBasic.Left(strMainTableHdrToProcess, 2) = ";[" Then
                    If Len(strFinalColCaptions) = 0 Then
                        'This is the FIRST caption in the output string
                        strFinalColCaptions = strFinalColCaptions & Mid(strMainTableHdrToProcess, 2, intStartColCapHdrPosFound - 1)
                    ElseIf Right(strFinalColCaptions, 2) = "[{" Then
                        'Previous column is from a Higher-Level ANCESTOR (so not captured!), just ADJUST the CURRENT 
                        '   Col Caption to NOT have the Leading ';'
                        strFinalColCaptions = strFinalColCaptions & Mid(strMainTableHdrToProcess, 2, intStartColCapHdrPosFound - 1)
                    Else
                        strFinalColCaptions = strFinalColCaptions & Mid(strMainTableHdrToProcess, 1, intStartColCapHdrPosFound)
                    End If
                Else
                    strFinalColCaptions = strFinalColCaptions & Mid(strMainTableHdrToProcess, 1, intStartColCapHdrPosFound)
                End If
                ' This is the text strictly between the brackets. Example: remaining text
                ' "[Name];[Qty]" with start 1 and end 6 gives "Name".
                strCurColCaptionFound = Mid(strMainTableHdrToProcess, intStartColCapHdrPosFound + 1, _
                                            intEndColCapHdrPosFound - intStartColCapHdrPosFound - 1)
                ' Only a positive count writes caption text. A count of 0 leaves empty brackets
                ' "[]", and -1 is cleaned up just below.
                If intColCharPositions(intColNum) > 0 Then
                    strFinalColCaptions = strFinalColCaptions & Mid(strCurColCaptionFound, 1, intColCharPositions(intColNum))
                End If
                strFinalColCaptions = strFinalColCaptions & "]"
                ' The -1 cleanup cuts the output back to just before the last "[", taking a
                ' preceding ";" with it. Example: "[Name];[Qty]" with counts 2 and -1 builds
                ' "[Na];[]". The last "[" is at 6 and position 5 is ";", so the output is cut to
                ' "[Na]".
                If intColCharPositions(intColNum) = -1 Then
                    'Oddity if the current column caption is of a higher level ancestor (i.e. it would have been an initial column
                    '   containing a SubTable link or Toggle control at SubTable Level (w/ no column caption)
                    '   if it was an 'inplace' column of the CHILD SubTable!
                    'So to fix, REMOVE such extra unwanted '['
                    intStartColCapHdrPosFound = InStrRev(strFinalColCaptions, "[", -1)  'Determine position of Last '[' in the 'food' string.
                    If intStartColCapHdrPosFound > 0 Then
                        If intStartColCapHdrPosFound = 1 Then
                            'The extra unwanted '[' is at the beginning of the 'food' string, just reset var to empty!
                            strFinalColCaptions = ""
                        Else
                            If Mid(strFinalColCaptions, intStartColCapHdrPosFound - 1, 1) = ";" Then
                                strFinalColCaptions = Mid(strFinalColCaptions, 1, intStartColCapHdrPosFound - 2)
                            Else
                                strFinalColCaptions = Mid(strFinalColCaptions, 1, intStartColCapHdrPosFound - 1)
                            End If
                        End If
                    End If
                End If
                ' Everything up to and including the closing "]" has been consumed. The rest of
                ' the header is then scanned on the next pass.
                strMainTableHdrToProcess = Mid(strMainTableHdrToProcess, intEndColCapHdrPosFound + 1)
                intColNum = intColNum + 1
            Else
                'No more Column Caption (in between [ ]s) is found, so we are done!
                Exit While
            End If
        End While

        ' The ends are trimmed to remove a ";" left at either end after columns were dropped.
        If Right(strFinalColCaptions, 1) = ";" Then
            strFinalColCaptions = Microsoft.VisualBasic.Left(strFinalColCaptions, Len(strFinalColCaptions) - 1)
        End If

        If Left(strFinalColCaptions, 1) = ";" Then
            strFinalColCaptions = Mid(strFinalColCaptions, 2)
        End If

        strTableHdrCaptions = strFinalColCaptions


        GetTableHdrStrFromColSpecifierStr_IncludeSubTables = strTableHdrCaptions

        On Error Resume Next

        Exit Function


ErrorHandler:
        Dim lngErrNum As Integer
        Dim strErrMsg As String

        lngErrNum = Err.Number
        strErrMsg = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), lngErrNum, strErrMsg)
            End If
        End If

        ' After logging, control continues at the next statement. The return value is assigned
        ' only near the end of the normal path, so an error after that point still returns the
        ' string built so far.
        Resume Next

    End Function

    ''' <summary>
    ''' Reads header captions from the first row of objTable only, whether its cells are TH or TD.
    ''' It outputs the captions as "[a];[b]", the full cell count of that row, and whether the
    ''' retrieved cells were TH. intNumHdrColsToRetrieve limits how many leading cells are read; 0
    ''' means all.
    ''' </summary>
    Public Sub GetTableHeaderInfo(ByVal objTable As IHTMLTable, ByRef blnFirstRowIsTH As Boolean, _
                                  ByRef strTableHdrCaptions As String, ByRef intTotalColumnCount As Integer, _
                                  Optional ByVal intNumHdrColsToRetrieve As Integer = 0)
        Dim objRowsCollection As IHTMLElementCollection
        Dim objFirstRow As IHTMLTableRow
        Dim objHTMLElem As IHTMLElement
        Dim intCellRowIndex As Integer
        Dim intTotColsToRetrieve As Integer

        On Error GoTo ErrorHandler

        If objTable Is Nothing Then
            Exit Sub
        End If

        'Init Vars
        With objTable
            objRowsCollection = .rows
            ' Both early exits return before any output parameter is touched, so the caller's
            ' values stay as they were.
            If objRowsCollection Is Nothing Then
                Exit Sub
            ElseIf objRowsCollection.length < 1 Then
                Exit Sub
            End If

            'We have a valid HTML Table w/ at least 1 Row
            'Init the vars
            objFirstRow = objRowsCollection.item(0)
            strTableHdrCaptions = ""
            ' Example: a first row of 5 cells with a request of 0 or 8 reads all 5, and a request
            ' of 3 reads the first 3. A negative request gives a negative count, so no cells are
            ' read and the captions stay empty.
            If intNumHdrColsToRetrieve = 0 Then
                intTotColsToRetrieve = objFirstRow.cells.length
            ElseIf intNumHdrColsToRetrieve > objFirstRow.cells.length Then
                intTotColsToRetrieve = objFirstRow.cells.length
            Else
                intTotColsToRetrieve = intNumHdrColsToRetrieve
            End If

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), _
                        "FIRST Row has " & objFirstRow.cells.length & " Columns. > intNumHdrColsToRetrieve=" & _
                        CStr(intNumHdrColsToRetrieve) & " -> intTotColsToRetrieve=" & CStr(intTotColsToRetrieve), intIndentLev:=0)
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), _
                        "Loop through FIRST Row's Column Headers and retrieve Header Captions.", intIndentLev:=0)
                End If
            End If

            ' intCellRowIndex is a cell index within the first row, not a row index.
            For intCellRowIndex = 0 To intTotColsToRetrieve - 1
                'Init Vars
                objHTMLElem = objFirstRow.cells.item(intCellRowIndex)

                ' The flag is overwritten for every cell, so it ends up describing the last cell
                ' read. If no cell is read, it is left unchanged.
                If objHTMLElem.tagName = "TH" Then
                    blnFirstRowIsTH = True
                Else
                    blnFirstRowIsTH = False
                End If

                ' The separator goes after every caption except the last one read. Example: cells
                ' with the texts Id and Name give "[Id];[Name]".
                If intCellRowIndex < intTotColsToRetrieve - 1 Then
                    strTableHdrCaptions = strTableHdrCaptions & "[" & objHTMLElem.innerText & "];"
                Else
                    strTableHdrCaptions = strTableHdrCaptions & "[" & objHTMLElem.innerText & "]"
                End If
            Next

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), _
                        "Completed looping through FIRST Row's Column Headers and retrieved the Header Captions. > blnFirstRowIsTH=" & CStr(blnFirstRowIsTH) & " > strTableHdrCaptions='" & strTableHdrCaptions & "'")
                End If
            End If

            ' The total always counts every cell in the first row, even when only some of them
            ' were read into the captions.
            intTotalColumnCount = objFirstRow.cells.length

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), _
                        "intTotalColumnCount=" & CStr(intTotalColumnCount))
                End If
            End If

        End With

        'We are done w/ the parsing, so free the objects so as to save system resources!
        On Error Resume Next

        objHTMLElem = Nothing
        objFirstRow = Nothing
        objRowsCollection = Nothing

        Exit Sub

ErrorHandler:
        Dim lngErrNum As Integer
        Dim strErrMsg As String

        lngErrNum = Err.Number
        strErrMsg = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), lngErrNum, strErrMsg)
            End If
        End If

        ' After logging, the loop or cleanup carries on from the next statement, so captions read
        ' before a failing cell are kept.
        Resume Next

    End Sub

    '// SUPPPORT FOR SUBTABLES support was added to Release v5.9.3 (DEV)
    '   - This procedure is to CREATE the HTML TABLE OBJECT when the Function 
    '               - GetTableInfoFromTableObj_Bef_V5_4_3
    '   -   was eliminated and separated out into its functional sub-procs.
    Public Sub GetTableParentageInfo(ByVal objElem As IHTMLElement, ByRef objParentTables As CAction_BrowserTables)
        ' Walks up from objElem and adds one CAction_BrowserTable to objParentTables for each
        ' enclosing TABLE, nearest first. Each entry records the table's captions (nested
        ' sub-table captions included), a default column specifier, and the row and column at
        ' which the previous, inner table sits inside it.
        Dim objNextNodeUp As IHTMLDOMNode = Nothing
        Dim objTableNode As IHTMLDOMNode = Nothing
        Dim objNavHTMLElem As IHTMLElement = Nothing
        Dim objCurParentHTMLTable As CHTMLTable = Nothing
        Dim objChildHTMLTable As IHTMLTable = Nothing
        Dim objParentTable As CAction_BrowserTable = Nothing

        Dim intChildTableRowPos As Integer
        Dim intChildTableColPos As Integer

        On Error GoTo ErrorHandler

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod())
            End If
        End If

        'Init Vars
        If objElem Is Nothing Or objParentTables Is Nothing Then
            ' With no element or no collection to fill, nothing is added. The method still leaves
            ' through ExitProc so the trace exit is recorded.
            GoTo ExitProc
        End If

        objTableNode = objElem  'Gets int the COMMON and 'can have attached properties/methods type of IHTMLDOMNode 
        'for both the starting element and the resultant parent elements
        If objElem.tagName = "TABLE" Then objChildHTMLTable = objElem
        ' objChildHTMLTable starts as the element itself when it is a TABLE, and otherwise as
        ' Nothing. So for the first parent found from a non-table element, no child table is
        ' passed to GetChildTablesRowColPos.
        objNextNodeUp = objTableNode.parentNode
        While Not objNextNodeUp Is Nothing
            If objNextNodeUp.nodeType = 1 Then
                'Init Vars
                objNavHTMLElem = objNextNodeUp
                ' Every ancestor TABLE becomes an entry, not only the nearest one. The collection
                ' therefore lists the whole chain of enclosing tables from the inside out.
                If objNavHTMLElem.tagName = "TABLE" Then
                    'Current element has another parent table: Need to grab it's parents table's info!
                    objCurParentHTMLTable = FindHTMLTableFromElem(objNavHTMLElem)

                    'Create this parent table object
                    objParentTable = New CAction_BrowserTable

                    'Grab this Parent Table's Info & insert it into the 'objAction_ParentTables' Collection
                    With objParentTable
                        ' UseAllCols is set to False, so these entries read data through
                        ' ColSpecifier. ColSpecifier is derived from the same caption string just
                        ' stored.
                        .ColCaptions = objCurParentHTMLTable.GetColCaptions_IncludeSubTables()  'Includes nested tbl hdr captions!
                        .UseAllCols = False 'This parent table will use the 'ColSpecifier' when retrieving the data into it's cols
                        .ColSpecifier = GetDefaultTableColSpecifierString(.ColCaptions)
                        'WE NEED TO GET THE CHILDTABLEROW & COL POS NOW BEFORE WE MOVE TO HAVE THE CURRENT PARENT 
                        '   BECOME THE NEXT CHILD!!!
                        mobjTargetBrowserHelper.GetChildTablesRowColPos(objCurParentHTMLTable.Table, objChildHTMLTable, intChildTableRowPos, intChildTableColPos)
                        ' These values come from the position lookup above. The lookup has to run
                        ' while objChildHTMLTable still holds the inner table, that is, before the
                        ' current parent replaces it further down.
                        .ChildTableRowPos = intChildTableRowPos
                        .ChildTableColPos = intChildTableColPos
                    End With

                    ' Both the MSHTML table wrapper and the descriptive entry go into the
                    ' collection together.
                    objParentTables.AddHTMLTable(objCurParentHTMLTable, objParentTable)

                    ' The parent just recorded becomes the child for the next ancestor TABLE. This
                    ' is how each entry gets the position of the table directly inside it.
                    objChildHTMLTable = objNavHTMLElem
                Else
                    objNavHTMLElem = Nothing
                End If
            End If
            objNextNodeUp = objNextNodeUp.parentNode
        End While

ExitProc:
        On Error Resume Next

        objParentTable = Nothing
        objCurParentHTMLTable = Nothing
        objChildHTMLTable = Nothing
        objNextNodeUp = Nothing
        objTableNode = Nothing
        objNavHTMLElem = Nothing

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod())
            End If
        End If

        Exit Sub

ErrorHandler:
        Dim lngErrNum As Integer
        Dim strErrMsg As String

        lngErrNum = Err.Number
        strErrMsg = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), lngErrNum, strErrMsg)
            End If
        End If

        ' An error ends the walk, but entries already added to objParentTables stay in the
        ' collection.
        GoTo ExitProc

    End Sub

    ''' <summary>
    ''' Raises the Internet Explorer server window to the top of the Z-order and, when asked, gives
    ''' it input focus. Returns True only when the window was raised and any requested focus
    ''' succeeded. The handle comes from objHTMLElem when given, and otherwise from the caller's
    ''' hwndIEServer. The handle used is written back through hwndIEServer.
    ''' </summary>
    Public Function GiveIEWindowTopMostZOrder(ByVal objHTMLElem As IHTMLElement, _
                                              ByVal blnGiveIEWindowInputFocus As Boolean, _
                                              ByRef hwndIEServer As IntPtr, _
                                              Optional ByRef objElemsScreenRect As CRect = Nothing, _
                                              Optional ByVal blnForceWindowRefresh As Boolean = False, _
                                              Optional ByVal intRefreshWaitInMilliseconds As Integer = 500) As Boolean
        Dim blnSuccess As Boolean = False

        On Error GoTo ErrorHandler

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod(), intIndentLev:=1)
            End If
        End If

        ' With no element, the caller's handle must be nonzero and a live window. A live window
        ' whose class is not "Internet Explorer_Server" is not rejected; the class check only
        ' affects what is traced.
        If objHTMLElem Is Nothing Then

            If hwndIEServer = IntPtr.Zero Then
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), _
                            "(objHTMLElem IS Nothing) AND (hwndIEServer = 0) -> Cannot Give IE Window Top Z-Order", intIndentLev:=1)
                    End If
                End If
                GoTo ExitProc
            Else
                ' A handle that no longer names a window ends the call with False before any
                ' Z-order change.
                If mobjFTWin32.IsWindow(hwndIEServer) = False Then
                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn = True Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), _
                                "mobjFTWin32.IsWindow(hwndIEServer(" & _
                                Hex(hwndIEServer.ToInt32) & ")) = False -> Window does NOT Exist ->> " & _
                                " Cannot Give IE Window Top Z-Order!", _
                                intIndentLev:=1)
                        End If
                    End If
                    GoTo ExitProc
                ElseIf mobjFTWin32.GetWndClassName(hwndIEServer) = "Internet Explorer_Server" Then
                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn = True Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), _
                                "hwndIEServer(" & Hex(hwndIEServer.ToInt32) & ") is a VALID 'Internet Explorer_Server' Window Handle!", _
                                intIndentLev:=1)
                        End If
                    End If
                End If
            End If
        Else
            ' When an element is given, the caller's hwndIEServer is ignored and overwritten by
            ' the handle found from the element. objElemsScreenRect is passed along to that
            ' lookup.
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), _
                        "Caller provided Target Elem Ref (objHTMLElem) -> Bef Call To -> GetElemsParentIEServerHandle()", intIndentLev:=1)
                End If
            End If

            'Grab the IE Server Handle Associated w/ the provided Target Elem (objHTMLElem)
            hwndIEServer = GetElemsParentIEServerHandle(objHTMLElem, objElemsScreenRect)

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), _
                        "Aft Call To -> GetElemsParentIEServerHandle() -> Returned => hwndIEServer(" & _
                        Hex(hwndIEServer.ToInt32) & ")", intIndentLev:=1)
                End If
            End If
        End If

        ' A zero handle, whether supplied or found from the element, skips both the Z-order and
        ' the focus steps and returns False.
        If hwndIEServer <> IntPtr.Zero Then
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), _
                        "Bef Call -> " & _
                        "BringWindowTopMost(hwndIEServer(" & Hex(hwndIEServer.ToInt32) & "), True)", _
                        intIndentLev:=1)
                End If
            End If
            ' The element's window is raised with fixed settings of True, 50 and normal mode. The
            ' refresh flag and wait time are passed through from the caller.
            mobjFTWin32.BringWindowTopMost(hwndIEServer, IntPtr.Zero, True, 50, GalvoTra.genmOpMode.OpModeNormal, _
                                           blnForceWindowRefresh, intRefreshWaitInMilliseconds)
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), _
                        "Aft Call -> BringWindowTopMost(hwndIEServer(" & Hex(hwndIEServer.ToInt32) & "), True)", _
                        intIndentLev:=1)
                End If
            End If

            ' A focus failure is only traced and the method does not stop. The window stays
            ' raised, but the result is False.
            If blnGiveIEWindowInputFocus = True Then
                If SetFocus_Browser(hwndIEServer, IntPtr.Zero, False) = False Then
                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn = True Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), _
                                "Call to -> SetFocus_Browser(hwndIEServer(" & Hex(hwndIEServer.ToInt32) & "), False) -> FAILED -> IE Window is locked and does not allow interaction -> Ignore and CONTINUE!",
                                intIndentLev:=1)
                        End If
                    End If
                Else
                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn = True Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), _
                                "Call to -> SetFocus_Browser(hwndIEServer(" & Hex(hwndIEServer.ToInt32) & "), False) -> SUCCESS -> IE Window given Input Focus", _
                                intIndentLev:=1)
                        End If
                    End If
                    ' Success is set only here and in the no-focus branch, so the result means the
                    ' window was raised and every requested step worked.
                    blnSuccess = True
                End If

            Else
                blnSuccess = True
            End If
        Else
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "(hwndIEServer = 0) -> Cannot Give IE Window Top Z-Order!", intIndentLev:=1)
                End If
            End If
        End If

ExitProc:
        On Error Resume Next

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod(), intIndentLev:=1)
            End If
        End If

        ' ExitProc is the single exit point. Early exits through GoTo ExitProc return False
        ' because blnSuccess keeps its initial value.
        GiveIEWindowTopMostZOrder = blnSuccess

        Exit Function

ErrorHandler:
        Dim lngErrNum As Integer
        Dim strErrMsg As String

        lngErrNum = Err.Number
        strErrMsg = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), lngErrNum, strErrMsg)
            End If
        End If

        ' After logging, execution resumes at the next statement. For example, an error while
        ' raising the window still lets the focus step run and decide the result.
        Resume Next

    End Function


#End Region

End Class
