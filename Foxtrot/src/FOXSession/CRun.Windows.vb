' Runs a script action on a window, on the mouse and keyboard, or on screenshots, images, PDFs and
' Excel by handing it to the session's target objects. DispatchWindowAction picks a runner by
' action kind after checking that the target it needs exists, and returns Nothing for the kinds it
' does not take. The runners read the action's settings through PropText, PropNumber, PropFlag and
' PropAmount, and pass most texts through Translate first. Mouse input, typing and window
' screenshots share FindTargetWindow to turn a recorded window and offset into a screen point. The
' PDF actions share PdfDocOfConnection to map a connection letter to an open document of the PDF
' target.
Option Explicit On

Imports System.Reflection

Namespace Global.FOXSession

    Partial Public Class CRun

        ''' <summary>
        ''' How long, in milliseconds, Open PDF keeps looking for the new document. At one look
        ''' every 200 ms that is about 75 looks before it gives up.
        ''' </summary>
        Private Const mintDOCUMENT_WAIT_MS As Integer = 15000

        ''' <summary>Runs the actions on windows, the mouse and keys, screenshots, images, PDF and Excel. Nothing when the kind is not one of them.</summary>
        Private Function DispatchWindowAction(ByVal objAction As FTScriptProject.CAction, ByVal objTask As FTScriptProject.CTask, ByVal intLine As Integer,
                                              ByRef intJumpTo As Integer, ByRef blnStackChanged As Boolean, ByRef strError As String) As Boolean?
            ' Each branch checks the target object it needs before using it, so a session without
            ' that object ends in NoExecutor rather than a null reference.
            Dim objTarget As FTTarget.CTarget = mobjSession.Target

            ' A Nothing result means this dispatcher does not handle the action. True or False is
            ' the outcome of an action it did run.
            Select Case objAction.ActionType
                Case FOXEnum.genmAction.actOpenImage, FOXEnum.genmAction.actSaveImage, FOXEnum.genmAction.actCloseImage, FOXEnum.genmAction.actBorderImage,
                     FOXEnum.genmAction.actCropImage, FOXEnum.genmAction.actFlipImage, FOXEnum.genmAction.actGrayscaleImage, FOXEnum.genmAction.actJoinImages,
                     FOXEnum.genmAction.actLabelImage, FOXEnum.genmAction.actPadImage, FOXEnum.genmAction.actResizeImage, FOXEnum.genmAction.actRotateImage,
                     FOXEnum.genmAction.actTrimImage
                    ' All thirteen image kinds share one runner, which picks the image target's
                    ' method by kind.
                    If objTarget Is Nothing OrElse objTarget.Target_Images Is Nothing Then Return NoExecutor(objAction, strError)
                    Return RunImageAction(objAction, objTarget.Target_Images, strError)

                ' Only these five kinds reach RunPdfAction, so its final Case Else is reached by
                ' Print PDF alone.
                Case FOXEnum.genmAction.actOpenPdf, FOXEnum.genmAction.actClosePdf, FOXEnum.genmAction.actSavePdf, FOXEnum.genmAction.actPrintPdf,
                     FOXEnum.genmAction.actDetectPdfs
                    If objTarget Is Nothing OrElse objTarget.Target_PDF Is Nothing Then Return NoExecutor(objAction, strError)
                    Return RunPdfAction(objAction, objTarget.Target_PDF, strError)

                Case FOXEnum.genmAction.actDetectExcel
                    If objTarget Is Nothing OrElse objTarget.Target_Excel Is Nothing Then Return NoExecutor(objAction, strError)
                    ' When the project has Excel connections they are synchronised. Otherwise only
                    ' the Excel target's list of applications and workbooks is refreshed. Either
                    ' way the action reports True.
                    If mobjSession.Project.ExcelConnections IsNot Nothing Then
                        ' Refreshes the running workbooks and links them to the connections that name them.
                        mobjSession.Project.ExcelConnections.SynchExcelReferences()
                    Else
                        objTarget.Target_Excel.RefreshExcelAppsAndWorkbooks()
                    End If
                    Return True

                Case FOXEnum.genmAction.actCopyData
                    ' Copy Data is a PDF action only when it carries PDF_LETTER. Any other Copy
                    ' Data gets Nothing, as for an unlisted kind.
                    If Not objAction.ExtProp.PropertyExists("PDF_LETTER") Then Return Nothing
                    If objTarget Is Nothing OrElse objTarget.Target_PDF Is Nothing Then Return NoExecutor(objAction, strError)
                    Return CopyPdfNode(objAction, strError)

                Case FOXEnum.genmAction.actScreenshot
                    ' Screenshot needs only the target itself, because it picks the browser, image
                    ' or screen path on its own.
                    If objTarget Is Nothing Then Return NoExecutor(objAction, strError)
                    Return Screenshot(objAction, objTarget, strError)

                Case FOXEnum.genmAction.actClick, FOXEnum.genmAction.actDoubleClick, FOXEnum.genmAction.actRightClick, FOXEnum.genmAction.actSuperClick,
                     FOXEnum.genmAction.actHoverMouse, FOXEnum.genmAction.actSendData
                    ' Mouse and keyboard kinds made on a page element or an HTML document are left
                    ' to other dispatchers by returning Nothing.
                    If Not IsWindowTarget(objAction) Then Return Nothing
                    If objTarget Is Nothing OrElse objTarget.Target_Browser Is Nothing Then Return NoExecutor(objAction, strError)
                    Return RunWindowInput(objAction, objTarget.Target_Browser.TargetHelper, strError)
            End Select
            Return Nothing
        End Function

#Region "Windows: mouse, keys, screenshots"
        ''' <summary>An action made on a window (not on a page, emulator or document).</summary>
        Private Shared Function IsWindowTarget(ByVal objAction As FTScriptProject.CAction) As Boolean
            ' Only these four technologies can count as a window. Any other technology gives False
            ' at once.
            Select Case objAction.TargetTechnology
                Case FOXEnum.genmTechnology.Windows, FOXEnum.genmTechnology.WindowsObject, FOXEnum.genmTechnology.Unknown, FOXEnum.genmTechnology.NoTarget
                    ' A recorded element tag or document URL means the action was made inside a
                    ' page, even with a window technology.
                    Return objAction.ElemTagName = "" AndAlso objAction.HTMLDocURL = ""
            End Select
            Return False
        End Function

        ''' <summary>
        ''' The window an action was made on (its top-level window, by caption, and by class when it
        ''' holds one) and the action's point on the screen: the window's corner plus the action's
        ''' mouse offset. An action that names no window holds a point of the screen.
        ''' </summary>
        Private Function FindTargetWindow(ByVal objAction As FTScriptProject.CAction, ByRef hwndTarget As IntPtr, ByRef pntScreen As Point, ByRef strError As String) As Boolean
            ' The found-window array is read from index 1, so index 0 is never used as a match.
            Dim aryFound() As IntPtr = Nothing
            Dim rectWindow As FTWin32.modAPI_Windows.RECT
            Dim strCaption As String = Translate(objAction.RootCaption)

            hwndTarget = IntPtr.Zero
            ' The mouse offset is kept as is when no window is named. It then stands for a screen
            ' point.
            pntScreen = New Point(CInt(objAction.MouseX), CInt(objAction.MouseY))
            ' With neither caption nor class there is nothing to search for, so the result is a
            ' success with a zero handle.
            If strCaption = "" AndAlso objAction.RootClassName = "" Then Return True

            ' A search by caption alone matches the start of every class name.
            mobjSession.Target.Target_Browser.TargetHelper.MyFindWindowEx(IntPtr.Zero, objAction.RootClassName, strCaption, aryFound, objAction.RootClassName = "", False, -1)
            ' The search fails when nothing matches or when the first match's screen rectangle
            ' cannot be read. Both give the same not-found error.
            If aryFound Is Nothing OrElse UBound(aryFound) < 1 OrElse Not mobjSession.FTWin32Helper.GetWindowScreenRect(aryFound(1), rectWindow) Then
                strError = "The window '" & strCaption & "' was not found."
                Return False
            End If
            hwndTarget = aryFound(1)
            ' For example, an offset of (10, 20) on a window whose corner is at (100, 50) gives
            ' the screen point (110, 70).
            pntScreen.Offset(rectWindow.Left, rectWindow.Top)
            Return True
        End Function

        ''' <summary>Clicks, hovers or types on a window through the target helper (CTarget's mouse and keyboard input).</summary>
        Private Function RunWindowInput(ByVal objAction As FTScriptProject.CAction, ByVal objHelper As FTWin32.CTarget_Helper, ByRef strError As String) As Boolean
            Dim hwndTarget As IntPtr
            Dim pntScreen As Point
            ' A plain Click keeps these defaults: one left-button single click.
            Dim venmClickType As FOXEnum.genmClickType = FOXEnum.genmClickType.SingleClick
            Dim venmButton As FOXEnum.genmMouseButton = FOXEnum.genmMouseButton.LeftButton

            ' A named window that cannot be found stops the action before any input is sent.
            If Not FindTargetWindow(objAction, hwndTarget, pntScreen, strError) Then Return False

            Select Case objAction.ActionType
                Case FOXEnum.genmAction.actDoubleClick : venmClickType = FOXEnum.genmClickType.enmMouseDoubleClick
                Case FOXEnum.genmAction.actRightClick : venmClickType = FOXEnum.genmClickType.enmMouseRightClick
                Case FOXEnum.genmAction.actHoverMouse : venmClickType = FOXEnum.genmClickType.enmMouseHover
                Case FOXEnum.genmAction.actSuperClick
                    ' Super Click keeps the single-click type and takes only its button from
                    ' MOUSEBUTTON, with the left button when the setting is absent.
                    venmButton = CType(PropNumber(objAction, "MOUSEBUTTON", FOXEnum.genmMouseButton.LeftButton), FOXEnum.genmMouseButton)
                Case FOXEnum.genmAction.actSendData
                    ' Send Data returns here and never reaches the mouse action below.
                    Return SendDataToWindow(objAction, objHelper, hwndTarget, pntScreen)
            End Select
            ' The repeat count, repeat speed and click speed come from the action as amounts, so
            ' they may hold tokens. They fall back to 1, 0 and 0.
            objHelper.Execute_MouseAction(hwndTarget, pntScreen.X, pntScreen.Y, venmClickType, FOXEnum.genmBringTopMostBehavior.enmBringTargetAppTopMostBeforeAction, 400, 0,
                                          venmButton, PropAmount(objAction, "CLICKCOUNT", 1), PropAmount(objAction, "CLICKREPEATSPEED", 0), PropAmount(objAction, "CLICKSPEED", 0),
                                          FOXEnum.genmTechnology.Windows)
            Return True
        End Function

        ''' <summary>Types the action's data into the window: a click on its point first when the action asks, else the window comes to the front.</summary>
        Private Function SendDataToWindow(ByVal objAction As FTScriptProject.CAction, ByVal objHelper As FTWin32.CTarget_Helper, ByVal hwndTarget As IntPtr, ByVal pntScreen As Point) As Boolean
            Dim strText As String = PropText(objAction, "DATA")
            ' The keyboard speed and the slowest override are passed alike to the send behaviour,
            ' the text and the closing tab.
            Dim venmKeyboard As FOXEnum.genmSendKeyboard = CType(PropNumber(objAction, "KEYBOARD", FOXEnum.genmSendKeyboard.Medium), FOXEnum.genmSendKeyboard)
            Dim blnSlowest As Boolean = PropNumber(objAction, "KEYBOARDOVERRIDE", 0) = FOXEnum.genmSendKeyboardOverride.Slowest

            ' Decryption comes before Translate, so tokens are replaced in the plain text and not
            ' in its cipher.
            If PropFlag(objAction, "ENCRYPTED") Then strText = mobjSession.Core.Encryption.Decrypt(strText)
            ' The text is trimmed and its case adjusted only after translation, so the text a
            ' token produces is formatted too.
            strText = mobjSession.FTWin32Helper.FormatText(Translate(strText), CType(PropNumber(objAction, "TRIM", 0), FOXEnum.genmTrim),
                                                           CType(PropNumber(objAction, "CAPITALIZE", 0), FOXEnum.genmCaseAdjustment))
            ' A click on the recorded point also brings the application to the front. Without it
            ' the window is only raised, and only when one was found.
            If PropFlag(objAction, "CLICK_TARGET_BEFORE_SEND") Then
                objHelper.Execute_MouseAction(hwndTarget, pntScreen.X, pntScreen.Y, FOXEnum.genmClickType.SingleClick, FOXEnum.genmBringTopMostBehavior.enmBringTargetAppTopMostBeforeAction)
            ElseIf hwndTarget <> IntPtr.Zero Then
                mobjSession.FTWin32Helper.SetForegroundWindow(hwndTarget)
            End If
            ' The send behaviour runs before the characters are typed.
            objHelper.Execute_SendData_Behavior(CType(PropNumber(objAction, "BEHAVIOR", FOXEnum.genmSendBehavior.None), FOXEnum.genmSendBehavior), venmKeyboard, blnSlowest)
            objHelper.SendKeyboardChars(strText, venmKeyboard, blnSlowest)
            ' The tab is sent as its own key sequence after the text, at the same speed.
            If PropFlag(objAction, "TAB_OUT_AFTER_SEND") Then objHelper.SendKeyboardChars("[^TAB]", venmKeyboard, blnSlowest)
            Return True
        End Function

        ''' <summary>
        ''' A screenshot of a page's element (the browser target's own), of a window, or of the whole
        ''' screen when the action names no window; saved to its file or opened in the image viewer.
        ''' </summary>
        Private Function Screenshot(ByVal objAction As FTScriptProject.CAction, ByVal objTarget As FTTarget.CTarget, ByRef strError As String) As Boolean
            Dim strPath As String = Translate(PropText(objAction, "DESTINATIONFILE"))
            Dim venmFormat As FOXEnum.genmScreenshotFileFormat = CType(PropNumber(objAction, "FILEFORMAT", FOXEnum.genmScreenshotFileFormat.PNG), FOXEnum.genmScreenshotFileFormat)
            Dim intScale As Integer = PropAmount(objAction, "RESIZESCALE", 100)
            Dim blnNotes As Boolean = PropFlag(objAction, "ADDIMAGENOTES")
            Dim strNotes As String = Translate(PropText(objAction, "IMAGENOTES"))
            Dim blnMark As Boolean = PropFlag(objAction, "ADDWATERMARK")
            Dim strMark As String = Translate(PropText(objAction, "WATERMARKTEXT"))
            Dim venmMarkColor As FOXEnum.genmScreenshotWatermarkFontColor = CType(PropNumber(objAction, "WATERMARKFONTCOLOR", 0), FOXEnum.genmScreenshotWatermarkFontColor)
            Dim strMarkFont As String = If(PropText(objAction, "WATERMARKFONTNAME") = "", "Verdana", PropText(objAction, "WATERMARKFONTNAME"))
            Dim intMarkSize As Integer = PropAmount(objAction, "WATERMARKFONTSIZE", 26)
            Dim intMarkVisibility As Integer = PropAmount(objAction, "WATERMARKVISIBILITY", 18)
            Dim intMarkRotation As Integer = PropAmount(objAction, "WATERMARKROTATION", -7)
            Dim blnGray As Boolean = PropFlag(objAction, "CONVERTTOGRAYSCALE")
            Dim intDelay As Integer = PropAmount(objAction, "DELAYVALUE", 0)
            ' The image viewer is the default destination. Any other IMAGETARGET value saves to
            ' the file instead.
            Dim blnViewer As Boolean = PropNumber(objAction, "IMAGETARGET", FOXEnum.genmScreenShotImageTarget.ImageViewer) = FOXEnum.genmScreenShotImageTarget.ImageViewer
            Dim hwndTarget As IntPtr
            Dim pntScreen As Point
            ' The whole primary screen is the default area. It is kept when the action names no
            ' window.
            Dim rectShot As Rectangle = Screen.PrimaryScreen.Bounds
            Dim rectWindow As FTWin32.modAPI_Windows.RECT
            Dim blnDone As Boolean

            ' A delay in seconds is turned into milliseconds. For example, a DELAYVALUE of 3 with
            ' seconds becomes 3000.
            If PropNumber(objAction, "DELAYUNIT", FOXEnum.genmScreenshotDelayUnit.Milliseconds) = FOXEnum.genmScreenshotDelayUnit.Seconds Then intDelay *= 1000

            ' An element tag or the Browser technology sends the shot to the browser target with
            ' the same settings. The window and screen path below is then skipped.
            If objAction.ElemTagName <> "" OrElse objAction.TargetTechnology = FOXEnum.genmTechnology.Browser Then
                If objTarget.Target_Browser Is Nothing Then Return NoExecutor(objAction, strError)
                Return objTarget.Target_Browser.Execute_Screenshot(objAction, venmFormat, strPath, intScale, blnNotes, strNotes, blnMark, strMark, venmMarkColor,
                                                                   strMarkFont, intMarkSize, intMarkVisibility, intMarkRotation, blnGray, intDelay)
            End If

            ' A named window that is not found ends the action with FindTargetWindow's error. Only
            ' the window handle is used from its result.
            If Not FindTargetWindow(objAction, hwndTarget, pntScreen, strError) Then Return False
            If hwndTarget <> IntPtr.Zero AndAlso mobjSession.FTWin32Helper.GetWindowScreenRect(hwndTarget, rectWindow) Then
                ' The window's edges become the area. For example, left 100, top 50, right 900 and
                ' bottom 650 give an 800 by 600 shot at (100, 50).
                rectShot = Rectangle.FromLTRB(rectWindow.Left, rectWindow.Top, rectWindow.Right, rectWindow.Bottom)
            End If
            If blnViewer Then
                blnDone = objTarget.Target_Images.OpenBrowserScreenShotInImageVeiwer(rectShot.X, rectShot.Y, rectShot.Width, rectShot.Height, strPath, venmFormat, blnNotes, strNotes, intScale,
                                                                                    blnMark, strMark, venmMarkColor, strMarkFont, intMarkSize, intMarkVisibility, intMarkRotation, blnGray, intDelay)
            Else
                blnDone = mobjSession.FTWin32Helper.SaveScreenshot(rectShot.X, rectShot.Y, rectShot.Width, rectShot.Height, strPath, venmFormat, blnNotes, strNotes, intScale,
                                                                  blnMark, strMark, venmMarkColor, strMarkFont, intMarkSize, intMarkVisibility, intMarkRotation, blnGray, intDelay)
            End If
            ' Failure is reported as False from either the viewer or the saver. The error names
            ' the destination path, which may be empty.
            If Not blnDone Then strError = "The screenshot could not be taken or saved to '" & strPath & "'."
            Return blnDone
        End Function
#End Region

#Region "Images"
        ''' <summary>
        ''' Runs an image action through the image target: on the open image, or on an image file
        ''' (TARGETIMAGETYPE) that is saved to SAVETOFILEPATH, or over itself when that is empty.
        ''' </summary>
        Private Function RunImageAction(ByVal objAction As FTScriptProject.CAction, ByVal objImages As QuaneRio.CTarget_Images, ByRef strError As String) As Boolean
            ' The open image is the default subject, so strSource stays empty unless an image file
            ' is chosen.
            Dim venmTarget As FOXEnum.genmTargetImageType = FOXEnum.genmTargetImageType.OpenImage
            Dim venmSpeed As FOXEnum.genmImagePreviewSpeed = CType(PropNumber(objAction, "IMAGEPREVIEWSPEED", FOXEnum.genmImagePreviewSpeed.None), FOXEnum.genmImagePreviewSpeed)
            Dim strSource As String = String.Empty
            ' The same save path and RGB colour are read for every kind. Only some of the methods
            ' below use them.
            Dim strSaveTo As String = Translate(PropText(objAction, "SAVETOFILEPATH"))
            Dim intRed As Integer = PropAmount(objAction, "RGBRED", 0)
            Dim intGreen As Integer = PropAmount(objAction, "RGBGREEN", 0)
            Dim intBlue As Integer = PropAmount(objAction, "RGBBLUE", 0)

            ' Any TARGETIMAGETYPE value other than ImageFile keeps the open image as the subject.
            If PropNumber(objAction, "TARGETIMAGETYPE", FOXEnum.genmTargetImageType.OpenImage) = FOXEnum.genmTargetImageType.ImageFile Then
                venmTarget = FOXEnum.genmTargetImageType.ImageFile
                strSource = Translate(PropText(objAction, "TARGETIMAGEFILEPATH"))
            End If

            With objImages
                Select Case objAction.ActionType
                    Case FOXEnum.genmAction.actOpenImage
                        Return .OpenImage(Translate(PropText(objAction, "IMAGEFILEPATH")), 0, strError)
                    Case FOXEnum.genmAction.actSaveImage
                        ' Save Image always saves the open image, whatever TARGETIMAGETYPE holds.
                        Return .SaveImage(FOXEnum.genmTargetImageType.OpenImage, "", strSaveTo, strError)
                    Case FOXEnum.genmAction.actCloseImage
                        Return .CloseImage(False, PropFlag(objAction, "SAVEIMAGEBEFORECLOSING"), strError)
                    Case FOXEnum.genmAction.actBorderImage
                        Return .BorderImage(venmTarget, venmSpeed, PropAmount(objAction, "BORDERSIZE", 0), intRed, intGreen, intBlue, 0, strSource, strSaveTo, strError)
                    Case FOXEnum.genmAction.actCropImage
                        ' A number for all sides stands for each side's own.
                        Dim strAll As String = PropText(objAction, "CROPPIXELSFROMALLSIDES")
                        ' The sides are read in the order right, left, top, bottom, which is the
                        ' order CropImage takes them. For example, an all-sides value of 5 gives
                        ' {5, 5, 5, 5}. With it empty and only RIGHT set to 3, the result is {3,
                        ' 0, 0, 0}.
                        Dim intSides() As Integer = (From strSide In {"RIGHT", "LEFT", "TOP", "BOTTOM"}
                                                     Select PropAmount(objAction, If(strAll <> "", "CROPPIXELSFROMALLSIDES", "CROPPIXELSFROM" & strSide), 0)).ToArray()
                        Return .CropImage(venmTarget, venmSpeed, intSides(0), intSides(1), intSides(2), intSides(3), 0, strSource, strSaveTo, strError)
                    Case FOXEnum.genmAction.actFlipImage
                        Return .FlipImage(venmTarget, venmSpeed, CType(PropNumber(objAction, "FLIPIMAGETYPE", 0), FOXEnum.genmFlipImageType), 0, strSource, strSaveTo, strError)
                    Case FOXEnum.genmAction.actGrayscaleImage
                        Return .GrayscaleImage(venmTarget, venmSpeed, 0, strSource, strSaveTo, strError)
                    Case FOXEnum.genmAction.actJoinImages
                        Return .JoinImages(venmTarget, venmSpeed, CType(PropNumber(objAction, "JOINIMAGETYPE", 0), FOXEnum.genmJoinImagesType), PropAmount(objAction, "SPACESIZE", 0),
                                           intRed, intGreen, intBlue, 0, Translate(PropText(objAction, "IMAGETOJOIN")), strSource, strSaveTo, strError)
                    Case FOXEnum.genmAction.actLabelImage
                        Return .LabelImage(venmTarget, venmSpeed, 0, Translate(PropText(objAction, "LABELTEXT")), strSource, strSaveTo, strError)
                    Case FOXEnum.genmAction.actPadImage
                        Return .PadImage(venmTarget, venmSpeed, CType(PropNumber(objAction, "PADIMAGETYPE", 0), FOXEnum.genmPadImageType), intRed, intGreen, intBlue,
                                         PropAmount(objAction, "PADRIGHT", 0), PropAmount(objAction, "PADLEFT", 0), PropAmount(objAction, "PADTOP", 0),
                                         PropAmount(objAction, "PADBOTTOM", 0), 0, strSource, strSaveTo, strError)
                    Case FOXEnum.genmAction.actResizeImage
                        Return .ResizeImage(venmTarget, venmSpeed, CType(PropNumber(objAction, "RESIZEIMAGETYPE", 0), FOXEnum.genmResizeImageType), intRed, intGreen, intBlue,
                                            PropAmount(objAction, "RESIZEIMAGEWIDTH", 0), PropAmount(objAction, "RESIZEIMAGEHEIGHT", 0), 0, strSource, strSaveTo, strError)
                    Case FOXEnum.genmAction.actRotateImage
                        Return .RotateImage(venmTarget, venmSpeed, CType(PropNumber(objAction, "ROTATEIMAGETYPE", 0), FOXEnum.genmRotateImageType), 0,
                                            PropAmount(objAction, "CUSTOMANGLE", 0), strSource, strSaveTo, strError)
                    ' Only Trim Image reaches this branch, since the dispatcher sends no other
                    ' image kinds.
                    Case Else
                        Return .TrimImage(venmTarget, venmSpeed, CType(PropNumber(objAction, "TRIMBASEDON", 0), FOXEnum.genmTrimImageBasedOnType),
                                          PropFlag(objAction, "TRIMAWAYTOP"), PropFlag(objAction, "TRIMAWAYBOTTOM"),
                                          PropFlag(objAction, "TRIMAWAYLEFT"), PropFlag(objAction, "TRIMAWAYRIGHT"), 0, strSource, strSaveTo, strError)
                End Select
            End With
        End Function

        ''' <summary>An amount the action holds, as a number or a text with tokens; the default when it holds none.</summary>
        Private Function PropAmount(ByVal objAction As FTScriptProject.CAction, ByVal strName As String, ByVal intDefault As Integer) As Integer
            ' Tokens are replaced first and blanks then trimmed, so a value such as " 40 " or a
            ' token that yields 40 both give 40.
            Dim strValue As String = Translate(PropText(objAction, strName)).Trim
            ' An empty or non-numeric text gives the default. A decimal is rounded by CInt, so
            ' 12.6 gives 13. A number outside the Integer range raises an overflow exception.
            Return If(IsNumeric(strValue), CInt(Val(strValue)), intDefault)
        End Function
#End Region

#Region "PDF"
        ''' <summary>Opens, closes, saves, prints or detects PDFs (the PDF target of the session, joined to the botflow's PDF connections).</summary>
        Private Function RunPdfAction(ByVal objAction As FTScriptProject.CAction, ByVal objPdfDocs As ZallaVel.CPdfDocs, ByRef strError As String) As Boolean
            ' The botflow's PDF connections are used by every branch, either to resynchronise them
            ' or to link documents to them.
            Dim objConnections As ZallaVel.CPdfConnections = mobjSession.Project.PdfConnections
            Dim objDoc As ZallaVel.CPdfDoc

            Select Case objAction.ActionType
                Case FOXEnum.genmAction.actDetectPdfs
                    ' Detect PDFs only resynchronises the connections' document references and
                    ' always reports True.
                    objConnections.SynchIPDDomDocRefs()
                    Return True

                Case FOXEnum.genmAction.actOpenPdf
                    ' The path is made absolute before it is opened. Its file name is then what
                    ' the loop below matches on.
                    Dim strPath As String = IO.Path.GetFullPath(Translate(PropText(objAction, "FILEPATH")))
                    Dim strLetter As String = Translate(PropText(objAction, "LETTERTOASSIGN"))
                    ' A viewer that fails to start ends the action with OpenPDF's error, before
                    ' any waiting.
                    If Not objPdfDocs.OpenPDF(strPath, CType(PropNumber(objAction, "PDFAPP", FOXEnum.genmPdfApp.AdobeAcrobat), FOXEnum.genmPdfApp), strError) Then Return False
                    ' The viewer opens its window a moment after it starts: the document is looked for until it is there.
                    Dim objClock As Stopwatch = Stopwatch.StartNew()
                    Do
                        objPdfDocs.RefreshPdfDocs()
                        ' Documents are matched by file name alone, without case or folder. The
                        ' first open document with that name is taken.
                        objDoc = objPdfDocs.OfType(Of ZallaVel.CPdfDoc)().FirstOrDefault(Function(d) String.Equals(d.GetFileName(True), IO.Path.GetFileName(strPath), StringComparison.OrdinalIgnoreCase))
                        ' The loop ends as soon as the document is found or once the wait has
                        ' passed mintDOCUMENT_WAIT_MS. The last look comes just after the limit.
                        If objDoc IsNot Nothing OrElse objClock.ElapsedMilliseconds > mintDOCUMENT_WAIT_MS Then Exit Do
                        ' Each look is 200 ms apart, with PumpFor running between them.
                        Call PumpFor(200)
                    Loop
                    If objDoc Is Nothing Then
                        strError = "The PDF '" & strPath & "' did not open."
                        Return False
                    End If
                    ' The letter to assign becomes the connection of the document's name, linked to it.
                    If strLetter <> "" AndAlso Not objConnections.AddPdfConnection(strLetter, objDoc.GetFileName(False), "") Then
                        strError = "'" & strLetter & "' is not a PDF connection letter."
                        Return False
                    End If
                    ' The document's live reference is stored with the connections after the
                    ' connection is added, and also when no letter was given.
                    objConnections.StoreIPDDomDocRefWithConnection(objDoc.LiveIPDDomDoc)
                    Return True
            End Select

            ' Close, Save and Print all work on the document the action's connection points to.
            ' Without one they fail with its error.
            objDoc = PdfDocOfConnection(objAction, strError)
            If objDoc Is Nothing Then Return False
            Select Case objAction.ActionType
                Case FOXEnum.genmAction.actClosePdf
                    If Not objDoc.ClosePdf(PropFlag(objAction, "SAVECHANGES"), PropFlag(objAction, "SAVEAS"),
                                           Translate(PropText(objAction, "NEWFILEPATH")), PropFlag(objAction, "OVERWRITE"), strError) Then Return False
                    ' The document leaves the PDF target's list only after ClosePdf succeeds. A
                    ' failed close keeps it listed.
                    objPdfDocs.RemovePdfDocByObject(objDoc.LiveIPDDomDoc)
                    Return True
                Case FOXEnum.genmAction.actSavePdf
                    Return objDoc.SavePdf(PropFlag(objAction, "SAVEAS"), Translate(PropText(objAction, "NEWFILEPATH")), PropFlag(objAction, "OVERWRITE"), strError)
                Case Else
                    ' The print result is returned as is, and strError is not filled when it is
                    ' False.
                    Return objDoc.PrintPDF(PropAmount(objAction, "PRINTCOPIES", 1))
            End Select
        End Function

        ''' <summary>The open PDF of the action's connection (PDF_LETTER, or LETTERTOASSIGN of the actions that name one).</summary>
        Private Function PdfDocOfConnection(ByVal objAction As FTScriptProject.CAction, ByRef strError As String) As ZallaVel.CPdfDoc
            ' PDF_LETTER wins whenever it exists, even when it is empty. LETTERTOASSIGN is read
            ' only for actions without it.
            Dim strLetter As String = Translate(PropText(objAction, If(objAction.ExtProp.PropertyExists("PDF_LETTER"), "PDF_LETTER", "LETTERTOASSIGN")))
            Dim objConnection As ZallaVel.CPdfConnection = mobjSession.Project.PdfConnections.GetConnectionFromLetter(strLetter)
            ' A connection without a live document is synchronised once, and then checked again.
            If objConnection IsNot Nothing AndAlso objConnection.LiveIPDDomDoc Is Nothing Then mobjSession.Project.PdfConnections.SynchIPDDomDocRefs()
            If objConnection IsNot Nothing AndAlso objConnection.LiveIPDDomDoc IsNot Nothing Then
                For Each objDoc As ZallaVel.CPdfDoc In mobjSession.Target.Target_PDF
                    ' The document must be the same live object as the connection's, not one with
                    ' an equal name.
                    If objDoc.LiveIPDDomDoc Is objConnection.LiveIPDDomDoc Then Return objDoc
                Next
            End If
            ' This one error covers an unknown letter, a connection with no live document, and a
            ' live document missing from the PDF target.
            strError = "No open PDF is linked to the PDF connection '" & strLetter & "'."
            Return Nothing
        End Function

        ''' <summary>
        ''' Copies a text of the PDF node the action was made on into its destination variable. The
        ''' node is found again from the document down: the sibling number of each ancestor below the
        ''' document (PDF_PARENTNODE&lt;n&gt;_SIBLINGNUMBER, n = 1 the parent), then the node's own.
        ''' </summary>
        Private Function CopyPdfNode(ByVal objAction As FTScriptProject.CAction, ByRef strError As String) As Boolean
            ' The document is found through the action's PDF_LETTER, which the dispatcher ensures
            ' exists for Copy Data.
            Dim objDoc As ZallaVel.CPdfDoc = PdfDocOfConnection(objAction, strError)
            Dim objNode As New ZallaVel.CPdfNode
            Dim objDomNode As AcrobatAccessLib.IPDDomNode = Nothing
            Dim strValue As String
            If objDoc Is Nothing Then Return False

            Try
                ' The walk starts at the highest stored ancestor and ends at level 0, the node
                ' itself. With an ancestor count of 0 the loop does not run, the node stays
                ' Nothing, and the action fails.
                For intLevel As Integer = PropNumber(objAction, "PDF_TARGETNODE_ANCESTORCOUNT", 0) - 1 To 0 Step -1
                    Dim intSibling As Integer = PropNumber(objAction, If(intLevel = 0, "PDF_TARGETNODE_SIBLINGNUMBER", "PDF_PARENTNODE" & CStr(intLevel) & "_SIBLINGNUMBER"), 0)
                    ' Sibling numbers count from 1. For example, a count of 3 with PARENTNODE2 =
                    ' 1, PARENTNODE1 = 4 and TARGETNODE = 2 gives
                    ' doc.GetChild(0).GetChild(3).GetChild(1).
                    objDomNode = If(objDomNode Is Nothing, objDoc.LiveIPDDomDoc.GetChild(intSibling - 1), objDomNode.GetChild(intSibling - 1))
                Next
            Catch ex As Exception
                ' Any exception while walking, such as a child that no longer exists, is treated
                ' the same as a node not found.
                objDomNode = Nothing
            End Try
            If objDomNode Is Nothing Then
                strError = "The PDF target was not found in '" & objDoc.GetFileName(True) & "'."
                Return False
            End If

            ' The wrapper is given the found node so that its caption and text content can be read
            ' through it.
            objNode.LiveIPDDomNode = objDomNode
            ' The choice ignores case. Any value other than the three named ones, including an
            ' empty one, copies the node's text content.
            Select Case PropText(objAction, "ITEMTOCOPY").ToUpper
                Case "VALUE" : strValue = objDomNode.GetValue()
                Case "CAPTION" : strValue = objNode.MyGetCaption()
                Case "TOTAL_CHILD_COUNT" : strValue = CStr(objDomNode.GetChildCount())
                Case Else : strValue = objNode.MyGetTextContent()
            End Select
            ' Trim and capitalisation settings are applied to whichever item was copied, including
            ' the child count's digits.
            strValue = mobjSession.FTWin32Helper.FormatText(strValue, CType(PropNumber(objAction, "TRIM", 0), FOXEnum.genmTrim), CType(PropNumber(objAction, "CAPITALIZE", 0), FOXEnum.genmCaseAdjustment))
            ' The destination name is passed untranslated, and the action reports True once the
            ' value is handed to StoreIn.
            Call StoreIn(PropText(objAction, "DESTINATION"), strValue)
            Return True
        End Function
#End Region

    End Class

End Namespace
