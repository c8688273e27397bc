' Runs four browser script actions against an element in an MSHTML page: checking one pixel's
' colour, saving a screenshot, searching a list, and selecting an item. Each action finds its
' target with the class's element-finding helpers, either directly or through a table when
' TreatAsTable is set. It reports the target through SetSLI, then works on the element's screen
' rectangle or on its parent IEServer window. Results reach the script either as the Boolean
' return value or by being written into a script variable or database field named by a bracketed
' destination string. Each method uses On Error GoTo with a CleanUp label that disposes match
' objects, releases handles and writes trace exit items; unexpected errors are recorded on
' mobjRunSettings.Error_Action, except that Execute_Search raises them again and
' Execute_Screenshot reports them through SetSLI_Wnd.
Imports System.Reflection
Imports FTBrowser
Imports FTBrowser.CEngine_Browser
Imports JalriRel
Imports EvlaRo
Imports GalvoTra
Imports FTScriptProject
Imports QuaneRio
Imports FTTimer
Imports MeltaRia
Imports FTWin32
Imports mshtml


Partial Public Class CTarget_Browser

    ''' <summary>
    ''' The Win32 ReleaseDC under another name; Execute_PixelExists uses it to give back the screen
    ''' DC from GetDC(IntPtr.Zero) once a compatible memory DC has been made from it.
    ''' </summary>
    Private Declare Function ReleaseScreenDC Lib "user32" Alias "ReleaseDC" (ByVal hWnd As IntPtr, ByVal hDC As IntPtr) As Integer


#Region " Execute_PixelExists "
    ''' <summary>
    ''' Reads the colour of one pixel in the target element's screenshot and writes "True" or
    ''' "False" into the variable or database field named by SAVETOVARIABLE. The return value
    ''' reports whether the action ran to completion and stored its answer, not whether the colours
    ''' matched, so a mismatch that is stored successfully still returns True.
    ''' </summary>
    Public Function Execute_PixelExists(ByRef objAction As CAction) As Boolean

        Dim blnResult As Boolean
        Dim objRetry_Table As CHTMLTable
        Dim objBMP As stdole.StdPicture
        Dim objSrcDC As IntPtr
        Dim lngScreenDC As IntPtr
        Dim strSaveToVariable As String
        Dim blnDestIsVariable As Boolean
        Dim strDBFieldName As String = ""
        Dim strVarName As String = ""
        Dim strIsPixelHere As String

        Dim lngPixelColor As Integer
        Dim lngColor As Integer
        Dim lngXCoordinate As Integer
        Dim lngYCoordinate As Integer

        Dim lngAnchor As genmPixelExistsAnchor
        Dim lngColorType As genmPixelExistsColorType
        Dim lngContrastVal As Integer

        Dim objIHTMLElemMatch As CMatchObject = Nothing
        Dim objTableMatch As CMatchObject = Nothing

        Dim lngBitmapWidth As Integer
        Dim lngBitmapHeight As Integer

        Dim lngParentElementHwnd As IntPtr
        Dim objIHTMLElem As IHTMLElement = Nothing
        Dim strHighlightLocationType As String = ""


        On Error GoTo ErrorHandler

        ' A missing action, or an action of another type, returns False without any message.
        If objAction Is Nothing Then GoTo CleanUp
        If objAction.ActionType <> genmAction.PixelExists Then GoTo CleanUp

        blnResult = False

        ' When the workstation is locked, the action is refused with a status message and returns
        ' False before any element lookup.
        If mobjFTWin32.IsWorkstationUnlocked() = False Then
            SetSLI(Nothing, "The '" & mobjActionDefs.RetrieveActionNameFromActionType(genmAction.PixelExists) &
                   "' Action failed because the workstation is locked.")
            GoTo CleanUp
        End If


        ' Settings come from the action's extended properties. COLOR is compared as an integer
        ' against the raw GetPixel value, so it must use the same colour encoding. X and Y are
        ' relative to the corner named by ANCHOR, and CONTRASTVALUE is used only in
        ' black-and-white mode.
        With objAction.ExtProp
            lngColor = .Value("COLOR")
            lngXCoordinate = .Value("XCOORDINATE")
            lngYCoordinate = .Value("YCOORDINATE")
            strSaveToVariable = .Value("SAVETOVARIABLE")
            lngAnchor = DirectCast(.Value("ANCHOR"), genmPixelExistsAnchor)
            lngColorType = DirectCast(.Value("COLORTYPE"), genmPixelExistsColorType)
            lngContrastVal = .Value("CONTRASTVALUE")
        End With


        objIHTMLElemMatch = New CMatchObject
        objIHTMLElemMatch.Diagnostics = mobjDiagnostics


        ' The parent IEServer window is taken from the element found here, before the table branch
        ' below may replace objIHTMLElem, so the screenshot window always comes from this first
        ' lookup.
        objIHTMLElem = FindTargetElement(objAction.MainAction, objIHTMLElemMatch)
        lngParentElementHwnd = GetElemsParentIEServerHandle(objIHTMLElem)

        If objAction.TreatAsTable = True Then

            objTableMatch = New CMatchObject
            objTableMatch.Diagnostics = mobjDiagnostics
            objRetry_Table = FindTargetTable(objAction, objTableMatch)

            If objAction.TreatAsTableMode = genmTreatAsTableMode.HighlightTableItem Then
                ' Cleared first so that, if no table is found, Nothing reaches SetSLI below
                ' instead of the earlier element.
                objIHTMLElem = Nothing
                If objRetry_Table IsNot Nothing Then objIHTMLElem = objRetry_Table.Table

            ElseIf objAction.TreatAsTableMode = genmTreatAsTableMode.HighlightElementInCell Then
                ' When the action targets a cell or the table itself, the highlighted item is
                ' used; for any other tag, the element inside the highlighted cell is looked up.
                If objAction.ElemTagName = "TD" Or objAction.ElemTagName = "TH" Or
                   objAction.ElemTagName = "TABLE" Then

                    objIHTMLElem = FindTargetHighlight(objAction, False, strHighlightLocationType)
                Else
                    objIHTMLElem = FindTargetElemInHighlightedCell(objAction, False, strHighlightLocationType)
                End If
            End If
        End If


        ' A False from either status call ends the action with result False; the first reports the
        ' window handle, the second the element and its highlight location type.
        If SetSLI_Wnd(lngParentElementHwnd) = False Then GoTo CleanUp
        If SetSLI(objIHTMLElem, strHighlightLocationType) = False Then GoTo CleanUp

        '*******************************************************
        'Scroll page so that the element is in view.
        objIHTMLElem.scrollIntoView()

        ' The cast to IHTMLElement3 raises an error if the element does not support that
        ' interface, and that error sends control to ErrorHandler.
        CType(objIHTMLElem, IHTMLElement3).FireEvent("onfocusin")
        '*******************************************************
        GetElemsScreenRect(objIHTMLElem, mobjIHTMLElemRect)


        ' The bitmap is requested through an event whose handler is expected to fill objBMP by
        ' reference for the rectangle just stored in the field mobjIHTMLElemRect. If nothing fills
        ' it, it stays Nothing and the check below ends the action.
        RaiseEvent GetWinBMP(Nothing, lngParentElementHwnd, mobjIHTMLElemRect, objBMP, False, 0, 0, False, Nothing)
        If objBMP Is Nothing Then
            SetSLI_Wnd(IntPtr.Zero, "Couldn't take a screenshot of the target.")
            GoTo CleanUp
        End If

        '*******************************************************
        'Put the bitmap into a DC object so that we can read its pixel values.
        lngScreenDC = mobjFTWin32.GetDC(IntPtr.Zero)
        ' A memory DC compatible with the screen is needed to hold the bitmap; the screen DC is
        ' needed only to create it and is released at once.
        objSrcDC = mobjFTWin32.CreateCompatibleDC(lngScreenDC)
        ReleaseScreenDC(IntPtr.Zero, lngScreenDC)
        ' Selecting the picture's bitmap handle into the memory DC is what lets GetPixel read from
        ' it. The object that SelectObject hands back, the one the DC held before, is passed to
        ' DeleteObject.
        mobjFTWin32.DeleteObject(mobjFTWin32.SelectObject(objSrcDC, New IntPtr(objBMP.Handle)))
        '*******************************************************

        lngBitmapWidth = mobjFTWin32.ConvertTwipsToPixelsX(CInt(objBMP.Width * 0.567))
        lngBitmapHeight = mobjFTWin32.ConvertTwipsToPixelsY(CInt(objBMP.Height * 0.567))

        '*******************************************************
        'Convert the Anchor Coordinates into Top-Left based Coords so that we
        ' can find the desired Pixel's coordinates.
        mobjFTWin32.ConvertCoordsFromAnchorToTopLeftCoords(CInt(lngAnchor), lngXCoordinate, lngYCoordinate,
                                                           lngBitmapWidth, lngBitmapHeight)
        '*******************************************************
        'Retrieve the pixel color at the given coordinates.
        lngPixelColor = mobjFTWin32.GetPixel(objSrcDC, lngXCoordinate, lngYCoordinate)

        '*******************************************************
        'Convert the Source and Target Colors to Black-and-White Mode.
        If lngColorType = genmPixelExistsColorType.BlackandWhite Then

            ' The screen pixel and the expected colour go through the same conversion with the
            ' same contrast value, so the equality test below compares like with like; in any
            ' other colour type the raw values must match exactly.
            lngPixelColor = mobjFTWin32.ConvertToBW(lngPixelColor, lngContrastVal)
            lngColor = mobjFTWin32.ConvertToBW(lngColor, lngContrastVal)
        End If

        '*******************************************************
        'Release resources associated with the CDC object.
        mobjFTWin32.DeleteDC(objSrcDC)
        ' Zeroing the handle keeps CleanUp from deleting the same DC a second time.
        objSrcDC = IntPtr.Zero

        '*******************************************************
        'Now, if the Pixel Color of the Source Image matches the Pixel Color of the
        ' Target Image at the specified location, record a 'True' result, otherwise,
        ' record a 'False' result.
        If lngPixelColor = lngColor Then
            ' Stored as text, so the destination receives the string "True" or "False" rather than
            ' a Boolean.
            strIsPixelHere = "True"
        Else
            strIsPixelHere = "False"
        End If

        '*******************************************************
        'Check whether the result will be transferred into a Database Field or a
        'Variable. Then, retrieve the name only (without the prefix, but it can
        'contain a suffix as it would appear in the Action Inspector Window).
        Select Case Mid(strSaveToVariable, 1, 2)
            ' The destination must begin with "[%" for a variable or "[!" for a database field.
            ' The name is taken from character 3 for Len minus 3 characters, which drops the
            ' two-character prefix and one closing character: "[%MyVar]" has length 8, so Mid(…,
            ' 3, 5) gives "MyVar".
            Case "[%"
                blnDestIsVariable = True
                strVarName = Mid(strSaveToVariable, 3, Len(strSaveToVariable) - 3)
            Case "[!"
                blnDestIsVariable = False
                strDBFieldName = Mid(strSaveToVariable, 3, Len(strSaveToVariable) - 3)
            Case Else
                ' Any other prefix raises FTError and ends the action with result False, without
                ' writing anything.
                RaiseEvent FTError("Invalid Destination", MethodInfo.GetCurrentMethod.ToString, 0, 48)
                GoTo CleanUp
        End Select


        If blnDestIsVariable = True Then
            ' With no variable collection, the action ends with result False and no action error
            ' is recorded here.
            If mobjVariables Is Nothing Then GoTo CleanUp
            ' An unknown variable name records a VariableUnidentifiable action error and passes
            ' control to HandleErrorCondition before the action ends with result False.
            If mobjVariables.VariableExists(strVarName) = False Then

                mobjRunSettings.Error_Action.SetError(genmActionErrorType.VariableUnidentifiable, MethodInfo.GetCurrentMethod, strVarName)
                HandleErrorCondition()

                GoTo CleanUp
            End If
            mobjVariables.SetVariableValue(strVarName, strIsPixelHere, True)
        Else

            ' A database write needs both a current record and an existing field; each missing
            ' piece records its own action error type before the action ends.
            If mobjEngine_Database.RecIsNothing Then
                mobjRunSettings.Error_Action.SetError(genmActionErrorType.DBRecIsNothing, MethodInfo.GetCurrentMethod, "")
                HandleErrorCondition()

                GoTo CleanUp
            End If
            If mobjEngine_Database.FieldExists(strDBFieldName) = False Then

                mobjRunSettings.Error_Action.SetError(genmActionErrorType.DBFieldUnidentifiable, MethodInfo.GetCurrentMethod, strDBFieldName)
                HandleErrorCondition()

                GoTo CleanUp
            End If

            ' A failed write ends the action with result False, without recording an error here.
            If mobjEngine_Database.SetFieldVal(strDBFieldName, strIsPixelHere, True) = False Then GoTo CleanUp
        End If


        ' Reached only after the answer has been stored in its destination.
        blnResult = True

        GoTo CleanUp

ErrorHandler:
        ' Err is copied first because the calls that follow may reset it.
        Dim lngErrorNumber As Integer = Err.Number
        Dim strErrorDesc As String = Err.Description

        ' The trace records the error number and description. The action error below is recorded
        ' only when mobjRunSettings exists, and control then falls through into CleanUp.
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Error " & CStr(lngErrorNumber) & ": '" & strErrorDesc,,,,,,)
        End If
        If mobjRunSettings Is Nothing Then GoTo CleanUp
        mobjRunSettings.Error_Action.SetUnexpectedError(lngErrorNumber, strErrorDesc, MethodInfo.GetCurrentMethod)


CleanUp:
        ' Errors during cleanup are ignored so that each release step is attempted even if an
        ' earlier one fails.
        On Error Resume Next

        If objIHTMLElemMatch IsNot Nothing Then objIHTMLElemMatch.Dispose()
        objIHTMLElemMatch = Nothing
        If objTableMatch IsNot Nothing Then objTableMatch.Dispose()
        objTableMatch = Nothing

        ' The DC is deleted here only when an early exit or an error left it allocated; on the
        ' normal path it was already deleted and zeroed.
        If objSrcDC <> IntPtr.Zero Then mobjFTWin32.DeleteDC(objSrcDC)
        objSrcDC = IntPtr.Zero

        objIHTMLElem = Nothing
        objRetry_Table = Nothing

        Execute_PixelExists = blnResult

    End Function
#End Region


#Region " Execute_Screenshot "
    ''' <summary>
    ''' Captures the target element's screen rectangle and either saves it to strSavePath or opens
    ''' it in the viewer chosen by the IMAGETARGET property. All format, note, watermark, grayscale
    ''' and delay settings are passed through unchanged. Returns True only when the capture call
    ''' succeeds and the window has been lowered again.
    ''' </summary>
    Public Function Execute_Screenshot(ByRef objAction As CAction,
                                       venmFileFormat As genmScreenshotFileFormat,
                                       strSavePath As String, intResizeScale As Integer,
                                       blnAddImageNotes As Boolean, strImageNotes As String,
                                       blnAddWatermark As Boolean, strWatermarkText As String,
                                       venmWatermarkFontColor As genmScreenshotWatermarkFontColor,
                                       strWatermarkFontName As String, intWatermarkFontSize As Integer,
                                       intWatermarkVisibility As Integer, intWatermarkRotation As Integer,
                                       blnConvertToGrayscale As Boolean, intDelayMilliseconds As Integer) As Boolean


        Dim objRetry_Table As CHTMLTable = Nothing
        Dim objIHTMLElemMatch As CMatchObject = Nothing

        Dim lngParentElementHwnd As IntPtr = Nothing
        Dim objIHTMLElemRect As CRect = Nothing
        Dim objIHTMLElem As IHTMLElement = Nothing
        Dim lngImageTarget As genmScreenShotImageTarget = genmScreenShotImageTarget.DefaultImageViewer
        Dim blnWindowRaised As Boolean = False
        Dim strHighlightLocationType As String = ""

        On Error GoTo ErrorHandler

        Execute_Screenshot = False

        ' An action of another type returns False without writing any trace item.
        If objAction.ActionType <> genmAction.Screenshot Then Exit Function

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then _
            mobjDiagnostics.AddTraceEnter(MethodInfo.GetCurrentMethod,,)

        ' Without an IMAGETARGET property, the default image viewer path is used.
        If objAction.ExtProp.PropertyExists("IMAGETARGET") = True Then
            lngImageTarget = CType(objAction.ExtProp.Value("IMAGETARGET"), genmScreenShotImageTarget)
        End If

        ' With TreatAsTable, a cell or table tag resolves to the whole table element through
        ' FindTargetTable in HighlightTableItem mode, and to the element in the highlighted cell
        ' in HighlightElementInCell mode. Any other tag always uses the element in the highlighted
        ' cell, whatever the mode. Without TreatAsTable, the element is found directly.
        If objAction.TreatAsTable = True Then
            If objAction.ElemTagName = "TD" Or objAction.ElemTagName = "TH" Or
               objAction.ElemTagName = "TABLE" Then

                If objAction.TreatAsTableMode = genmTreatAsTableMode.HighlightTableItem Then

                    objIHTMLElemMatch = New CMatchObject
                    objIHTMLElemMatch.Diagnostics = mobjDiagnostics
                    objRetry_Table = FindTargetTable(objAction, objIHTMLElemMatch)
                    ' If no table is found, objIHTMLElem stays Nothing.
                    If objRetry_Table IsNot Nothing Then _
                        objIHTMLElem = objRetry_Table.Table

                ElseIf objAction.TreatAsTableMode = genmTreatAsTableMode.HighlightElementInCell Then
                    objIHTMLElem = FindTargetElemInHighlightedCell(objAction, True, strHighlightLocationType)
                End If
            Else
                objIHTMLElem = FindTargetElemInHighlightedCell(objAction, True, strHighlightLocationType)
            End If
        Else
            objIHTMLElem = RetryGetElement(objAction, True)
        End If


        If SetSLI(objIHTMLElem, strHighlightLocationType) = False Then GoTo CleanUp
        '********************************************************

        If objIHTMLElem IsNot Nothing Then

            'Switch to the tab/window from which the Screenshot is to be taken.
            '*******************************************************
            If SwitchToTargetIEServerTab(objIHTMLElem, False, Nothing, Nothing) = False Then GoTo CleanUp
            '*******************************************************

            'Get the element's parent IEServer's window handle.
            lngParentElementHwnd = GetElemsParentIEServerHandle(objIHTMLElem)

            '******************************************************
            'Scroll into view and obtain a coordinate array of the element.
            objIHTMLElem.scrollIntoView()

            ' A fresh CRect is filled here. When no element exists it stays Nothing, but that path
            ' ends at the handle check below before the rectangle is ever read.
            objIHTMLElemRect = New CRect
            GetElemsScreenRect(objIHTMLElem, objIHTMLElemRect)
            '******************************************************

        End If
        '********************************************************


        'Bring the desired window to the foreground.
        '********************************************************
        If lngParentElementHwnd <> IntPtr.Zero Then
            ' The handle stays IntPtr.Zero when no element was found or when
            ' GetElemsParentIEServerHandle gave zero. In that case a trace line is written, SetSLI
            ' is called with an empty message, and the action ends with False.
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then _
                mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Successfully obtained target handle: " & CInt(lngParentElementHwnd),,,,,,)
        Else
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then _
                mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Failed to obtain target handle.",,,,,,)
            SetSLI(Nothing, "")
            GoTo CleanUp
        End If

        ' The capture below reads a screen rectangle, so the window is raised first. Only the
        ' success path reaches the lowering call further down; CleanUp lowers it on every other path.
        mobjFTWin32.BringWindowTopMost(lngParentElementHwnd, IntPtr.Zero, True, 50, mobjSessionSettings.OpMode,
                                       True)
        ' Set only after the raise call returns, so an error inside that call leaves CleanUp with
        ' nothing to lower.
        blnWindowRaised = True
        '********************************************************

        If lngImageTarget = genmScreenShotImageTarget.ImageViewer_FTLite Then
            ' The FTLite viewer path and the file path take the same rectangle and options. A
            ' False from either reports through SetSLI_Wnd and leaves the window raised for
            ' CleanUp to lower.
            If Not mobjTarget_Images.OpenBrowserScreenShotInImageVeiwer(objIHTMLElemRect.Left, objIHTMLElemRect.Top, objIHTMLElemRect.Width, objIHTMLElemRect.Height, strSavePath, venmFileFormat, blnAddImageNotes, strImageNotes, intResizeScale, blnAddWatermark, strWatermarkText, venmWatermarkFontColor, strWatermarkFontName, intWatermarkFontSize, intWatermarkVisibility, intWatermarkRotation, blnConvertToGrayscale, intDelayMilliseconds) Then
                SetSLI_Wnd(IntPtr.Zero)
                GoTo CleanUp
            End If

        Else

            If mobjFTWin32.SaveScreenshot(objIHTMLElemRect.Left, objIHTMLElemRect.Top, objIHTMLElemRect.Width, objIHTMLElemRect.Height, strSavePath, venmFileFormat, blnAddImageNotes, strImageNotes, intResizeScale, blnAddWatermark, strWatermarkText, venmWatermarkFontColor, strWatermarkFontName, intWatermarkFontSize, intWatermarkVisibility, intWatermarkRotation, blnConvertToGrayscale, intDelayMilliseconds) = False Then
                SetSLI_Wnd(IntPtr.Zero)
                GoTo CleanUp
            End If
        End If


        '********************************************************
        'Send the window to the background, so that the script can continue to executed.
        mobjFTWin32.BringWindowTopMost(lngParentElementHwnd, mobjSessionSettings.FTAppHandle, False, 0,
                                       mobjSessionSettings.OpMode)
        ' Cleared so that CleanUp does not lower the window a second time.
        blnWindowRaised = False
        '********************************************************

        Execute_Screenshot = True

CleanUp:
        On Error Resume Next

        If blnWindowRaised = True Then
            mobjFTWin32.BringWindowTopMost(lngParentElementHwnd, mobjSessionSettings.FTAppHandle, False, 0,
                                           mobjSessionSettings.OpMode)
        End If

        ' Both the table and the match object are disposed; each is Nothing unless the
        ' HighlightTableItem branch created it.
        If objRetry_Table IsNot Nothing Then objRetry_Table.Dispose()
        objRetry_Table = Nothing

        If objIHTMLElemMatch IsNot Nothing Then objIHTMLElemMatch.Dispose()
        objIHTMLElemMatch = Nothing

        objIHTMLElem = Nothing
        objIHTMLElemRect = Nothing

        ' The trace exit item is written only when diagnostics exist and tracing is on; the Exit
        ' Function after it keeps the success path out of ErrorHandler.
        If mobjDiagnostics Is Nothing Then Exit Function
        If mobjDiagnostics.IsTraceOn = True Then _
            mobjDiagnostics.AddTraceExit(MethodInfo.GetCurrentMethod,,)

        Exit Function
ErrorHandler:

        Dim lngErrorNumber As Integer = Err.Number
        Dim strErrorDesc As String = Err.Description

        ' Error 76 is Visual Basic's "Path not found" and is reported here as an invalid save
        ' path; any other error is shown with its number and description.
        If lngErrorNumber = 76 Then
            SetSLI_Wnd(IntPtr.Zero,
                       "Unable to save the image because " & mobjFTWin32.QuoteWrap(strSavePath, True) &
                       " is not a valid file path.")
        Else
            SetSLI_Wnd(IntPtr.Zero, "Error " & CStr(lngErrorNumber) & ":  " & strErrorDesc)
        End If

        ' Execution resumes at CleanUp, so CleanUp and trace exit
        ' still run and the return value stays False.
        Resume CleanUp
    End Function
#End Region


#Region " Execute_Search "
    ''' <summary>
    ''' Chooses the search routine. Table actions in HighlightTableItem mode go to
    ''' Execute_Search_Table; everything else, including table actions in HighlightElementInCell
    ''' mode, goes to Execute_Search_Elem.
    ''' </summary>
    Public Function Execute_Search(objAction As CAction) As Boolean

        On Error GoTo ErrorHandler

        Execute_Search = False


        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then _
            mobjDiagnostics.AddTraceEnter(MethodInfo.GetCurrentMethod, 3)

        ' A Nothing action returns False and skips the trace exit item.
        If objAction Is Nothing Then GoTo CleanUp

        If objAction.TreatAsTable = True And objAction.TreatAsTableMode = genmTreatAsTableMode.HighlightTableItem Then
            Execute_Search = Execute_Search_Table(objAction)
        Else
            Execute_Search = Execute_Search_Elem(objAction)
        End If

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then _
            mobjDiagnostics.AddTraceExit(MethodInfo.GetCurrentMethod, 1)

CleanUp:
        On Error Resume Next
        Exit Function

ErrorHandler:
        ' Unlike the other actions, errors are not recorded here; they are raised again with this
        ' method as the source, so the caller receives them.
        Err.Raise(Err.Number, MethodInfo.GetCurrentMethod.ToString, Err.Description)
    End Function

    ''' <summary>
    ''' Searches the target element for the token-translated SEARCHSTRING and reports whether it was
    ''' found. A caller may pass the element in objElem to skip the lookup. With no
    ''' RESULTDESTINATION a miss aborts the project; otherwise the Boolean result is written to the
    ''' named variable or database field.
    ''' </summary>
    Public Function Execute_Search_Elem(objAction As CAction, Optional objElem As IHTMLElement = Nothing) As Boolean

        Dim objIHTMLElem As IHTMLElement
        Dim strSearchString As String
        Dim strNewSearchString As String
        Dim strVariableName As String
        Dim strDatabaseFieldName As String
        Dim blnFieldSet As Boolean
        Dim blnSuccess As Boolean
        Dim strResultDestination As String
        Dim strHighlightLocationType As String = ""

        On Error GoTo ErrorHandler

        Execute_Search_Elem = False

        blnSuccess = False

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then _
            mobjDiagnostics.AddTraceEnter(MethodInfo.GetCurrentMethod, 3)

        If objAction Is Nothing Then GoTo CleanUp

        'Set up a pointer to the current Target Element.
        '********************************************************
        If objElem IsNot Nothing Then
            objIHTMLElem = objElem
        Else
            ' Only HighlightElementInCell table actions look inside the highlighted cell; in any
            ' other mode, including HighlightTableItem, the element is found directly with
            ' RetryGetElement.
            If objAction.TreatAsTable = True And objAction.TreatAsTableMode = genmTreatAsTableMode.HighlightElementInCell Then
                objIHTMLElem = FindTargetElemInHighlightedCell(objAction, True, strHighlightLocationType)
            Else
                objIHTMLElem = RetryGetElement(objAction, True)
            End If
        End If

        If SetSLI(objIHTMLElem, strHighlightLocationType) = False Then GoTo CleanUp
        '********************************************************

        If objIHTMLElem IsNot Nothing Then

            'Switch to the tab/window that is to be retrieved from.
            '*******************************************************
            If SwitchToTargetIEServerTab(objIHTMLElem, False, Nothing, Nothing) = False Then GoTo CleanUp
            '*******************************************************

            'Retrieve the Search String and parse it of any Tokens.
            '**********************************************************************************
            strSearchString = CStr(objAction.ExtProp.Value("SEARCHSTRING"))
            ' Tokens in the search string are replaced before searching, so the trace line and the
            ' search both use the translated text.
            strNewSearchString = mobjEngine_Tokens.TranslateEntireString(strSearchString, False)
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then _
                mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Searching for String -> '" & strNewSearchString & "'",,,,,,)

            ' Only SELECT elements are searched; for any other tag blnSuccess stays False, which
            ' counts as no match below.
            Select Case objAction.ElemTagName
                Case "SELECT"
                    blnSuccess = Execute_Search_SelectElem(objAction, objIHTMLElem, strNewSearchString)
            End Select

            strResultDestination = CStr(objAction.ExtProp.Value("RESULTDESTINATION"))
            ' An empty destination means the result is only checked: a miss aborts the project,
            ' and a hit simply returns True.
            If strResultDestination = "" Then
                If blnSuccess = False Then
                    AbortProject("No matches were found.", "Search Action", 48)
                End If
            Else
                With mobjEngine_Tokens
                    ' The destination's token type decides where the Boolean goes. The name is cut
                    ' out as in Execute_PixelExists, so a destination such as "[!Status]" (length
                    ' 9) gives Mid(…, 3, 6) = "Status".
                    Select Case .GetTokenType(strResultDestination)
                        Case genmTokenType.DBFieldName
                            strDatabaseFieldName = Mid(strResultDestination, 3,
                                                       Len(strResultDestination) - 3)
                            If mobjEngine_Database.RecIsNothing = True Then
                                mobjRunSettings.Error_Action.SetError(genmActionErrorType.DBRecIsNothing, MethodInfo.GetCurrentMethod, "")
                                HandleErrorCondition()
                                GoTo CleanUp
                            End If
                            If mobjEngine_Database.FieldExists(strDatabaseFieldName) = False Then
                                mobjRunSettings.Error_Action.SetError(genmActionErrorType.DBFieldUnidentifiable,
                                                                      MethodInfo.GetCurrentMethod, strDatabaseFieldName)
                                HandleErrorCondition()
                                GoTo CleanUp
                            End If
                            ' The Boolean itself is written, not the text stored by
                            ' Execute_PixelExists; a failed write aborts the project.
                            blnFieldSet = mobjEngine_Database.SetFieldVal(strDatabaseFieldName, blnSuccess, True)
                            If blnFieldSet = False Then
                                AbortProject(
                                    "FAILED to copy the Search Result to the Database Field, '" &
                                    strDatabaseFieldName & "'.", "Search Action", 48)
                            End If

                        Case genmTokenType.VariableName
                            strVariableName = Mid(strResultDestination, 3, Len(strResultDestination) - 3)

                            ' A missing variable records VariableUnidentifiable, runs
                            ' HandleErrorCondition and ends with False.
                            If mobjVariables.VariableExists(strVariableName) = False Then
                                mobjRunSettings.Error_Action.SetError(genmActionErrorType.VariableUnidentifiable,
                                                                      MethodInfo.GetCurrentMethod, strVariableName)
                                HandleErrorCondition()
                                GoTo CleanUp
                            End If
                            mobjVariables.SetVariableValue(strVariableName, blnSuccess, True)

                        ' Any other token type aborts the project as an invalid destination.
                        Case Else
                            AbortProject("The 'Destination' for the Search Results is INVALID.", "Search Action", 48)
                    End Select
                End With
            End If

            ' Reached only with an element; when objIHTMLElem is Nothing the function keeps its
            ' initial False.
            Execute_Search_Elem = blnSuccess
        End If

CleanUp:
        On Error Resume Next

        objIHTMLElem = Nothing

        If mobjDiagnostics Is Nothing Then Exit Function
        If mobjDiagnostics.IsTraceOn = True Then _
            mobjDiagnostics.AddTraceExit(MethodInfo.GetCurrentMethod, 1)
        Exit Function

ErrorHandler:
        ' Unexpected errors are traced and recorded on the action error object. CleanUp then
        ' writes the trace exit item, and the function returns False.
        Dim lngErrorNumber As Integer = Err.Number
        Dim strErrorDesc As String = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then _
            mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Error " & CStr(lngErrorNumber) & ": '" & strErrorDesc,,,,,,)
        If mobjRunSettings Is Nothing Then GoTo CleanUp
        mobjRunSettings.Error_Action.SetUnexpectedError(lngErrorNumber, strErrorDesc, MethodInfo.GetCurrentMethod)
        GoTo CleanUp
    End Function
#End Region


#Region " Execute_SelectItem "
    ''' <summary>
    ''' Finds the index of the item to select in the target list element, then selects it. Event
    ''' handlers do the selection when the element's parent window has one of the IE combo box or
    ''' list box classes; otherwise it is done through the element itself. Every exit, success or
    ''' failure, passes through a 500 ms pause and a browser-ready wait in CleanUp.
    ''' </summary>
    Public Function Execute_SelectItem(ByRef objAction As CAction) As Boolean

        Dim objIHTMLElem As IHTMLElement
        Dim lngItemIndex As Integer
        Dim lngObjectHwnd As IntPtr
        Dim strObjectClassName As String
        Dim blnSuccess As Boolean
        Dim strHighlightLocationType As String = ""

        On Error GoTo ErrorHandler

        Execute_SelectItem = False

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then _
            mobjDiagnostics.AddTraceEnter(MethodInfo.GetCurrentMethod, 3)

        If objAction Is Nothing Then GoTo CleanUp


        'Set up a pointer to the current Target Element.
        '********************************************************
        If objAction.TreatAsTable = True Then

            ' Table actions with a cell or table tag use the highlighted item itself, and other
            ' tags use the element in the highlighted cell; TreatAsTableMode is not consulted
            ' here.
            If objAction.ElemTagName = "TD" Or objAction.ElemTagName = "TH" Or
               objAction.ElemTagName = "TABLE" Then
                objIHTMLElem = FindTargetHighlight(objAction, True, strHighlightLocationType)
            Else
                objIHTMLElem = FindTargetElemInHighlightedCell(objAction, True, strHighlightLocationType)
            End If
        Else
            objIHTMLElem = RetryGetElement(objAction, True)
        End If

        If SetSLI(objIHTMLElem, strHighlightLocationType) = False Then GoTo CleanUp
        '********************************************************

        If objIHTMLElem IsNot Nothing Then

            'Switch to the tab/window from which the item is to be selected.
            '*******************************************************
            If SwitchToTargetIEServerTab(objIHTMLElem, False, Nothing, Nothing) = False Then GoTo CleanUp
            '*******************************************************


            lngItemIndex = Execute_SelectItem_GetItemIndex(objAction, objIHTMLElem)
            ' A value of -1 from Execute_SelectItem_GetItemIndex means no index could be found,
            ' and the action ends with False.
            If lngItemIndex = -1 Then GoTo CleanUp

            'Whether we successfully got our index from an external Db File or an HTML Select Element,
            '  do the following extra steps to select the Item.

            'Scroll to the Element that is to be clicked on.
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then _
                mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Bef -> objHTMLElem.scrollIntoView", 3,,,,,)
            objIHTMLElem.scrollIntoView()

            'Give focus to the Element.
            '**************************************************************
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then _
                mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Bef -> objHTMLElem.focus", 3,,,,,)
            ' Focus is given through IHTMLElement2 after scrolling, before the window class is
            ' inspected and the selection is made.
            CType(objIHTMLElem, IHTMLElement2).focus()
            '**************************************************************


            lngObjectHwnd = GetElemsParentIEServerHandle(objIHTMLElem)
            ' Without a parent window handle there is no class name to choose a path by, so the
            ' action ends with False.
            If lngObjectHwnd = IntPtr.Zero Then GoTo CleanUp
            strObjectClassName = mobjFTWin32.GetWndClassName(lngObjectHwnd)


            ' The window class decides how the item is selected. The two IE combo box and list box
            ' classes are handled by event subscribers, which report success through blnSuccess by
            ' reference. Any other class selects through the element, with the TYPE property
            ' passed as an integer.
            Select Case strObjectClassName

                Case "Internet Explorer_TridentCmboBx"
                    RaiseEvent ExecuteSelectItemCombobox(objAction, lngObjectHwnd, lngItemIndex, blnSuccess)

                    Execute_SelectItem = blnSuccess


                Case "Internet Explorer_TridentLstBox"
                    RaiseEvent ExecuteSelectItemListbox(objAction, lngObjectHwnd, lngItemIndex, blnSuccess)

                    Execute_SelectItem = blnSuccess


                Case Else
                    Execute_SelectItem =
                        Execute_SelectItem_SelectElem(objIHTMLElem, lngItemIndex,
                                                      CInt(objAction.ExtProp.Value("TYPE")), objAction)

            End Select

        End If

CleanUp:
        On Error Resume Next

        'Creating this delay appears to fix the premature "Success" Error that
        ' occurrs on some older systems.
        mobjTimer.Pause(500)

        ' The browser-ready wait also runs on every exit path, including failures and errors.
        mobjRunSettings.RaiseEvent_WaitUntilBrowserIsReady(False, 0)

        objIHTMLElem = Nothing

        If mobjDiagnostics Is Nothing Then Exit Function
        If mobjDiagnostics.IsTraceOn = True Then _
            mobjDiagnostics.AddTraceExit(MethodInfo.GetCurrentMethod,,)

        Exit Function

ErrorHandler:
        Dim lngErrorNumber As Integer = Err.Number
        Dim strErrorDesc As String = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then _
            mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod, lngErrorNumber, strErrorDesc, 0, genmTraceLineColor.Error)
        If mobjRunSettings IsNot Nothing Then _
            mobjRunSettings.Error_Action.SetUnexpectedError(lngErrorNumber, strErrorDesc, MethodInfo.GetCurrentMethod)

        ' The error is recorded, the return value is False, and execution resumes at CleanUp.
        Execute_SelectItem = False
        Resume CleanUp
    End Function
#End Region

End Class
