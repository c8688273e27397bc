Option Strict Off
Option Explicit On

Imports GalvoTra
Imports FTScriptProject

''' <summary>
''' Targeting: what lies under a point of the screen, written into an action as its executor reads
''' it. A window is its top-level window's caption and class with the point as an offset from the
''' window's corner (as Record Mouse writes a click).
''' </summary>
Partial Public Class CTarget

    ''' <summary>
    ''' Targeting starts (SessionSettings.Targeting is on): the open browsers, emulator sessions and
    ''' PDF documents are looked for, and the pages report the element under the pointer (and leave
    ''' the click to the selector).
    ''' </summary>
    Public Sub StartTargeting()
        mobjTarget_Browser.RefreshBrowsers()
        mobjTarget_Browser.Browsers.HandleHTMLDocEvent(genmHTMLEventType.OnMouseMove) = True
        mobjTarget_Browser.Browsers.HandleHTMLDocEvent(genmHTMLEventType.OnClick) = True
        mobjTarget_HLLAPI.RefreshEmulatorCollection()
        mobjTarget_PDF.RefreshPdfDocs()
    End Sub

    Public Sub StopTargeting()
        mobjTarget_Browser.Browsers.HandleHTMLDocEvent(genmHTMLEventType.OnMouseMove) = False
        mobjTarget_Browser.Browsers.HandleHTMLDocEvent(genmHTMLEventType.OnClick) = False
    End Sub

    ''' <summary>
    ''' What lies under a point of the screen, written into objAction as a target; the target's
    ''' technology is returned.
    ''' </summary>
    Public Function GetTargetInfoAtPoint(ByVal intScreenX As Integer, ByVal intScreenY As Integer, ByVal objAction As CAction) As genmTechnology
        Dim hwndWindow As IntPtr = GetWindowInfoAtPoint(intScreenX, intScreenY, objAction, IntPtr.Zero)
        If hwndWindow = IntPtr.Zero Then Return objAction.TargetTechnology

        For Each objBrowser As CBrowser In mobjTarget_Browser.Browsers
            If objBrowser.HwndMainIEFrame = hwndWindow Then Return GetBrowserTargetInfo(objBrowser, objAction)
        Next
        For Each objEmulator As LansaVik.CEmulator In mobjTarget_HLLAPI.Emulators
            If mobjFTWin32.GetTopParentWindow(objEmulator.WindowHandle) = hwndWindow Then Return GetEmulatorTargetInfo(objEmulator, intScreenX, intScreenY, objAction)
        Next
        For Each objDoc As ZallaVel.CPdfDoc In mobjTarget_PDF
            If objDoc.AcrobatSDIWindowHwnd = hwndWindow Then Return GetPdfTargetInfo(objDoc, intScreenX, intScreenY, objAction)
        Next
        Return objAction.TargetTechnology
    End Function

    ''' <summary>
    ''' A PDF document's target: the node under the point (a word, a field...), kept as its place
    ''' under the document (the sibling number of the node and of each of its ancestors), on the
    ''' botflow's PDF connection of that document (added when it has none).
    ''' </summary>
    Private Function GetPdfTargetInfo(ByVal objDoc As ZallaVel.CPdfDoc, ByVal intScreenX As Integer, ByVal intScreenY As Integer, ByVal objAction As CAction) As genmTechnology
        Dim objDomNode As AcrobatAccessLib.IPDDomNode = Nothing
        Dim objNode As New ZallaVel.CPdfNode
        Dim objConnection As ZallaVel.CPdfConnection = mobjTarget_PDF.PdfConnections.GetConnectionFromIPDDomDoc(objDoc.LiveIPDDomDoc)
        Dim strLetter As String = ""

        If objConnection Is Nothing Then
            mobjTarget_PDF.PdfConnections.GetNextAvailableLetter(strLetter)
            mobjTarget_PDF.PdfConnections.AddPdfConnection(strLetter, objDoc.GetFileName(False), "")
            mobjTarget_PDF.PdfConnections.StoreIPDDomDocRefWithConnection(objDoc.LiveIPDDomDoc)
        Else
            strLetter = objConnection.Letter
        End If
        objAction.TargetTechnology = genmTechnology.PDFDocument
        With objAction.ExtProp
            .CreateProperty("PDF_LETTER", genmPropertyDataType.PropDataTypeString)
            .SetValue("PDF_LETTER", strLetter)
            If mobjTarget_PDF.GetIPDDomNodeAtPoint(objDoc.AVPageViewHwnd, intScreenX, intScreenY, objDomNode) Then
                objNode.LiveIPDDomNode = objDomNode
                objNode.PopulateFamilyTree()
                .CreateProperty("PDF_TARGETNODE_ANCESTORCOUNT", genmPropertyDataType.PropDataTypeLong)
                .SetValue("PDF_TARGETNODE_ANCESTORCOUNT", objNode.AncestorCount)
                .CreateProperty("PDF_TARGETNODE_SIBLINGNUMBER", genmPropertyDataType.PropDataTypeLong)
                .SetValue("PDF_TARGETNODE_SIBLINGNUMBER", objNode.SiblingNumber)
                For intLevel As Integer = 1 To objNode.AncestorCount - 1
                    .CreateProperty("PDF_PARENTNODE" & CStr(intLevel) & "_SIBLINGNUMBER", genmPropertyDataType.PropDataTypeLong)
                    .SetValue("PDF_PARENTNODE" & CStr(intLevel) & "_SIBLINGNUMBER", objNode.Ancestors(intLevel).SiblingNumber)
                Next
            End If
        End With
        Return genmTechnology.PDFDocument
    End Function

    ''' <summary>
    ''' An emulator session's target: the row and column under the point (the session's window, as
    ''' the HLLAPI functions give it, holds the rows and columns of its screen), on the botflow's
    ''' emulator connection of that session (added when it has none).
    ''' </summary>
    Private Function GetEmulatorTargetInfo(ByVal objEmulator As LansaVik.CEmulator, ByVal intScreenX As Integer, ByVal intScreenY As Integer, ByVal objAction As CAction) As genmTechnology
        Dim intLeft, intTop, intWidth, intHeight, intRows, intCols As Integer
        Dim strLetter As String = ""

        With objEmulator.HllapiConnection
            If Not .GetEmulatorWindowInfo(intLeft, intTop, intWidth, intHeight, .ShortName) OrElse Not .GetRowAndColumnCount(intRows, intCols) OrElse
               intWidth <= 0 OrElse intHeight <= 0 Then Return objAction.TargetTechnology
            If Not mobjTarget_HLLAPI.EmulatorConnections.ConnectionExists(.EmulatorType, .HostType, .ShortName, strLetter) Then
                mobjTarget_HLLAPI.EmulatorConnections.GetNextAvailableLetter(strLetter)
                mobjTarget_HLLAPI.EmulatorConnections.AddEmulatorConnection(strLetter, .EmulatorType, .HostType, .ShortName, "")
            End If
        End With
        objAction.TargetTechnology = genmTechnology.HLLAPI
        With objAction.ExtProp
            .CreateProperty("HLLAPI_LETTER", genmPropertyDataType.PropDataTypeString)
            .SetValue("HLLAPI_LETTER", strLetter)
            .CreateProperty("HLLAPI_ADDRESS_TYPE", genmPropertyDataType.PropDataTypeLong)
            .SetValue("HLLAPI_ADDRESS_TYPE", genmHllapiClickTargetAddressType.genmHllapiClickTargetAddressType_RowCol)
            .CreateProperty("HLLAPI_ROW", genmPropertyDataType.PropDataTypeLong)
            .SetValue("HLLAPI_ROW", (intScreenY - intTop) * intRows \ intHeight + 1)
            .CreateProperty("HLLAPI_COL", genmPropertyDataType.PropDataTypeLong)
            .SetValue("HLLAPI_COL", (intScreenX - intLeft) * intCols \ intWidth + 1)
        End With
        Return genmTechnology.HLLAPI
    End Function

    ''' <summary>
    ''' A browser's target: the page element the pointer was last over (CurrentTargetElem), found
    ''' again by its ID and name, and by its caption when it has no ID; without one, the browser's page.
    ''' </summary>
    Private Function GetBrowserTargetInfo(ByVal objBrowser As CBrowser, ByVal objAction As CAction) As genmTechnology
        Dim objElem As mshtml.IHTMLElement = mobjSessionSettings.CurrentTargetElem

        objAction.TargetTechnology = genmTechnology.Browser
        If objElem Is Nothing Then
            objAction.HTMLDocURL = objBrowser.MainHTMLDoc.url
            Return genmTechnology.Browser
        End If
        mobjTarget_Browser.GetItemInfoFromHTMLElem(objElem, objAction)
        objAction.Caption = mobjTarget_Browser.TargetBrowserHelper.GetElemCaption(objElem)
        With objAction.ExtProp
            .CreateProperty("ELEM_ID_VALIDATION", genmPropertyDataType.PropDataTypeLong)
            .SetValue("ELEM_ID_VALIDATION", genmElemIDValidation.CompleteMatch)
            .CreateProperty("ELEM_NAME_VALIDATION", genmPropertyDataType.PropDataTypeLong)
            .SetValue("ELEM_NAME_VALIDATION", genmElemNameValidation.CompleteMatch)
            .CreateProperty("ELEM_CAPTION_VALIDATION", genmPropertyDataType.PropDataTypeLong)
            .SetValue("ELEM_CAPTION_VALIDATION", If(objAction.ElemID = "", genmElemCaptionValidation.CompleteMatch, genmElemCaptionValidation.DoNotValidate))
        End With
        Return genmTechnology.Browser
    End Function

    ''' <summary>
    ''' The topmost visible top-level window (not hwndSkip) holding the screen point, written into
    ''' objAction as a window target; zero, with the point as a screen position, when none is there.
    ''' </summary>
    Public Function GetWindowInfoAtPoint(ByVal intScreenX As Integer, ByVal intScreenY As Integer, ByVal objAction As CAction, ByVal hwndSkip As IntPtr) As IntPtr
        Dim rectWindow As FTWin32.modAPI_Windows.RECT
        Dim hwndWindow As IntPtr

        With mobjFTWin32
            hwndWindow = .GetWindow(.GetDesktopWindowHandle(), FenreBex.genmGetWindowRelationship.GW_ChildFirst)
            Do While hwndWindow <> IntPtr.Zero
                If hwndWindow <> hwndSkip AndAlso .IsWindowVisible(hwndWindow) AndAlso .GetWindowScreenRect(hwndWindow, rectWindow) AndAlso
                   Rectangle.FromLTRB(rectWindow.Left, rectWindow.Top, rectWindow.Right, rectWindow.Bottom).Contains(intScreenX, intScreenY) Then Exit Do
                hwndWindow = .GetWindow(hwndWindow, FenreBex.genmGetWindowRelationship.GW_HwndNext)
            Loop
            If hwndWindow = IntPtr.Zero Then rectWindow = Nothing
            With objAction
                .TargetTechnology = genmTechnology.Windows
                .MouseX = intScreenX - rectWindow.Left
                .MouseY = intScreenY - rectWindow.Top
                If hwndWindow <> IntPtr.Zero Then
                    .RootCaption = mobjFTWin32.GetWndCaption(hwndWindow)
                    .RootClassName = mobjFTWin32.GetWndClassName(hwndWindow)
                End If
            End With
        End With
        Return hwndWindow
    End Function

End Class
