Option Strict Off
Option Explicit On

Imports System.Drawing
Imports GalvoTra
Imports FenreBex
Imports VB = Microsoft.VisualBasic

Namespace FTWin32
Partial Public Class CWin32Helper

#Region " Methods that support public members (Alphabetically ordered.) "

    ''' <summary>
    ''' Any exception is traced and swallowed, so False can mean the directory is missing or that it
    ''' could not be checked. Directory.Exists itself returns False for an empty or malformed path.
    ''' </summary>
    Public Function DirectoryExists(ByVal strDirectory As String) As Boolean

        Try
            If System.IO.Directory.Exists(strDirectory) Then
                DirectoryExists = True
            Else
                DirectoryExists = False
            End If
        Catch ex As Exception
            'Failed to check the directory for some reason.
            'Don't fail.
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(
                        System.Reflection.MethodInfo.GetCurrentMethod,
                        "Error = '" & ex.ToString & "'")
                End If
            End If
        End Try

    End Function
    ''' <summary>
    ''' Produces a new bitmap with the screenshot at the top and a white band below it. strLabel is
    ''' wrapped to the image width in black in that band. The bottom is then trimmed so that 7 rows
    ''' without pure black remain under the text.
    ''' </summary>
    Public Function DrawLabel(ByRef objBitmap As System.Drawing.Bitmap,
                              ByVal strLabel As String,
                              Optional ByRef strReturnErr As String = "",
                              Optional ByVal intFontSize As Integer = 8,
                              Optional ByVal strFontName As String = "Verdana",
                              Optional ByVal blnIsBold As Boolean = False,
                              Optional ByVal blnIsItalic As Boolean = False,
                              Optional ByVal blnUnderline As Boolean = False,
                              Optional ByVal blnIsStrikeOut As Boolean = False) As Boolean

        '--------------------------------------------------------------------------------
        'Purpose:   Draws the specified label on the provided bitmap.
        '
        'Inputs:    objBitmap().........................The bitmap to draw on.
        '           strLabel............................The label to be drawn.
        '
        'Outputs:   objBitmap().........................The updated bitmap.
        '           strReturnErr........................The error description if something
        '                                               goes wrong.
        '
        'Return:    True/False..........................Success or failure.
        '--------------------------------------------------------------------------------
        Dim intHeightAdjustment As Integer
        Dim blnFinished As Boolean
        Dim blnFitOnImage As Boolean
        Dim intWhiteSpaceThickness As Integer
        Dim intTextColor As Integer
        Dim pnGreenPen As New Pen(Color.Green)
        Dim recTrg As Rectangle = New Rectangle
        Dim recSrc As Rectangle = New Rectangle
        Dim bmpNew As Bitmap = Nothing
        Dim intX As Integer
        Dim intY As Integer
        Dim stFormat As New StringFormat
        Dim intTextLen As Integer
        Dim bmpText As Bitmap
        Dim bmpPic As Bitmap
        Dim sngNewWidth As Double = 0
        Dim sngNewHeight As Double = 0
        Dim intCharsFitted As Integer
        Dim intLinesFilled As Integer
        Dim lngLabelTextHeight As Integer = 0
        Dim sizLabelTextHeight As SizeF = New SizeF
        Dim sizFullLabelHeight As SizeF = New SizeF

        ' The 8 px buffer is the side inset, the top inset of the text box, and the bottom margin
        ' the scan aims for.
        Const intWHITESPACEBUFFER As Integer = 8
        ' intMINHEIGHT is applied to the width. Screenshots narrower than 100 px get a 100 px wide
        ' label bitmap and an 84 px wrap width (100 - 2 * 8).
        Const intMINHEIGHT As Integer = 100

        On Error GoTo ErrorHandler

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod, 0)
            End If
        End If

        DrawLabel = False
        blnFinished = False
        blnFitOnImage = False

        pnGreenPen.Width = 1
        ' Trimming happens before the length is taken, so intTextLen matches the string that is
        ' measured and drawn.
        strLabel = VB.Trim(strLabel)

        intTextLen = VB.Len(strLabel)

        stFormat.Alignment = StringAlignment.Near
        stFormat.LineAlignment = StringAlignment.Near

        Dim fontAttributes As FontStyle
        fontAttributes = FontStyle.Regular
        If blnIsBold Then
            fontAttributes = fontAttributes Or FontStyle.Bold
        End If
        If blnIsItalic Then
            fontAttributes = fontAttributes Or FontStyle.Italic
        End If
        If blnIsStrikeOut Then
            fontAttributes = fontAttributes Or FontStyle.Strikeout
        End If
        If blnUnderline Then
            fontAttributes = fontAttributes Or FontStyle.Underline
        End If
        Dim fntArial As New Font(strFontName, intFontSize, fontAttributes)

        'Use the screenshot image width for determining the width of the text box area.
        If Not (objBitmap.Width < 100) Then
            'The image is already at least 100 pixels wide, so use it's width minus a 8 pixel indent on each side.
            sngNewWidth = objBitmap.Width - (intWHITESPACEBUFFER * 2)
            ' bmpText only serves as a measuring surface and a source of sizes. Its width becomes
            ' the output width, and its height marks where the screenshot ends and the label band
            ' begins.
            bmpText = New Bitmap(objBitmap.Width, objBitmap.Height, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
        Else
            'The image is less than 100 pixels wide, so use 100 pixels minus a 8 pixel indent on each side.
            sngNewWidth = intMINHEIGHT - (intWHITESPACEBUFFER * 2)
            bmpText = New Bitmap(intMINHEIGHT, objBitmap.Height, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
        End If

        'Figure out how much vertical space the label will need.
        Using gfxText As Graphics = Graphics.FromImage(bmpText)
            'Gather the label text height.
            gfxText.Clear(Color.Black)

            ' Pixel units keep the measured sizes in the same units as the bitmap sizes they are
            ' added to.
            gfxText.PageUnit = GraphicsUnit.Pixel
            sizLabelTextHeight = gfxText.MeasureString(strLabel, fntArial)
            'Drop the decimal precision.
            lngLabelTextHeight = sizLabelTextHeight.Height

            'Now figure out how much vertical space the label text will take up if we allow it to wrap and fill as many lines as needed to fit the screenshot width.
            sizFullLabelHeight = gfxText.MeasureString(strLabel, fntArial, New SizeF(sngNewWidth, sngNewHeight), stFormat, intCharsFitted, intLinesFilled)

            'Determine if all of the text fits. If not increase the height and try again.
            Do While intCharsFitted < intTextLen
                ' This grows the layout height one pixel per pass until MeasureString reports
                ' every character fitted. An empty label gives an intTextLen of 0, so the loop
                ' never runs. sngNewHeight is overwritten below, so only sizFullLabelHeight from
                ' the last pass is used.
                sngNewHeight += 1
                sizFullLabelHeight = gfxText.MeasureString(strLabel, fntArial, New SizeF(sngNewWidth, sngNewHeight), stFormat, intCharsFitted, intLinesFilled)
            Loop


        End Using

        'Must add the lngLabelTextHeight to the sngNewHeight since the FT logo is printed up in upper right hand corner.
        sngNewHeight = CInt(Math.Floor(sizFullLabelHeight.Height) + bmpText.Height + lngLabelTextHeight + (intWHITESPACEBUFFER * 2))
        'sizNewLabelBitmapSize most be an exact integer to avoid cropping of the image and text.

        sngNewWidth = bmpText.Width

        ' The height is floor(wrapped text height) + screenshot height + one-line text height +
        ' 16. For example, a 400x300 screenshot with a wrapped height of 45.6 and a one-line
        ' height of 14 gives 45 + 300 + 14 + 16 = 375, and the width stays 400.
        bmpPic = New Bitmap(sngNewWidth, sngNewHeight, System.Drawing.Imaging.PixelFormat.Format24bppRgb)

        'This loop sucks, but it does work and it allows
        'the add dynamic descenders in vertical space
        'to qualify the image a little more if it needs
        'it. I could speed this up by figuring out c for
        'the maximum number of lines that can appear AND
        'not be cut off and then just draw the first x
        'lines.
        Do While blnFinished = False
            ' Each pass of the outer loop redraws the screenshot and the label from scratch onto
            ' bmpPic and then rescans it.
            Using gfxPic As Graphics = Graphics.FromImage(bmpPic)
                'Draw a white background.
                gfxPic.Clear(Color.White)
                gfxPic.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.Bicubic
                'Draw the bitmap onto our large one.
                gfxPic.DrawImage(objBitmap, 0, 0)

                'Draw in the label in black.
                gfxPic.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit
                gfxPic.TextContrast = 0
                gfxPic.SmoothingMode = Drawing2D.SmoothingMode.None

                'Draw the text on the label
                'Adjust inside left/top/bottom coordinates of the label text rectangle.
                'Give an 8 pixel inset on all sides so that the text
                'is vertically and horzontally centered.
                intY = bmpPic.Height - bmpText.Height
                ' The text box starts 8 px inside the band below the screenshot. With the 400x375
                ' example, intY is 75 and the rectangle is (8, 308, 384, 59).
                recTrg = New Rectangle(intWHITESPACEBUFFER, bmpText.Height + intWHITESPACEBUFFER, sngNewWidth - (intWHITESPACEBUFFER * 2), intY - (intWHITESPACEBUFFER * 2))

                gfxPic.DrawString(strLabel, fntArial, System.Drawing.Brushes.Black, recTrg, stFormat)
            End Using

            'Now start from the bottom corner and work up.
            'Make sure that something showed up black and the first 8
            'rows are white.
            intTextColor = Color.Black.ToArgb
            ' The count starts at 1. When the scan finds the lowest row holding a pure black
            ' pixel, the count equals one plus the number of rows beneath that row. For example,
            ' 20 rows beneath give a count of 21.
            intWhiteSpaceThickness = 1

            ' The scan stops at row bmpText.Height. In 0-based pixels that is the last row of the
            ' original screenshot, so a pure black pixel there is also taken as text.
            For intX = bmpPic.Height To bmpText.Height Step -1

                ' Only an exact match with opaque black counts as text. With AntiAliasGridFit and
                ' TextContrast 0 the glyph edges are grey, so only fully black glyph pixels are
                ' detected. Despite the names, intY walks columns and intX walks rows, both
                ' 1-based, hence the -1 in GetPixel.
                For intY = 1 To bmpText.Width
                    'Is this a text pixel? (Only black pixels count as text)
                    If bmpPic.GetPixel(intY - 1, intX - 1).ToArgb = intTextColor Then
                        'yes
                        blnFitOnImage = True
                        Exit For
                    End If
                Next intY

                ' blnFitOnImage is set False before the outer loop and again when the bitmap is
                ' enlarged; otherwise once a pass has found a black pixel it stays True on later passes.
                If Not blnFitOnImage Then
                    'No, increment the counter indicating that the last X row is white.
                    intWhiteSpaceThickness = intWhiteSpaceThickness + 1
                Else
                    'Has X whitespace already been counted?
                    If intWhiteSpaceThickness > intWHITESPACEBUFFER Then
                        'Yes, exit the outer loop.
                        blnFinished = True
                        'The white space was too large. Earlier versions of this code corrected the problem
                        'by adding blank pixels to the image beneath the text in round 1. This was causing problems
                        'if the text did not fit in the available bottom area of the bitmap. I decided the correction
                        'is to simply crop the FT logo off the top of the bitmap. The smaller the FT logo the more
                        'likely text will go down into the area formerly inhabited by the FT logo. Also note
                        'that if the image should render text descenders completely under the logo.
                        'I have adjusted for that above.
                        intWhiteSpaceThickness = intWhiteSpaceThickness - intWHITESPACEBUFFER
                    Else
                        ' A count of 2 to 7 leads to a negative crop amount, so recSrc below ends
                        ' up taller than bmpPic. For example, a count of 5 gives -3, and the
                        ' result is 3 rows taller.
                        If intWhiteSpaceThickness < intWHITESPACEBUFFER Then
                            'The top white space buffer was too NARROW. This should no longer happen since the FT logo has been fixed
                            'to be pixel accurate. However, if someone upgrades Acrobat to a centered logo with whitespace buffer, the
                            'narrowness could column appear.
                            'No, if this is the first time the white space is too narrow add it to the bottom of the bitmap.
                            If intWhiteSpaceThickness = 1 Then
                                'Yes, add in enough to capture the white space that is missing from the top of the page.
                                intHeightAdjustment = intWHITESPACEBUFFER - intWhiteSpaceThickness
                                sngNewHeight = sngNewHeight + intHeightAdjustment
                                ' The new bmpPic replaces the old one, so the next pass draws onto
                                ' a blank bitmap of sngNewHeight rows.
                                bmpPic.Dispose()
                                bmpPic = New Bitmap(sngNewWidth, sngNewHeight, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
                                blnFitOnImage = False
                            Else
                                blnFinished = True
                                'No more adding whitespace. Just crop it.
                                intWhiteSpaceThickness = intWhiteSpaceThickness - intWHITESPACEBUFFER
                            End If
                        Else
                            'No, whitespace is precisely 8 pixels so we are quite finished!
                            blnFinished = True
                            ' A count of exactly 8 means 7 rows without pure black below the text,
                            ' which is the target, so nothing is cropped.
                            intWhiteSpaceThickness = 0
                        End If
                    End If
                    'Exit the outer loop.
                    Exit For
                End If
            Next intX

            ' If no pure black pixel is found in any scanned row, the loop ends. DrawLabel then
            ' returns False with strReturnErr set.
            If Not blnFitOnImage Then
                'No text showed up on the image, so there is nothing more to adjust.
                Exit Do
            End If
        Loop

        ' Cropping intWhiteSpaceThickness rows off the bottom leaves 7 rows with no pure black
        ' below the lowest text row. For example, a count of 21 crops 21 - 8 = 13 of the 20 rows,
        ' leaving 7. A count of exactly 8 already has 7 such rows and crops none.
        If blnFitOnImage Then
            'Create the new imaged rectangle.
            recSrc = New Rectangle(0, 0, bmpPic.Width, bmpPic.Height - intWhiteSpaceThickness)
            ' New Bitmap(width, height) creates a 32bpp ARGB image, so the returned bitmap has a
            ' different pixel format from the 24bpp working bitmaps.
            bmpNew = New Bitmap(recSrc.Width, recSrc.Height)

            Using g As Graphics = Graphics.FromImage(bmpNew)
                ' The destination and source rectangles are the same size, so this is a 1:1 copy
                ' of the kept rows with no scaling.
                g.DrawImage(bmpPic,
                    New Rectangle(0, 0, bmpPic.Width, recSrc.Height),
                    recSrc,
                    GraphicsUnit.Pixel)
                ' The caller's reference now points at the new image. The old bitmap is not
                ' disposed here.
                objBitmap = bmpNew
            End Using

        Else
            ''fall thru will deal with failure...
            strReturnErr = "Failed to fit text onto image."
            GoTo Cleanup
        End If

        DrawLabel = True

        ' Do clean-up here
Cleanup:
        On Error Resume Next
        recTrg = Nothing
        recSrc = Nothing
        bmpNew = Nothing
        If Not bmpPic Is Nothing Then bmpPic.Dispose()
        bmpPic = Nothing
        If Not bmpText Is Nothing Then bmpText.Dispose()
        bmpText = Nothing
        sizFullLabelHeight = Nothing
        sizLabelTextHeight = Nothing
        If Not fntArial Is Nothing Then fntArial.Dispose()
        If Not pnGreenPen Is Nothing Then pnGreenPen.Dispose()
        If Not stFormat Is Nothing Then stFormat.Dispose()
        stFormat = Nothing

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod, 0)
            End If
        End If

        Exit Function

        ' Error handler section
ErrorHandler:
        Dim lngErr As Integer
        Dim strErr As String

        lngErr = Err.Number
        strErr = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErr, strErr)
            End If
        End If

        ' Errors are traced and execution continues with the next statement, so an error alone
        ' does not make DrawLabel return False. strReturnErr is set only when no text pixel is
        ' found.
        Resume Next
    End Function
    ''' <summary>
    ''' An ampersand is kept only when the next character is a space or when it is the last
    ''' character, and a doubled ampersand gives one; every other ampersand is dropped.
    ''' Examples: "&amp;File" gives "File", "A &amp; B"
    ''' gives "A &amp; B", "Tom &amp;&amp; Jerry" gives "Tom &amp; Jerry", and "Save&amp;" gives
    ''' "Save&amp;". Empty or Nothing input returns "".
    ''' </summary>
    Public Function DropAcceleratorAmpersands(ByVal strStringToClean As String) As String

        '--------------------------------------------------------------------------------
        'Purpose:   Drops any accelerator ampersands from a string.
        '
        'Inputs:    strStringToClean....................The string to be cleaned.
        '
        'Outputs:   None (except the return value).
        '
        'Return:    DropAcceleratorAmpersands...........The cleaned string returned to the
        '                                               caller.
        '
        'Calls:     None.
        '--------------------------------------------------------------------------------
        Dim lngStringIndex As Integer        'Used to contain the index of the current character being examined.
        Dim strCharToDrop As String        'Contains the character we're examining for possible deletion.
        Dim strCleanedString As String        'Build string for this function since paramters can't be used as results (unless ByRef).
        Dim lngErr As Integer                'Hold the error number if an error occurs.
        Dim strErr As String                 'Hold the error string if an error occurs.

        On Error GoTo ErrorHandler

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod, 0)
            End If
        End If

        'Initialize variables.
        strCharToDrop = ""
        strCleanedString = ""

        'Go through this string one character at a time.
        For lngStringIndex = 1 To VB.Len(strStringToClean)

            'Break out the peak at the current character.
            strCharToDrop = VB.Mid(strStringToClean, lngStringIndex, 1)

            'Scan a little ahead. Are we at the end of the string now?
            If lngStringIndex <> VB.Len(strStringToClean) Then
                'No, are we looking at an ampersand and is the next character is also NOT an ampersand (which is literal)?
                If strCharToDrop = "&" And Mid(strStringToClean, lngStringIndex + 1, 1) <> "&" Then
                    'Yes, can we handle the current situation?
                    Select Case lngStringIndex
                        ' The three cases apply the same keep-if-followed-by-space rule and differ
                        ' only in the trace message.
                        Case 1
                            'Yes, we keep the first character only if it is an ampersand followed by chr(32).
                            'Is the next character ok to keep?
                            If (Mid(strStringToClean, lngStringIndex + 1, 1) = Chr(32)) Then
                                'Yes
                                strCleanedString = strCleanedString + strCharToDrop
                            Else
                                'No, drop it.
                                If Not mobjDiagnostics Is Nothing Then
                                    If mobjDiagnostics.IsTraceOn Then
                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod,
                                                   "Drop the first character, it is an accelerator in string [" &
                                                   strStringToClean & "].")
                                    End If
                                End If

                            End If
                        Case 2
                            'Yes, we keep the 2nd character only if it is an ampersand followed by chr(32).
                            'Is the next character ok to keep?
                            If (Mid(strStringToClean, lngStringIndex + 1, 1) = Chr(32)) Then
                                'Yes
                                strCleanedString = strCleanedString + strCharToDrop
                            Else
                                'No, drop it.
                                If Not mobjDiagnostics Is Nothing Then
                                    If mobjDiagnostics.IsTraceOn Then
                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod,
                                                   "Drop the second character, it is an accelerator in string [" &
                                                   strStringToClean & "].")
                                    End If
                                End If

                            End If

                        Case Else
                            'Yes, we keep this character only if it is an ampersand followed by chr(32).
                            'Is the next character ok to keep?
                            If (Mid(strStringToClean, lngStringIndex + 1, 1) = Chr(32)) Then
                                'Yes
                                strCleanedString = strCleanedString + strCharToDrop
                            Else
                                'No, drop it.
                                If Not mobjDiagnostics Is Nothing Then
                                    If mobjDiagnostics.IsTraceOn Then
                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod,
                                                   "Drop the " & CType(lngStringIndex, String) & "th character, " &
                                                   "it is an accelerator in string [" & strStringToClean & "].")
                                    End If
                                End If

                            End If
                    End Select
                Else
                    'No, we either have an ampersand that is being used to escape a literal ampersand,
                    'or we have a character that isn't an ampersand.
                    If Mid(strStringToClean, lngStringIndex, 1) = "&" Then
                        'So, we have an ampersand that is being used to escape a literal ampersand.
                        'Keep one ampersand and skip the ampersand that follows it.
                        If Mid(strStringToClean, lngStringIndex, 2) = "&&" Then
                            strCleanedString = strCleanedString & strCharToDrop
                            lngStringIndex = lngStringIndex + 1
                        End If
                    Else
                        'So, we have a character that isn't an ampersand.  Keep it.
                        strCleanedString = strCleanedString + strCharToDrop
                    End If
                End If
            Else
                'Yes, we are at the end of the string.  Let's keep what's left.
                strCleanedString = strCleanedString + strCharToDrop
            End If

        Next lngStringIndex

        ' Assign the result to the function return.
        DropAcceleratorAmpersands = strCleanedString

        ' Do clean-up here
Cleanup:
        On Error Resume Next

        Exit Function

        ' Error handler section
ErrorHandler:
        lngErr = Err.Number
        strErr = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErr, strErr)
            End If
        End If

        Resume Next
    End Function
    ''' <summary>
    ''' This function returns a boolean expression as to whether the specified file exists in the specified path.
    ''' NOTES:
    ''' * Microsoft's FileSystemObject didn't take long filenames very well, so we want to bust out of the FTWin32 library!
    ''' * False doesn't necessarily mean the file is not there, it may mean there was an error.
    ''' </summary>
    Public Function FileExists(ByVal strFullPath As String, Optional ByVal blnAlwaysUse32BitMethod As Boolean = True, Optional ByVal blnForceDiagnostics As Boolean = False) As Boolean

        '--------------------------------------------------------------------------------
        'Purpose:   This routine checks for the existence of a file.
        'Inputs:    strFullPath.........The full name including path to / where the file exists, if it exists.
        '           blnAlwaysUse32BitMethod.........When in 64Bit OS, set to True to use FenreBex, otherwise FTWin64API will be called.
        'Outputs:   True/False..........Returns true if the file exists otherwise returns false.
        'Notes:     1.  When a file is not found the result should not trigger an error.
        '           2.  Since the RegFree-COM nature of Reporter this MUST be pair-coded to have both 32Bit and 64Bit implementations in FenreBex and FTWin64API
        '           3.  When on 64Bit OS, the behaviour of FILESYSTEMOBJECT has been found to bypass FILE/FOLDER Right Click custom menus for startWithPath.
        '--------------------------------------------------------------------------------
        Dim strExceptionError As String = ""
        Dim blnFound As Boolean = False

        On Error GoTo ErrorHandler

        ' The result is False when IsValidFullPath rejects the path, when the OS bitness matches
        ' neither listed case, and when the lookup raises an error.
        FileExists = False

        If IsValidFullPath(strFullPath) = False Then
            GoTo Cleanup
        End If

        ' The bitness check runs only when the caller passes False; the default always uses the
        ' 32-bit lookup.
        If blnAlwaysUse32BitMethod = True Then
            blnFound = mobjFenreBex.FileExists(strFullPath)
            ' Tracing in this method also requires LogHookedMsgs or blnForceDiagnostics, not just
            ' IsTraceOn.
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn And (mobjDiagnostics.LogHookedMsgs Or blnForceDiagnostics) Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod,
                            "Use 32Bit -> mobjFenreBex.FileExists() -> Return = " & blnFound,
                        1)
                End If
            End If
        Else
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn And (mobjDiagnostics.LogHookedMsgs Or blnForceDiagnostics) Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod,
                        "Sensitive to OS Bitness -> mobjFenreBex.OperatingSystemBitness => " _
                        & mobjFenreBex.OperatingSystemBitness.ToString,
                        1)
                End If
            End If
            Select Case mobjFenreBex.OperatingSystemBitness()
                Case genmOperatingSystemBitness.giSYSBITNESS_32Bit
                    blnFound = mobjFenreBex.FileExists(strFullPath)
                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn And (mobjDiagnostics.LogHookedMsgs Or blnForceDiagnostics) Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod,
                                    "Use 32Bit -> mobjFenreBex.FileExists() -> Return = " & blnFound,
                                1)
                        End If
                    End If
                Case genmOperatingSystemBitness.giSYSBITNESS_64Bit
                    ' strExceptionError is filled only by the 64-bit call and is used only in the
                    ' trace below.
                    blnFound = mobjFenreBex.
                        FileExists_64Bit(strFullPath,
                            strExceptionError,
                            blnForceDiagnostics)
                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn And (mobjDiagnostics.LogHookedMsgs Or blnForceDiagnostics) Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod,
                                    "Use 64Bit -> Foxtrot64 -> mobjFenreBex.FileExists_64Bit() -> Return = " & blnFound & " -> strExceptionError=[" & strExceptionError & "]",
                                1)
                        End If
                    End If
            End Select
        End If

Cleanup:
        On Error Resume Next

        ' Assign the result to the function return.
        FileExists = blnFound

        Exit Function

        ' Error handler section
ErrorHandler:
        Dim lngErr As Integer
        Dim strErr As String

        lngErr = Err.Number
        strErr = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn And (mobjDiagnostics.LogHookedMsgs Or blnForceDiagnostics) Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod,
                    lngErr,
                    strErr)
            End If
        End If

        ' Resume Cleanup skips the rest of the lookup and returns blnFound as it stood. If only
        ' the trace after a successful lookup fails, the result is still True.
        Resume Cleanup
    End Function
    Public Function FinishPath(ByVal strPath As String, ByVal strFileName As String) As String

        '--------------------------------------------------------------------------------
        'Purpose:   This routine takes a path and appends a filename to it.  It takes care
        '           of appending the backslash, if needed.
        'Inputs:    strPath.............The path, very often a drive and maybe a directory
        '                               but not always a filename.
        '           strFileName.........The name of the file.
        'Outputs:   None (except the return value).
        '           FinishPath..........A fully formed string containing the path and file.
        'Notes:     If strFileName is blank, so is the returned string.
        '--------------------------------------------------------------------------------

        On Error GoTo ErrorHandler

        ' A path of only spaces counts as empty, and strFileName is returned unchanged.
        If VB.Trim(strPath) = "" Then

            FinishPath = strFileName

        Else
            ' Only the untrimmed last character is checked, so "C:\Data" and "C:\Data\" both give
            ' "C:\Data\a.txt". A blank strFileName gives the path with a trailing backslash, e.g.
            ' "C:\Data\".
            If VB.Right(strPath, 1) = "\" Then

                'The path already had a backslash, don't add another.
                FinishPath = strPath & strFileName
            Else

                'The path needs a backslash.  Put it in.
                FinishPath = strPath & "\" & strFileName
            End If

        End If

        ' Do clean-up here
Cleanup:
        On Error Resume Next

        Exit Function

        ' Error handler section
ErrorHandler:
        Dim lngErr As Integer
        Dim strErr As String

        lngErr = Err.Number
        strErr = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErr, strErr)
            End If
        End If

        Resume Next
    End Function
    Public Function FormatForSQL(ByVal strStringToConvert As String) As String

        '--------------------------------------------------------------------------------
        'Purpose:   This routine deals with a known limitation of SQL (or at least of the
        '           tool we use for it.  That is, we want to convert single quotation
        '           marks to something else,but without losing them.
        'Inputs:    strStringToConvert..The string to convert.
        'Outputs:   FormatForSQL........The converted string.
        'Notes:     If passed a blank string, returns a single space instead of ""
        '--------------------------------------------------------------------------------

        On Error GoTo ErrorHandler

        ' Every Chr(39) is replaced by Chr(146) before trimming. Chr maps codes above 127 through
        ' the system ANSI code page, so the resulting character depends on that page. Leading and
        ' trailing spaces are removed from the value itself.
        FormatForSQL = VB.Trim(Replace(strStringToConvert, Chr(39), Chr(146)))
        ' This also covers Nothing and input made only of spaces.
        If FormatForSQL = "" Then
            FormatForSQL = " "
        End If

        ' Do clean-up here
Cleanup:
        On Error Resume Next

        Exit Function

        ' Error handler section
ErrorHandler:
        Dim lngErr As Integer
        Dim strErr As String

        lngErr = Err.Number
        strErr = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErr, strErr)
            End If
        End If

        Resume Next
    End Function
    ''' <summary>
    ''' strText is ByRef but never changed. An error returns "" rather than resuming.
    ''' </summary>
    Public Function FormatText(ByRef strText As String,
                               Optional ByRef intTrim As genmTrim = Nothing,
                               Optional ByRef intCase As genmCaseAdjustment = Nothing) As String

        '--------------------------------------------------------------------------------
        'Purpose:   Adjust text case and trimmings based on passed flags.
        '
        'Inputs:    strText......................The text string to convert.
        '           intTrim......................If this flag is set, then trim the
        '                                        string in one of 4 ways.
        '           intCase......................If this flag is set, then adjust the
        '                                        case of the string in one of 3 ways.
        'Outputs:   FormatText...................Returns the converted string.
        '
        'Notes:     If you don't pass the intTrim or intCase parameters, then that kind of
        '           their default value.  That is that "nothing" is the default value, since
        '           these are Enum types.
        '--------------------------------------------------------------------------------

        On Error GoTo ErrorHandler


        ' A case value strictly between giCASE_ADJUST_INITCAP and gUNDEFINED returns "" with no
        ' trimming. Values outside that range are formatted.
        If Not (intCase > genmCaseAdjustment.giCASE_ADJUST_INITCAP And intCase < genmCaseAdjustment.gUNDEFINED) Then

            Dim strModifiedText As String
            strModifiedText = ""

            'Which of the 4 ways are we trimming?
            Select Case intTrim
                Case genmTrim.giTRIM_LEFT
                    strModifiedText = VB.LTrim(strText)

                Case genmTrim.giTRIM_RIGHT
                    strModifiedText = VB.RTrim(strText)

                Case genmTrim.giTRIM_BOTH_ENDS
                    strModifiedText = VB.Trim(strText)

                Case genmTrim.giTRIM_INTERNAL
                    strModifiedText = Replace(strText, " ", "")

                Case Else
                    'No trimming, just use the text as is.
                    strModifiedText = strText
            End Select

            'Which of the 3 ways are we casing?
            Select Case intCase

                Case genmCaseAdjustment.giCASE_ADJUST_UP
                    strModifiedText = UCase(strModifiedText)

                Case genmCaseAdjustment.giCASE_ADJUST_DOWN
                    strModifiedText = LCase(strModifiedText)

                ' Every character is lowercased, and only the first character or one that follows
                ' a space is uppercased. Other separators therefore do not start a word, so "ab-cd
                ' EF" gives "Ab-cd Ef". Trimming runs first, so combined with giTRIM_INTERNAL,
                ' "new york" gives "Newyork".
                Case genmCaseAdjustment.giCASE_ADJUST_INITCAP
                    Dim strModifiedTextTemp As String
                    Dim strTemp As String
                    Dim strLastChar As String
                    Dim lngIndex As Integer
                    strModifiedTextTemp = ""
                    strLastChar = " "
                    'Go through the incoming text one character at a time.
                    For lngIndex = 1 To VB.Len(strModifiedText)
                        'Save this character to the temp chr.
                        strTemp = LCase(VB.Mid(strModifiedText, lngIndex, 1))
                        'We want to uppercase the first character.  Does the last character just
                        'look like a space to you?
                        If strLastChar = " " Then
                            'Yes, enhance it.
                            strTemp = UCase(strTemp)
                        End If
                        'Add this character to the temp resultant string.
                        strModifiedTextTemp = strModifiedTextTemp & strTemp
                        'Save this character in case it's needed to determine the initial caps
                        '(i.e., the last character is a space, then the next character is initial caps).
                        strLastChar = strTemp
                    Next lngIndex
                    strModifiedText = strModifiedTextTemp
            End Select

            ' Assign the result to the function return.
            FormatText = strModifiedText
            Exit Function
        Else
            FormatText = ""
            Exit Function
        End If

        ' Error handler section
ErrorHandler:
        ' Return nothing
        FormatText = ""
        Dim lngErr As Integer
        Dim strErr As String

        lngErr = Err.Number
        strErr = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErr, strErr)
            End If
        End If

        Return FormatText
    End Function
    Public Function EnableCloseButton(ByVal hwind As IntPtr, ByVal blnEnable As Boolean) As Boolean

        '--------------------------------------------------------------------------------
        'Purpose:   Used to change whether the close button on a window is enabled and
        '           therefore able to be activated.
        'Inputs:    hwind...............The windows handle for the window you intend to
        '                               disable.
        '           blnEnable...........A flag stating whether you want to disable that
        '                               window's close button.
        'Outputs:   None.
        '
        'Return:    True/False..........Success or failure.
        '
        'Calls:     EnableWindow........A Win32 API function.
        '--------------------------------------------------------------------------------

        On Error GoTo ErrorHandler

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod, 0)
            End If
        End If

        EnableCloseButton = False

        If mobjFenreBex.EnableCloseButton(hwind, blnEnable) = False Then
            GoTo Cleanup
        End If

        EnableCloseButton = True

Cleanup:
        On Error Resume Next

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod, 0)
            End If
        End If

        Exit Function

' This handler has no Resume, so an error ends the function with False and without the exit trace.
ErrorHandler:
        Dim lngErr As Integer
        Dim strErr As String

        lngErr = Err.Number
        strErr = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErr, strErr)
            End If
        End If

    End Function
    Public Function ExecuteSQLStatement(ByVal strDSN As String, ByVal strSQL As String, ByRef strSQLError As String) As Boolean

        '--------------------------------------------------------------------------------
        'Purpose: Execute a sql statement against a specified data source as listed in WIN.INI.
        'Inputs:  strDSN .........The data source component of the connection [DSN=strDSN]
        '         strSQL..........The sql statement to execute
        '         strSQLError.....Returns the error that occurs in the sql execution
        'Notes:   When using arguments that might contain Double Apostrophes ('), be sure to set fire_triggers=0 in the WIN.INI file.
        '--------------------------------------------------------------------------------

        On Error GoTo ErrorHandler

        ExecuteSQLStatement = False

        ' An empty or Nothing DSN returns False without calling the API and leaves strSQLError as
        ' the caller passed it.
        If strDSN = "" Then
            GoTo Cleanup
        End If

        ' strSQL is passed unchanged, with no FormatForSQL applied here. If this call raises an
        ' error, the handler resumes at Cleanup with the return value still False.
        ExecuteSQLStatement = mobjFenreBex.ExecuteSQLStatement(strDSN, strSQL, strSQLError)

Cleanup:
        On Error Resume Next

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                ' This trace runs on both paths, including the early exit for an empty DSN.
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod,
                    "Call to -> mobjFenreBex.ValidateDSN('" & strDSN & "') Returned -> " & ExecuteSQLStatement)
            End If
        End If

        Exit Function

ErrorHandler:
        Dim lngErr As Integer
        Dim strErr As String

        lngErr = Err.Number
        strErr = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErr, strErr)
            End If
        End If

        Resume Next

    End Function
    Public Function GenerateGUID(Optional ByVal blnIncludeMaskCharacters As Boolean = True, Optional ByVal blnExcludeMaskBrackets As Boolean = False) As String

        '--------------------------------------------------------------------------------
        'Purpose:   To generate a GUID.
        '
        'Inputs:    blnIncludeMaskCharacters.........Default = TRUE
        '                                            True = "B63D1B88-268C-4F3D-B230-BF08D3CAD2E3"
        '                                            False = "B63D1B88268C4F3DB230BF08D3CAD2E3"
        '           blnExcludeMaskBrackets...........Default = FALSE
        '                                            True = "B63D1B88-268C-4F3D-B230-BF08D3CAD2E3"
        '                                            False = "{B63D1B88-268C-4F3D-B230-BF08D3CAD2E3}"
        '                                            NOTE:  If BlnIncludeMaskchar = FALSE then BlnExcludeMaskbrackets will be
        '                                            automatically be TRUE
        'Outputs:   GenerateGUID.............Returns the generated GUID
        '--------------------------------------------------------------------------------

        Dim strGUID As String

        On Error GoTo ErrorHandler

        ' ToString gives the 36-character hyphenated form, which is uppercased here.
        strGUID = System.Guid.NewGuid.ToString.ToUpper

        If blnIncludeMaskCharacters = False Then

            strGUID = strGUID.Replace("-", "")

        End If


        ' The bracket flag applies regardless of blnIncludeMaskCharacters. With both flags False
        ' the result is 32 hex digits in braces, 34 characters in all. The defaults give 38
        ' characters.
        If blnExcludeMaskBrackets = False Then

            strGUID = "{" & strGUID & "}"

        End If

        GenerateGUID = strGUID


        ' Do clean-up here
Cleanup:
        On Error Resume Next
        ' Clean up references with no scoping like "With xxxx"

        Exit Function

        ' Error handler section
ErrorHandler:
        Dim lngErr As Integer
        Dim strErr As String

        lngErr = Err.Number
        strErr = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErr, strErr)
            End If
        End If

        Resume Next
    End Function
    ''' <summary>
    ''' Only spaces and hyphens are removed, and the result is uppercased, e.g. "ab-c d" gives
    ''' "ABCD". Different inputs can give the same key: "a b" and "ab" both give "AB". Tabs and
    ''' other punctuation are kept.
    ''' </summary>
    Public Function GenerateKey(ByVal strName As String) As String

        '--------------------------------------------------------------------------------
        'Purpose:   This routine generates an unique unique key based on a person's name.
        'Inputs:    strName.............The name of the person.
        'Outputs:   None (except the return value).
        '           GenerateKey.........A fully formed string containing the key value.
        'Notes:     This is not very robust and just one example of how to create
        '           keys.  If you don't like it, don't use it.  Make your own instead.
        '--------------------------------------------------------------------------------
        Dim strKey As String

        On Error GoTo ErrorHandler

        'Get rid of the spaces and dashes.
        strKey = Replace(strName, " ", "")
        strKey = Replace(strKey, "-", "")
        strKey = UCase(strKey)

        GenerateKey = strKey

        ' Do clean-up here
Cleanup:
        On Error Resume Next

        Exit Function

        ' Error handler section
ErrorHandler:
        Dim lngErr As Integer
        Dim strErr As String

        lngErr = Err.Number
        strErr = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErr, strErr)
            End If
        End If

        Resume Next
    End Function
    Public Function GetIPDDomDocFromHwnd(ByVal hwndAVPageView As IntPtr) As AcrobatAccessLib.IPDDomDocument

        ''--------------------------------------------------------------------------------
        ''Purpose:  This routine is responsible for returning the IPDDomDocument interface
        ''          of Acrobat for the current page view.  It's somewhat non-obvious how
        ''          to get it and this code should just be saved off for future use in any
        ''          application that does do something like this.  This will work for any
        ''          version of Acrobat (or Reader) from 4.0.5 on.
        ''
        ''Inputs:   hWndAVPageView......The window handle to the Acrobat Page View that you acquired
        ''                              because you wanted to walk the tags.
        ''Outputs:  None (except the return value)
        ''          GetIPDDomDocFromHwnd..........Returns the IPDDomDocument for the page view.
        ''
        ''References:   FTWin32.dll
        ''Notes: None.
        ''
        ''Example:      Dim objIPDDomDocument As AcrobatAccessLib.IPDDomDocument
        ''--------------------------------------------------------------------------------

        On Error GoTo ErrorHandler
        GetIPDDomDocFromHwnd = Nothing

        ' A zero handle returns Nothing without calling the API. An error in the call is traced
        ' and also leaves the result Nothing.
        If hwndAVPageView = IntPtr.Zero Then GoTo CleanExit

        GetIPDDomDocFromHwnd = mobjFenreBex.GetIPDDomDocFromHwnd(hwndAVPageView)

CleanExit:
        ' Do clean-up here
        On Error Resume Next
        Exit Function

ErrorHandler:
        Dim lngErr As Integer
        Dim strErr As String

        lngErr = Err.Number
        strErr = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErr, strErr)
            End If
        End If

        Resume Next

    End Function
    Public Function GetIPDDomNodeFromScreenPoint(ByVal hwndAVPageView As IntPtr,
                                                 ByVal intScreenX As Integer,
                                                 ByVal intScreenY As Integer,
                                                 ByRef objIPDDomNode As AcrobatAccessLib.IPDDomNode,
                                                 Optional ByRef intNodeLeft As Integer = 0,
                                                 Optional ByRef intNodeTop As Integer = 0,
                                                 Optional ByRef intNodeWidth As Integer = 0,
                                                 Optional ByRef intNodeHeight As Integer = 0) As Boolean
        '--------------------------------------------------------------------------------
        'Purpose:   Retrieve the IPDDomNode interface for the tagged object at the specified
        '           location.  It's somewhat non-obvious how this needs to be performed.  In
        '           some cases, Acrobat doesn't return a valid node even when the point
        '           doesn't land on a child.
        '
        '           This routine will work with any version of Acrobat (or Reader) from
        '           4.0.5 on.
        'Inputs:
        'ScreenX, y............The screen coordinates we try to identify the object at.
        'Outputs:   GetIPDDomNodeFromScreenPoint
        '           objIPDDomNode.......................The specified node object.
        '   Optional: (Location parameters inside the node)
        '           intNodeLeft
        '               intNodeTop
        '           intNodeWidth
        '           intNodeHeight                       Assumption is made that width and
        '                                               height are at position 0,0 inside
        '                                               the IPDDomNode.
        'Notes:     This routine will *always* work in Acrobat/Reader 5.0.4 and later.
        '           If claims for 5.05 are shown when we haven't *observed* any tagged documents yet,
        '           that is 5.0.4 claim is questioned on this part.
        '--------------------------------------------------------------------------------

        Dim objIPDDomDocument As AcrobatAccessLib.IPDDomDocument = Nothing
        Dim objIPDDomNodeRet As AcrobatAccessLib.IPDDomNode = Nothing
        Dim blnReturn As Boolean = False

        On Error GoTo ErrorHandler

        objIPDDomNode = Nothing

        objIPDDomDocument = GetIPDDomDocFromHwnd(hwndAVPageView)

        If objIPDDomDocument Is Nothing Then GoTo CleanExit

        If FindPdfNodeAtPoint(objIPDDomDocument, intScreenX, intScreenY, objIPDDomNodeRet) Then
            objIPDDomNode = objIPDDomNodeRet

            ' The optional location outputs are written only when a node is found; otherwise they
            ' keep the caller's values. A GetLocation error is traced and resumed past, so the
            ' function can still return True.
            objIPDDomNode.GetLocation(intNodeLeft, intNodeTop, intNodeWidth, intNodeHeight)

            blnReturn = True
            GoTo CleanExit
        End If
CleanExit:
        ' Do clean-up here
        On Error Resume Next
        objIPDDomDocument = Nothing
        GetIPDDomNodeFromScreenPoint = blnReturn

        Exit Function

ErrorHandler:
        Dim lngErr As Integer
        Dim strErr As String

        lngErr = Err.Number
        strErr = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErr, strErr)
            End If
        End If

        Resume Next
    End Function

    ''' <summary>
    ''' No On Error GoTo is set here, so a GetLocation error goes to the caller's handler.
    ''' </summary>
    Private Function NodeHitTest(ByRef objNode As AcrobatAccessLib.IPDDomNode,
                                 ByVal intScreenX As Integer,
                                 ByVal intScreenY As Integer) As Boolean
        '--------------------------------------------------------------------------------
        'Purpose:   Given a node from the IPDDomTree, returns true if the specified
        '           screen coordinate is contained within it.
        'Inputs:
        'objNode...............The node to be subjected to the hit test.
        'Outputs:   NodeHitTest        True/False
        'screen coordinates are inside the logical node location.
        'Notes:     None.
        '--------------------------------------------------------------------------------
        Dim intNodeLeft As Integer = 0
        Dim intNodeTop As Integer = 0
        Dim intNodeWidth As Integer = 0
        Dim intNodeHeight As Integer = 0
        Dim blnReturn As Boolean = False

        If objNode Is Nothing Then GoTo CleanExit

        ' A point with a negative coordinate never counts as a hit, even when a node lies there.
        If intScreenX < 0 Or intScreenY < 0 Then GoTo CleanExit

        objNode.GetLocation(intNodeLeft, intNodeTop, intNodeWidth, intNodeHeight)

        ' An all-zero location is treated as a node with no position.
        If intNodeLeft = 0 AndAlso intNodeTop = 0 AndAlso intNodeWidth = 0 AndAlso intNodeHeight = 0 Then GoTo CleanExit

        ' Edges are inclusive, so a node at left 10 with width 20 hits x values from 10 through
        ' 30.
        If intScreenX < intNodeLeft OrElse
            intScreenX > (intNodeLeft + intNodeWidth) OrElse
            intScreenY < intNodeTop OrElse
            intScreenY > (intNodeTop + intNodeHeight) Then
            GoTo CleanExit
        End If

        blnReturn = True

CleanExit:
        On Error Resume Next
        NodeHitTest = blnReturn

        Exit Function

ErrorHandler:
        Dim lngErr As Integer
        Dim strErr As String

        lngErr = Err.Number
        strErr = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErr, strErr)
            End If
        End If

        Resume Next
    End Function

    Private Function FindPdfNodeAtPoint(ByRef objIPDDomDocument As AcrobatAccessLib.IPDDomDocument,
                                        ByVal intScreenX As Integer,
                                        ByVal intScreenY As Integer,
                                        ByRef objIPDDomNode As AcrobatAccessLib.IPDDomNode) As Boolean

        '--------------------------------------------------------------------------------
        'Purpose:   This routine iterates a link list of  all the nodes in the under the
        '           coordinates of the point and attempts to find the one that is the most
        '           specific.  It's somewhat non-obvious how this works as it just picks
        '           the last tagged node that contains the object point and it's not always
        '           the most specific one.  So that code lives here and was moved out of .
        'Input:
        'objIPDDomDocument
        '          ... Document interface
        'intScreenX         Screen X (Virtual, that is independent of zoom).
        'intScreenY         Screen  Y (Virtual, that is independent of zoom).
        'Output:
        'objIPDDomNode      The node that corresponds to the screen point if found.
        '           FindPdfNodeAtPoint
        '          Returns true when a node is found, false otherwise
        '--------------------------------------------------------------------------------

        Dim intI As Integer = 0
        Dim objParentNode As AcrobatAccessLib.IPDDomNode = Nothing
        Dim objChildNode As AcrobatAccessLib.IPDDomNode = Nothing
        Dim objTmpNode As AcrobatAccessLib.IPDDomNode = Nothing
        Dim intChildCount As Integer = 0
        Dim blnReturn As Boolean = False

        On Error GoTo ErrorHandler

        ' A missing document, or one with no children, returns False with the output set to
        ' Nothing.
        If objIPDDomDocument Is Nothing Then GoTo CleanExit

        intChildCount = objIPDDomDocument.GetChildCount()

        ' Only top-level children are tested here, by 0-based index. The first child that contains
        ' the point wins, so an earlier child takes precedence over an overlapping later one.
        For intI = 1 To intChildCount
            objChildNode = objIPDDomDocument.GetChild(intI - 1)
            If NodeHitTest(objChildNode, intScreenX, intScreenY) Then
                objParentNode = objChildNode
                blnReturn = True
                ' The top-level hit is kept whenever FindBetterPdfNodeAtPoint returns False.
                If FindBetterPdfNodeAtPoint(objChildNode, intScreenX, intScreenY, objTmpNode) Then objParentNode = objTmpNode
                Exit For
            End If
        Next

CleanExit:
        On Error Resume Next

        If blnReturn = True Then
            objIPDDomNode = objParentNode
        Else
            objIPDDomNode = Nothing
        End If
        FindPdfNodeAtPoint = blnReturn

        Exit Function

ErrorHandler:
        Dim lngErr As Integer
        Dim strErr As String

        lngErr = Err.Number
        strErr = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErr, strErr)
            End If
        End If

        Resume Next
    End Function

#End Region


End Class

End Namespace
