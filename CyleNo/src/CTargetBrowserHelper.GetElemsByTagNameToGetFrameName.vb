' Helpers for walking an MSHTML document: filtering an element collection by tag name, finding a
' parent's first element child, finding the document that belongs to a FRAME element, and reading
' frame names. Each method traps errors with On Error. When mobjDiagnostics exists and tracing is
' on, it logs the error number and description. It then resumes at the next statement, so callers
' normally get a partial or default result rather than an exception. GetFrameDoc and the first
' GetFrameName overload both read a document's frames collection, where each item is a window
' linking its hosting element to its content.
Option Strict Off
Option Explicit On

Imports FTCollection.CGeneric_Collection
Imports EvlaRo
Imports System.Runtime.InteropServices
Imports mshtml
Imports GalvoTra.genmTraceLineColor
Partial Public Class CTargetBrowserHelper

  ''' <summary>
  ''' Fills colResultingElems in place rather than returning a list. Tag names are compared
  ''' case-insensitively, so "div" matches elements whose tagName is "DIV".
  ''' </summary>
  Public Sub GetElemsByTagName(ByVal colElems As mshtml.IHTMLElementCollection, ByVal strElemTagName As String, _
  ByVal colResultingElems As FTCollection.CGeneric_Collection)

    'Returns a list of elements from the collection passed by colElems having the tag name passed by strElemTagName.
    On Error GoTo Error_Renamed

    If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 3) '$-trace-item-

    ' Cleared first so that results from an earlier call never carry over, even when the input
    ' turns out to be empty.
    colResultingElems.Clear()
    Dim objCurElem As mshtml.IHTMLElement

    ' A missing or empty source collection leaves the result empty and jumps straight to the trace
    ' exit.
    If colElems Is Nothing OrElse colElems.length = 0 = True OrElse colResultingElems Is Nothing Then
      GoTo Handle_End
    End If

    If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Search through elements for matching ELEMENT TAGNAME => '" & strElemTagName & "'", , , False, , True) '$-trace-item-
    For Each objCurElem In colElems

      If UCase(strElemTagName) = UCase(objCurElem.tagName) Then
        colResultingElems.Add(objCurElem)
      End If
    Next


Handle_End:
    ' Errors raised while writing the exit trace are ignored so they cannot re-enter the error
    ' handler.
    On Error Resume Next
    If mobjDiagnostics Is Nothing Then Exit Sub
    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 3) '$-trace-item-

    Exit Sub
Error_Renamed:
    Dim errnum As Integer
    errnum = Err.Number
    Dim strErrDesc As String
    strErrDesc = Err.Description
    If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error " & errnum & ": '" & strErrDesc & "", , , False, , True) '$-trace-item-
    ' Execution resumes at the statement after the failing one, so the method carries on instead
    ' of raising to the caller.
    Resume Next
  End Sub




  ''' <summary>
  ''' Returns Nothing when the parent is Nothing, has no children, or has only non-element children
  ''' such as text or comments.
  ''' </summary>
  Public Function GetFirstChildElem(ByVal objParentElem As mshtml.IHTMLElement) As mshtml.IHTMLElement

    'This method will return the FIRST child element of the parent element passed by objParentElem
    On Error GoTo Error_Renamed

    Dim strTemp As String
    strTemp = ""

    Dim objParentNode As IHTMLDOMNode
    Dim objCurChildNode As IHTMLDOMNode

    Dim objChildResultNode As IHTMLDOMNode
    Dim objChildElemResult As IHTMLElement

    objChildResultNode = Nothing
    objChildElemResult = Nothing

    ''Early Binding
    If objParentElem Is Nothing Then
      If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The IHTMEL element is nothing.", , , False, , True) '$-trace-item-
      GoTo Handle_End
    End If

    'Cast objParentElem to be its corresponding IHTMLDOMNode
    objParentNode = objParentElem
    If objParentNode Is Nothing Then
      If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The cast of objParentElem to a mshtml.IHTMLDOMNode Failed.", , , False, , True) '$-trace-item-
      GoTo Handle_End
    End If

    'Make sure the parent node hasChildNodes
    If objParentNode.hasChildNodes = False Then
      GoTo Handle_End
    End If

    'Loop through each child node of the parent until you find
    'the first element
    objCurChildNode = objParentNode.firstChild
    Do Until objCurChildNode Is Nothing
      ' Node type 1 is a DOM element node, so text and comment siblings are skipped. For <div>
      ' text <b></b></div>, the result is the b element.
      If objCurChildNode.nodeType = 1 Then
        objChildResultNode = objCurChildNode
        Exit Do
      End If
      objCurChildNode = objCurChildNode.nextSibling
    Loop

    If objChildResultNode Is Nothing Then
      GoTo Handle_End
    End If

    'Cast the child IHTMLDOMNode to its corresponding IHTMLElement
    objChildElemResult = objChildResultNode

Handle_End:
    On Error Resume Next

    ' Assigned after the label so that every path, including the early jumps, returns either the
    ' found element or Nothing.
    GetFirstChildElem = objChildElemResult

    objChildElemResult = Nothing
    objChildResultNode = Nothing
    objParentNode = Nothing

    Exit Function
Error_Renamed:
    Dim errnum As Integer
    errnum = Err.Number
    Dim strErrDesc As String
    strErrDesc = Err.Description
    If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error " & errnum & ": '" & strErrDesc & "", , , False, , True) '$-trace-item-
    Resume Next
  End Function

  ''' <summary>
  ''' Returns the document of the frame window whose hosting element is objFrameElem, or Nothing
  ''' when no frame matches.
  ''' </summary>
  Public Function GetFrameDoc(ByVal objFrameParentDoc As mshtml.HTMLDocument, ByVal objFrameElem As mshtml.IHTMLElement) _
As mshtml.HTMLDocument

    'This method will return the specific frame document in objFrameParentDoc that is associated with the FRAME element objFrameElem
    On Error GoTo Error_Renamed

    Dim objResultFrameDoc As HTMLDocument
    Dim intCounter As Integer
    Dim objCurFrameElem As IHTMLElement

    objResultFrameDoc = Nothing

    For intCounter = 0 To objFrameParentDoc.frames.length - 1
      ' Reset on each pass so that if reading frameElement fails and the handler resumes, the next
      ' line sees Nothing. The frame is then skipped instead of reusing the previous element.
      objCurFrameElem = Nothing
      objCurFrameElem = CType(objFrameParentDoc.frames.item(intCounter), IHTMLWindow4).frameElement
      If objCurFrameElem Is Nothing Then Continue For
      If objCurFrameElem Is objFrameElem Then
        objResultFrameDoc = CType(objFrameParentDoc.frames.item(intCounter), IHTMLWindow2).document
        Exit For
      End If
      ' When the references differ, a frame element at the same sourceIndex, its position in
      ' document order, is treated as the same element.
      If objCurFrameElem.sourceIndex = objFrameElem.sourceIndex Then
        objResultFrameDoc = CType(objFrameParentDoc.frames.item(intCounter), IHTMLWindow2).document
        Exit For
      End If
    Next


Handle_End:

    GetFrameDoc = objResultFrameDoc

    On Error Resume Next

    Exit Function
Error_Renamed:
    Dim errnum As Integer
    errnum = Err.Number
    Dim strErrDesc As String
    strErrDesc = Err.Description
    If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error " & errnum & ": '" & strErrDesc & "", , , False, , True) '$-trace-item-
    Resume Next
  End Function

  ''' <summary>
  ''' Returns "" when the collection is Nothing, when the index is outside 0 to length - 1, or when
  ''' reading the name fails.
  ''' </summary>
  Public Function GetFrameName(ByRef objFrames As mshtml.FramesCollection, ByVal intFrameIndex As Integer) As String
    'This method returns the frame name of the frame with INDEX intFrameIndex in the FRAMES Collection
    On Error GoTo Error_Renamed

    GetFrameName = ""

    If objFrames Is Nothing Then

    ElseIf intFrameIndex >= 0 And intFrameIndex < objFrames.length Then
      ' Each item in frames is a window, so the name is read through IHTMLWindow2 rather than from
      ' the FRAME element.
      GetFrameName = CType(objFrames.item(intFrameIndex), IHTMLWindow2).name
    End If

    On Error Resume Next

    Exit Function
Error_Renamed:
    Dim errnum As Integer
    errnum = Err.Number
    Dim strErrDesc As String
    strErrDesc = Err.Description
    If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error " & errnum & ": '" & strErrDesc & "", , , False, , True) '$-trace-item-
    Resume Next

  End Function

  ''' <summary>
  ''' Reads the name of the window that owns the document. Returns "" for Nothing or when the read
  ''' fails.
  ''' </summary>
  Public Function GetFrameName(ByRef objHTMLDoc As mshtml.HTMLDocument) As String
    'This method returns the frame name of the frame having the HTML DOC objHTMLDoc
    On Error GoTo Error_Renamed

    GetFrameName = ""

    If objHTMLDoc Is Nothing Then

    Else
      GetFrameName = objHTMLDoc.parentWindow.name
    End If

    On Error Resume Next

    Exit Function
Error_Renamed:
    Dim errnum As Integer
    errnum = Err.Number
    Dim strErrDesc As String
    strErrDesc = Err.Description
    If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error " & errnum & ": '" & strErrDesc & "", , , False, , True) '$-trace-item-
    Resume Next

  End Function

End Class
