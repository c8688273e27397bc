Option Strict Off
Option Explicit On

Imports mshtml

Partial Public Class CTarget_Browser
    Implements System.IDisposable


#Region "Private member variables for Objects and Structures used by the CTarget Class -> .Net WinForms"

#End Region
#Region "Methods specific to the Targeted Browser"


    ''' <summary>
    ''' Walks outward from the element through the label cell, data row, sub-section header and main
    ''' section header, requiring fixed tag names and class names at each step. On success it fills
    ''' the label, sub-section and main section texts and the label's position index; on any
    ''' mismatch all of them are empty or zero.
    ''' </summary>
    Public Function IsITIElemWithLeftLabel(ByVal objHTMLElem As IHTMLElement, _
                                           Optional ByRef strLeftLabelText As String = "", _
                                           Optional ByRef strSubSectionText As String = "", _
                                           Optional ByRef strMainSectionText As String = "", _
                                           Optional ByRef intLeftLabelPosIndex As Integer = 0) _
                                           As Boolean


        'PURPOSE: To determine if the HTML Page Element passed to this function has:
        '    1. A parent TD Element whose Class Property = "txt-left"
        '    2. A Left-Side Label in the Previous Sibling TD Element whose Class Property = "txt-left label"
        '    3. Its parent TR Element having a Class Property = "dataRow  vert-top"
        '    4. A Sub-Section Header TABLE preceding the TABLE of its parent TR Element, which contains the Sub-Section Header Text
        '    5. A Main Section Header TABLE preceding the parent TABLE of the Sub-Section Header TABLE, 
        '           which contains the Main Section Header Text.

        Dim domNode As IHTMLDOMNode = Nothing
        Dim domNodeParent As IHTMLDOMNode = Nothing
        Dim objTempHTMLElem As IHTMLElement = Nothing
        Dim objParentHTMLElem As IHTMLElement = Nothing
        Dim objTempHTMLElCaption As IHTMLElement = Nothing
        Dim blnIsITIElemWithLeftLabel As Boolean

        On Error GoTo PROC_ERR

        blnIsITIElemWithLeftLabel = False
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn() Then _
               Call mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 3, GalvoTra.genmTraceLineColor.NormalFlow)
        End If

        ' A missing element returns False, with every ByRef output cleared at PROC_EXIT.
        If objHTMLElem Is Nothing Then GoTo PROC_EXIT

        domNode = CType(objHTMLElem, IHTMLDOMNode)
        domNodeParent = domNode.parentNode
        objTempHTMLElem = CType(domNodeParent, IHTMLElement)

        If objTempHTMLElem Is Nothing Then GoTo PROC_EXIT


        ' Or evaluates both sides. The tag name is compared case-sensitively to "TD". The class
        ' name is compared without regard to case and must equal "txt-left" exactly, so a cell
        ' carrying further classes is rejected.
        If objTempHTMLElem.tagName <> "TD" Or Not UCase(objTempHTMLElem.className) = UCase("txt-left") Then
            'This is NOT an ITI Wrapped Element with Left Label 
            '   ALL ITI Elems with Left Labels will have a parent TD Elem whose Class Property = "txt-left"
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn() Then _
                   Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                                  "Elem expected to have TagName(TD) -> " & "objElem.TagName='" & objTempHTMLElem.tagName & _
                                                  "' -> Expected to have ClassName='txt-left' -> objElem.ClassName='" & objTempHTMLElem.className & "'", _
                                                  3, 0, False, GalvoTra.genmTraceLineColor.NormalFlow, True, False)
            End If

            'DO NOT EXIT THE FUNCTION HERE -> Set the return value and EXIT below at PROC_EXIT
            GoTo PROC_EXIT
        End If

        'IMPORTANT NOTE: There is NO GUARANTEE that a previous sibling exists for every ITI Left Label.
        domNode = mobjTargetBrowserHelper.GetElemNode_PrevSibling(domNodeParent)

        If domNode Is Nothing Then
            'No Previous Sibling TD Elem
            '   We are responsible for the Left Label
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn() Then _
                    Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "NO Previous Sibling TD Elem -> Expecting TD for Left Label", _
                                                      3, 0, False, GalvoTra.genmTraceLineColor.NormalFlow, True, False)
            End If

            GoTo PROC_EXIT
        End If

        objTempHTMLElem = CType(domNode, IHTMLElement)

        ' The label cell must be the immediately preceding sibling and carry exactly the class
        ' "txt-left label", case ignored.
        If objTempHTMLElem.tagName <> "TD" Or Not UCase(objTempHTMLElem.className) = UCase("txt-left label") Then
            'This is NOT an ITI Labeled Element
            '   Previous Sibling TD Elem should have Classname=txt-left label
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn() Then _
                   Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Prev Sibling TD Elem expected to have TagName(TD) -> " & _
                                                     "objElem.TagName='" & objTempHTMLElem.tagName & "' -> Expected to have ClassName='txt-left label' -> " & _
                                                     "objElem.ClassName='" & objTempHTMLElem.className & "'", _
                                                     3, 0, False, GalvoTra.genmTraceLineColor.NormalFlow, True, False)
            End If
            GoTo PROC_EXIT
        End If

        'Since we already have at least a Left-Side Label, get its innerText ...
        strLeftLabelText = mobjTargetBrowserHelper.GetElemCaption(objTempHTMLElem)


        'Next try and find the Sub-Section Header Text ...
        'Start out with the Parent of the Previous Sibling TD Elem ...
        domNodeParent = domNode.parentNode
        ' domNode is now the label TD, a sibling of the element's parent TD, so this parent is the
        ' TR both cells share.
        objTempHTMLElem = CType(domNodeParent, IHTMLElement)

        ' The class match is exact after upper-casing, including the two spaces between "dataRow"
        ' and "vert-top". A single space or an extra class name makes the row fail.
        If objTempHTMLElem.tagName <> "TR" Or Not UCase(objTempHTMLElem.className) = UCase("dataRow  vert-top") Then
            'The parent Element of the ITI Element with Left Label MUST Be a Data Row TR
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn() Then _
                   Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                                  "Parent TR of ITI Elem expected to have TagName(TR) -> " & _
                                                  "objElem.TagName='" & objTempHTMLElem.tagName & _
                                                  "' -> Expected to have ClassName='dataRow  vert-top' -> " & _
                                                  "objElem.ClassName='" & objTempHTMLElem.className & "'", _
                                                  3, 0, False, GalvoTra.genmTraceLineColor.NormalFlow, True, False)
            End If

            GoTo PROC_EXIT
        End If

        'Starting from the nearest parent TR Elem (i.e. the TR Elem whose Class Property = "dataRow  vert-top")
        '    we will first look for the TABLE Elem which contains the Data Row

        objTempHTMLElem = mobjTargetBrowserHelper.FindParentElemByTagName(objTempHTMLElem, "TABLE")
        If objTempHTMLElem Is Nothing Then
            'No Such Parent Elem
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn() Then _
                   Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                   "NO Parent TABLE Elem for TR Elem", _
                                   3, 0, False, GalvoTra.genmTraceLineColor.NormalFlow, True, False)
            End If

            GoTo PROC_EXIT
        End If

        ' Keeps the TABLE that holds the data row, because objTempHTMLElem is reused below. The
        ' position index at the end is computed against this table.
        objTempHTMLElCaption = objTempHTMLElem
        'Having gotten to this point, we will now find the Previous Sibling TABLE Elem which contains the Sub-Section Header Text
        '   The exception being that if this parent TR Elem is the FIRST TR Elem contained within the PAGE TABLE
        '       and IMMEDIATELY after the SECTION TABLE which contains both the Page Header and the Page Title, 
        '       we will get NO Previous Sibling TABLE!
        objTempHTMLElem = mobjTargetBrowserHelper.FindPrevSiblingElemByTagName(objTempHTMLElem, "TABLE")
        ' Keeps the sub-section header TABLE. The child TR search below overwrites
        ' objTempHTMLElem, and the enclosing TABLE must be found from this table, not from its
        ' row.
        objParentHTMLElem = objTempHTMLElem
        If objTempHTMLElem Is Nothing Then
            'No Such Sibling Elem
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn() Then _
                   Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                   "NO Prev Sibling TABLE -> Expected to be the SubSection Header TABLE", _
                                   3, 0, False, GalvoTra.genmTraceLineColor.NormalFlow, True, False)
            End If

            GoTo PROC_EXIT
        End If
        'From the SubSection Header TABLE, get the ONE and ONLY Child TR Element ...
        objTempHTMLElem = mobjTargetBrowserHelper.FindChildElemByTagName(objTempHTMLElem, "TR")
        ' Only the first TR found is inspected. Its class must be "captionBar_nested_dark" for the
        ' walk to continue toward the main section.
        If objTempHTMLElem Is Nothing Then
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn() Then _
                   Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                    "SubSection Header TABLE has NO Child TR Elem (containing SubSection Header Text)", _
                                    3, 0, False, GalvoTra.genmTraceLineColor.NormalFlow, True, False)
            End If

            GoTo PROC_EXIT

        ElseIf UCase(objTempHTMLElem.className) = UCase("captionBar_nested_dark") Then
            'This is an ITI Elem with Left Label as expected

            'Get the Subsection Header Text for the incoming Data Row which he is calling us about!
            strSubSectionText = mobjTargetBrowserHelper.GetElemCaption(objTempHTMLElem)

            'Now Find the Parent TABLE of the SubSection Header TABLE
            '    ... its Previous Sibling TABLE will contain the Main Section Header (e.g. Case Info, Special Instructions, Documents Needed)
            objTempHTMLElem = mobjTargetBrowserHelper.FindParentElemByTagName(objParentHTMLElem, "TABLE")
            If objTempHTMLElem Is Nothing Then
                'No such parent Elem
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn() Then _
                       Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                 "Parent TABLE Elem for SubSection Header Table and Data Row Table does NOT exist!", _
                                                 3, 0, False, GalvoTra.genmTraceLineColor.NormalFlow, True, False)
                End If

                GoTo PROC_EXIT
            End If

            ' The main section header is the TABLE preceding the table that wraps both the
            ' sub-section header and the data rows.
            objTempHTMLElem = mobjTargetBrowserHelper.FindPrevSiblingElemByTagName(objTempHTMLElem, "TABLE")
            ' Same reason as above: keeps the main section header TABLE so its parent can still be
            ' checked after its child TR has replaced objTempHTMLElem.
            objParentHTMLElem = objTempHTMLElem
            If objTempHTMLElem Is Nothing Then
                'No Such Sibling Elem
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn() Then _
                       Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                       "NO Prev Sibling TABLE -> Expected to be TABLE for the Main Section Header", _
                                       3, 0, False, GalvoTra.genmTraceLineColor.NormalFlow, True, False)
                End If

                GoTo PROC_EXIT
            End If

            'From the Main Section Header TABLE, get the ONE and ONLY Child TR Element ...
            objTempHTMLElem = mobjTargetBrowserHelper.FindChildElemByTagName(objTempHTMLElem, "TR")
            ' The first TR of the main section header table must have class "captionBar". Any
            ' other class ends the walk with False.
            If objTempHTMLElem Is Nothing Then
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn() Then _
                       Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                        "Main Section Header TABLE has NO Child TR Elem (containing Main Section Header Text)", _
                                        3, 0, False, GalvoTra.genmTraceLineColor.NormalFlow, True, False)
                End If

                GoTo PROC_EXIT

            ElseIf UCase(objTempHTMLElem.className) = UCase("captionBar") Then
                'This is an ITI Elem with Left Label as expected

                'Get the Main Section Header Text for the Data Rows we are Testing against !
                strMainSectionText = mobjTargetBrowserHelper.GetElemCaption(objTempHTMLElem)

                'As a last Check and Balance, let's now find the Parent TABLE of the Main Section Header TABLE
                '   This TABLE should have a Class Property = "sectionTable"
                objTempHTMLElem = mobjTargetBrowserHelper.FindParentElemByTagName(objParentHTMLElem, "TABLE")

                ' A missing outer TABLE falls through with the flag still False. No GoTo is needed
                ' because nothing else in this branch runs.
                If objTempHTMLElem Is Nothing Then
                    'No such parent Elem
                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn() Then _
                           Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                                   "Parent TABLE Elem for Main Section and SubSection Header Tables does NOT exist!", _
                                                   3, 0, False, GalvoTra.genmTraceLineColor.NormalFlow, True, False)
                    End If

                ElseIf UCase(objTempHTMLElem.className) = UCase("sectionTable") Then
                    'This Section TABLE is the one we are looking for

                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn() Then _
                           Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                                "Parent TABLE for Main Section and SubSection Header Tables" & _
                                                " MATCHES the expected ClassName='sectionTable'", _
                                                3, 0, False, GalvoTra.genmTraceLineColor.NormalFlow, True, False)
                    End If

                    ' The result is True once the section table matches. A zero position index is
                    ' only traced and does not turn the result back to False.
                    blnIsITIElemWithLeftLabel = True

                    intLeftLabelPosIndex = GetPosIndex_ITIElemWithLeftLabel(objHTMLElem, objTempHTMLElCaption, strLeftLabelText)
                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn() Then
                            If intLeftLabelPosIndex <= 0 Then
                                Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                    "Call to -> GetPosIndex_ITIElemWithLeftLabel() -> FAILED and RETURNED ZERO", _
                                                    3, 0, False, GalvoTra.genmTraceLineColor.NormalFlow, True, False)
                            End If
                        End If
                    End If

                Else
                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn() Then _
                           Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                "TOP TABLE Elem expected to have ClassName='sectionTable' -> " & _
                                                "objElem.ClassName='" & objTempHTMLElem.className & "'", _
                                                3, 0, False, GalvoTra.genmTraceLineColor.NormalFlow, True, False)
                    End If

                End If

            Else
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn() Then _
                       Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                            "TR Elem for Main Section Header TABLE expected to have ClassName='captionBar' -> " & _
                                            "objElem.ClassName='" & objTempHTMLElem.className & "'", _
                                            3, 0, False, GalvoTra.genmTraceLineColor.NormalFlow, True, False)
                End If

            End If

        Else
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn() Then _
                   Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                        "Subsection Header Elem (TR) expected to have ClassName='captionBar_nested_dark' -> " & _
                                        "objElem.ClassName='" & objTempHTMLElem.className & "'", _
                                        3, 0, False, GalvoTra.genmTraceLineColor.NormalFlow, True, False)
            End If

        End If

PROC_EXIT:

        ' From here on errors are ignored, so a failure while tracing or clearing references
        ' cannot jump back into PROC_ERR.
        On Error Resume Next

        ' Every failure path reaches here with the flag still False, so all four outputs are
        ' reset, including label text already written before a later check failed. Callers never
        ' receive a partial result.
        If blnIsITIElemWithLeftLabel = False Then
            strLeftLabelText = ""
            strSubSectionText = ""
            strMainSectionText = ""
            intLeftLabelPosIndex = 0
        End If

        domNode = Nothing
        domNodeParent = Nothing
        objTempHTMLElem = Nothing
        objParentHTMLElem = Nothing
        objTempHTMLElCaption = Nothing

        'DO NOT CLEAR THE HTML ELEM - NOT CREATED IN THIS FUNCTION

        If mobjDiagnostics Is Nothing Then
            ' Without diagnostics the return value still has to be assigned before leaving,
            ' because the trace lines below need the object.
            IsITIElemWithLeftLabel = blnIsITIElemWithLeftLabel
            Exit Function
        End If

        If mobjDiagnostics.IsTraceOn() Then Call _
                                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Return => " & _
                                            CStr(blnIsITIElemWithLeftLabel), _
                                            3, 0, False, GalvoTra.genmTraceLineColor.NormalFlow, True, False)
        If mobjDiagnostics.IsTraceOn() Then _
            Call mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 3, GalvoTra.genmTraceLineColor.NormalFlow)

        IsITIElemWithLeftLabel = blnIsITIElemWithLeftLabel
        Exit Function

PROC_ERR:
        Dim lngErrNum As Integer
        Dim strErrDescription As String
        lngErrNum = Err.Number
        strErrDescription = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn() Then _
                Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), _
                                                 lngErrNum, strErrDescription, 0, GalvoTra.genmTraceLineColor.Error_)
        Else
        End If

        ' Execution continues at the statement after the one that raised the error. The result is
        ' whatever the flag holds when PROC_EXIT is reached.
        Resume Next

    End Function

    ''' <summary>
    ''' Returns True only when the element is a submit input whose name, inner text and value all
    ''' equal "Submit" (case ignored) and whose parent is a TD with class exactly "txt-right". The
    ''' checks run in that order and the first mismatch ends the test.
    ''' </summary>
    Public Function IsITISubmitBtn(ByVal objHTMLElem As IHTMLElement) As Boolean

        Dim lngHTMLElemType As GalvoTra.genmHtmlElemType
        Dim strElemName As String
        Dim strElemValue As String

        Dim domNode As IHTMLDOMNode = Nothing
        Dim domNodeParent As IHTMLDOMNode = Nothing
        Dim objParentHTMLElem As IHTMLElement = Nothing
        Dim blnIsITISubmitBtn As Boolean

        On Error GoTo PROC_ERR

        blnIsITISubmitBtn = False

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn() Then _
                Call mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 3, GalvoTra.genmTraceLineColor.NormalFlow)
        End If

        'Initialize the Searchstrings ...
        strElemName = String.Empty
        strElemValue = String.Empty

        If objHTMLElem Is Nothing Then GoTo PROC_EXIT

        'STEP 1 -> Ensure we have an input element element 
        lngHTMLElemType = mobjTargetBrowserHelper.GetHTMLElemType(objHTMLElem, String.Empty, String.Empty)
        ' The type check comes first, so the attribute and text reads below only run on submit
        ' inputs.
        If lngHTMLElemType <> GalvoTra.genmHtmlElemType.HTMLINPUTELEM_SUBMIT Then
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn() Then _
                    Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                            "HTMLElemType = " & lngHTMLElemType.ToString() & " -> NOT an ITI Submit Button!", _
                                            3, 0, False, GalvoTra.genmTraceLineColor.NormalFlow, True, False)
            End If

            'DO NOT EXIT the function -> Set RetValue to False in the Declaration!
            GoTo PROC_EXIT
        Else
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn() Then _
                    Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                        "HTMLElemType = " & lngHTMLElemType.ToString() & " -> Remains a Candidate to be an ITI Submit Button!", _
                                        3, 0, False, GalvoTra.genmTraceLineColor.NormalFlow, True, False)
            End If
        End If

        'STEP 2 -> Ensure the HTML InputElementSubmit Type has a Name='Submit'
        strElemName = mobjTargetBrowserHelper.GetElemAttribute(objHTMLElem, GalvoTra.genmElemAttribute.Name, Nothing)

        ' A missing or empty name compares unequal to "SUBMIT" and rejects the element.
        If UCase(strElemName) <> "SUBMIT" Then
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn() Then _
                   Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                     "Name = '" & strElemName & "' -> NOT an ITI Submit Button!", _
                                                     3, 0, False, GalvoTra.genmTraceLineColor.NormalFlow, True, False)
            End If

            'DO NOT EXIT the function -> Set RetValue to False in the Declaration!
            GoTo PROC_EXIT
        Else
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn() Then _
                   Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                        "Name = '" & strElemName & "' -> Remains a Candidate to be an ITI Submit Button!", _
                                        3, 0, False, GalvoTra.genmTraceLineColor.NormalFlow, True, False)
            End If
        End If

        'STEP 3 -> Ensure the HTML InputElementSubmit Type has an InnerText='Submit'
        If UCase(objHTMLElem.innerText) <> "SUBMIT" Then
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn() Then _
                   Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                     "InnerText = '" & objHTMLElem.innerText & "' -> NOT an ITI Submit Button!", _
                                                     3, 0, False, GalvoTra.genmTraceLineColor.NormalFlow, True, False)
            End If

            'DO NOT EXIT the function -> Set RetValue to False in the Declaration!
            GoTo PROC_EXIT
        Else
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn() Then _
                    Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                        "InnerText = '" & objHTMLElem.innerText & "' -> Remains a Candidate to be an ITI Submit Button!", _
                                        3, 0, False, GalvoTra.genmTraceLineColor.NormalFlow, True, False)
            End If
        End If


        'STEP 4 -> Ensure the HTML InputElementSubmit Type has a Value='Submit'
        strElemValue = mobjTargetBrowserHelper.GetElemAttribute(objHTMLElem, GalvoTra.genmElemAttribute.Value, Nothing)

        If UCase(strElemValue) <> "SUBMIT" Then
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn() Then _
                   Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                     "Value = '" & strElemValue & "' -> NOT an ITI Submit Button!", _
                                                     3, 0, False, GalvoTra.genmTraceLineColor.NormalFlow, True, False)
            End If

            'DO NOT EXIT the function -> Set RetValue to False in the Declaration!
            GoTo PROC_EXIT
        Else
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn() Then _
                    Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                        "Value = '" & strElemValue & "' -> Remains a Candidate to be an ITI Submit Button!", _
                                        3, 0, False, GalvoTra.genmTraceLineColor.NormalFlow, True, False)
            End If
        End If

        'STEP 5 -> Finally, be sure its Parent has a Class Name of "txt-right" ...
        domNode = CType(objHTMLElem, IHTMLDOMNode)
        domNodeParent = domNode.parentNode

        objParentHTMLElem = CType(domNodeParent, IHTMLElement)
        ' If the parent is not an element, the result stays False.
        If objParentHTMLElem Is Nothing Then GoTo PROC_EXIT

        ' The tag name compare is case-sensitive. The class must be exactly "txt-right", case
        ' ignored, so a cell with additional classes is rejected.
        If objParentHTMLElem.tagName <> "TD" Or Not UCase(objParentHTMLElem.className) = UCase("txt-right") Then
            'An ITI Submit Button is wrapped in "txt-right" which represents a Right Label.
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn() Then _
                   Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                   "NOT an ITI Submit Button -> Parent Elem expected to have TagName(TD) -> " & _
                                   "objParentElem.TagName='" & objParentHTMLElem.tagName & _
                                   "' -> Expected to have ClassName='txt-right' -> objParentElem.ClassName='" & _
                                   objParentHTMLElem.className & "'", _
                                   3, 0, False, GalvoTra.genmTraceLineColor.NormalFlow, True, False)
            End If

            'DO NOT EXIT the function -> Set RetValue to False in the Declaration!
        Else
            blnIsITISubmitBtn = True
        End If

PROC_EXIT:

        On Error Resume Next

        domNode = Nothing
        domNodeParent = Nothing
        objParentHTMLElem = Nothing
        'DO NOT CLEAR THE HTML ELEM - NOT CREATED IN THIS FUNCTION

        If mobjDiagnostics Is Nothing Then
            IsITISubmitBtn = blnIsITISubmitBtn
            Exit Function
        End If

        If mobjDiagnostics.IsTraceOn() Then Call _
                                  mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Return => " & _
                                  CStr(blnIsITISubmitBtn), _
                                  3, 0, False, GalvoTra.genmTraceLineColor.NormalFlow, True, False)
        If mobjDiagnostics.IsTraceOn() Then _
            Call mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 3, GalvoTra.genmTraceLineColor.NormalFlow)

        IsITISubmitBtn = blnIsITISubmitBtn
        Exit Function

PROC_ERR:
        Dim lngErrNum As Integer
        Dim strErrDescription As String
        lngErrNum = Err.Number
        strErrDescription = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn() Then _
                Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), _
                                                 lngErrNum, strErrDescription, 0, GalvoTra.genmTraceLineColor.Error_)
        Else
        End If
        ' Execution continues after the failing statement. The result can only become True at the
        ' final parent check.
        Resume Next

    End Function

    ''' <summary>
    ''' strCaption is only read, and all tests run on the RemoveSpaces copy. Worked numbers: "1234"
    ''' is an integer of length 4 and is accepted; "12345" has length 5 and is rejected; "12.5" is
    ''' numeric but not an integer and is rejected.
    ''' </summary>
    Public Function IsLegitimateTableCaption(ByRef strCaption As String) As Boolean
        ' PURPOSE: This Method is to handle the approach taken as of IE 7.0
        '   To not allow strings to be treated as Table Captions if
        ' a). The String is of a Valid Currency Format (e.g. $1234567, $7654321.12, $0.45)
        ' b). The String is of a Valid Percentage Format (e.g. 28%)
        ' c). The String is Numeric but NOT an integer
        ' d). The String is an integer of 5 digits or more 
        ' e). The String is of a Date Format (e.g. 4/4/2000, 4/4/00, April 4, 2000, etc.)
        ' f). The String is of a Valid Phone Number Format

        ' RETURN: TRUE if the String (with its spaces removed) matches none of the above
        '         FALSE otherwise

        On Error GoTo PROC_ERR

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn() Then _
               Call mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 3, GalvoTra.genmTraceLineColor.NormalFlow)
        End If

        Dim blnRet As Boolean
        Dim strTempToStringInLegitimateTableCaption As String


        ' Starting False means every GoTo PROC_EXIT below is a rejection. Only the two explicit
        ' assignments accept the caption.
        blnRet = False

        ' The checks below see only the value returned by RemoveSpaces, never strCaption itself,
        ' so the five-digit rule counts characters of that value.
        strTempToStringInLegitimateTableCaption = mobjFTWin32.RemoveSpaces(strCaption)

        'This is to handle the approach taken as of IE 7.0
        '   To not allow Currency, Percent, Number, Date or Phone Number strings to be treated as Table Captions
        If mobjFTWin32.IsCurrency(strTempToStringInLegitimateTableCaption) = True Then
            'This is a Currency String
            GoTo PROC_EXIT
        End If

        ' Currency and percentage are tested before IsNumeric, so those formats are rejected even
        ' where IsNumeric would also accept them.
        If mobjFTWin32.IsPercentage(strTempToStringInLegitimateTableCaption) = True Then
            'This is a Percentage String
            GoTo PROC_EXIT
        End If

        ' IsNumeric and IsDate follow the current culture's number and date formats, so the same
        ' caption can be accepted on one machine and rejected on another.
        If IsNumeric(strTempToStringInLegitimateTableCaption) = True Then

            ' The length check applies only to strings IsInteger accepts. A four-character integer
            ' such as "9999" passes, and "10000" is rejected.
            If mobjFTWin32.IsInteger(strTempToStringInLegitimateTableCaption) = True Then
                'This is an Integer String
                'Quite simply, we will not allow the insertion of an Integer String with a width >= 5 as a Table Caption
                If Len(strTempToStringInLegitimateTableCaption) >= 5 Then
                    GoTo PROC_EXIT
                Else
                    'Otherwise, we think it is a Table Caption
                    blnRet = True
                End If
            Else
                'This is NOT an Integer String, but a Real Number String
                '   We will NOT Allow its insertion as a Table Caption
                GoTo PROC_EXIT
            End If
        Else
            'Not a Number ...
            If IsDate(strTempToStringInLegitimateTableCaption) = True Then
                'This is a Date String 
                GoTo PROC_EXIT

            ElseIf mobjFTWin32.IsPhoneNumber(strTempToStringInLegitimateTableCaption) = True Then
                'This is a Valid Phone Number String 
                GoTo PROC_EXIT
            End If
            'We made it here if ALL of the above error checks did NOT return True
            blnRet = True

        End If


PROC_EXIT:

        On Error Resume Next

        If mobjDiagnostics Is Nothing Then
            IsLegitimateTableCaption = blnRet
            Exit Function
        End If

        If mobjDiagnostics.IsTraceOn() Then
            Call mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 0, GalvoTra.genmTraceLineColor.NormalFlow)
        End If

        IsLegitimateTableCaption = blnRet
        Exit Function

PROC_ERR:
        Dim lngErrNum As Integer
        Dim strErrDescription As String
        lngErrNum = Err.Number
        strErrDescription = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn() Then _
                Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), _
                                                lngErrNum, strErrDescription, 0, GalvoTra.genmTraceLineColor.Error_)
        Else
        End If
        ' Execution continues at the statement after the one that raised the error, after the
        ' error has been traced.
        Resume Next

    End Function

#End Region

    ''' <summary>
    ''' True only for a live window whose class name is exactly "Internet Explorer_Server"
    ''' (case-sensitive compare) and whose MyGetParent result is zero. A zero handle, a dead handle,
    ''' another class or any nonzero parent gives False.
    ''' </summary>
    Public Function IsParentlessIEWindow(ByVal hwndIEServer As IntPtr) As Boolean
        ' PURPOSE: To determine if the PARENT HANDLE of the incoming hwnd is the DESKTOP
        '   Specifically, is this window a "Child of the DESKTOP" and NOT a "menu" type window which is a child of another OPEN window ...

        On Error GoTo PROC_ERR

        Dim hwndOfDeskTop As IntPtr
        Dim blnRet As Boolean

        blnRet = False

        If hwndIEServer = IntPtr.Zero Then GoTo PROC_EXIT

        ' The class-name and parent queries below run only on a handle IsWindow still accepts.
        If mobjFTWin32.IsWindow(hwndIEServer) = False Then
            If Not mobjDiagnostics Is Nothing Then
                ' These traces need both trace mode and LogHookedMsgs. And evaluates both
                ' properties even when tracing is off.
                If mobjDiagnostics.IsTraceOn() And mobjDiagnostics.LogHookedMsgs Then Call _
                  mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                    "IsWindow(" & Hex(hwndIEServer.ToInt32()) & ") = 0" & _
                                    " -> Return FALSE", _
                                    1, 0, False, GalvoTra.genmTraceLineColor.NormalFlow, True, False)
            End If
            GoTo PROC_EXIT
        End If

        'Now make sure this is an "Internet Explorer_Server" Window
        If mobjFTWin32.GetWndClassName(hwndIEServer) <> "Internet Explorer_Server" Then
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn() And mobjDiagnostics.LogHookedMsgs Then Call _
                      mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                    "hwndIEServer(" & Hex(hwndIEServer.ToInt32()) & ") does NOT have ClassName" & _
                                    " 'Internet Explorer_Server' -> " & _
                                    "ClassName='" & mobjFTWin32.GetWndClassName(hwndIEServer) & "'" & _
                                    " -> Return FALSE", _
                                    1, 0, False, GalvoTra.genmTraceLineColor.NormalFlow, True, False)
            End If

            GoTo PROC_EXIT

        End If

        hwndOfDeskTop = mobjFTWin32.MyGetParent(hwndIEServer)
        ' A zero parent handle is the only case treated as the desktop.
        If hwndOfDeskTop = IntPtr.Zero Then
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn() And mobjDiagnostics.LogHookedMsgs Then Call _
                  mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                    "PARENT Window (" & Hex(hwndOfDeskTop.ToInt32()) & ") IS the DESKTOP" & _
                                    " -> Return TRUE", _
                                    1, 0, False, GalvoTra.genmTraceLineColor.NormalFlow, True, False)
            End If
            blnRet = True
        Else
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn() And mobjDiagnostics.LogHookedMsgs Then Call _
                   mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                     "Parent Window (" & Hex(hwndOfDeskTop.ToInt32()) & ") is NOT" & _
                                     " the DESKTOP -> ClassName='" & mobjFTWin32.GetWndClassName(hwndOfDeskTop) & "'" & _
                                     " -> Return FALSE", _
                                     1, 0, False, GalvoTra.genmTraceLineColor.NormalFlow, True, False)
            End If
        End If

PROC_EXIT:

        On Error Resume Next

        IsParentlessIEWindow = blnRet

        Exit Function

PROC_ERR:
        Dim lngErrNum As Integer
        Dim strErrDescription As String
        lngErrNum = Err.Number
        strErrDescription = Err.Description

        If (Not mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn() Then _
                Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), _
                                                 lngErrNum, strErrDescription, 0, GalvoTra.genmTraceLineColor.Error_)
        Else
        End If

        ' Unlike the other methods, an error leaves straight for PROC_EXIT. It returns blnRet as
        ' it stood, which is False unless the parent test had already passed.
        GoTo PROC_EXIT

    End Function

End Class
