Imports GalvoTra
Imports EvlaRo
Imports FTCollection
Imports mshtml

Partial Public Class CTargetBrowserHelper
    'DECLARE A DIAGNOSTICS OBJECT VARIABLE FOR THIS CLASS

    Public Function FindParentTableCellElem(ByVal objHTMLElem As mshtml.IHTMLElement) As mshtml.IHTMLElement
        'PURPOSE: Starting with the Passed Element "objHTMLElem", drive UP the REAL
        '         html DOM until an ELEMENT (ie: nodeType = 1) is found with tagname
        '         of "TD" or "TH"
        'RETURNS: Found Table Cell Element or nothing if NOT found

        Dim lngErrNum As Integer
        Dim strErrDescr As String
        Dim objParentNode As mshtml.IHTMLDOMNode = Nothing
        Dim objElemIndex As mshtml.IHTMLDOMNode = Nothing
        Dim objElemParent As mshtml.IHTMLElement = Nothing
        Dim objRetTableCellElem As mshtml.IHTMLElement

        On Error GoTo ErrorHandler
        objRetTableCellElem = Nothing

        If objHTMLElem Is Nothing Then
            '* Passed HTML Element Object is NOT valid -> Ignore
            Exit Function
        End If

        ' MSHTML reports tag names of HTML elements in upper case, so these exact comparisons
        ' match "td" and "th" tags as well.
        If objHTMLElem.tagName = "TD" Or objHTMLElem.tagName = "TH" Then
            '* THIS is the Table Cell Element that we are looking for ..
            objRetTableCellElem = objHTMLElem
            GoTo NormalExit
        End If

        '* NOT a Table Cell Element -> Find Parent Elem with tagname of
        '  "TD" or "TH" (Table Cell). Drill up through the
        '   REAL HTML DOM via the "parentNode" property (VIA
        '  the IHTMLDOMNode Interface)
        objElemIndex = objHTMLElem
        objParentNode = objElemIndex.parentNode

        Do While Not (objParentNode Is Nothing)
            ' Only element nodes (nodeType 1) are tested against tag names. The walk ends when
            ' parentNode returns Nothing above the document root, leaving the result as Nothing.
            If objParentNode.nodeType = 1 Then
                '* Is an ELEMENT -> See if this is a "Table Cell" Element
                objElemParent = objParentNode

                Select Case objElemParent.tagName
                    ' Reaching a row, table, script or the root element before any TD or TH means
                    ' the start element is not inside a cell of its nearest table. Stopping here
                    ' keeps the walk from climbing on and returning a cell of an outer, enclosing
                    ' table.
                    Case "HTML",
                            "/TD",
                            "/TH",
                            "TR",
                            "/TR",
                            "TABLE",
                            "/TABLE",
                            "SCRIPT", "/SCRIPT"
                        '* We have gone past the LIMIT for the starting element
                        '  EXIT FUNCTION
                        If mobjDiagnostics Is Nothing = False Then
                            If mobjDiagnostics.IsTraceOn = True Then
                                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod,
                                                             "Found Parent Element with TagName='" & objElemParent.tagName & "' -> Stop looking .. " &
                                                             "Could NOT resolve to a 'Table Cell' Element")
                            End If
                        End If
                        GoTo NormalExit

                    Case "TD", "TH"
                        '* Found it ..
                        objRetTableCellElem = objElemParent
                        LogElemDetails(objElemParent, Reflection.MethodBase.GetCurrentMethod, "Found Parent 'Table Cell' Element -> objElemParent", 1)
                        GoTo NormalExit

                End Select

            End If

            objParentNode = objParentNode.parentNode
        Loop

        If mobjDiagnostics Is Nothing = False Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod,
                                             "Could NOT resolve to a 'Table Cell' Element")
            End If
        End If

NormalExit:
        On Error Resume Next

        objParentNode = Nothing
        objElemIndex = Nothing
        objElemParent = Nothing
        ' The function result is assigned only here. Every path that found or failed to find a
        ' cell must pass through NormalExit to return it.
        FindParentTableCellElem = objRetTableCellElem
        Exit Function

ErrorHandler:
        lngErrNum = Err.Number
        strErrDescr = Err.Description
        If mobjDiagnostics Is Nothing = False Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDescr)
            End If
        End If
        ' After logging, execution continues with the statement that follows the one that failed
        ' instead of leaving the function. The walk may therefore go on, and the result is
        ' whatever objRetTableCellElem holds when NormalExit is reached.
        Resume Next

    End Function

    Public Function FindPrevSiblingElemByTagName(ByVal objHTMLElem As mshtml.IHTMLElement, ByVal strTargetTagName As String) As mshtml.IHTMLElement
        'PURPOSE: Get the FIRST Prev Sibling Element Before Current Node for PASSED HTML Element
        '         whose tagname matches the passed tagname
        'RETURNS: HTML Element if FOUND otherwise NOTHING
        'NOTES:   Process steps through ALL Prev Siblings Starting with nearest THEN
        '         each one until one satisfies the requesting parameters
        'EXAMPLE:
        '   The caller may locate a TD element first and then search backwards
        '   with this routine UNTIL a Script Element has been encountered.
        Dim objHTMLNode As mshtml.IHTMLDOMNode = Nothing
        Dim objPrevElemSibling As mshtml.IHTMLDOMNode = Nothing
        Dim objElem As mshtml.IHTMLElement = Nothing
        Dim lngErrNum As Integer
        Dim strErrDescr As String

        On Error GoTo ErrorHandler
        FindPrevSiblingElemByTagName = Nothing

        If objHTMLElem Is Nothing = True Or strTargetTagName = "" Then
            Exit Function
        End If

        '* Get to the PREV SIBLING Node for PASSED HTML ELEMENT
        objHTMLNode = objHTMLElem
        objPrevElemSibling = objHTMLNode.previousSibling

        ' Only preceding siblings are examined, nearest first. Text and other non-element nodes
        ' are passed over, and ancestors are never searched.
        Do While Not (objPrevElemSibling Is Nothing)
            If objPrevElemSibling.nodeType = 1 Then
                '* Is an element (NodeType = 1)
                objElem = objPrevElemSibling

                ' The comparison is exact and case-sensitive against MSHTML's upper-case tag
                ' names, so the caller must pass upper case, e.g. "SCRIPT". An empty tag name
                ' returns Nothing without searching.
                If objElem.tagName = strTargetTagName Then
                    '* Have FOUND the Target Element ....
                    FindPrevSiblingElemByTagName = objElem
                    Exit Do

                Else
                    '* NOT What we want.
                End If

            Else
                If objPrevElemSibling.nodeType = 3 Then
                    '* FOUND a TEXT NODE ...

                End If
            End If

            '* GET NEXT PREV SIBLING
            objPrevElemSibling = objPrevElemSibling.previousSibling

        Loop

NormalExit:
        On Error Resume Next

        '*******************************************************************
        '* GIVE BACK ALL AUTO NODES ********************************************
        objHTMLNode = Nothing
        objPrevElemSibling = Nothing
        objElem = Nothing

        Exit Function

ErrorHandler:
        lngErrNum = Err.Number
        strErrDescr = Err.Description
        If mobjDiagnostics Is Nothing = False Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDescr)
            End If
        End If
        Resume Next
    End Function

    Public Function GetBrowserTypeAsString(ByVal venmBrowserType As GalvoTra.genmBrowserType) As String
        'PURPOSE: This function Returns the Passed genmBrowserType value as a string
        'RETURNS: "genmBrowserType" Enumeration value converted to a string

        Dim lngErrNum As Integer
        Dim strErrDescr As String

        On Error GoTo ErrorHandler
        GetBrowserTypeAsString = ""
        ' ToString gives the enum member's name. A numeric value with no defined member comes back
        ' as its digits, e.g. "99".
        GetBrowserTypeAsString = venmBrowserType.ToString

NormalExit:
        On Error Resume Next
        Exit Function

ErrorHandler:
        lngErrNum = Err.Number
        strErrDescr = Err.Description
        If mobjDiagnostics Is Nothing = False Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDescr)
            End If
        End If
        Resume Next

    End Function
    Public Sub GetChildTablesRowColPos(ByVal objParentTable As mshtml.IHTMLTable, ByVal objChildTable As mshtml.IHTMLTable, ByRef intChildTableRowPos As Integer, ByRef intChildTableColPos As Integer)
        'PURPOSE: The passed Child Table Argument is in the passed Parent Table. Loop through 
        '         Table Looking for the Table Cell which Contains the Child Table. Once we
        '         find, find the Row, Col (Generic Row, Col coordinates) for that Table Cell.
        'RETURNS: 1). intChildTableRowPos, 2). intChildTableColPos
        '           If Row, Col values == 0, then could not locate child table.

        Dim objHTMLTableRow As mshtml.IHTMLTableRow
        Dim objHTMLTableCell As mshtml.IHTMLTableCell
        Dim intCurRow As Integer
        Dim intCurCol As Integer
        Dim lngErrNum As Integer
        Dim strErrDescr As String

        On Error GoTo ErrorHandler
        If mobjDiagnostics Is Nothing = False Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceEnter(Reflection.MethodBase.GetCurrentMethod, 2)
            End If
        End If

        ' Both outputs are zeroed before any check. (0,0) is therefore the result for a Nothing
        ' table, for the same table passed twice, and for a child table that was not found.
        intChildTableRowPos = 0
        intChildTableColPos = 0

        If objParentTable Is Nothing = True Or objChildTable Is Nothing = True Then
            GoTo NormalExit
        End If

        If (objParentTable Is objChildTable) = True Then
            '* The two tables are the SAME. DO NOTHING
            GoTo NormalExit
        End If

        '* Parent Table and Child Table are NOT the SAME
        intCurRow = 0
        ' Positions are 1-based and count cells as they appear in each row's cells collection,
        ' ignoring rowspan and colspan. A child table in the third cell of the second row gives
        ' (2,3).
        For Each objHTMLTableRow In objParentTable.rows

            intCurRow = intCurRow + 1
            intCurCol = 0
            For Each objHTMLTableCell In objHTMLTableRow.cells
                intCurCol = intCurCol + 1

                If mobjDiagnostics Is Nothing = False Then
                    If mobjDiagnostics.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod,
                                                     "See if Elem is in Row " & intCurRow & ", Col " & intCurCol,
                                                     2)

                    End If
                End If

                ' The first cell, in row then column order, for which IsElemsParentTableCell
                ' returns True supplies the position. Later cells are not examined.
                If IsElemsParentTableCell(objHTMLTableCell, objChildTable) = True Then
                    '* OK, found the Table Cell that the child table is HOUSED in.
                    '   Return the Relative [Row,Col] Position of the Housing Table Cell
                    '   of the Child Table.
                    intChildTableRowPos = intCurRow
                    intChildTableColPos = intCurCol

                    If mobjDiagnostics Is Nothing = False Then
                        If mobjDiagnostics.IsTraceOn = True Then
                            mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod,
                                                         "*** -> FOUND Elem in Row " & intCurRow & ", Col " & intCurCol,
                                                         3)
                        End If
                    End If
                    GoTo NormalExit
                End If

            Next
        Next

        If mobjDiagnostics Is Nothing = False Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod,
                                             "*** -> Elem was NOT found in Table!",
                                             3)
            End If
        End If

NormalExit:
        On Error Resume Next
        ' With no diagnostics object the outputs are already final, so the trace-only work below
        ' is skipped.
        If mobjDiagnostics Is Nothing = True Then
            Exit Sub
        End If

        If mobjDiagnostics.IsTraceOn = True Then
            If intChildTableRowPos = 0 Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod,
                                             "Could NOT locate the Child Table -> Return Position (Row,Col) = (" & CStr(intChildTableRowPos) & "," & CStr(intChildTableColPos) & ")")
            Else
                ' The table objects are also read through IHTMLElement here only to put their
                ' sourceIndex values into the trace line.
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod,
                                             "objParentTable (SourceIndex=" & CType(objParentTable, mshtml.IHTMLElement).sourceIndex &
                                             "); objChildTable (SourceIndex=" & CType(objChildTable, mshtml.IHTMLElement).sourceIndex &
                                             ") -> Child Table's Position (Row,Col) = (" & CStr(intChildTableRowPos) & "," & CStr(intChildTableColPos) & ")",
                                             2)

            End If

            mobjDiagnostics.AddTraceExit(Reflection.MethodBase.GetCurrentMethod)
        End If

        Exit Sub

ErrorHandler:
        lngErrNum = Err.Number
        strErrDescr = Err.Description
        If mobjDiagnostics Is Nothing = False Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDescr)
            End If
        End If
        Resume Next
    End Sub
    Public Function GetElemAttribute(ByVal objElem As mshtml.IHTMLElement, ByVal venmElemAttribute As GalvoTra.genmElemAttribute, Optional ByRef strReturnValue As String = Nothing) As String

        'PACKAGE: FTTechBrowser

        'PURPOSE: Returns the value for the passed element's specified attribute.

        'RETURNS: Value associated with particular passed Attribute or "no value" if none
        '         was set for the passed element. This function CHECKS for NULL first then IF
        '         NULL then an empty string is returned;  otherwise if NOT
        '         DbNull, the specified attribute is returned.

        Dim strAttributeName As String = ""

        ' Any error here jumps straight to NormalExit without tracing, so the caller gets ""
        ' unless strReturnValue was already assigned.
        On Error GoTo NormalExit
        GetElemAttribute = ""
        ' The ByRef output is reset first, so a caller reusing a variable never sees a stale value
        ' on a Nothing element or an unknown attribute.
        strReturnValue = ""

        If objElem Is Nothing = True Then
            Exit Function
        End If

        'Create appropriate attribute from passed enum value ..
        Select Case venmElemAttribute
            Case genmElemAttribute.ElemAttribute_Name
                strAttributeName = "Name"
            Case genmElemAttribute.ElemAttribute_Type
                strAttributeName = "type"
            Case genmElemAttribute.ElemAttribute_Value
                strAttributeName = "value"
            Case genmElemAttribute.ElemAttribute_href
                strAttributeName = "href"
            Case genmElemAttribute.ElemAttribute_Alt
                strAttributeName = "Alt"
            Case genmElemAttribute.ElemAttribute_Src
                strAttributeName = "Src"
            Case genmElemAttribute.ElemAttribute_Headers
                strAttributeName = "Headers"
            Case genmElemAttribute.ElemAttribute_CellIndex
                strAttributeName = "CellIndex"
            Case genmElemAttribute.ElemAttribute_Caption
                strAttributeName = "Caption"
            Case genmElemAttribute.ElemAttribute_Summary
                strAttributeName = "Summary"
            Case genmElemAttribute.ElemAttribute_Cols
                strAttributeName = "Cols"
            Case genmElemAttribute.ElemAttribute_Checked
                strAttributeName = "checked"
            Case Else
                strAttributeName = ""
        End Select

        ' An enum value with no name mapped above yields "" without touching the element.
        If strAttributeName = "" Then
            '* Submitted Attributename is not understood -> Return ""
            strReturnValue = ""
        Else
            ' MSHTML returns a null variant, seen in .NET as DBNull, when the attribute is not set
            ' on the element. That case is reported as "".
            If IsDBNull(objElem.getAttribute(strAttributeName)) = True Then
                strReturnValue = ""
            Else
                '*   The property has been set; therefore, return its value -> assigned
                '   to "strReturnValue" prior to leaving.
                strReturnValue = objElem.getAttribute(strAttributeName)
            End If
        End If

         '* ASSIGN STRING VALUE AS FUNCTION RETURN VALUE *

NormalExit:
        On Error Resume Next
        GetElemAttribute = strReturnValue

        Exit Function

    End Function

    Public Function GetElemCaption(ByVal objHTMLElem As mshtml.IHTMLElement) As String
        'PURPOSE:   Return Element Caption
        'RETURNS:   Element Caption OR ""
        'ASSUMES:   Currently identified MSHTML HTMLElement is valid

        Dim lngErrNum As Integer
        Dim strErrDescr As String
        Dim objHTMLElement As mshtml.IHTMLElement

        On Error GoTo ErrorHandler
        GetElemCaption = ""

        If objHTMLElem Is Nothing = True Then
            Exit Function
        End If

        objHTMLElement = objHTMLElem

        Select Case GetHTMLElemType(objHTMLElem, "", "")
            Case genmHtmlElemType.LabelElement,
                    genmHtmlElemType.SpanElement_IncludingSpanElem_AsInnerSection,
                    genmHtmlElemType.SpanElement_As_TableCellInnerSection,
                    genmHtmlElemType.TextList_ListItemsAndTermNameDesc,
                    genmHtmlElemType.ParagraphElement
                ' For labels, spans, list items and paragraphs the caption is the rendered text,
                ' including the text of any child elements.
                GetElemCaption = objHTMLElement.innerText

            Case genmHtmlElemType.SelectOption_OptionElem
                ' For an OPTION element the caption is its label, read through
                ' IHTMLOptionElement3.
                GetElemCaption = CType(objHTMLElem, mshtml.IHTMLOptionElement3).label

            Case genmHtmlElemType.SelectElement
                GetElemCaption = GetHTMLSelect_SelectedOptionCaption(objHTMLElem)

            Case genmHtmlElemType.ImageElement_IncludingClickHotSpots,
                    genmHtmlElemType.InputElement_Image
                ' For images and image inputs the alt text serves as the caption, and "" is
                ' returned when alt is not set.
                GetElemCaption = GetElemAttribute(objHTMLElem, genmElemAttribute.ElemAttribute_Alt)

            Case Else
                If ElemFormatsText(objHTMLElem, genmHtmlElemType.NotSet) = True Then
                    '* OK, ELEMENT is a FORMATTING ELEMENT. Is Similar to LABEL Elem and .. OTHER Formatting Elements
                    '  like Span Elements, etc. These tags are utilized for formatting text, and the "value" set
                    '  for these elements is "NOT SET (EMPTY STRING)".
                    GetElemCaption = objHTMLElement.innerText

                Else
                    '* OK, NO text formatting -> Get it's VALUE Attribute ..
                    GetElemCaption = GetElemAttribute(objHTMLElem, genmElemAttribute.ElemAttribute_Value)
                End If
        End Select

NormalExit:
        objHTMLElement = Nothing

        Exit Function

ErrorHandler:
        lngErrNum = Err.Number
        strErrDescr = Err.Description
        If mobjDiagnostics Is Nothing = False Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod,
                                             "Error " & lngErrNum & ": '" & strErrDescr)
            End If
        End If
        Resume Next
    End Function
    Public Function GetElemDetailStr(ByVal strLeadDetail As String, ByVal objElem As mshtml.IHTMLElement) As String
        'PURPOSE: Places the known details of the passed element into a single string

        Dim strValue As String = ""
        Dim strType As String = ""
        Dim strAlt As String = ""
        Dim strInnerText As String = ""
        Dim strReturn As String = ""
        Dim strElemName As String = ""
        Dim strSourceIndex As String = ""
        Dim strTagName As String = ""
        Dim strElemID As String = ""
        Dim strClassName As String = ""

        On Error GoTo ErrorHandler
        GetElemDetailStr = ""

        If objElem Is Nothing = True Then
            ' A fixed message is returned rather than "", so a trace line built from this result
            ' still shows that no element was passed.
            GetElemDetailStr = "objElem Is Nothing -> Exit Function"
            GoTo NormalExit
        End If

        ' GetElemAttribute fills the ByRef argument and catches its own errors, leaving "" for a
        ' missing or unreadable attribute. Its return value is ignored here.
        GetElemAttribute(objElem, genmElemAttribute.ElemAttribute_Name, strElemName)
        GetElemAttribute(objElem, genmElemAttribute.ElemAttribute_Type, strType)
        GetElemAttribute(objElem, genmElemAttribute.ElemAttribute_Alt, strAlt)
        GetElemAttribute(objElem, genmElemAttribute.ElemAttribute_Value, strValue)

        ' Each read below gets its own On Error Resume Next because executing that statement also
        ' clears Err. Err.Number then reflects only the read just made. Without the reset, one
        ' failed read would mark every later field as an error as well.
        On Error Resume Next

        ' A read that fails stores an "<Error n: 'description'>" marker in its field instead of
        ' aborting, so the remaining details are still collected and returned.
        strSourceIndex = objElem.sourceIndex
        If Err.Number <> 0 Then
            strSourceIndex = "<Error " & CType(Err.Number, String) & ": '" & Err.Description & "'>"
        End If

        On Error Resume Next

        strTagName = objElem.tagName
        If Err.Number <> 0 Then
            strTagName = "<Error " & CType(Err.Number, String) & ": '" & Err.Description & "'>"
        End If

        On Error Resume Next

        strElemID = objElem.id
        If Err.Number <> 0 Then
            strElemID = "<Error " & CType(Err.Number, String) & ": '" & Err.Description & "'>"
        End If

        On Error Resume Next

        strClassName = objElem.className
        If Err.Number <> 0 Then
            strClassName = "<Error " & CType(Err.Number, String) & ": '" & Err.Description & "'>"
        End If

        On Error Resume Next

        strInnerText = objElem.innerText
        If Err.Number <> 0 Then
            strInnerText = "<Error " & CType(Err.Number, String) & ": '" & Err.Description & "'>"
        End If

        ' For an INPUT element named "q" with type "text" and no class, alt, value or text, the
        ' result reads "lead -> SourceIndex[12]; TagName[INPUT]; ClassName[];Name[q]; ID[];
        ' Type[text]; Alt[]; Value[]; InnerText[]".
        strReturn = strLeadDetail &
                 " -> SourceIndex[" & strSourceIndex & "]; " &
                 "TagName[" & strTagName & "]; " &
                 "ClassName[" & strClassName & "];" &
                 "Name[" & strElemName & "]; " &
                 "ID[" & strElemID & "]; " &
                 "Type[" & strType & "]; " &
                 "Alt[" & strAlt & "]; " &
                 "Value[" & strValue & "]; " &
                 "InnerText[" & strInnerText & "]"

        GetElemDetailStr = strReturn

NormalExit:
        On Error Resume Next
        Exit Function

ErrorHandler:
        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If mobjDiagnostics Is Nothing = False Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod,
                                             "Error " & lngErrNumber & ": '" & strErrDesc)
            End If
        End If

        Resume Next
    End Function
    Public Function GetElemNode_FirstChild(ByVal objHTMLNode As mshtml.IHTMLDOMNode, Optional ByVal blnIgnoreDivElems As Boolean = False) As mshtml.IHTMLDOMNode
        'PURPOSE: Get the FIRST CHILD NODE for the PASSED NODE(objHTMLNode)
        'RETURNS: Returns object value or NOTHING
        'NOTES:
        '   o   The passed HTML Node can either be either a Window and/or
        '       Element Node Type.
        '   o   Non-element child nodes (text, comments, etc.) are skipped,
        '       so the returned node will either be an HTML ELEMENT
        '       (nodeType=1) or NOTHING.
        '   o   Case "genmHtmlElemType.FormatElem_DivElem"
        '       Whether a DIV Element as "FIRST" Child Node is skipped
        '       is based on the "blnIgnoreDivElems" parameter. If TRUE, then
        '       the search continues inside that DIV Element.

        Dim objFirstChildNode As mshtml.IHTMLDOMNode = Nothing
        Dim lngErrNum As Integer
        Dim strErrDescr As String

        On Error GoTo ErrorHandler
        GetElemNode_FirstChild = Nothing

        If objHTMLNode Is Nothing = True Then
            Exit Function
        End If

        '* Two(2) STEPS:
        '   o   FIRST:
        '       Get the first child node if NodeType = ELEMENT;
        '       otherwise, MOVE NEXT until end of list.
        '   o   SECOND:
        '       * IFF blnIgnoreDivElems is TRUE and "FIRST" Child Node is
        '         a DIV Element, then search inside that DIV Element.

        '* STEP ONE: GET FIRST CHILD NODE ************************************

        objFirstChildNode = objHTMLNode.firstChild
        ' Text, comment and other non-element first children are skipped by moving to the next
        ' element sibling. The result is therefore an element node or Nothing.
        If objFirstChildNode.nodeType = 1 Then
            '* Is this an Element type Node -> Yes, CHILD NODE IS AN ELEMENT NOT
            '  A TEXT, COMMENT OR OTHER TYPE NODE.
        Else
            '* it is a text type node, etc. -> Move Next
            objFirstChildNode = GetElemNode_NextSibling(objFirstChildNode)
        End If

        '*******************************************************************************
        '* STEP TWO: CHECK FOR A DIV ELEMENT ************************
        If blnIgnoreDivElems = True Then
            '* See if FIRST Child Element is a DIV Element. If so, search inside
            '   it .. RECURSIVE ON THIS FUNCTION
            If GetHTMLElemType(objFirstChildNode, "", "") = genmHtmlElemType.FormatElem_DivElem Then
                '* RECURSIVELY CALL THIS FUNCTION (IT WILL RETURN THE FIRST CHILD
                '  ELEMENT of the DIV Element)
                GetElemNode_FirstChild = GetElemNode_FirstChild(objFirstChildNode, blnIgnoreDivElems)
            Else
                '* NOT A DIV Element ... simply return the FIRST Child Node ..
                GetElemNode_FirstChild = objFirstChildNode
            End If
        Else
            '* blnIgnoreDivElems = FALSE -> Do NOT worry about skipping over a DIV Element
            '   simply pass the FIRST Child Node object value to the function.
            GetElemNode_FirstChild = objFirstChildNode
        End If

NormalExit:
        On Error Resume Next
        objFirstChildNode = Nothing
        Exit Function

ErrorHandler:
        lngErrNum = Err.Number
        strErrDescr = Err.Description
        If mobjDiagnostics Is Nothing = False Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod,
                                             "Error " & lngErrNum & ": '" & strErrDescr)
            End If
        End If
        Resume Next
    End Function
    Public Function GetElemNode_NextSibling(ByVal objHTMLNode As mshtml.IHTMLDOMNode) As mshtml.IHTMLDOMNode
        'PURPOSE: Get the FIRST Next Sibling Element Node After Current Node for PASSED HTML Node
        'RETURNS: HTML Node if FOUND otherwise NOTHING
        'NOTES:   Process steps through ALL Next Siblings Starting with nearest THEN
        '         each one until one is an ELEMENT (nodeType=1)

        Dim objHTMLDOMNode As mshtml.IHTMLDOMNode = Nothing
        Dim lngErrNum As Integer
        Dim strErrDescr As String

        On Error GoTo ErrorHandler
        GetElemNode_NextSibling = Nothing

        If objHTMLNode Is Nothing = True Then
            Exit Function
        End If

        objHTMLDOMNode = objHTMLNode.nextSibling
        ' Non-element siblings such as text (nodeType 3) and comments are passed over. Nothing is
        ' returned once the last sibling has been checked.
        Do While Not (objHTMLDOMNode Is Nothing)
            If objHTMLDOMNode.nodeType = 1 Then
                GetElemNode_NextSibling = objHTMLDOMNode
                Exit Do
            Else
                If objHTMLDOMNode.nodeType = 3 Then
                    '* FOUND a TEXT NODE ...
                    '   KEEP ON GOING!
                End If
            End If

            '* GET NEXT SIBLING
            objHTMLDOMNode = objHTMLDOMNode.nextSibling
        Loop

NormalExit:
        On Error Resume Next
        objHTMLDOMNode = Nothing
        Exit Function

ErrorHandler:
        lngErrNum = Err.Number
        strErrDescr = Err.Description
        If mobjDiagnostics Is Nothing = False Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod,
                                             "Error " & lngErrNum & ": '" & strErrDescr)
            End If
        End If
        Resume Next
    End Function
    Public Function GetElemNode_PrevSibling(ByVal objHTMLNode As mshtml.IHTMLDOMNode) As mshtml.IHTMLDOMNode
        'PURPOSE: Get the FIRST Prev Sibling Element Node Before Current Node for PASSED HTML Node
        'RETURNS: HTML Node if FOUND otherwise NOTHING
        'NOTES:   Process steps through ALL Prev Siblings Starting with nearest THEN
        '         each one until one is an ELEMENT (nodeType=1)

        Dim objHTMLDOMNode As mshtml.IHTMLDOMNode = Nothing
        Dim lngErrNum As Integer
        Dim strErrDescr As String

        On Error GoTo ErrorHandler
        GetElemNode_PrevSibling = Nothing

        If objHTMLNode Is Nothing = True Then
            Exit Function
        End If

        objHTMLDOMNode = objHTMLNode.previousSibling
        ' Non-element siblings are passed over in the same way, walking toward the first child.
        ' Nothing is returned when no earlier element sibling exists.
        Do While Not (objHTMLDOMNode Is Nothing)
            If objHTMLDOMNode.nodeType = 1 Then
                GetElemNode_PrevSibling = objHTMLDOMNode
                Exit Do
            Else
                If objHTMLDOMNode.nodeType = 3 Then
                    '* FOUND a TEXT NODE ...
                    '   KEEP ON GOING!
                End If
            End If

            '* GET NEXT PREV SIBLING
            objHTMLDOMNode = objHTMLDOMNode.previousSibling
        Loop

NormalExit:
        On Error Resume Next
        objHTMLDOMNode = Nothing
        Exit Function

ErrorHandler:
        lngErrNum = Err.Number
        strErrDescr = Err.Description
        If mobjDiagnostics Is Nothing = False Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod,
                                             "Error " & lngErrNum & ": '" & strErrDescr)
            End If
        End If
        Resume Next
    End Function

    Public Sub GetElemsById(ByVal colElems As mshtml.IHTMLElementCollection, ByRef strElemID As String, ByVal colResultingElems As FTCollection.CGeneric_Collection)
        'PURPOSE:   Search the passed elements collection for any element(s) that
        '           match the passed element ".id" (case insensitive).
        'RETURNS:   Collection of Element(s) that match the passed
        '           id. IE: returns collection containing all Elements by
        '           that specific id string.
        'ASSUMES:   The result collection object MUST be fully instantiated ---
        '           otherwise, a "NULL REFERENCE" error will be thrown.

        Dim objElem As mshtml.IHTMLElement
        Dim lngErrNum As Integer
        Dim strErrDescr As String

        On Error GoTo ErrorHandler
        If mobjDiagnostics Is Nothing = False Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceEnter(Reflection.MethodBase.GetCurrentMethod, 3)
            End If
        End If

        ' The result collection is emptied on every call, so results from an earlier search never
        ' remain in it.
        colResultingElems.Clear()

        If colElems Is Nothing = True OrElse colElems.length = 0 OrElse
            colResultingElems Is Nothing = True Then
            '* Not enough info parameters to provide a trip thru the items list -> Exit
            GoTo NormalExit
        End If

        If mobjDiagnostics Is Nothing = False Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod,
                                             "Search through elements for matching ELEMENT ID => '" & strElemID & "'")
            End If
        End If

        For Each objElem In colElems
            ' Both sides are upper-cased, so the match ignores case. Every matching element is
            ' added in collection order, so duplicate ids all appear in the result.
            If UCase(strElemID) = UCase(objElem.id) Then
                colResultingElems.Add(objElem)
            End If
        Next

NormalExit:
        On Error Resume Next
        If mobjDiagnostics Is Nothing = True Then
            Exit Sub
        End If

        If mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceExit(Reflection.MethodBase.GetCurrentMethod, 3)
        End If
        Exit Sub

ErrorHandler:
        lngErrNum = Err.Number
        strErrDescr = Err.Description
        If mobjDiagnostics Is Nothing = False Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod,
                                             "Error " & lngErrNum & ": '" & strErrDescr)
            End If
        End If
        Resume Next

    End Sub

    Public Sub GetElemsByName(ByVal colElems As mshtml.IHTMLElementCollection, ByRef strElemName As String, ByVal colResultingElems As FTCollection.CGeneric_Collection)
        'PURPOSE:   Search the passed elements collection for any element(s) that
        '           match the passed element name (case insensitive).
        'RETURNS:   Collection of Element(s) that match the passed
        '           name. IE: returns collection containing all Elements by
        '           that specific name.
        'ASSUMES:   The result collection object MUST be fully instantiated ---
        '           otherwise, a "NULL REFERENCE" error will be thrown.

        Dim strFieldVal As String
        Dim objElem As mshtml.IHTMLElement
        Dim lngErrNum As Integer
        Dim strErrDescr As String

        On Error GoTo ErrorHandler
        If mobjDiagnostics Is Nothing = False Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceEnter(Reflection.MethodBase.GetCurrentMethod, 3)
            End If
        End If

        colResultingElems.Clear()

        If colElems Is Nothing = True OrElse colElems.length = 0 OrElse
            colResultingElems Is Nothing = True Then
            '* Not enough info parameters to provide a trip thru the items list -> Exit
            GoTo NormalExit
        End If

        If mobjDiagnostics Is Nothing = False Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod,
                                             "Search through elements for matching ELEMENT NAME => '" & strElemName & "'")
            End If
        End If

        For Each objElem In colElems
            ' An element with no name attribute yields "" here. An empty strElemName therefore
            ' matches every unnamed element in the collection.
            strFieldVal = GetElemAttribute(objElem, genmElemAttribute.ElemAttribute_Name)
            ' The comparison ignores case, and every matching element is added in collection
            ' order.
            If UCase(strElemName) = UCase(strFieldVal) Then
                colResultingElems.Add(objElem)
            End If
        Next

NormalExit:
        On Error Resume Next
        If mobjDiagnostics Is Nothing = True Then
            Exit Sub
        End If

        If mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceExit(Reflection.MethodBase.GetCurrentMethod, 3)
        End If
        Exit Sub

ErrorHandler:
        lngErrNum = Err.Number
        strErrDescr = Err.Description
        If mobjDiagnostics Is Nothing = False Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod,
                                             "Error " & lngErrNum & ": '" & strErrDescr)
            End If
        End If
        Resume Next

    End Sub

End Class
