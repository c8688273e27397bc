' Implements a text-cleaning function for the token engine. It takes a required input string and
' an optional replacement string. It builds a new string in which each character whose Asc code is
' 0 through 31 is either dropped or swapped for the replacement, while every other character is
' copied unchanged and in order. The result comes back through the ByRef strResult parameter, and
' the Boolean return reports success. When tracing is on, each step is mirrored into
' mobjDiagnostics between matching enter and exit calls, and any runtime error goes to a single
' handler that logs it and leaves the function returning False.
Option Strict Off
Option Explicit On

Imports System.Reflection

Partial Public Class CEngine_Tokens

    ''' <summary>
    ''' Returns True only when at least one parameter was given and the whole input was scanned
    ''' without a runtime error; otherwise it returns False and strResult stays empty.
    ''' aryFunctionParams(0) is the text to clean, and aryFunctionParams(1), if present, is the text
    ''' to put in place of each removed character. Both arguments are ByRef, but the array is only
    ''' read, never changed. Example: ("A" &amp; vbTab &amp; "B", "_") yields "A_B" and True.
    ''' </summary>
    Private Function EvaluateSpecialFunction_Clean(ByRef aryFunctionParams() As String, ByRef strResult As String) As Boolean
        ' Output accumulator; it grows by one character or one replacement string per input
        ' character and is copied to strResult only after the loop ends.
        Dim strNEWProcessStepBytes As String = ""
        ' Holds the input text for the scan; the element in the parameter array is left as it was.
        Dim strProcessStepBytes As String = ""
        ' Defaults to empty, which means removed characters leave nothing behind in the output.
        Dim strReplaceNonPrintableCharsWith As String = ""
        ' 1-based position of the current character in the input, used only in trace text and
        ' never in deciding the output.
        Dim intCount As Integer = 0
        ' Filled only in the error handler, so the failing statement's error details survive the
        ' logging call that follows.
        Dim lngErrNumber As Integer, strErrDescription As String

        ' Any error from here on, including one raised inside a trace call, jumps to err_, which
        ' logs it and exits through L0 without reaching the assignments that set the result and
        ' True.
        On Error GoTo err_
        ' The 0, 201 arguments match those passed to AddTraceExit at L0, so the enter and exit
        ' entries pair up in the trace.
        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), 0, 201)

        ' Failure is the default; only the successful end of the Else branch changes it.
        EvaluateSpecialFunction_Clean = False

        ' Cleared up front so a caller that reuses its variable never sees a value from an earlier
        ' call when this one fails or finds no parameters.
        strResult = ""

        ' A Nothing array makes .Length raise a NullReferenceException, which is routed to err_
        ' like any other error and returns False.
        If aryFunctionParams.Length < 1 Then
            ' With no parameters nothing is produced: the function returns False and strResult
            ' stays "".
            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "The Function MUST have at least 1 Param, it is REQUIRED but none provided!.", 0, 0, False, 0, True, False)
        Else
            ' If this element is Nothing, the For Each below raises an error when it asks for the
            ' enumerator, sending control to err_. An empty string skips the loop entirely and
            ' returns "" with True.
            strProcessStepBytes = aryFunctionParams(0)
            ' The replacement is optional, and parameters beyond the second are ignored. A missing
            ' or Nothing second parameter leaves the replacement empty, so control characters are
            ' simply dropped.
            If aryFunctionParams.Length > 1 AndAlso Not aryFunctionParams(1) Is Nothing Then
                ' The replacement may be longer than one character and is inserted whole for each
                ' removed character, so the output can be longer than the input: ("x" & vbTab &
                ' vbTab, "<T>") gives "x<T><T>".
                strReplaceNonPrintableCharsWith = aryFunctionParams(1)
                ' Logged once, before the scan, and only when a second parameter was actually
                ' supplied.
                If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Any non-printable characters will be replaced with -> [" & CStr(strReplaceNonPrintableCharsWith) & "].", 0, 0, False, 0, True, False)
            End If
            ' Walks the input one UTF-16 char at a time, in order, deciding for each whether to
            ' copy it or replace it.
            For Each c As Char In strProcessStepBytes
                intCount = intCount + 1
                ' Chr(0) is handled here, before the Select Case, with the same replace-or-drop
                ' rule as the control-character cases below. The trace in this branch is written
                ' before the append, so its message shows the output as it stood before the
                ' replacement was added.
                If c = vbNullChar Or c = vbNullString Then
                    If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "The new string -> [" & CStr(strNEWProcessStepBytes) & "] has replaced a 'Null' character or 'Null string' character at positoin (" & CStr(intCount) & "), that will be replaced by -> [" & CStr(strReplaceNonPrintableCharsWith) & "].", 0, 0, False, 0, True, False)
                    ' Len of an empty replacement is 0, so with no second parameter the character
                    ' disappears from the output.
                    If Len(strReplaceNonPrintableCharsWith) > 0 Then
                        strNEWProcessStepBytes = strNEWProcessStepBytes & strReplaceNonPrintableCharsWith
                    End If
                Else
                    ' Asc turns the char into a numeric code. Codes 0 through 31 each have their
                    ' own Case with the same replace-or-drop body followed by a trace naming the
                    ' character. Space (32), code 127 and every other value fall to Case Else and
                    ' are copied unchanged.
                    Select Case Asc(c)
                        Case 0
                            'Null character ONLY, this is Not a delimiter in a "C" Null Terminated String
                            If Len(strReplaceNonPrintableCharsWith) > 0 Then
                                strNEWProcessStepBytes = strNEWProcessStepBytes & strReplaceNonPrintableCharsWith
                            End If
                            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "The new string -> [" & CStr(strNEWProcessStepBytes) & "] has replaced a 'Null' character or 'Null string' character ascii = " & CStr(Asc(c)) & " at positoin (" & CStr(intCount) & "), that will be replaced by -> [" & CStr(strReplaceNonPrintableCharsWith) & "].", 0, 0, False, 0, True, False)
                        ' Each control-code branch appends the replacement first and then logs, so
                        ' the logged text already includes the replacement for this character. All
                        ' of these branches share the same rule, so a change to one of them should
                        ' be made to the others as well.
                        Case 1
                            'Start of Heading
                            If Len(strReplaceNonPrintableCharsWith) > 0 Then
                                strNEWProcessStepBytes = strNEWProcessStepBytes & strReplaceNonPrintableCharsWith
                            End If
                            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "The new string -> [" & CStr(strNEWProcessStepBytes) & "] has replaced a 'Start of Heading' character ascii = " & CStr(Asc(c)) & " at positoin (" & CStr(intCount) & "), that will be replaced by -> [" & CStr(strReplaceNonPrintableCharsWith) & "].", 0, 0, False, 0, True, False)
                        Case 2
                            'Start of Text
                            If Len(strReplaceNonPrintableCharsWith) > 0 Then
                                strNEWProcessStepBytes = strNEWProcessStepBytes & strReplaceNonPrintableCharsWith
                            End If
                            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "The new string -> [" & CStr(strNEWProcessStepBytes) & "] has replaced a 'Start of Text' character ascii = " & CStr(Asc(c)) & " at positoin (" & CStr(intCount) & "), that will be replaced by -> [" & CStr(strReplaceNonPrintableCharsWith) & "].", 0, 0, False, 0, True, False)
                        Case 3
                            'End of Text
                            If Len(strReplaceNonPrintableCharsWith) > 0 Then
                                strNEWProcessStepBytes = strNEWProcessStepBytes & strReplaceNonPrintableCharsWith
                            End If
                            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "The new string -> [" & CStr(strNEWProcessStepBytes) & "] has replaced a 'End of Text' character ascii = " & CStr(Asc(c)) & " at positoin (" & CStr(intCount) & "), that will be replaced by -> [" & CStr(strReplaceNonPrintableCharsWith) & "].", 0, 0, False, 0, True, False)
                        Case 4
                            'Start of Transmission
                            If Len(strReplaceNonPrintableCharsWith) > 0 Then
                                strNEWProcessStepBytes = strNEWProcessStepBytes & strReplaceNonPrintableCharsWith
                            End If
                            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "The new string -> [" & CStr(strNEWProcessStepBytes) & "] has replaced a 'Start of Transmission' character ascii = " & CStr(Asc(c)) & " at positoin (" & CStr(intCount) & "), that will be replaced by -> [" & CStr(strReplaceNonPrintableCharsWith) & "].", 0, 0, False, 0, True, False)
                        Case 5
                            'Enquiry
                            If Len(strReplaceNonPrintableCharsWith) > 0 Then
                                strNEWProcessStepBytes = strNEWProcessStepBytes & strReplaceNonPrintableCharsWith
                            End If
                            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "The new string -> [" & CStr(strNEWProcessStepBytes) & "] has replaced a 'Enquiry' character ascii = " & CStr(Asc(c)) & " at positoin (" & CStr(intCount) & "), that will be replaced by -> [" & CStr(strReplaceNonPrintableCharsWith) & "].", 0, 0, False, 0, True, False)
                        Case 6
                            'Acknowledge
                            If Len(strReplaceNonPrintableCharsWith) > 0 Then
                                strNEWProcessStepBytes = strNEWProcessStepBytes & strReplaceNonPrintableCharsWith
                            End If
                            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "The new string -> [" & CStr(strNEWProcessStepBytes) & "] has replaced a 'Acknowledg' character ascii = " & CStr(Asc(c)) & " at positoin (" & CStr(intCount) & "), that will be replaced by -> [" & CStr(strReplaceNonPrintableCharsWith) & "].", 0, 0, False, 0, True, False)
                        Case 7
                            'Bell
                            If Len(strReplaceNonPrintableCharsWith) > 0 Then
                                strNEWProcessStepBytes = strNEWProcessStepBytes & strReplaceNonPrintableCharsWith
                            End If
                            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "The new string -> [" & CStr(strNEWProcessStepBytes) & "] has replaced a 'Bell' character ascii = " & CStr(Asc(c)) & " at positoin (" & CStr(intCount) & "), that will be replaced by -> [" & CStr(strReplaceNonPrintableCharsWith) & "].", 0, 0, False, 0, True, False)
                        ' A backspace is not applied to the preceding character; it is only
                        ' replaced or dropped like the others, so "ab" & Chr(8) & "c" with no
                        ' replacement gives "abc".
                        Case 8
                            'Back Space
                            If Len(strReplaceNonPrintableCharsWith) > 0 Then
                                strNEWProcessStepBytes = strNEWProcessStepBytes & strReplaceNonPrintableCharsWith
                            End If
                            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "The new string -> [" & CStr(strNEWProcessStepBytes) & "] has replaced a 'Back Space' character ascii = " & CStr(Asc(c)) & " at positoin (" & CStr(intCount) & "), that will be replaced by -> [" & CStr(strReplaceNonPrintableCharsWith) & "].", 0, 0, False, 0, True, False)
                        ' Tabs count as control characters too, so tab-separated text loses its
                        ' separators unless a replacement is given: ("a" & vbTab & "b", ",") gives
                        ' "a,b".
                        Case 9
                            'Horizontal Tab
                            If Len(strReplaceNonPrintableCharsWith) > 0 Then
                                strNEWProcessStepBytes = strNEWProcessStepBytes & strReplaceNonPrintableCharsWith
                            End If
                            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "The new string -> [" & CStr(strNEWProcessStepBytes) & "] has replaced a 'Horizontal Tab' character ascii = " & CStr(Asc(c)) & " at positoin (" & CStr(intCount) & "), that will be replaced by -> [" & CStr(strReplaceNonPrintableCharsWith) & "].", 0, 0, False, 0, True, False)
                        ' Line feeds are removed like any other control code, so multi-line input
                        ' comes back as a single line.
                        Case 10
                            'Line Feed
                            If Len(strReplaceNonPrintableCharsWith) > 0 Then
                                strNEWProcessStepBytes = strNEWProcessStepBytes & strReplaceNonPrintableCharsWith
                            End If
                            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "The new string -> [" & CStr(strNEWProcessStepBytes) & "] has replaced a 'Line Feed' character ascii = " & CStr(Asc(c)) & " at positoin (" & CStr(intCount) & "), that will be replaced by -> [" & CStr(strReplaceNonPrintableCharsWith) & "].", 0, 0, False, 0, True, False)
                        Case 11
                            'Vertical Tab
                            If Len(strReplaceNonPrintableCharsWith) > 0 Then
                                strNEWProcessStepBytes = strNEWProcessStepBytes & strReplaceNonPrintableCharsWith
                            End If
                            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "The new string -> [" & CStr(strNEWProcessStepBytes) & "] has replaced a 'Vertical Tab' character ascii = " & CStr(Asc(c)) & " at positoin (" & CStr(intCount) & "), that will be replaced by -> [" & CStr(strReplaceNonPrintableCharsWith) & "].", 0, 0, False, 0, True, False)
                        Case 12
                            'Form Feed
                            If Len(strReplaceNonPrintableCharsWith) > 0 Then
                                strNEWProcessStepBytes = strNEWProcessStepBytes & strReplaceNonPrintableCharsWith
                            End If
                            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "The new string -> [" & CStr(strNEWProcessStepBytes) & "] has replaced a 'Form Feed' character ascii = " & CStr(Asc(c)) & " at positoin (" & CStr(intCount) & "), that will be replaced by -> [" & CStr(strReplaceNonPrintableCharsWith) & "].", 0, 0, False, 0, True, False)
                        ' A Windows line break is two characters, CR then LF, and each one hits
                        ' its own Case, so the replacement appears twice: ("a" & vbCrLf & "b", "
                        ' ") gives "a  b" with two spaces, and with no replacement it gives "ab".
                        Case 13
                            'Carrage return / vbNewLine
                            If Len(strReplaceNonPrintableCharsWith) > 0 Then
                                strNEWProcessStepBytes = strNEWProcessStepBytes & strReplaceNonPrintableCharsWith
                            End If
                            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "The new string -> [" & CStr(strNEWProcessStepBytes) & "] has replaced a 'Carrage return / vbNewLine' character ascii = " & CStr(Asc(c)) & " at positoin (" & CStr(intCount) & "), that will be replaced by -> [" & CStr(strReplaceNonPrintableCharsWith) & "].", 0, 0, False, 0, True, False)
                        Case 14
                            'Shift out / X-On
                            If Len(strReplaceNonPrintableCharsWith) > 0 Then
                                strNEWProcessStepBytes = strNEWProcessStepBytes & strReplaceNonPrintableCharsWith
                            End If
                            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "The new string -> [" & CStr(strNEWProcessStepBytes) & "] has replaced a 'Shift out / X-On' character ascii = " & CStr(Asc(c)) & " at positoin (" & CStr(intCount) & "), that will be replaced by -> [" & CStr(strReplaceNonPrintableCharsWith) & "].", 0, 0, False, 0, True, False)
                        Case 15
                            'Shift in / X-Off
                            If Len(strReplaceNonPrintableCharsWith) > 0 Then
                                strNEWProcessStepBytes = strNEWProcessStepBytes & strReplaceNonPrintableCharsWith
                            End If
                            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "The new string -> [" & CStr(strNEWProcessStepBytes) & "] has replaced a 'Shift in / X-Off' character ascii = " & CStr(Asc(c)) & " at positoin (" & CStr(intCount) & "), that will be replaced by -> [" & CStr(strReplaceNonPrintableCharsWith) & "].", 0, 0, False, 0, True, False)
                        Case 16
                            'Data Link Escape
                            If Len(strReplaceNonPrintableCharsWith) > 0 Then
                                strNEWProcessStepBytes = strNEWProcessStepBytes & strReplaceNonPrintableCharsWith
                            End If
                            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "The new string -> [" & CStr(strNEWProcessStepBytes) & "] has replaced a 'Data Link Escape' character ascii = " & CStr(Asc(c)) & " at positoin (" & CStr(intCount) & "), that will be replaced by -> [" & CStr(strReplaceNonPrintableCharsWith) & "].", 0, 0, False, 0, True, False)
                        Case 17
                            'Device Control 1
                            If Len(strReplaceNonPrintableCharsWith) > 0 Then
                                strNEWProcessStepBytes = strNEWProcessStepBytes & strReplaceNonPrintableCharsWith
                            End If
                            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "The new string -> [" & CStr(strNEWProcessStepBytes) & "] has replaced a 'Device Control 1' character ascii = " & CStr(Asc(c)) & " at positoin (" & CStr(intCount) & "), that will be replaced by -> [" & CStr(strReplaceNonPrintableCharsWith) & "].", 0, 0, False, 0, True, False)
                        Case 18
                            'Device Control 2
                            If Len(strReplaceNonPrintableCharsWith) > 0 Then
                                strNEWProcessStepBytes = strNEWProcessStepBytes & strReplaceNonPrintableCharsWith
                            End If
                            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "The new string -> [" & CStr(strNEWProcessStepBytes) & "] has replaced a 'Device Control 2' character ascii = " & CStr(Asc(c)) & " at positoin (" & CStr(intCount) & "), that will be replaced by -> [" & CStr(strReplaceNonPrintableCharsWith) & "].", 0, 0, False, 0, True, False)
                        Case 19
                            'Device Control 3
                            If Len(strReplaceNonPrintableCharsWith) > 0 Then
                                strNEWProcessStepBytes = strNEWProcessStepBytes & strReplaceNonPrintableCharsWith
                            End If
                            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "The new string -> [" & CStr(strNEWProcessStepBytes) & "] has replaced a 'Device Control 3' character ascii = " & CStr(Asc(c)) & " at positoin (" & CStr(intCount) & "), that will be replaced by -> [" & CStr(strReplaceNonPrintableCharsWith) & "].", 0, 0, False, 0, True, False)
                        Case 20
                            'Device Control 4
                            If Len(strReplaceNonPrintableCharsWith) > 0 Then
                                strNEWProcessStepBytes = strNEWProcessStepBytes & strReplaceNonPrintableCharsWith
                            End If
                            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "The new string -> [" & CStr(strNEWProcessStepBytes) & "] has replaced a 'Device Control 4' character ascii = " & CStr(Asc(c)) & " at positoin (" & CStr(intCount) & "), that will be replaced by -> [" & CStr(strReplaceNonPrintableCharsWith) & "].", 0, 0, False, 0, True, False)
                        Case 21
                            'Negative Acknowledgement
                            If Len(strReplaceNonPrintableCharsWith) > 0 Then
                                strNEWProcessStepBytes = strNEWProcessStepBytes & strReplaceNonPrintableCharsWith
                            End If
                            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "The new string -> [" & CStr(strNEWProcessStepBytes) & "] has replaced a 'Negative Acknowledgement' character ascii = " & CStr(Asc(c)) & " at positoin (" & CStr(intCount) & "), that will be replaced by -> [" & CStr(strReplaceNonPrintableCharsWith) & "].", 0, 0, False, 0, True, False)
                        Case 22
                            'Synchronous Idle
                            If Len(strReplaceNonPrintableCharsWith) > 0 Then
                                strNEWProcessStepBytes = strNEWProcessStepBytes & strReplaceNonPrintableCharsWith
                            End If
                            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "The new string -> [" & CStr(strNEWProcessStepBytes) & "] has replaced a 'Synchronous Idle' character ascii = " & CStr(Asc(c)) & " at positoin (" & CStr(intCount) & "), that will be replaced by -> [" & CStr(strReplaceNonPrintableCharsWith) & "].", 0, 0, False, 0, True, False)
                        Case 23
                            'End of Transmission Block
                            If Len(strReplaceNonPrintableCharsWith) > 0 Then
                                strNEWProcessStepBytes = strNEWProcessStepBytes & strReplaceNonPrintableCharsWith
                            End If
                            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "The new string -> [" & CStr(strNEWProcessStepBytes) & "] has replaced a 'End of Transmission Block' character ascii = " & CStr(Asc(c)) & " at positoin (" & CStr(intCount) & "), that will be replaced by -> [" & CStr(strReplaceNonPrintableCharsWith) & "].", 0, 0, False, 0, True, False)
                        Case 24
                            'Cancel
                            If Len(strReplaceNonPrintableCharsWith) > 0 Then
                                strNEWProcessStepBytes = strNEWProcessStepBytes & strReplaceNonPrintableCharsWith
                            End If
                            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "The new string -> [" & CStr(strNEWProcessStepBytes) & "] has replaced a 'Cancel' character ascii = " & CStr(Asc(c)) & " at positoin (" & CStr(intCount) & "), that will be replaced by -> [" & CStr(strReplaceNonPrintableCharsWith) & "].", 0, 0, False, 0, True, False)
                        Case 25
                            'End of Medium
                            If Len(strReplaceNonPrintableCharsWith) > 0 Then
                                strNEWProcessStepBytes = strNEWProcessStepBytes & strReplaceNonPrintableCharsWith
                            End If
                            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "The new string -> [" & CStr(strNEWProcessStepBytes) & "] has replaced a 'End of Medium' character ascii = " & CStr(Asc(c)) & " at positoin (" & CStr(intCount) & "), that will be replaced by -> [" & CStr(strReplaceNonPrintableCharsWith) & "].", 0, 0, False, 0, True, False)
                        Case 26
                            'Substitute
                            If Len(strReplaceNonPrintableCharsWith) > 0 Then
                                strNEWProcessStepBytes = strNEWProcessStepBytes & strReplaceNonPrintableCharsWith
                            End If
                            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "The new string -> [" & CStr(strNEWProcessStepBytes) & "] has replaced a 'Substitute' character ascii = " & CStr(Asc(c)) & " at positoin (" & CStr(intCount) & "), that will be replaced by -> [" & CStr(strReplaceNonPrintableCharsWith) & "].", 0, 0, False, 0, True, False)
                        ' Only the escape character itself is removed; the printable characters
                        ' after it are copied by Case Else as usual, so Chr(27) & "[0m" with no
                        ' replacement gives "[0m".
                        Case 27
                            'Escape
                            If Len(strReplaceNonPrintableCharsWith) > 0 Then
                                strNEWProcessStepBytes = strNEWProcessStepBytes & strReplaceNonPrintableCharsWith
                            End If
                            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "The new string -> [" & CStr(strNEWProcessStepBytes) & "] has replaced a 'Escape' character ascii = " & CStr(Asc(c)) & " at positoin (" & CStr(intCount) & "), that will be replaced by -> [" & CStr(strReplaceNonPrintableCharsWith) & "].", 0, 0, False, 0, True, False)
                        Case 28
                            'File Separator
                            If Len(strReplaceNonPrintableCharsWith) > 0 Then
                                strNEWProcessStepBytes = strNEWProcessStepBytes & strReplaceNonPrintableCharsWith
                            End If
                            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "The new string -> [" & CStr(strNEWProcessStepBytes) & "] has replaced a 'File Separator' character ascii = " & CStr(Asc(c)) & " at positoin (" & CStr(intCount) & "), that will be replaced by -> [" & CStr(strReplaceNonPrintableCharsWith) & "].", 0, 0, False, 0, True, False)
                        Case 29
                            'Group Separator
                            If Len(strReplaceNonPrintableCharsWith) > 0 Then
                                strNEWProcessStepBytes = strNEWProcessStepBytes & strReplaceNonPrintableCharsWith
                            End If
                            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "The new string -> [" & CStr(strNEWProcessStepBytes) & "] has replaced a 'Group Separator' character ascii = " & CStr(Asc(c)) & " at positoin (" & CStr(intCount) & "), that will be replaced by -> [" & CStr(strReplaceNonPrintableCharsWith) & "].", 0, 0, False, 0, True, False)
                        Case 30
                            'Record Separator
                            If Len(strReplaceNonPrintableCharsWith) > 0 Then
                                strNEWProcessStepBytes = strNEWProcessStepBytes & strReplaceNonPrintableCharsWith
                            End If
                            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "The new string -> [" & CStr(strNEWProcessStepBytes) & "] has replaced a 'Record Separator' character ascii = " & CStr(Asc(c)) & " at positoin (" & CStr(intCount) & "), that will be replaced by -> [" & CStr(strReplaceNonPrintableCharsWith) & "].", 0, 0, False, 0, True, False)
                        ' Code 31 is the last value with its own Case; every code from 32 upward
                        ' is kept.
                        Case 31
                            'Unit Separator
                            If Len(strReplaceNonPrintableCharsWith) > 0 Then
                                strNEWProcessStepBytes = strNEWProcessStepBytes & strReplaceNonPrintableCharsWith
                            End If
                            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "The new string -> [" & CStr(strNEWProcessStepBytes) & "] has replaced a 'Unit Separator' character ascii = " & CStr(Asc(c)) & " at positoin (" & CStr(intCount) & "), that will be replaced by -> [" & CStr(strReplaceNonPrintableCharsWith) & "].", 0, 0, False, 0, True, False)
                        ' Printable characters are appended as they are, so input with no codes
                        ' below 32 comes back identical to the original.
                        Case Else
                            strNEWProcessStepBytes = strNEWProcessStepBytes & c
                            ' Reports the position in the output, Len of the new string, rather
                            ' than intCount. The two differ once any character has been dropped or
                            ' replaced by a string of another length. Example: vbTab & "A" with no
                            ' replacement gives intCount 2 but output position 1 for "A".
                            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "The new string -> [" & CStr(strNEWProcessStepBytes) & "] has the ORIGNAL printable character [" & CStr(c) & "], ascii = " & CStr(Asc(c)) & ", at the new positoin (" & CStr(Len(strNEWProcessStepBytes)) & ").", 0, 0, False, 0, True, False)
                    End Select
                End If
            Next c
            ' Reached only after every character has been processed; an error in mid-loop leaves
            ' strResult at the "" set earlier, never a partial result.
            strResult = strNEWProcessStepBytes
            ' Success is signalled only here, after strResult has been filled.
            EvaluateSpecialFunction_Clean = True
        End If

' Common exit for the success path, the no-parameter case and the error path.
L0:
        ' Errors from the exit trace are ignored here, so they cannot jump back to err_ and repeat
        ' the exit.
        On Error Resume Next
        ' Written on every exit path, whether or not the function succeeded.
        If Not mobjDiagnostics Is Nothing Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), 0, 201)
        Exit Function

' Err is read into locals first, so the values that are logged are those of the statement that
' failed.
err_:   lngErrNumber = Err.Number : strErrDescription = Err.Description
        ' The error is logged only when a diagnostics object exists and tracing is on; otherwise
        ' the caller sees only the False return and an empty strResult.
        If Not mobjDiagnostics Is Nothing Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), lngErrNumber, strErrDescription, 0, 1)
        ' Returns through L0 so the exit trace is still written; the return value stays False
        ' because the assignment to True was never reached.
        GoTo L0
    End Function

End Class
