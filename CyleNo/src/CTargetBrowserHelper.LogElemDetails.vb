' Writes a diagnostic trace of one MSHTML element, and in detailed mode of its DOM parent and
' offset parent too, through the class's mobjDiagnostics object. Nothing is written unless an
' element is passed, mobjDiagnostics exists and tracing is on. mobjRunSettings.FullSpeed chooses
' between one compact summary line and a long grouped listing. Every property read goes through
' the same VB error handler, which logs the failure and resumes at the next statement, so one
' unreadable property drops only its own trace line. Option Strict Off lets the loosely typed
' document and element values be assigned to the typed MSHTML interface variables without explicit
' casts.
Option Strict Off
Option Explicit On

Imports System.Reflection
Imports GalvoTra
Imports mshtml

Partial Public Class CTargetBrowserHelper

    '##################################################################################################
    '#   Member Variables
    '##################################################################################################

#Region "Support Functions"
    ''' <summary>
    ''' objMethodBase is the caller's method, passed to every AddTraceItem so entries are filed
    ''' under it. intIndent is the base nesting level for all lines written. With intIndent = 0, the
    ''' strDetail line sits at 0, group headings at 1, the element's values at 2, and parent values
    ''' at 3. With intIndent = 4 the same levels become 4, 5, 6 and 7.
    ''' </summary>
    Public Sub LogElemDetails(ByVal objHTMLElem As IHTMLElement, _
                              ByVal objMethodBase As System.Reflection.MethodBase, _
                              ByVal strDetail As String, _
                              Optional ByVal intIndent As Integer = 0)

        ' Holds the owning document of whichever element is being dumped. It is reassigned for the
        ' element, then its parent, then its offset parent, so each block reports its own
        ' element's document.
        Dim objTechDoc As IHTMLDocument2 = Nothing
        Dim objParentElem As IHTMLElement = Nothing
        Dim objOffsetParentElem As IHTMLElement = Nothing
        ' Receives Err.Number in the handler so that the trace calls there cannot overwrite it
        ' before it is logged.
        Dim lngErrNum As Integer
        Dim strErrDesc As String

        ' From here on, any runtime error, including a failed COM property read, jumps to
        ' ErrorHandler. Resume Next there continues with the statement after the one that failed.
        On Error GoTo ErrorHandler

        ' A Nothing element ends the call silently, with no trace output at all. Control falls
        ' through to the cleanup below.
        If (Not objHTMLElem Is Nothing) Then

            If (Not mobjDiagnostics Is Nothing) Then
                ' Tracing can be off even when the diagnostics object exists. Checking this first
                ' avoids every property read and string build below.
                If mobjDiagnostics.IsTraceOn Then
                    With mobjDiagnostics
                        ' The caller's own detail text is always written first, at the base
                        ' indent, before either output mode.
                        .AddTraceItem(objMethodBase, strDetail, intIndent)
                        ' FullSpeed selects the compact form: one line of eight key fields at
                        ' indent + 2. Otherwise the full multi-group listing follows.
                        If mobjRunSettings.FullSpeed Then
                            ' Builds "SourceIndex:[..];Name:[..];TagName:[..];..." in a single
                            ' entry. Name, Type, Alt and Value come from GetElemAttribute, and the
                            ' rest are direct element properties. InnerText is appended here
                            ' without LimitTraceLength.
                            .AddTraceItem(objMethodBase, _
                                          "SourceIndex:[" & objHTMLElem.sourceIndex & _
                                          "];Name:[" & GetElemAttribute(objHTMLElem, genmElemAttribute.eName) & _
                                          "];TagName:[" & objHTMLElem.tagName & _
                                          "];Type:[" & GetElemAttribute(objHTMLElem, genmElemAttribute.eType) & _
                                          "];Id:[" & objHTMLElem.id & _
                                          "];Alt:[" & GetElemAttribute(objHTMLElem, genmElemAttribute.eAlt) & _
                                          "];InnerText:[" & objHTMLElem.innerText & _
                                          "];Value:[" & GetElemAttribute(objHTMLElem, genmElemAttribute.eValue) & _
                                          "]", intIndent + 2)
                            ' Returns at once after the compact line, so the release lines after
                            ' the With block do not run in this mode.
                            Exit Sub

                        Else
                            ' The detailed listing is split under headings at indent + 1, with
                            ' each value at indent + 2. The labels are padded so that the ":["
                            ' columns line up in the trace.
                            .AddTraceItem(objMethodBase, "Primary Properties", intIndent + 1)
                            .AddTraceItem(objMethodBase, "Name                       :[" & GetElemAttribute(objHTMLElem, genmElemAttribute.eName) & "]", intIndent + 2)
                            .AddTraceItem(objMethodBase, "TagName                    :[" & objHTMLElem.tagName & "]", intIndent + 2)
                            .AddTraceItem(objMethodBase, "Type                       :[" & GetElemAttribute(objHTMLElem, genmElemAttribute.eType) & "]", intIndent + 2)
                            .AddTraceItem(objMethodBase, "Id                         :[" & objHTMLElem.id & "]", intIndent + 2)
                            .AddTraceItem(objMethodBase, "Properties used for Validation", intIndent + 1)
                            .AddTraceItem(objMethodBase, "Alt                        :[" & GetElemAttribute(objHTMLElem, genmElemAttribute.eAlt) & "]", intIndent + 2)
                            ' LimitTraceLength, called with 1, is applied only to the four text
                            ' and markup properties (InnerText, InnerHTML, OuterHTML, OuterText).
                            ' These are the values that can run to whole sections of the page.
                            .AddTraceItem(objMethodBase, "InnerText                  :[" & .LimitTraceLength(objHTMLElem.innerText, 1) & "]", intIndent + 2)
                            .AddTraceItem(objMethodBase, "Value                      :[" & GetElemAttribute(objHTMLElem, genmElemAttribute.eValue) & "]", intIndent + 2)
                            .AddTraceItem(objMethodBase, "General Properties", intIndent + 1)
                            ' The element's document is assigned to an IHTMLDocument2 variable so
                            ' that domain, nameProp and url can be read from it below.
                            objTechDoc = objHTMLElem.document
                            .AddTraceItem(objMethodBase, "ClassName                  :[" & objHTMLElem.className & "]", intIndent + 2)
                            .AddTraceItem(objMethodBase, "HTMLDoc.Domain             :[" & objTechDoc.domain & "]", intIndent + 2)
                            .AddTraceItem(objMethodBase, "HTMLDoc.nameProp           :[" & objTechDoc.nameProp & "] ", intIndent + 2)
                            ' GetFrameName takes the HTMLDocument type, so the IHTMLDocument2
                            ' reference is cast before it is passed.
                            .AddTraceItem(objMethodBase, "HTMLDoc.frames.Name        :[" & GetFrameName(CType(objTechDoc, HTMLDocument)) & "] ", intIndent + 2)
                            .AddTraceItem(objMethodBase, "HTMLDoc.URL                :[" & objTechDoc.url & "]", intIndent + 2)
                            .AddTraceItem(objMethodBase, "Href                       :[" & GetElemAttribute(objHTMLElem, genmElemAttribute.eHref) & "]", intIndent + 2)
                            .AddTraceItem(objMethodBase, "InnerHTML                  :[" & .LimitTraceLength(objHTMLElem.innerHTML, 1) & "]", intIndent + 2)
                            .AddTraceItem(objMethodBase, "IsTextEdit                 :[" & objHTMLElem.isTextEdit & "]", intIndent + 2)
                            .AddTraceItem(objMethodBase, "Language                   :[" & objHTMLElem.language & "]", intIndent + 2)
                            .AddTraceItem(objMethodBase, "Lang                       :[" & objHTMLElem.lang & "]", intIndent + 2)
                            .AddTraceItem(objMethodBase, "OuterHTML                  :[" & .LimitTraceLength(objHTMLElem.outerHTML, 1) & "]", intIndent + 2)
                            .AddTraceItem(objMethodBase, "OuterText                  :[" & .LimitTraceLength(objHTMLElem.outerText, 1) & "]", intIndent + 2)
                            .AddTraceItem(objMethodBase, "Src                        :[" & GetElemAttribute(objHTMLElem, genmElemAttribute.eSrc) & "]", intIndent + 2)
                            .AddTraceItem(objMethodBase, "SourceIndex                :[" & objHTMLElem.sourceIndex & "]", intIndent + 2)
                            .AddTraceItem(objMethodBase, "Title                      :[" & objHTMLElem.title & "]", intIndent + 2)
                            .AddTraceItem(objMethodBase, "Element Coordinates and Dimensions", intIndent + 1)
                            ' Client values come from IHTMLElement2, so the element is cast four
                            ' times. Output has the shape "[(L,T)(W,H)]". For example, clientLeft
                            ' 2, clientTop 2, clientWidth 96, clientHeight 26 gives
                            ' "[(2,2)(96,26)]".
                            .AddTraceItem(objMethodBase, "Element Client (L,T)(W,H)  :[(" & CType(objHTMLElem, IHTMLElement2).clientLeft & "," & CType(objHTMLElem, IHTMLElement2).clientTop & ")(" & CType(objHTMLElem, IHTMLElement2).clientWidth & "," & CType(objHTMLElem, IHTMLElement2).clientHeight & ")]", intIndent + 2)
                            ' Offset values come straight from IHTMLElement and are measured
                            ' relative to the element's offsetParent, which is dumped further
                            ' down. For example, 10, 20, 100, 30 gives "[(10,20)(100,30)]".
                            .AddTraceItem(objMethodBase, "Element Offset (L,T)(W,H)  :[(" & objHTMLElem.offsetLeft & "," & objHTMLElem.offsetTop & ")(" & objHTMLElem.offsetWidth & "," & objHTMLElem.offsetHeight & ")]", intIndent + 2)
                            ' parentElement is the containing node in the DOM tree. It can differ
                            ' from offsetParent, which is why both are dumped.
                            objParentElem = objHTMLElem.parentElement
                            ' The root element has no parent. A single marker line is written
                            ' instead of the block, so the trace shows the absence rather than
                            ' omitting it.
                            If (objParentElem Is Nothing) Then
                                .AddTraceItem(objMethodBase, "Parent Element is NOTHING", intIndent + 1)
                            Else
                                ' The parent block repeats the element's fields one level deeper.
                                ' Its headings are at indent + 2 and its values at indent + 3,
                                ' nested under the "Parent Element" line at indent + 1.
                                .AddTraceItem(objMethodBase, "Parent Element", intIndent + 1)
                                .AddTraceItem(objMethodBase, "Primary Properties", intIndent + 2)
                                .AddTraceItem(objMethodBase, "Name                       :[" & GetElemAttribute(objParentElem, genmElemAttribute.eName) & "]", intIndent + 3)
                                .AddTraceItem(objMethodBase, "TagName                    :[" & objParentElem.tagName & "]", intIndent + 3)
                                .AddTraceItem(objMethodBase, "Type                       :[" & GetElemAttribute(objParentElem, genmElemAttribute.eType) & "]", intIndent + 3)
                                .AddTraceItem(objMethodBase, "Id                         :[" & objParentElem.id & "]", intIndent + 3)
                                .AddTraceItem(objMethodBase, "Properties used for Validation", intIndent + 2)
                                .AddTraceItem(objMethodBase, "Alt                        :[" & GetElemAttribute(objParentElem, genmElemAttribute.eAlt) & "]", intIndent + 3)
                                .AddTraceItem(objMethodBase, "InnerText                  :[" & .LimitTraceLength(objParentElem.innerText, 1) & "]", intIndent + 3)
                                .AddTraceItem(objMethodBase, "Value                      :[" & GetElemAttribute(objParentElem, genmElemAttribute.eValue) & "]", intIndent + 3)
                                .AddTraceItem(objMethodBase, "General Properties", intIndent + 2)
                                ' objTechDoc is repointed to the parent's document, so the four
                                ' document lines that follow describe the parent rather than the
                                ' original element.
                                objTechDoc = objParentElem.document
                                .AddTraceItem(objMethodBase, "ClassName                  :[" & objParentElem.className & "]", intIndent + 3)
                                .AddTraceItem(objMethodBase, "HTMLDoc.Domain             :[" & objTechDoc.domain & "]", intIndent + 3)
                                .AddTraceItem(objMethodBase, "HTMLDoc.nameProp           :[" & objTechDoc.nameProp & "] ", intIndent + 3)
                                .AddTraceItem(objMethodBase, "HTMLDoc.frames.Name        :[" & GetFrameName(CType(objTechDoc, HTMLDocument)) & "] ", intIndent + 3)
                                .AddTraceItem(objMethodBase, "HTMLDoc.URL                :[" & objTechDoc.url & "]", intIndent + 3)
                                .AddTraceItem(objMethodBase, "Href                       :[" & GetElemAttribute(objParentElem, genmElemAttribute.eHref) & "]", intIndent + 3)
                                .AddTraceItem(objMethodBase, "InnerHTML                  :[" & .LimitTraceLength(objParentElem.innerHTML, 1) & "]", intIndent + 3)
                                .AddTraceItem(objMethodBase, "IsTextEdit                 :[" & objParentElem.isTextEdit & "]", intIndent + 3)
                                .AddTraceItem(objMethodBase, "Language                   :[" & objParentElem.language & "]", intIndent + 3)
                                .AddTraceItem(objMethodBase, "Lang                       :[" & objParentElem.lang & "]", intIndent + 3)
                                .AddTraceItem(objMethodBase, "OuterHTML                  :[" & .LimitTraceLength(objParentElem.outerHTML, 1) & "]", intIndent + 3)
                                .AddTraceItem(objMethodBase, "OuterText                  :[" & .LimitTraceLength(objParentElem.outerText, 1) & "]", intIndent + 3)
                                .AddTraceItem(objMethodBase, "Src                        :[" & GetElemAttribute(objParentElem, genmElemAttribute.eSrc) & "]", intIndent + 3)
                                .AddTraceItem(objMethodBase, "SourceIndex                :[" & objParentElem.sourceIndex & "]", intIndent + 3)
                                .AddTraceItem(objMethodBase, "Title                      :[" & objParentElem.title & "]", intIndent + 3)
                                .AddTraceItem(objMethodBase, "Element Coordinates and Dimensions", intIndent + 2)
                                .AddTraceItem(objMethodBase, "Element Client (L,T)(W,H)  :[(" & CType(objParentElem, IHTMLElement2).clientLeft & "," & CType(objParentElem, IHTMLElement2).clientTop & ")(" & CType(objParentElem, IHTMLElement2).clientWidth & "," & CType(objParentElem, IHTMLElement2).clientHeight & ")]", intIndent + 3)
                                .AddTraceItem(objMethodBase, "Element Offset (L,T)(W,H)  :[(" & objParentElem.offsetLeft & "," & objParentElem.offsetTop & ")(" & objParentElem.offsetWidth & "," & objParentElem.offsetHeight & ")]", intIndent + 3)
                            End If
                            ' offsetParent is the element whose box the offset coordinates above
                            ' are measured from. It can be Nothing, for example for the body
                            ' element or for an element that is not rendered.
                            objOffsetParentElem = objHTMLElem.offsetParent
                            ' As with the parent, a missing offset parent produces one marker line
                            ' at indent + 1 instead of a block.
                            If (objOffsetParentElem Is Nothing) Then
                                .AddTraceItem(objMethodBase, "Offset Parent Element is NOTHING", intIndent + 1)
                            Else
                                ' Same field set and indent scheme as the parent block, so the
                                ' three blocks can be compared line by line in the trace.
                                .AddTraceItem(objMethodBase, "Offset Parent Element", intIndent + 1)
                                .AddTraceItem(objMethodBase, "Primary Properties", intIndent + 2)
                                .AddTraceItem(objMethodBase, "Name                       :[" & GetElemAttribute(objOffsetParentElem, genmElemAttribute.eName) & "]", intIndent + 3)
                                .AddTraceItem(objMethodBase, "TagName                    :[" & objOffsetParentElem.tagName & "]", intIndent + 3)
                                .AddTraceItem(objMethodBase, "Type                       :[" & GetElemAttribute(objOffsetParentElem, genmElemAttribute.eType) & "]", intIndent + 3)
                                .AddTraceItem(objMethodBase, "Id                         :[" & objOffsetParentElem.id & "]", intIndent + 3)
                                .AddTraceItem(objMethodBase, "Properties used for Validation", intIndent + 2)
                                .AddTraceItem(objMethodBase, "Alt                        :[" & GetElemAttribute(objOffsetParentElem, genmElemAttribute.eAlt) & "]", intIndent + 3)
                                .AddTraceItem(objMethodBase, "InnerText                  :[" & .LimitTraceLength(objOffsetParentElem.innerText, 1) & "]", intIndent + 3)
                                .AddTraceItem(objMethodBase, "Value                      :[" & GetElemAttribute(objOffsetParentElem, genmElemAttribute.eValue) & "]", intIndent + 3)
                                .AddTraceItem(objMethodBase, "General Properties", intIndent + 2)
                                ' objTechDoc is repointed once more, now to the offset parent's
                                ' document.
                                objTechDoc = objOffsetParentElem.document
                                .AddTraceItem(objMethodBase, "ClassName                  :[" & objOffsetParentElem.className & "]", intIndent + 3)
                                .AddTraceItem(objMethodBase, "HTMLDoc.Domain             :[" & objTechDoc.domain & "]", intIndent + 3)
                                .AddTraceItem(objMethodBase, "HTMLDoc.nameProp           :[" & objTechDoc.nameProp & "] ", intIndent + 3)
                                .AddTraceItem(objMethodBase, "HTMLDoc.frames.Name        :[" & GetFrameName(CType(objTechDoc, HTMLDocument)) & "] ", intIndent + 3)
                                .AddTraceItem(objMethodBase, "HTMLDoc.URL                :[" & objTechDoc.url & "]", intIndent + 3)
                                .AddTraceItem(objMethodBase, "Href                       :[" & GetElemAttribute(objOffsetParentElem, genmElemAttribute.eHref) & "]", intIndent + 3)
                                .AddTraceItem(objMethodBase, "InnerHTML                  :[" & .LimitTraceLength(objOffsetParentElem.innerHTML, 1) & "]", intIndent + 3)
                                .AddTraceItem(objMethodBase, "IsTextEdit                 :[" & objOffsetParentElem.isTextEdit & "]", intIndent + 3)
                                .AddTraceItem(objMethodBase, "Language                   :[" & objOffsetParentElem.language & "]", intIndent + 3)
                                .AddTraceItem(objMethodBase, "Lang                       :[" & objOffsetParentElem.lang & "]", intIndent + 3)
                                .AddTraceItem(objMethodBase, "OuterHTML                  :[" & .LimitTraceLength(objOffsetParentElem.outerHTML, 1) & "]", intIndent + 3)
                                .AddTraceItem(objMethodBase, "OuterText                  :[" & .LimitTraceLength(objOffsetParentElem.outerText, 1) & "]", intIndent + 3)
                                .AddTraceItem(objMethodBase, "Src                        :[" & GetElemAttribute(objOffsetParentElem, genmElemAttribute.eSrc) & "]", intIndent + 3)
                                .AddTraceItem(objMethodBase, "SourceIndex                :[" & objOffsetParentElem.sourceIndex & "]", intIndent + 3)
                                .AddTraceItem(objMethodBase, "Title                      :[" & objOffsetParentElem.title & "]", intIndent + 3)
                                .AddTraceItem(objMethodBase, "Element Coordinates and Dimensions", intIndent + 2)
                                ' Client and offset boxes of the offset parent are written last.
                                ' An element's offsetLeft and offsetTop can be read against this
                                ' box.
                                .AddTraceItem(objMethodBase, "Element Client (L,T)(W,H)  :[(" & CType(objOffsetParentElem, IHTMLElement2).clientLeft & "," & CType(objOffsetParentElem, IHTMLElement2).clientTop & ")(" & CType(objOffsetParentElem, IHTMLElement2).clientWidth & "," & CType(objOffsetParentElem, IHTMLElement2).clientHeight & ")]", intIndent + 3)
                                .AddTraceItem(objMethodBase, "Element Offset (L,T)(W,H)  :[(" & objOffsetParentElem.offsetLeft & "," & objOffsetParentElem.offsetTop & ")(" & objOffsetParentElem.offsetWidth & "," & objOffsetParentElem.offsetHeight & ")]", intIndent + 3)
                            End If
                        End If
                    End With
                End If
            End If
        End If
        ' Switches off the jump to ErrorHandler for the release lines, so that a failure there is
        ' ignored rather than logged.
        On Error Resume Next
        ' Drops the held MSHTML references for the document and the related elements before the
        ' Sub returns.
        objTechDoc = Nothing
        objParentElem = Nothing
        objOffsetParentElem = Nothing
        ' Prevents the normal path from falling into the error handler below.
        Exit Sub

' Reached from any statement after On Error GoTo. The same handler serves every failing property
' read, cast or trace call in the listing.
ErrorHandler:
        'Store Err info since it may be reset by the diagnostics calls
        lngErrNum = Err.Number
        strErrDesc = Err.Description
        ' An error is logged only under the same conditions that allow normal tracing. With
        ' tracing off, the error is dropped and execution still resumes.
        If (Not mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                ' The entry is filed under LogElemDetails itself, via GetCurrentMethod, rather
                ' than under the caller's objMethodBase. It is written at indent 0 with the final
                ' optional argument set to True.
                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error " & lngErrNum & ": '" & strErrDesc, 0, , , , True)
            End If
        End If
        ' Resume Next continues with the statement after the one that failed, so the rest of the
        ' listing is still written. For example, if a cast to IHTMLElement2 fails, only that
        ' coordinates line is lost.
        Resume Next
    End Sub

#End Region
End Class
