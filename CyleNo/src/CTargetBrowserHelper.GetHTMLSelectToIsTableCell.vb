' Reads values and state from live MSHTML elements for the CTargetBrowserHelper class: the chosen
' option and option count of a SELECT, the row and cell counts of a TABLE, whether an element sits
' inside a given table cell, the text worth copying from an element, and whether an element is a
' text box or is visible. Each method first stores a fallback result and then runs under an error
' handler. That handler logs through mobjDiagnostics when tracing is on and resumes at the next
' statement, so a failing COM call leaves the fallback or a partial value instead of raising.
' Several methods build on each other: the caption reader calls the option reader, and
' IsElemVisible picks one of two visibility tests from mobjSessionSettings.IEVersion.
' mobjDiagnostics and mobjSessionSettings are only read here.
Option Strict Off
Option Explicit On
Imports EvlaRo
Imports EvlaRo.CDiag
Imports FTCollection.CCollection
Imports JalriRel
Imports JalriRel.CSessionSettings
Imports GalvoTra
Imports System.Reflection
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports FTWin32
Imports mshtml


Partial Public Class CTargetBrowserHelper

#Region "Type Library Declarations"

#End Region

#Region "Class Variables"

    ' Diagnostx

#End Region

#Region "Class Control Methods"

#End Region

#Region "HTML Control Methods"

#Region "GetSelect"
    ''' <summary>
    ''' Returns the OPTION element at the SELECT's selectedIndex. It returns Nothing when the input
    ''' is Nothing, is not a SELECT, or the lookup fails.
    ''' </summary>
    Public Function GetHTMLSelect_SelectedOption(ByVal objHTMLElem As IHTMLElement) As IHTMLElement

        Dim objSelectElem As IHTMLSelectElement
        Dim objOptionElem As IHTMLElement

        On Error GoTo ErrorHandler

        GetHTMLSelect_SelectedOption = Nothing

        If objHTMLElem Is Nothing Then Exit Function

        ' The tag test is an exact, case-sensitive match against "SELECT", and any other element
        ' leaves the result Nothing.
        If objHTMLElem.tagName <> "SELECT" Then Exit Function

        objSelectElem = objHTMLElem
        ' The element is read through IHTMLSelectElement, and item() is asked for the option at
        ' the current selected index. With the third option chosen, selectedIndex is 2 and item(2)
        ' is returned.
        objOptionElem = objSelectElem.item(objSelectElem.selectedIndex)

        GetHTMLSelect_SelectedOption = objOptionElem

        ' Past this point errors are ignored, so releasing the local reference cannot reach the
        ' handler.
        On Error Resume Next

        objSelectElem = Nothing
        Exit Function

' Shared handler pattern: Err is captured before any other call can reset it, and it is logged
' only when diagnostics exist and tracing is on. Resume Next then continues after the failing
' statement, so the return value keeps whatever was assigned before the failure.
ErrorHandler:

        Dim lngErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description
        If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error " & lngErrorNumber & ": '" & strErrorDescription)

        Resume Next

    End Function

    ''' <summary>
    ''' Returns the caption text of the chosen option, built on GetHTMLSelect_SelectedOption. It
    ''' returns an empty string when that method yields Nothing, for example for a non-SELECT
    ''' element.
    ''' </summary>
    Public Function GetHTMLSelect_SelectedOptionCaption(ByVal objHTMLElem As IHTMLElement) As String

        Dim objOptionElem As IHTMLElement

        On Error GoTo ErrorHandler

        GetHTMLSelect_SelectedOptionCaption = ""

        objOptionElem = GetHTMLSelect_SelectedOption(objHTMLElem)

        If objOptionElem IsNot Nothing Then

            ' innerText gives the rendered text of the option, not its value attribute.
            GetHTMLSelect_SelectedOptionCaption = objOptionElem.innerText

        End If

        On Error Resume Next

        objOptionElem = Nothing
        Exit Function

ErrorHandler:

        Dim lngErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description
        If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error " & lngErrorNumber & ": '" & strErrorDescription)

        Resume Next

    End Function

    ''' <summary>
    ''' Returns selectedIndex directly, with -1 as the fallback. There is no tag check: if the
    ''' element does not support IHTMLSelectElement the cast raises, the handler resumes past the
    ''' assignment, and -1 is returned.
    ''' </summary>
    Public Function GetHTMLSelect_SelectedOptionNumber(ByVal objHTMLElem As IHTMLElement) As Integer

        On Error GoTo ErrorHandler

        GetHTMLSelect_SelectedOptionNumber = -1

        If objHTMLElem IsNot Nothing Then
            GetHTMLSelect_SelectedOptionNumber = CType(objHTMLElem, IHTMLSelectElement).selectedIndex
        End If

        On Error Resume Next
        Exit Function

ErrorHandler:

        Dim lngErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description
        If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error " & lngErrorNumber & ": '" & strErrorDescription)

        Resume Next

    End Function
    ''' <summary>
    ''' Counts the options of a SELECT by walking its direct children. Each OPTGROUP contributes the
    ''' number of its own children, and every other child contributes one. For a SELECT holding
    ''' OPTION, then an OPTGROUP with three children, then OPTION, the result is 1 + 3 + 1 = 5.
    ''' </summary>
    Public Function GetHTMLSelectTotalCount(ByVal objHTMLElem As IHTMLElement) As Integer
        Dim objHTMLSelect As IHTMLSelectElement = Nothing
        Dim objSelectChildElems As IHTMLElementCollection
        Dim objSelectChildElem As IHTMLElement
        Dim objOptGroupChildElems As IHTMLElementCollection
        Dim objOptGroupElem As IHTMLElement
        Dim intOptionsCount As Integer
        Dim lngOptionsCount As Integer
        Dim I As Integer
        Dim J As Integer
        Dim objHTMLChildElems As IHTMLElementCollection = Nothing

        On Error GoTo ErrorHandler

        GetHTMLSelectTotalCount = 0

        If objHTMLElem Is Nothing Then Exit Function

        If objHTMLElem.tagName <> "SELECT" Then Exit Function

        ' children holds only direct element children, which is why OPTGROUP contents must be
        ' counted in a second, inner loop.
        objSelectChildElems = objHTMLElem.children

        For I = 0 To objSelectChildElems.length - 1
            objSelectChildElem = objSelectChildElems.item(I)
            ' Trim and UCase make the OPTGROUP test tolerant of spacing and letter case, unlike
            ' the SELECT check above.
            If UCase(Trim(objSelectChildElem.tagName)) = "OPTGROUP" Then

                ' OptGroup grouping element -> Compute total Options child elements
                objOptGroupElem = objSelectChildElem
                objOptGroupChildElems = objOptGroupElem.children

                ' Child tags inside the group are not inspected and each child adds one, so an
                ' empty OPTGROUP adds nothing.
                For J = 0 To objOptGroupChildElems.length - 1

                    ' Add Option count to return value variable
                    lngOptionsCount = lngOptionsCount + 1

                Next J

            Else

                ' Not an OptGrouip grouping element -> Add Option count to return value variable
                lngOptionsCount = lngOptionsCount + 1

            End If
        Next I

        ' If an error interrupts the walk, Resume Next lets the loops go on, and the count
        ' gathered so far is still returned.
        GetHTMLSelectTotalCount = lngOptionsCount

        On Error Resume Next

        objHTMLSelect = Nothing
        objHTMLChildElems = Nothing
        Exit Function

ErrorHandler:

        Dim lngErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description
        If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error " & lngErrorNumber & ": '" & strErrorDescription)

        Resume Next

    End Function

#End Region

#Region "GetTable"

    ''' <summary>
    ''' Returns the cell count of one table row, used as the table's column count. intRowBased is a
    ''' zero-based row index, and zero or a negative value falls back to the first row. A cell
    ''' spanning several columns still counts once, since only cells.length is read.
    ''' </summary>
    Public Function GetTotalTableColumns(ByVal objTableElem As IHTMLTable, Optional intRowBased As Integer = 0) As Integer
        Dim objHTMLTableRow As IHTMLTableRow = Nothing
        Dim lngTotalCells As Integer

        On Error GoTo ErrorHandler

        GetTotalTableColumns = 0

        If objTableElem Is Nothing Then Exit Function
        ' The tag is compared after UCase, so "table" in any case passes, while any other element
        ' returns 0.
        If UCase(CType(objTableElem, IHTMLElement).tagName) <> "TABLE" Then Exit Function

        ' If no specific row # provided, use first row available
        If intRowBased > 0 Then
            ' With intRowBased = 2 the third row is read. An index past the last row either yields
            ' no row or raises an error that the handler logs; in both cases the result stays 0.
            objHTMLTableRow = objTableElem.rows.item(intRowBased)
        Else
            objHTMLTableRow = objTableElem.rows.item(0)
        End If

        ' A table with no rows leaves the row Nothing, so 0 is returned.
        If objHTMLTableRow IsNot Nothing Then
            lngTotalCells = objHTMLTableRow.cells.length
            GetTotalTableColumns = lngTotalCells
        End If

        On Error Resume Next


        objHTMLTableRow = Nothing
        Exit Function

ErrorHandler:

        Dim lngErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description
        If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error " & lngErrorNumber & ": '" & strErrorDescription)

        Resume Next

    End Function

    ''' <summary>
    ''' Returns the length of the table's rows collection, which covers every section of that table.
    ''' It returns 0 for Nothing or for a non-TABLE element.
    ''' </summary>
    Public Function GetTotalTableRows(ByVal objTableElem As IHTMLTable) As Integer
        Dim lngTotalRows As Integer

        On Error GoTo ErrorHandler

        ' The local starts at 0, but only the assignment to the function name below sets the
        ' return value; early exits rely on Integer's default of 0.
        lngTotalRows = 0

        If objTableElem Is Nothing Then Exit Function
        If UCase(CType(objTableElem, IHTMLElement).tagName) <> "TABLE" Then Exit Function

        lngTotalRows = objTableElem.rows.length

        GetTotalTableRows = lngTotalRows

        On Error Resume Next

        Exit Function
ErrorHandler:

        Dim lngErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description
        If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error " & lngErrorNumber & ": '" & strErrorDescription)

        Resume Next

    End Function

    ''' <summary>
    ''' Returns True only when the nearest TD or TH ancestor of objChildElem is the very object
    ''' passed as objParentTableCellElem, compared by reference with Is. The walk starts at the
    ''' child's parent, skips non-element nodes, and stops at the first cell it meets. So if an
    ''' inner cell of a nested table lies between the child and the candidate, the result is False.
    ''' </summary>
    Public Function IsElemsParentTableCell(ByVal objParentTableCellElem As IHTMLTableCell,
                            ByVal objChildElem As IHTMLElement) As Boolean
        Dim objChildDOM As IHTMLDOMNode = Nothing
        Dim objParentDOM As IHTMLDOMNode = Nothing
        Dim objParentElem As IHTMLElement = Nothing

        On Error GoTo ErrorHandler

        IsElemsParentTableCell = False

        ' Or evaluates both tests, and either argument being Nothing returns False before any DOM
        ' access.
        If objParentTableCellElem Is Nothing Or objChildElem Is Nothing Then Exit Function

        ' Get Child Element's Parent DOM node
        objChildDOM = objChildElem
        ' Assigning to IHTMLDOMNode makes parentNode and nodeType reachable. The walk then climbs
        ' through objParentDOM until a cell is met or parentNode runs out at the top of the tree.
        objParentDOM = objChildDOM.parentNode

        ' Tracing reads the parent as an IHTMLElement. If that cast fails, the handler logs it and
        ' resumes, so tracing does not stop the walk.
        If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Examine FIRST Parent Elem (SourceIndex=" & CType(objParentDOM, IHTMLElement).sourceIndex &
                                           "; TagName=" & CType(objParentDOM, IHTMLElement).tagName & ")", 3)

        ' For each Parent DOM Node until there is no more left
        Do While Not (objParentDOM Is Nothing)

            ' If Parent DOM node is of type "Element"
            If objParentDOM.nodeType = 1 Then

                ' Convert Parent DOM Node to IHTMLElement object so that we have access to its properties
                objParentElem = objParentDOM


                ' If the element is a TableCell -> Check if its the same a the CandidateParentTableCell element
                If objParentElem.tagName = "TD" Or objParentElem.tagName = "TH" Then

                    ' If the Child Element's Parent Table Cell is the same as the Candidate Parent Table Cell
                    If objParentElem Is objParentTableCellElem Then

                        ' On a match, the method logs at detail level 4 and returns True.
                        If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "*** -> Child Elem's Parent Table Cell (SourceIndex=" &
                                    objParentElem.sourceIndex & ") IS the SAME as the Candidate Parent Table Cell!", 4)

                        IsElemsParentTableCell = True
                        ' The first cell met settles the answer, so the walk ends here.
                        Exit Do

                    Else

                        ' If Parent Element's parent is not NOT the Parent Table Cell, then exit
                        If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Child Elem's Parent Table Cell (SourceIndex=" &
                                objParentElem.sourceIndex & ") IS NOT the SAME as the Candidate Parent Table Cell (SourceIndex=" & CType(objParentTableCellElem, IHTMLElement).sourceIndex & ")!", 3)
                        ' A different cell is the nearest enclosing cell, so the candidate cannot
                        ' be the child's parent cell, and the result stays False.
                        Exit Do

                    End If

                Else

                    ' Not a TableCell -> Analyse the element's parent
                    objParentDOM = objParentDOM.parentNode

                    ' The new parent may be Nothing or a non-element node; the casts in this trace
                    ' then fail and are only logged.
                    If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Examine NEXT Parent Elem (SourceIndex=" & CType(objParentDOM, IHTMLElement).sourceIndex &
                                           "; TagName=" & CType(objParentDOM, IHTMLElement).tagName & ")", 3)


                End If

            Else

                ' Not an Element node -> Analyse the element's parent
                objParentDOM = objParentDOM.parentNode

                ' A nodeType other than 1, such as a document node, is stepped over the same way,
                ' so the walk can reach an element or the top.
                If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Examine NEXT Parent Elem (SourceIndex=" & CType(objParentDOM, IHTMLElement).sourceIndex &
                                           "; TagName=" & CType(objParentDOM, IHTMLElement).tagName & ")", 3)

            End If

        Loop

        On Error Resume Next

        objParentElem = Nothing
        objParentDOM = Nothing
        objChildDOM = Nothing
        Exit Function

ErrorHandler:

        Dim lngErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description
        If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error " & lngErrorNumber & ": '" & strErrorDescription)

        Resume Next

    End Function

    ''' <summary>
    ''' Picks the most meaningful text of an element according to the type GetHTMLElemType reports.
    ''' For buttons and single-line or multi-line text boxes it falls back to a second source when
    ''' the first is blank.
    ''' </summary>
    Public Function GetHTMLStrToCopy(ByVal objHTMLElem As IHTMLElement) As String
        Dim enmHtmlElemType As genmHtmlElemType
        Dim strVariableType As String
        Dim strPropertyValue As String = ""

        On Error GoTo ErrorHandler

        GetHTMLStrToCopy = ""

        If objHTMLElem Is Nothing Then Exit Function

        enmHtmlElemType = GetHTMLElemType(objHTMLElem)

        Select Case enmHtmlElemType

            Case genmHtmlElemType.Button

                ' Assign to strPropertyValue
                strPropertyValue = objHTMLElem.innerText

                ' Blankness is judged after Trim, but the returned text is left untrimmed; a
                ' button showing only spaces falls back to its title attribute.
                If Trim(strPropertyValue) = "" Then

                    strPropertyValue = GetElemAttribute(objHTMLElem, genmElemAttribute.title)

                End If

            Case genmHtmlElemType.RadioButton

                ' Radio buttons return innerText only, with no fallback.
                strPropertyValue = objHTMLElem.innerText

            Case genmHtmlElemType.TextBox_SingleLine, genmHtmlElemType.TextBox_MultiLine

                ' value_ is read first; when it is blank, defaultValue is used instead.
                strPropertyValue = GetElemAttribute(objHTMLElem, genmElemAttribute.value_)

                If Trim(strPropertyValue) = "" Then

                    strPropertyValue = GetElemAttribute(objHTMLElem, genmElemAttribute.defaultValue)

                End If

            ' Images and links both return the attribute read as genmElemAttribute.File.
            Case genmHtmlElemType.Image

                ' Assign to strPropertyValue
                strPropertyValue = GetElemAttribute(objHTMLElem, genmElemAttribute.File)

            Case genmHtmlElemType.Link

                strPropertyValue = GetElemAttribute(objHTMLElem, genmElemAttribute.File)

            Case genmHtmlElemType.LabelOnly, genmHtmlElemType.GridViewLinkCell

                strPropertyValue = objHTMLElem.innerText

            ' Any type not listed above lands here, including the password, email, number and
            ' search text boxes. ElemFormatsText decides between the rendered innerText and the
            ' value attribute.
            Case Else

                ' Some site display text in INPUT elements in the value attributes no in the innerText property
                If ElemFormatsText(objHTMLElem) Then

                    ' Assign to strPropertyValue
                    strPropertyValue = objHTMLElem.innerText

                Else

                    ' Assign to strPropertyValue
                    strPropertyValue = GetElemAttribute(objHTMLElem, genmElemAttribute.value_)

                End If


        End Select

        ' Assign return value
        GetHTMLStrToCopy = strPropertyValue

        On Error Resume Next

        Exit Function

ErrorHandler:

        Dim lngErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description
        If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error " & lngErrorNumber & ": '" & strErrorDescription)

        Resume Next

    End Function
#End Region

#Region "IsElem"
    ''' <summary>
    ''' Returns True for the text box types only. A passed element is always classified by
    ''' GetHTMLElemType, and venmHTMLElemType is then ignored. The type argument is used only when
    ''' no element is passed, and with neither, False is returned.
    ''' </summary>
    Public Function IsElemTextbox(ByVal objHTMLElem As IHTMLElement, Optional ByVal venmHTMLElemType As genmHtmlElemType = genmHtmlElemType.Unknown) As Boolean
        Dim enmHtmlElemType As genmHtmlElemType

        On Error GoTo ErrorHandler

        IsElemTextbox = False

        If objHTMLElem IsNot Nothing Then
            enmHtmlElemType = GetHTMLElemType(objHTMLElem)
        ElseIf objHTMLElem Is Nothing And venmHTMLElemType <> genmHtmlElemType.Unknown Then
            enmHtmlElemType = venmHTMLElemType
        Else
            Exit Function
        End If

        Select Case enmHtmlElemType

            ' Only these six types return True; every other type returns False.
            Case genmHtmlElemType.TextBox_SingleLine, genmHtmlElemType.TextBox_MultiLine, genmHtmlElemType.TextBox_Password, genmHtmlElemType.TextBox_Email, genmHtmlElemType.TextBox_Number, genmHtmlElemType.TextBox_Search

                IsElemTextbox = True

            Case Else

                IsElemTextbox = False

        End Select

        On Error Resume Next

        Exit Function

ErrorHandler:

        Dim lngErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description
        If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error " & lngErrorNumber & ": '" & strErrorDescription)

        Resume Next

    End Function

    ''' <summary>
    ''' Chooses a visibility test by mobjSessionSettings.IEVersion. A value of 0, meaning the
    ''' version could not be read, or 9 and above use the computed-style test; any other value uses
    ''' the focus test. For IEVersion 11, IsElemVisible_New runs; for 8, IsElemVisible_Old runs.
    ''' </summary>
    Public Function IsElemVisible(ByVal objHTMLElem As IHTMLElement) As Boolean

        On Error GoTo ErrorHandler

        IsElemVisible = False

        ' Enter and exit traces at level 3 bracket the choice, so the called method's own trace
        ' appears between them.
        If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), 3)

        If objHTMLElem Is Nothing Then

            If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "objHTMLElem Is Nothing -> Return False")

        Else

            If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "IE Version = " & mobjSessionSettings.IEVersion)

            ' An unreadable version, stored as 0, is sent to the style test rather than the focus
            ' test.
            If mobjSessionSettings.IEVersion = 0 Then

                If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Could NOT obtain IE Version -> Call IsElemVisible_New")
                IsElemVisible = IsElemVisible_New(objHTMLElem)

            ElseIf mobjSessionSettings.IEVersion >= 9 Then

                If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "IE Version 9 or later -> Call IsElemVisible_New")
                IsElemVisible = IsElemVisible_New(objHTMLElem)

            Else

                If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "IE Version 8 or older -> Call IsElemVisible_Old")
                ' Any version from 1 to 8, and any negative value, reaches this branch.
                IsElemVisible = IsElemVisible_Old(objHTMLElem)

            End If

        End If

        On Error Resume Next

        If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), 3)
        Exit Function

ErrorHandler:

        Dim lngErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description
        If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error " & lngErrorNumber & ": '" & strErrorDescription)

        Resume Next

    End Function

    ''' <summary>
    ''' Judges visibility from the element's computed style through IHTMLElement2.currentStyle. A
    ''' display of "none" or a visibility of "hidden", compared case-insensitively, gives False;
    ''' anything else gives True.
    ''' </summary>
    Public Function IsElemVisible_New(ByVal objHTMLElem As IHTMLElement) As Boolean

        On Error GoTo ErrorHandler

        IsElemVisible_New = False

        If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), 3)

        If objHTMLElem Is Nothing Then

            If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "objHTMLElem Is Nothing -> Return False")

        Else

            ' The style values are read an extra time only for tracing; with tracing off they are
            ' read just in the test below.
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "objHTMLElem.currentStyle.display = " & CType(objHTMLElem, IHTMLElement2).currentStyle.display)
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "objHTMLElem.currentStyle.visibility = " & CType(objHTMLElem, IHTMLElement2).currentStyle.visibility)
                End If
            End If

            ' OrElse skips the visibility read when display already marks the element invisible.
            If UCase(CType(objHTMLElem, IHTMLElement2).currentStyle.display) = "NONE" OrElse UCase(CType(objHTMLElem, IHTMLElement2).currentStyle.visibility) = "HIDDEN" Then

                If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Elem is INVISIBLE -> Return False")
                IsElemVisible_New = False

            Else

                If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Elem is VISIBLE -> Return True")
                IsElemVisible_New = True

            End If

        End If

        On Error Resume Next

        If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), 3)
        Exit Function

ErrorHandler:

        Dim lngErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description
        If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error " & lngErrorNumber & ": '" & strErrorDescription)

        Resume Next

    End Function

    ''' <summary>
    ''' Tests visibility by calling focus(), which moves the input focus to the element as a side
    ''' effect. No error means visible, and error 2110 is split by isDisabled, with a disabled
    ''' element counted as visible. Any other error counts as invisible.
    ''' </summary>
    Public Function IsElemVisible_Old(ByVal objHTMLElem As IHTMLElement) As Boolean
        Dim lngErrorNumber As Integer
        Dim strErrorDescription As String

        On Error GoTo ErrorHandler

        IsElemVisible_Old = False

        If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), 3)

        If objHTMLElem IsNot Nothing Then

            ' Try to set the focus: an invisible element raises an error
            On Error Resume Next
            ' From here On Error Resume Next replaces the label handler for the rest of the
            ' method, so Err.Number must be read straight after focus() to see its outcome.
            CType(objHTMLElem, IHTMLElement2).focus()

            If Err.Number = 0 Then

                IsElemVisible_Old = True
                If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "NO Error occurred after calling Focus(). Element is VISIBLE.")

            ElseIf Err.Number = 2110 Then

                If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error 2110 occurred after calling Focus(). Element is INVISIBLE or DISABLED.")

                ' isDisabled is read through IHTMLElement3. A disabled element returns True,
                ' because a failed focus then does not show that it is hidden.
                If CType(objHTMLElem, IHTMLElement3).isDisabled Then

                    IsElemVisible_Old = True
                    If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Element verified to be DISABLED. Evalauate it as VISIBLE.")

                Else

                    IsElemVisible_Old = False
                    If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Element verified to be ENABLED. It MUST be INVISIBLE.")

                End If

            Else

                ' The error details are copied before tracing, so the logged number and text are
                ' the ones focus() raised.
                IsElemVisible_Old = False
                lngErrorNumber = Err.Number
                strErrorDescription = Err.Description

                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error occurred after calling Focus() => " & lngErrorNumber & ": " & strErrorDescription)
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Due to the ERROR condition, evaluate Element to be INVISIBLE!")
                    End If
                End If

            End If

        End If

        On Error Resume Next

        If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), 3)
        Exit Function

ErrorHandler:

        lngErrorNumber = Err.Number
        strErrorDescription = Err.Description
        If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error " & lngErrorNumber & ": '" & strErrorDescription)

        Resume Next

    End Function

    ''' <summary>
    ''' Returns True for Nothing or for a collection of length zero, so callers can test both cases
    ''' in one call.
    ''' </summary>
    Public Function IsEmptyHTMLElemCollection(ByVal objHTMLElems As IHTMLElementCollection) As Boolean

        On Error GoTo ErrorHandler

        ' Checking Nothing first avoids reading length on a missing collection.
        If objHTMLElems Is Nothing Then
            IsEmptyHTMLElemCollection = True
        ElseIf objHTMLElems.length = 0 Then
            IsEmptyHTMLElemCollection = True
        Else
            IsEmptyHTMLElemCollection = False
        End If

        On Error Resume Next
        Exit Function

ErrorHandler:

        Dim lngErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description
        If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), lngErrorNumber, strErrorDescription)

        Resume Next

    End Function

    ''' <summary>
    ''' Returns True whenever FindParentTableCellElem returns a cell for the element. A Nothing
    ''' input returns False without calling it.
    ''' </summary>
    Public Function IsInTableCell(ByVal objHTMLElem As IHTMLElement) As Boolean
        Dim objHTMLTD As IHTMLTableCell

        On Error GoTo ErrorHandler

        IsInTableCell = False

        If objHTMLElem Is Nothing Then Exit Function

        ' Check if the object is inside a table cell
        objHTMLTD = FindParentTableCellElem(objHTMLElem)

        If objHTMLTD IsNot Nothing Then
            IsInTableCell = True
        End If

        On Error Resume Next
        Exit Function

ErrorHandler:
        Dim lngErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description
        If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), lngErrorNumber, strErrorDescription)

        Resume Next

    End Function
    ''' <summary>
    ''' Returns True when the element itself is a TD or TH in any letter case. Unlike IsInTableCell,
    ''' it does not examine ancestors.
    ''' </summary>
    Public Function IsTableCell(ByVal objHTMLElem As IHTMLElement) As Boolean

        On Error GoTo ErrorHandler

        IsTableCell = False

        If objHTMLElem Is Nothing Then Exit Function


        If UCase(objHTMLElem.tagName) = "TD" Or UCase(objHTMLElem.tagName) = "TH" Then
            IsTableCell = True
        End If

        On Error Resume Next
        Exit Function

ErrorHandler:

        Dim lngErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description
        If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), lngErrorNumber, strErrorDescription)

        ' Unlike the other handlers, this one exits instead of resuming, so an error returns the
        ' False set at the start.
        Exit Function

    End Function
#End Region
#End Region
End Class
