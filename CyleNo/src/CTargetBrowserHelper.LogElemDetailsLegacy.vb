' Writes a diagnostic trace of one mshtml element through mobjDiagnostics, followed by the same
' property set for its DOM parent and its offset parent. Output is grouped under headings, and
' each group is indented one level deeper than the one above it. When tracing is off, when no
' diagnostics object exists, or when the element is Nothing, nothing is written. In FullSpeed mode
' a single condensed line replaces the whole breakdown. A local error handler logs each failure
' and resumes at the next statement, so a property that cannot be read drops only its own trace
' line. Option Strict Off lets the Object-typed document properties be assigned to an
' IHTMLDocument2 variable without an explicit cast.
Option Strict Off
Option Explicit On

Imports FTWin32.CImport
Imports sysU = System.Runtime.InteropServices.Marshal
Imports mshtml
Imports GalvoTra

Partial Public Class CTargetBrowserHelper

    ''' <summary>
    ''' strSrc and strProc are passed unchanged to every trace line, so all output from one call is
    ''' attributed to the caller. intIndent is the base depth: headings go at intIndent + 1, the
    ''' element's values at + 2, and the parent and offset-parent values at + 3. For example, a call
    ''' with intIndent 0 puts "Primary Properties" at 1, "TagName" at 2 and the parent's "TagName"
    ''' at 3.
    ''' </summary>
    Public Sub LogElemDetails_Legacy(ByVal objHTMLElem As mshtml.IHTMLElement, _
                               ByVal strSrc As String, _
                               ByVal strProc As String, _
                               ByVal strDetail As String, _
                               Optional ByVal intIndent As Integer = 0)

        '----------------------------------------------------------------------
        '   Procedure:  LogElemDetails_Legacy
        '  Parameters:  objHTMLElem - IHTMLElement
        '----------------------------------------------------------------------

        Dim objParentHTMLDoc As mshtml.IHTMLDocument2
        ' Holds the DOM parent, which is the element that contains this one in the markup.
        Dim objParentHTMLElem As mshtml.IHTMLElement
        ' Holds the offset parent, which is the ancestor that offsetLeft and offsetTop are
        ' measured from, so it can differ from the DOM parent.
        Dim objOffsetParentHTMLElem As mshtml.IHTMLElement

        ' Installed before any property is read, so a failing COM call anywhere below jumps to
        ' fallback, gets logged, and then continues with the following statement instead of
        ' abandoning the trace.
        On Error GoTo fallback

        ' The error number and description are copied into these locals first, so the logged
        ' message reflects the statement that failed.
        Dim intErrNum As Integer
        Dim strErrDesc As String

        ' The empty Then branch means a Nothing element writes no output and falls straight
        ' through to the cleanup.
        If objHTMLElem Is Nothing Then
        Else

            ' If mobjDiagnostics is Nothing, the ?. operator yields a null Boolean, which If
            ' treats as False, so the whole trace is skipped without raising an error.
            If mobjDiagnostics?.IsTraceOn Then
                With mobjDiagnostics
                    ' The caller's own detail text comes first at the base indent, so every
                    ' property line below appears beneath it.
                    .AddTraceItem_Legacy(strSrc, strProc, strDetail, intIndent)
                    ' FullSpeed trades the grouped listing for one semicolon-separated line, for
                    ' example "SourceIndex:[12];Name:[q];TagName:[INPUT];...". Unlike the detailed
                    ' path, InnerText here is not passed through LimitTraceLength. If any single
                    ' property read fails, the whole condensed line is lost, because Resume Next
                    ' skips the entire statement.
                    If mobjRunSettings.FullSpeed Then
                        .AddTraceItem_Legacy(strSrc, strProc, "SourceIndex:[" & CStr(objHTMLElem.sourceIndex) & _
                                                              "];Name:[" & GetElemAttribute(objHTMLElem, genmElemAttribute.gEA_Name) & _
                                                              "];TagName:[" & objHTMLElem.tagName & _
                                                              "];Type:[" & GetElemAttribute(objHTMLElem, genmElemAttribute.gEA_Type) & _
                                                              "];Id:[" & objHTMLElem.id & _
                                                              "];Alt:[" & GetElemAttribute(objHTMLElem, genmElemAttribute.gEA_Alt) & _
                                                              "];InnerText:[" & objHTMLElem.innerText & _
                                                              "];Value:[" & GetElemAttribute(objHTMLElem, genmElemAttribute.gEA_Value) & _
                                                              "]", intIndent + 2)
                        ' Leaving here skips the cleanup at the end, which is harmless on this
                        ' path: none of the three element or document locals has been assigned
                        ' yet.
                        Exit Sub

                    End If

                    ' The detailed layout has four headed groups: identity, the fields used for
                    ' validation, general properties, and geometry. The parent and offset-parent
                    ' blocks below repeat the same groups one level deeper.
                    .AddTraceItem_Legacy(strSrc, strProc, "Primary Properties", intIndent + 1)
                    .AddTraceItem_Legacy(strSrc, strProc, "Name                       :[" & _
                        GetElemAttribute(objHTMLElem, genmElemAttribute.gEA_Name) & "]", intIndent + 2)
                    .AddTraceItem_Legacy(strSrc, strProc, "TagName                    :[" & objHTMLElem.tagName & "]", intIndent + 2)
                    .AddTraceItem_Legacy(strSrc, strProc, "Type                       :[" & _
                        GetElemAttribute(objHTMLElem, genmElemAttribute.gEA_Type) & "]", intIndent + 2)
                    .AddTraceItem_Legacy(strSrc, strProc, "Id                         :[" & objHTMLElem.id & "]", intIndent + 2)


                    .AddTraceItem_Legacy(strSrc, strProc, "Properties used for Validation", intIndent + 1)
                    .AddTraceItem_Legacy(strSrc, strProc, "Alt                        :[" & _
                        GetElemAttribute(objHTMLElem, genmElemAttribute.gEA_Alt) & "]", intIndent + 2)
                    .AddTraceItem_Legacy(strSrc, strProc, "InnerText                  :[" & _
                        .LimitTraceLength(objHTMLElem.innerText, 1) & "]", intIndent + 2)
                    .AddTraceItem_Legacy(strSrc, strProc, "Value                      :[" & _
                        GetElemAttribute(objHTMLElem, genmElemAttribute.gEA_Value) & "]", intIndent + 2)


                    .AddTraceItem_Legacy(strSrc, strProc, "General Properties", intIndent + 1)
                    ' The document is fetched once and reused for the Domain, nameProp, frame name
                    ' and URL lines. If this read fails, the variable stays Nothing, and each of
                    ' those four lines then fails and is logged separately.
                    objParentHTMLDoc = objHTMLElem.document
                    .AddTraceItem_Legacy(strSrc, strProc, "ClassName                  :[" & _
                        objHTMLElem.className & "]", intIndent + 2)

                    .AddTraceItem_Legacy(strSrc, strProc, "HTMLDoc.Domain             :[" & _
                        objParentHTMLDoc.domain & "]", intIndent + 2)
                    .AddTraceItem_Legacy(strSrc, strProc, "HTMLDoc.nameProp           :[" & _
                        objParentHTMLDoc.nameProp & "] ", intIndent + 2)
                    ' GetFrameName needs the HTMLDocument class type, not the IHTMLDocument2
                    ' interface. If the cast fails, only this line is lost and an error entry is
                    ' written in its place.
                    .AddTraceItem_Legacy(strSrc, strProc, "HTMLDoc.frames.Name        :[" & _
                        GetFrameName(DirectCast(objParentHTMLDoc, mshtml.HTMLDocument)) & "] ", intIndent + 2)

                    .AddTraceItem_Legacy(strSrc, strProc, "HTMLDoc.URL                :[" & _
                        objParentHTMLDoc.url & "]", intIndent + 2)
                    .AddTraceItem_Legacy(strSrc, strProc, "Href                       :[" & _
                        GetElemAttribute(objHTMLElem, genmElemAttribute.gEA_Link) & "]", intIndent + 2)
                    .AddTraceItem_Legacy(strSrc, strProc, "InnerHTML                  :[" & _
                        .LimitTraceLength(objHTMLElem.innerHTML, 1) & "]", intIndent + 2)
                    ' isTextEdit is a Boolean, and the & operator turns it into "True" or "False"
                    ' in the output.
                    .AddTraceItem_Legacy(strSrc, strProc, "IsTextEdit                 :[" & _
                        objHTMLElem.isTextEdit & "]", intIndent + 2)
                    .AddTraceItem_Legacy(strSrc, strProc, "Language                   :[" & _
                        objHTMLElem.language & "]", intIndent + 2)
                    .AddTraceItem_Legacy(strSrc, strProc, "Lang                       :[" & _
                        objHTMLElem.lang & "]", intIndent + 2)
                    .AddTraceItem_Legacy(strSrc, strProc, "OuterHTML                  :[" & _
                        .LimitTraceLength(objHTMLElem.outerHTML, 1) & "]", intIndent + 2)
                    .AddTraceItem_Legacy(strSrc, strProc, "OuterText                  :[" & _
                        .LimitTraceLength(objHTMLElem.outerText, 1) & "]", intIndent + 2)

                    .AddTraceItem_Legacy(strSrc, strProc, "Src                        :[" & _
                        GetElemAttribute(objHTMLElem, genmElemAttribute.gEA_Src) & "]", intIndent + 2)

                    .AddTraceItem_Legacy(strSrc, strProc, "SourceIndex                :[" & _
                        CStr(objHTMLElem.sourceIndex) & "]", intIndent + 2)
                    .AddTraceItem_Legacy(strSrc, strProc, "Title                      :[" & _
                        objHTMLElem.title & "]", intIndent + 2)

                    ' Client metrics come from IHTMLElement2 and cover the element's inner area.
                    ' Offset metrics are relative to the offset parent traced further down.
                    .AddTraceItem_Legacy(strSrc, strProc, "Element Coordinates and Dimensions", intIndent + 1)
                    ' The element is cast to IHTMLElement2 separately for each of the four values.
                    ' An InvalidCastException on any of them drops the whole Client line as a
                    ' single statement.
                    .AddTraceItem_Legacy(strSrc, strProc, "Element Client (L,T)(W,H)  :[(" & _
                        CStr(DirectCast(objHTMLElem, mshtml.IHTMLElement2).clientLeft) & "," & _
                        CStr(DirectCast(objHTMLElem, mshtml.IHTMLElement2).clientTop) & ")(" & _
                        CStr(DirectCast(objHTMLElem, mshtml.IHTMLElement2).clientWidth) & "," & _
                        CStr(DirectCast(objHTMLElem, mshtml.IHTMLElement2).clientHeight) & ")]", intIndent + 2)
                    .AddTraceItem_Legacy(strSrc, strProc, "Element Offset (L,T)(W,H)  :[(" & _
                        CStr(objHTMLElem.offsetLeft) & "," & _
                        CStr(objHTMLElem.offsetTop) & ")(" & _
                        CStr(objHTMLElem.offsetWidth) & "," & _
                        CStr(objHTMLElem.offsetHeight) & ")]", intIndent + 2)

                    ' This reads the immediate container. It is Nothing for the root element, and
                    ' that case is reported by a heading instead of a property block.
                    objParentHTMLElem = objHTMLElem.parentElement

                    If objParentHTMLElem Is Nothing Then
                        .AddTraceItem_Legacy(strSrc, strProc, "Parent Element is NOTHING", intIndent + 1)
                    Else
                        ' The block below mirrors the element's own listing line for line, shifted
                        ' one indent level deeper, so traces of the element and its parent can be
                        ' compared side by side.
                        .AddTraceItem_Legacy(strSrc, strProc, "Parent Element", intIndent + 1)

                        .AddTraceItem_Legacy(strSrc, strProc, "Primary Properties", intIndent + 2)
                        .AddTraceItem_Legacy(strSrc, strProc, "Name                       :[" & _
                            GetElemAttribute(objParentHTMLElem, genmElemAttribute.gEA_Name) & "]", intIndent + 3)
                        .AddTraceItem_Legacy(strSrc, strProc, "TagName                    :[" & objParentHTMLElem.tagName & "]", intIndent + 3)
                        .AddTraceItem_Legacy(strSrc, strProc, "Type                       :[" & _
                            GetElemAttribute(objParentHTMLElem, genmElemAttribute.gEA_Type) & "]", intIndent + 3)
                        .AddTraceItem_Legacy(strSrc, strProc, "Id                         :[" & objParentHTMLElem.id & "]", intIndent + 3)


                        .AddTraceItem_Legacy(strSrc, strProc, "Properties used for Validation", intIndent + 2)
                        .AddTraceItem_Legacy(strSrc, strProc, "Alt                        :[" & _
                            GetElemAttribute(objParentHTMLElem, genmElemAttribute.gEA_Alt) & "]", intIndent + 3)
                        .AddTraceItem_Legacy(strSrc, strProc, "InnerText                  :[" & _
                            .LimitTraceLength(objParentHTMLElem.innerText, 1) & "]", intIndent + 3)
                        .AddTraceItem_Legacy(strSrc, strProc, "Value                      :[" & _
                            GetElemAttribute(objParentHTMLElem, genmElemAttribute.gEA_Value) & "]", intIndent + 3)


                        .AddTraceItem_Legacy(strSrc, strProc, "General Properties", intIndent + 2)
                        ' The document variable is reused here. If this read fails, the variable
                        ' still holds the element's document from earlier, so the parent's
                        ' document lines would show that earlier document's values.
                        objParentHTMLDoc = objParentHTMLElem.document
                        .AddTraceItem_Legacy(strSrc, strProc, "ClassName                  :[" & _
                            objParentHTMLElem.className & "]", intIndent + 3)

                        .AddTraceItem_Legacy(strSrc, strProc, "HTMLDoc.Domain             :[" & _
                            objParentHTMLDoc.domain & "]", intIndent + 3)
                        .AddTraceItem_Legacy(strSrc, strProc, "HTMLDoc.nameProp           :[" & _
                            objParentHTMLDoc.nameProp & "] ", intIndent + 3)
                        .AddTraceItem_Legacy(strSrc, strProc, "HTMLDoc.frames.Name        :[" & _
                            GetFrameName(DirectCast(objParentHTMLDoc, mshtml.HTMLDocument)) & "] ", intIndent + 3)
                        .AddTraceItem_Legacy(strSrc, strProc, "HTMLDoc.URL                :[" & _
                            objParentHTMLDoc.url & "]", intIndent + 3)
                        .AddTraceItem_Legacy(strSrc, strProc, "Href                       :[" & _
                            GetElemAttribute(objParentHTMLElem, genmElemAttribute.gEA_Link) & "]", intIndent + 3)
                        .AddTraceItem_Legacy(strSrc, strProc, "InnerHTML                  :[" & _
                            .LimitTraceLength(objParentHTMLElem.innerHTML, 1) & "]", intIndent + 3)
                        .AddTraceItem_Legacy(strSrc, strProc, "IsTextEdit                 :[" & _
                            objParentHTMLElem.isTextEdit & "]", intIndent + 3)
                        .AddTraceItem_Legacy(strSrc, strProc, "Language                   :[" & _
                            objParentHTMLElem.language & "]", intIndent + 3)
                        .AddTraceItem_Legacy(strSrc, strProc, "Lang                       :[" & _
                            objParentHTMLElem.lang & "]", intIndent + 3)
                        .AddTraceItem_Legacy(strSrc, strProc, "OuterHTML                  :[" & _
                            .LimitTraceLength(objParentHTMLElem.outerHTML, 1) & "]", intIndent + 3)
                        .AddTraceItem_Legacy(strSrc, strProc, "OuterText                  :[" & _
                            .LimitTraceLength(objParentHTMLElem.outerText, 1) & "]", intIndent + 3)
                        .AddTraceItem_Legacy(strSrc, strProc, "Src                        :[" & _
                            GetElemAttribute(objParentHTMLElem, genmElemAttribute.gEA_Src) & "]", intIndent + 3)
                        .AddTraceItem_Legacy(strSrc, strProc, "SourceIndex                :[" & _
                            CStr(objParentHTMLElem.sourceIndex) & "]", intIndent + 3)

                        .AddTraceItem_Legacy(strSrc, strProc, "Title                      :[" & _
                            objParentHTMLElem.title & "]", intIndent + 3)
                        ' The parent's geometry is logged on the same (L,T)(W,H) pattern, letting
                        ' its offset box be compared with the child's offsets above.
                        .AddTraceItem_Legacy(strSrc, strProc, "Element Coordinates and Dimensions", intIndent + 2)
                        .AddTraceItem_Legacy(strSrc, strProc, "Element Client (L,T)(W,H)  :[(" & _
                            CStr(DirectCast(objParentHTMLElem, mshtml.IHTMLElement2).clientLeft) & "," & _
                            CStr(DirectCast(objParentHTMLElem, mshtml.IHTMLElement2).clientTop) & ")(" & _
                            CStr(DirectCast(objParentHTMLElem, mshtml.IHTMLElement2).clientWidth) & "," & _
                            CStr(DirectCast(objParentHTMLElem, mshtml.IHTMLElement2).clientHeight) & ")]", intIndent + 3)
                        .AddTraceItem_Legacy(strSrc, strProc, "Element Offset (L,T)(W,H)  :[(" & _
                            CStr(objParentHTMLElem.offsetLeft) & "," & _
                            CStr(objParentHTMLElem.offsetTop) & ")(" & _
                            CStr(objParentHTMLElem.offsetWidth) & "," & _
                            CStr(objParentHTMLElem.offsetHeight) & ")]", intIndent + 3)
                    End If

                    ' Read from the original element, not from its DOM parent. The value can be
                    ' Nothing, in which case only a heading is written.
                    objOffsetParentHTMLElem = objHTMLElem.offsetParent

                    If objOffsetParentHTMLElem Is Nothing Then
                        .AddTraceItem_Legacy(strSrc, strProc, "Offset Parent Element is NOTHING", intIndent + 1)
                    Else
                        ' This is the third copy of the property block. Any field added to or
                        ' removed from one block has to be changed in all three to keep the
                        ' sections aligned.
                        .AddTraceItem_Legacy(strSrc, strProc, "Offset Parent Element", intIndent + 1)

                        .AddTraceItem_Legacy(strSrc, strProc, "Primary Properties", intIndent + 2)
                        .AddTraceItem_Legacy(strSrc, strProc, "Name                       :[" & _
                            GetElemAttribute(objOffsetParentHTMLElem, genmElemAttribute.gEA_Name) & "]", intIndent + 3)
                        .AddTraceItem_Legacy(strSrc, strProc, "TagName                    :[" & objOffsetParentHTMLElem.tagName & "]", intIndent + 3)
                        .AddTraceItem_Legacy(strSrc, strProc, "Type                       :[" & _
                            GetElemAttribute(objOffsetParentHTMLElem, genmElemAttribute.gEA_Type) & "]", intIndent + 3)
                        .AddTraceItem_Legacy(strSrc, strProc, "Id                         :[" & objOffsetParentHTMLElem.id & "]", intIndent + 3)


                        .AddTraceItem_Legacy(strSrc, strProc, "Properties used for Validation", intIndent + 2)
                        .AddTraceItem_Legacy(strSrc, strProc, "Alt                        :[" & _
                            GetElemAttribute(objOffsetParentHTMLElem, genmElemAttribute.gEA_Alt) & "]", intIndent + 3)
                        .AddTraceItem_Legacy(strSrc, strProc, "InnerText                  :[" & _
                            .LimitTraceLength(objOffsetParentHTMLElem.innerText, 1) & "]", intIndent + 3)
                        .AddTraceItem_Legacy(strSrc, strProc, "Value                      :[" & _
                            GetElemAttribute(objOffsetParentHTMLElem, genmElemAttribute.gEA_Value) & "]", intIndent + 3)


                        .AddTraceItem_Legacy(strSrc, strProc, "General Properties", intIndent + 2)
                        ' The shared document variable is reused a third time, so the same
                        ' stale-value behaviour applies if this read fails.
                        objParentHTMLDoc = objOffsetParentHTMLElem.document
                        .AddTraceItem_Legacy(strSrc, strProc, "ClassName                  :[" & _
                            objOffsetParentHTMLElem.className & "]", intIndent + 3)

                        .AddTraceItem_Legacy(strSrc, strProc, "HTMLDoc.Domain             :[" & _
                            objParentHTMLDoc.domain & "]", intIndent + 3)
                        .AddTraceItem_Legacy(strSrc, strProc, "HTMLDoc.nameProp           :[" & _
                            objParentHTMLDoc.nameProp & "] ", intIndent + 3)
                        .AddTraceItem_Legacy(strSrc, strProc, "HTMLDoc.frames.Name        :[" & _
                            GetFrameName(DirectCast(objParentHTMLDoc, mshtml.HTMLDocument)) & "] ", intIndent + 3)
                        .AddTraceItem_Legacy(strSrc, strProc, "HTMLDoc.URL                :[" & _
                            objParentHTMLDoc.url & "]", intIndent + 3)
                        .AddTraceItem_Legacy(strSrc, strProc, "Href                       :[" & _
                            GetElemAttribute(objOffsetParentHTMLElem, genmElemAttribute.gEA_Link) & "]", intIndent + 3)
                        .AddTraceItem_Legacy(strSrc, strProc, "InnerHTML                  :[" & _
                            .LimitTraceLength(objOffsetParentHTMLElem.innerHTML, 1) & "]", intIndent + 3)
                        .AddTraceItem_Legacy(strSrc, strProc, "IsTextEdit                 :[" & _
                            objOffsetParentHTMLElem.isTextEdit & "]", intIndent + 3)
                        .AddTraceItem_Legacy(strSrc, strProc, "Language                   :[" & _
                            objOffsetParentHTMLElem.language & "]", intIndent + 3)
                        .AddTraceItem_Legacy(strSrc, strProc, "Lang                       :[" & _
                            objOffsetParentHTMLElem.lang & "]", intIndent + 3)
                        .AddTraceItem_Legacy(strSrc, strProc, "OuterHTML                  :[" & _
                            .LimitTraceLength(objOffsetParentHTMLElem.outerHTML, 1) & "]", intIndent + 3)
                        .AddTraceItem_Legacy(strSrc, strProc, "OuterText                  :[" & _
                            .LimitTraceLength(objOffsetParentHTMLElem.outerText, 1) & "]", intIndent + 3)
                        .AddTraceItem_Legacy(strSrc, strProc, "Src                        :[" & _
                            GetElemAttribute(objOffsetParentHTMLElem, genmElemAttribute.gEA_Src) & "]", intIndent + 3)
                        .AddTraceItem_Legacy(strSrc, strProc, "SourceIndex                :[" & _
                            CStr(objOffsetParentHTMLElem.sourceIndex) & "]", intIndent + 3)

                        .AddTraceItem_Legacy(strSrc, strProc, "Title                      :[" & _
                            objOffsetParentHTMLElem.title & "]", intIndent + 3)
                        .AddTraceItem_Legacy(strSrc, strProc, "Element Coordinates and Dimensions", intIndent + 2)
                        ' The four client values for the offset parent are again read through
                        ' separate IHTMLElement2 casts within one statement.
                        .AddTraceItem_Legacy(strSrc, strProc, "Element Client (L,T)(W,H)  :[(" & _
                            CStr(DirectCast(objOffsetParentHTMLElem, mshtml.IHTMLElement2).clientLeft) & "," & _
                            CStr(DirectCast(objOffsetParentHTMLElem, mshtml.IHTMLElement2).clientTop) & ")(" & _
                            CStr(DirectCast(objOffsetParentHTMLElem, mshtml.IHTMLElement2).clientWidth) & "," & _
                            CStr(DirectCast(objOffsetParentHTMLElem, mshtml.IHTMLElement2).clientHeight) & ")]", intIndent + 3)
                        .AddTraceItem_Legacy(strSrc, strProc, "Element Offset (L,T)(W,H)  :[(" & _
                            CStr(objOffsetParentHTMLElem.offsetLeft) & "," & _
                            CStr(objOffsetParentHTMLElem.offsetTop) & ")(" & _
                            CStr(objOffsetParentHTMLElem.offsetWidth) & "," & _
                            CStr(objOffsetParentHTMLElem.offsetHeight) & ")]", intIndent + 3)
                    End If
                End With
            End If
        End If

        ' From this point errors are simply ignored rather than sent to fallback, so releasing the
        ' references cannot produce trace entries of its own.
        On Error Resume Next

        ' Clearing the locals drops this method's references to the COM document and elements as
        ' soon as the trace is finished.
        objParentHTMLDoc = Nothing
        objParentHTMLElem = Nothing
        objOffsetParentHTMLElem = Nothing

        ' This stops normal flow from running into the fallback label, which must only be reached
        ' through an error.
        Exit Sub

fallback:
        ' The handler is entered only through the earlier On Error GoTo. Both Err values are read
        ' before anything else can reset them.
        intErrNum = Err.Number
        strErrDesc = Err.Description
        ' This goes through AddTraceItem rather than the Legacy variant and passes the current
        ' method's reflection info, for example "Error 91: 'Object variable or With block variable
        ' not set". It logs only if tracing is still on and the diagnostics object exists.
        If mobjDiagnostics?.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error " & intErrNum & ": '" & strErrDesc)
        ' Execution returns to the statement after the one that failed, so a bad property costs
        ' one trace line and the remaining lines are still written. Because Resume Next also
        ' re-arms the fallback handler, each later failure is logged in the same way.
        Resume Next

    End Sub

End Class
