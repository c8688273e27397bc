Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports mshtml  'IMPORTANT: Make sure that you have added a reference (under Projects | Add Reference | .NET or (for Win9x only) COM tab)
'to your project to the Microsoft HTML Object Library (Primary Interop Assembly) in order to
'be able to answer 'Yes' when the error "You need to install Internet Explorer version 5.0 or later in order for this program to run" appears...
Imports SHDocVw 'IMPORTANT: Make sure that you have added a reference (under Projects | Add Reference | COM tab)
'to your project to the Microsoft Shell and Web Browser (Primary Interop Assembly) in order to
'be able to answer 'Yes' when the error "You need to install Internet Explorer version 5.2 or later in order for this program to run" appears...
Imports System.Text.RegularExpressions
Imports Microsoft.Win32  'Imports the Microsoft Win32 library that allows you to use the RegistryKey object...
Imports MiraRex
Imports GalvoTra
Imports System.Runtime.InteropServices.ComTypes
Imports System.Reflection

Partial Public Class CTarget_Browser


    'Begin Diagnostics declarations/code...
    'Support for tracing and debug log support (stored in various Windows temp folders)...

    'End Diagnostics declarations/code...

    '################################
    '## SelectElem Helper Methods: ##
    '################################

    '$Description: Search for a matching Option Element's TEXT or VALUE property in a SELECT combo/listbox Element
    '$Created: 06/03/03

    Public Function SelectElem_FindItem(ByVal objSelectElem As mshtml.IHTMLSelectElement, ByRef strSearchString As String, Optional ByVal blnStartSearchAtBeg As Boolean = True, Optional ByVal blnIgnoreCase As Boolean = False, Optional ByVal blnPartialMatch As Boolean = False, Optional ByVal blnIgnoreBegEndSpaces As Boolean = False, Optional ByVal blnUseValue As Boolean = False, Optional ByRef strValue As String = "", Optional ByVal blnAllowWildcards As Boolean = False) As Integer

        '$Purpose: Returns the Option Element index in the SELECT Element's OPTIONS Collection that matches user specified Option Element's 'text' and 'value' values
        '         The SelectElem_FindItem method searches the OPTIONS Collection of the Specified SELECT Element for the specified
        '         item and returns the item index. If the item is not found in the OPTIONS Collection, SelectElem_FindItem
        '         returns FT_ERROR. Returns FT_ERROR if error.
        '$Created: 08/28/01

        '$Requires: Reference to the Microsoft HTML Object Library (mshtml) & Microsoft Shell and Web Browser (SHDocVw) Objects in the FTTarget.vb Class (Under Projects | Add Reference, .NET or COM tab)

        '$Parameters: objSelectElem:           The SELECT Element object you want to search for a matching OPTION Element using TEXT Property
        '             strSearchString:         The caption or 'text' or 'value' of the OPTION Element you want to search for...
        '             blnStartSearchAtBeg:     True (default) - Start search at the first OPTION Element; False - Start search for a match after the current Selected OPTION Element
        '             blnIgnoreCase:           True - Ignore case of string, False (default) - Match case of string
        '             blnPartialMatch:         True - The search specified by strSearchString, must MATCH THE BEGINNING portion of the OPTION Element's text; False (default) - The search specified by strSearchString must EXACTLY MATCH the OPTION Element's text
        '             blnIgnoreBegEndSpaces    True - Trim any leading or trailing spaces before and/or after the target OPTION Element's text before comparing against strSearchString; False (default) - Do NOT trim leading or trailing spaces
        '             blnUseValue              True - Use the specified 'strValue' in addition to the caption or 'text' for matching the item; False - Only use the caption or 'text' for matching the item (default)
        '             strValue                 The 'value' of the Option Element to use to match against the OPTION Element's 'value' property
        '             blnAllowWildcards:       True indicates that we DO allow wildcards; False (default) indicates wildcards patterns are NOT allowed

        '$Returns: The OPTION Element index IF FOUND; an index of FT_ERROR (-1) if the OPTION Element is not found; returns FT_ERROR if error

        '******************
        '** Begin Header **
        '******************

        'Date....:     05/06/03
        'Modified By:  (as part of AutoCombo Development Project)
        'Purpose.....: Ability to allow OptionElement to also be matched on its 'value' property

        '03/31/03
        '- Added blnIgnoreBegEndSpaces parameter to allow user to trim leading and trailing
        '  spaces before and/or after Target Option Element's text before comparing against
        '  the specified strSearchString

        '05/31/03
        '- Added blnPartialMatch parameter that will allow us to match based on the beginning characters
        '  of the technician specified strSearchString are the same as the beginning cahracters of the target
        '  OPTION Element's TEXT...
        '- This is useful when strSearchString shrinks and grows as the underlying ADO ShadowRecordset object
        '  is filtered as the technician types individual characters into the AutoCombo Control's Edit portion
        '  of the control...

        '******************
        '** End Header   **
        '******************

        'Local variable(s) to hold property value(s)
        Dim objSelectElemCurr As IHTMLElement
        Dim objOptionElem As IHTMLOptionElement
        Dim lngItemIndexCtr As Integer
        Dim strItemText As String
        Dim blnFoundMatch As Boolean
        Dim lngStartItemIndex As Integer
        Dim lngStartSearchItemIndex As Integer
        Dim strRegExPattern As String
        Dim lngErrNum As Integer
        Dim strErrDescrip As String

        '$Integration: Add Diagnostics Support

        On Error GoTo ErrorHandler

        ' Preset to -1 so that a null element, a non-SELECT element, an empty list or no match all
        ' return -1 without assigning anything else.
        SelectElem_FindItem = -1

        If (mobjDiagnostics IsNot Nothing) Then
            If (mobjDiagnostics.IsTraceOn) Then
                ' Trace enter and exit are paired: every path after this point leaves through
                ' ProcExit, which writes the matching exit entry.
                mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod, 3, GalvoTra.genmTraceLineColor.Black)
            End If
        End If

        If (objSelectElem IsNot Nothing) Then

            objSelectElemCurr = objSelectElem
            ' Only SELECT elements are searched; any other tag falls straight through to ProcExit
            ' and returns -1.
            If (objSelectElemCurr.tagName = "SELECT") Then

                If (mobjDiagnostics IsNot Nothing) Then
                    If (mobjDiagnostics.IsTraceOn) Then
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Searching for > strSearchString='" & strSearchString & "'.", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Search Criteria > blnStartSearchAtBeg=" & blnStartSearchAtBeg & "; blnIgnoreCase=" & blnIgnoreCase & "; blnPartialMatch=" & blnPartialMatch & "; blnIgnoreBegEndSpaces=" & blnIgnoreBegEndSpaces, 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Search criteria for matching 'Value' property > blnUseValue=" & blnUseValue & "; strValue='" & strValue & "'", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                    End If
                End If

                ' The start index decides which items both passes can return. Items before it are
                ' never examined, even in the text-only fallback.
                If (blnStartSearchAtBeg) Then
                    lngStartItemIndex = 0
                Else
                    ' Read into its own variable so that the -1 check and the +1 step both use the
                    ' same snapshot of the selection.
                    lngStartSearchItemIndex = objSelectElem.selectedIndex
                    ' A selectedIndex of -1 means nothing is selected, so the search starts at the
                    ' first item.
                    If (lngStartSearchItemIndex = -1) Then
                        lngStartItemIndex = 0
                    Else
                        ' Resume after the current selection, so repeated calls step through
                        ' successive matches. For example, with item 2 selected the search starts
                        ' at 3. If the last item is selected the start equals length and neither
                        ' loop runs, which returns -1.
                        lngStartItemIndex = lngStartSearchItemIndex + 1
                    End If
                End If

                ' An empty list skips the first loop. The second loop has the same guard, so the
                ' result stays -1.
                If (objSelectElem.length > 0) Then

                    If (mobjDiagnostics IsNot Nothing) Then
                        If (mobjDiagnostics.IsTraceOn) Then
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Total Number of OPTION Elements in SELECT Element = " & objSelectElem.length, 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                        End If
                    End If

                    ' In a VB For loop the upper bound is evaluated once, so options added or
                    ' removed while the loop runs are not reflected in its range.
                    For lngItemIndexCtr = lngStartItemIndex To (objSelectElem.length - 1)

                        ' Option Strict Off lets the Object returned by item be assigned to the
                        ' option interface without an explicit cast.
                        objOptionElem = objSelectElem.item(lngItemIndexCtr)

                        ' Matching runs against this caption, not against the raw value property.
                        strItemText = mobjTargetBrowserHelper.GetElemCaption(objOptionElem)

                        If (mobjDiagnostics IsNot Nothing) Then
                            If (mobjDiagnostics.IsTraceOn) Then
                                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "SELECT Element(" & lngItemIndexCtr & ") > objOptionElem Caption='" & strItemText & "'; objOptionElem.Value='" & objOptionElem.value & "'", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                            End If
                        End If

                        ' Only the item's text is trimmed. The search string is passed to the
                        ' pattern converter unchanged.
                        If (blnIgnoreBegEndSpaces) Then
                            strItemText = Trim(strItemText)
                        End If

                        blnFoundMatch = False

                        ' The pattern depends only on the search string and the two flags, so
                        ' every item is tested against the same pattern.
                        strRegExPattern = mobjFTWin32.ConvertWildcardStringToRegExpPattern(strSearchString, blnPartialMatch, blnAllowWildcards)

                        If (mobjDiagnostics IsNot Nothing) Then
                            If (mobjDiagnostics.IsTraceOn) Then
                                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "strSearchString='" & strSearchString & "' -> strRegExPattern=[" & strRegExPattern & "] -> strItemText='" & strItemText & "'", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                            End If
                        End If

                        ' blnIgnoreCase affects only this text match, not the value comparison
                        ' further down.
                        If (mobjFTWin32.RegExpIsMatch(strRegExPattern, strItemText, blnIgnoreCase)) Then
                            blnFoundMatch = True
                        End If

                        If (blnFoundMatch) Then

                            If (mobjDiagnostics IsNot Nothing) Then
                                If (mobjDiagnostics.IsTraceOn) Then
                                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Found OPTION Element that MATCHES the Search String and Search Criteria > strSearchString='" & strSearchString & "'; intItemIndex=" & lngItemIndexCtr, 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                                End If
                            End If

                            ' When blnUseValue is set, a text match alone does not end the search.
                            ' If the value differs, the loop moves on to the next item.
                            If (blnUseValue) Then

                                If (mobjDiagnostics IsNot Nothing) Then
                                    If (mobjDiagnostics.IsTraceOn) Then
                                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "OPTION Element's 'VALUE' property MUST match > blnUseValue = True.", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                                    End If
                                End If

                                ' This is a plain string comparison. The trimming and case flags
                                ' are not applied to the value.
                                If (strValue = objOptionElem.value) Then

                                    If (mobjDiagnostics IsNot Nothing) Then
                                        If (mobjDiagnostics.IsTraceOn) Then
                                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "OPTION Element's 'VALUE' property ALSO MATCHES .. FOUND a VALID MATCH > RETURN intItemIndex=" & lngItemIndexCtr, 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                                        End If
                                    End If

                                    ' The index is assigned before the jump so that ProcExit
                                    ' returns it and still writes the trace exit.
                                    SelectElem_FindItem = lngItemIndexCtr
                                    GoTo ProcExit

                                Else

                                    If (mobjDiagnostics IsNot Nothing) Then
                                        If (mobjDiagnostics.IsTraceOn) Then
                                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "OPTION Element's 'VALUE' property does NOT match for > intItemIndex=" & lngItemIndexCtr, 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                                        End If
                                    End If

                                End If

                            Else

                                If (mobjDiagnostics IsNot Nothing) Then
                                    If (mobjDiagnostics.IsTraceOn) Then
                                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "FOUND a VALID MATCH > RETURN intItemIndex=" & lngItemIndexCtr, 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                                    End If
                                End If

                                SelectElem_FindItem = lngItemIndexCtr
                                GoTo ProcExit

                            End If

                        End If 'If (blnFoundMatch) Then

                    Next 'lngItemIndexCtr

                End If 'If (objSelectElem.length > 0) Then

                ' This second pass runs only when no item matched both text and value. It returns
                ' the first text-only match from the same start index, so blnUseValue prefers a
                ' value match but does not require one. For example, with "A"/v1 at index 0 and
                ' "A"/v2 at index 1, searching "A" with value v2 returns 1, and with value v9
                ' returns 0.
                If (blnUseValue) Then

                    If (mobjDiagnostics IsNot Nothing) Then
                        If (mobjDiagnostics.IsTraceOn) Then
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "FAILED to find Target 'OPTION' Element by matching BOTH OPTION Element's 'TEXT' AND 'VALUE' Properties > ((objOptionElem.Text) == (strSearchString='" & strSearchString & "')) and ((objOptionElem.Value) == (strValue='" & strValue & "')).", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "TRY LOOSENING the SEARCH requirement to ONLY the OPTION Element's 'TEXT' Property > ((objOptionElem.Text) == (strSearchString='" & strSearchString & "')).", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                        End If
                    End If

                    ' This mirrors the first loop's steps, except that the value is not checked.
                    If (objSelectElem.length > 0) Then

                        For lngItemIndexCtr = lngStartItemIndex To (objSelectElem.length - 1)

                            objOptionElem = objSelectElem.item(lngItemIndexCtr)

                            strItemText = mobjTargetBrowserHelper.GetElemCaption(objOptionElem)

                            If (mobjDiagnostics IsNot Nothing) Then
                                If (mobjDiagnostics.IsTraceOn) Then
                                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "SELECT Element(" & lngItemIndexCtr & ") > objOptionElem Caption='" & strItemText & "'; objOptionElem.Value='" & objOptionElem.value & "'", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                                End If
                            End If

                            If (blnIgnoreBegEndSpaces) Then
                                strItemText = Trim(strItemText)
                            End If

                            blnFoundMatch = False

                            strRegExPattern = mobjFTWin32.ConvertWildcardStringToRegExpPattern(strSearchString, blnPartialMatch, blnAllowWildcards)

                            If (mobjDiagnostics IsNot Nothing) Then
                                If (mobjDiagnostics.IsTraceOn) Then
                                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "strSearchString='" & strSearchString & "' -> strRegExPattern=[" & strRegExPattern & "] -> strItemText='" & strItemText & "'", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                                End If
                            End If

                            If (mobjFTWin32.RegExpIsMatch(strRegExPattern, strItemText, blnIgnoreCase)) Then
                                blnFoundMatch = True
                            End If

                            If (blnFoundMatch) Then

                                If (mobjDiagnostics IsNot Nothing) Then
                                    If (mobjDiagnostics.IsTraceOn) Then
                                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "FOUND a VALID MATCH > (strSearchString='" & strSearchString & "'); RETURN intItemIndex=" & lngItemIndexCtr, 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                                    End If
                                End If

                                SelectElem_FindItem = lngItemIndexCtr
                                GoTo ProcExit

                            End If

                        Next 'lngItemIndexCtr

                    End If 'If (objSelectElem.length > 0) Then

                End If 'If (blnUseValue) Then

                ' Reached only when both passes found nothing, so the return value is still -1.
                If (mobjDiagnostics IsNot Nothing) Then
                    If (mobjDiagnostics.IsTraceOn) Then
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "FAILED to find Target 'OPTION' Element by matching ONLY the SEARCH String  and Search Criteria > ((objOptionElem.Text) == (strSearchString='" & strSearchString & "'))", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                    End If
                End If

            End If 'If (objElement.tagName = "SELECT") Then

        End If 'If (Not (objSelectElem Is Nothing)) Then

' Single exit point. Every path, including the matches found above, passes through here so that
' references are released and the trace exit is written.
ProcExit:

        ' Errors during cleanup or tracing are ignored here, so they cannot re-enter ErrorHandler
        ' from inside the exit block.
        On Error Resume Next

        ' Releases the COM option and select references held by this method.
        objOptionElem = Nothing
        objSelectElemCurr = Nothing

        If (mobjDiagnostics IsNot Nothing) Then
            If (mobjDiagnostics.IsTraceOn) Then
                mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod, 0, GalvoTra.genmTraceLineColor.Black)
            End If
        End If

        Exit Function

' Err.Number and Err.Description are copied first because the later trace calls could reset the
' Err object.
ErrorHandler:

        lngErrNum = Err.Number
        strErrDescrip = Err.Description

        If (mobjDiagnostics IsNot Nothing) Then
            If (mobjDiagnostics.IsTraceOn) Then
                mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngErrNum, strErrDescrip, 0, GalvoTra.genmTraceLineColor.Red)
            End If
        End If

        ' Execution continues at ProcExit, so the cleanup and trace exit still run, and the
        ' function returns -1.
        SelectElem_FindItem = -1
        Resume ProcExit

    End Function

End Class
