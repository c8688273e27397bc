Option Strict Off
Option Explicit On

Imports System.Reflection
Imports GalvoTra
Imports FTWin32

''' <summary>
''' The host's part of the target helper (CTarget_Helper): the helper raises its mouse and keyboard
''' requests as events, and the target object that owns it carries them out with the system's
''' mouse and keyboard input.
''' </summary>
Partial Public Class CTarget

#Region "Mouse and keyboard input"

    Private Const MOUSEEVENTF_LEFTDOWN As Integer = &H2
    Private Const MOUSEEVENTF_LEFTUP As Integer = &H4
    Private Const MOUSEEVENTF_RIGHTDOWN As Integer = &H8
    Private Const MOUSEEVENTF_RIGHTUP As Integer = &H10
    Private Const MOUSEEVENTF_MIDDLEDOWN As Integer = &H20
    Private Const MOUSEEVENTF_MIDDLEUP As Integer = &H40
    Private Const KEYEVENTF_KEYUP As Integer = &H2
    Private Const VK_SHIFT As Byte = &H10
    Private Const VK_CONTROL As Byte = &H11
    Private Const VK_MENU As Byte = &H12

    Private Declare Sub mouse_event Lib "user32.dll" (ByVal dwFlags As Integer, ByVal dx As Integer, ByVal dy As Integer, ByVal dwData As Integer, ByVal dwExtraInfo As IntPtr)
    Private Declare Sub keybd_event Lib "user32.dll" (ByVal bVk As Byte, ByVal bScan As Byte, ByVal dwFlags As Integer, ByVal dwExtraInfo As IntPtr)
    Private Declare Unicode Function VkKeyScan Lib "user32.dll" Alias "VkKeyScanW" (ByVal ch As Char) As Short

    ''' <summary>
    ''' Moves the mouse to the screen point and clicks, double-clicks, presses or releases the button
    ''' the action asks for; a hover or move only places the mouse there. The target window is
    ''' brought to the front first when the behaviour asks for it.
    ''' </summary>
    Private Sub mobjTargetHelper_ExecuteMouseActionEvent(ByVal hWndTarget As IntPtr, ByVal intMouseScreenX As Integer, ByVal intMouseScreenY As Integer,
                                                        ByVal venmClickType As genmClickType, ByVal venmBringTopMostBehavior As genmBringTopMostBehavior,
                                                        ByVal intRefreshWaitInMilliseconds As Integer, ByVal intHoverSecs As Integer,
                                                        ByVal venmMouseButton As genmMouseButton, ByVal intClickCount As Integer,
                                                        ByVal intClickRepeatSpeed As Integer, ByVal intClickSpeed As Integer,
                                                        ByVal venmTargetTechnology As genmTechnology) Handles mobjTargetHelper.ExecuteMouseActionEvent
        Dim intDown As Integer = MOUSEEVENTF_LEFTDOWN
        Dim intUp As Integer = MOUSEEVENTF_LEFTUP
        Dim intClicks As Integer = Math.Max(1, intClickCount)

        Try
            If hWndTarget <> IntPtr.Zero AndAlso venmBringTopMostBehavior <> genmBringTopMostBehavior.None Then
                mobjFTWin32.SetForegroundWindow(GetAncestor(hWndTarget, GA_ROOT))
            End If
            mobjFTWin32.SetCursorPos(intMouseScreenX, intMouseScreenY)
            If intHoverSecs > 0 Then Pause(intHoverSecs * 1000)

            If venmMouseButton = genmMouseButton.RightButton OrElse venmClickType = genmClickType.enmMouseRightClick Then
                intDown = MOUSEEVENTF_RIGHTDOWN : intUp = MOUSEEVENTF_RIGHTUP
            ElseIf venmMouseButton = genmMouseButton.MiddleButton Then
                intDown = MOUSEEVENTF_MIDDLEDOWN : intUp = MOUSEEVENTF_MIDDLEUP
            End If

            Select Case venmClickType
                Case genmClickType.enmMouseHover, genmClickType.enmMouseMove
                Case genmClickType.enmMouseDown
                    mouse_event(intDown, 0, 0, 0, IntPtr.Zero)
                Case genmClickType.enmMouseUp
                    mouse_event(intUp, 0, 0, 0, IntPtr.Zero)
                Case Else
                    If venmClickType = genmClickType.enmMouseDoubleClick Then intClicks = 2 * intClicks
                    For intIndex As Integer = 1 To intClicks
                        mouse_event(intDown, 0, 0, 0, IntPtr.Zero)
                        If intClickSpeed > 0 Then Pause(intClickSpeed)
                        mouse_event(intUp, 0, 0, 0, IntPtr.Zero)
                        If intIndex < intClicks AndAlso intClickRepeatSpeed > 0 Then Pause(intClickRepeatSpeed)
                    Next
            End Select
            If intRefreshWaitInMilliseconds > 0 Then Pause(intRefreshWaitInMilliseconds)

        Catch objException As Exception
            TraceInputError(objException)
        End Try
    End Sub

    ''' <summary>Centre point of a screen rectangle.</summary>
    Private Sub mobjTargetHelper_GetCenterPositionInScreenRectEvent(ByRef objScreenRect As CRect, ByRef objReturnCenterPos As CPointApi) Handles mobjTargetHelper.GetCenterPositionInScreenRectEvent
        If objScreenRect Is Nothing Then Exit Sub
        objReturnCenterPos = New CPointApi
        objReturnCenterPos.X = objScreenRect.Left + objScreenRect.Width \ 2
        objReturnCenterPos.Y = objScreenRect.Top + objScreenRect.Height \ 2
    End Sub

    ''' <summary>
    ''' Readies the focused field for the text that follows: Overwrite empties it, InsertAtBegin puts
    ''' the caret at its start (Home), Append at its end (End).
    ''' </summary>
    Private Sub mobjTargetHelper_ExecuteSendDataBehaviorEvent(ByVal venmSendBehavior As genmSendBehavior, ByVal venmKeyboardSpeed As genmSendKeyboard, ByVal blnSlowestOverride As Boolean) Handles mobjTargetHelper.ExecuteSendDataBehaviorEvent
        Try
            Select Case venmSendBehavior
                Case genmSendBehavior.Overwrite
                    SendKeys_("[^CTRL+A]", venmKeyboardSpeed, blnSlowestOverride)
                    SendKeys_("[^DELETE]", venmKeyboardSpeed, blnSlowestOverride)
                Case genmSendBehavior.InsertAtBeg
                    SendKeys_("[^HOME]", venmKeyboardSpeed, blnSlowestOverride)
                Case genmSendBehavior.Append
                    SendKeys_("[^END]", venmKeyboardSpeed, blnSlowestOverride)
            End Select
        Catch objException As Exception
            TraceInputError(objException)
        End Try
    End Sub

    ''' <summary>Types the text, or the one virtual key token ([^TAB], [^CTRL+V], ...), it is given.</summary>
    Private Sub mobjTargetHelper_SendKeyboardCharsEvent(ByVal strChars As String, ByVal venmKeyboardSpeed As genmSendKeyboard, ByVal blnSlowestOverride As Boolean) Handles mobjTargetHelper.SendKeyboardCharsEvent
        Try
            SendKeys_(strChars, venmKeyboardSpeed, blnSlowestOverride)
        Catch objException As Exception
            TraceInputError(objException)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the action's data into a page element with the keyboard: the data is decrypted if
    ''' needed, its tokens are translated and it is trimmed and cased as the action asks. The element
    ''' gets the focus, is readied for the send behaviour, the text is typed and, if asked, the focus
    ''' leaves with TAB. blnReturn tells whether the element then holds the text.
    ''' </summary>
    Private Sub mobjTargetHelper_MySendInputBrowserEvent(ByVal hwndIEControl As IntPtr, ByVal objTargetElem As mshtml.IHTMLElement, ByVal strSource As String,
                                                        ByVal blnEncrypted As Boolean, ByVal venmTrim As genmTrim, ByVal venmCase As genmCaseAdjustment,
                                                        ByVal venmSendBehavior As genmSendBehavior, ByVal blnValidateKeyUpEvent As Boolean,
                                                        ByVal blnTabOutAfterSend As Boolean, ByRef blnReturn As Boolean) Handles mobjTargetHelper.MySendInputBrowserEvent
        Dim strText As String = strSource
        Dim strBefore As String = ""

        blnReturn = False
        Try
            If objTargetElem Is Nothing Then Exit Sub
            If blnEncrypted Then strText = mobjRunSettings.Core.Encryption.Decrypt(strText)
            If mobjEngine_Tokens IsNot Nothing Then strText = mobjEngine_Tokens.TranslateEntireString(strText, False)
            strText = mobjFTWin32.FormatText(strText, venmTrim, venmCase)

            If hwndIEControl <> IntPtr.Zero Then mobjFTWin32.SetForegroundWindow(GetAncestor(hwndIEControl, GA_ROOT))
            CType(objTargetElem, mshtml.IHTMLElement2).focus()
            If venmSendBehavior = genmSendBehavior.Overwrite Then objTargetElem.setAttribute("value", "", 1)
            strBefore = CStr(objTargetElem.getAttribute("value", 0) & "")
            mobjTargetHelper_ExecuteSendDataBehaviorEvent(If(venmSendBehavior = genmSendBehavior.Overwrite, genmSendBehavior.None, venmSendBehavior), genmSendKeyboard.Medium, False)

            SendKeys_(strText, genmSendKeyboard.Medium, False)
            ' The keys reach the page through the window system; the last ones may still be on their way.
            Dim dtEnd As Date = Now.AddSeconds(2)
            Do
                Pause(10)
            Loop While CStr(objTargetElem.getAttribute("value", 0) & "").Length < strBefore.Length + strText.Length AndAlso Now < dtEnd

            Select Case venmSendBehavior
                Case genmSendBehavior.InsertAtBeg
                    blnReturn = CStr(objTargetElem.getAttribute("value", 0) & "").StartsWith(strText)
                Case genmSendBehavior.Overwrite, genmSendBehavior.Append, genmSendBehavior.None, genmSendBehavior.SendBehaviorOptimized
                    blnReturn = CStr(objTargetElem.getAttribute("value", 0) & "").EndsWith(strText)
                Case Else
                    blnReturn = True
            End Select
            If blnTabOutAfterSend Then SendKeys_("[^TAB]", genmSendKeyboard.Medium, False)

        Catch objException As Exception
            TraceInputError(objException)
            blnReturn = False
        End Try
    End Sub

    Private Const GA_ROOT As Integer = 2

    ''' <summary>Types strChars: either one "[^KEY]" token (modifiers CTRL+/CONTROL+, SHIFT+, ALT+ allowed) or plain text.</summary>
    Private Sub SendKeys_(ByVal strChars As String, ByVal venmKeyboardSpeed As genmSendKeyboard, ByVal blnSlowestOverride As Boolean)
        Dim intDelay As Integer = KeyDelay(venmKeyboardSpeed, blnSlowestOverride)
        Dim bytVk As Byte
        Dim intShiftState As Integer

        If strChars Is Nothing OrElse strChars = "" Then Exit Sub

        If strChars.StartsWith("[^") AndAlso strChars.EndsWith("]") Then
            Dim strKey As String = strChars.Substring(2, strChars.Length - 3).ToUpperInvariant()
            intShiftState = 0
            Do
                If strKey.StartsWith("CTRL+") Then
                    intShiftState = intShiftState Or 2 : strKey = strKey.Substring(5)
                ElseIf strKey.StartsWith("CONTROL+") Then
                    intShiftState = intShiftState Or 2 : strKey = strKey.Substring(8)
                ElseIf strKey.StartsWith("SHIFT+") Then
                    intShiftState = intShiftState Or 1 : strKey = strKey.Substring(6)
                ElseIf strKey.StartsWith("ALT+") Then
                    intShiftState = intShiftState Or 4 : strKey = strKey.Substring(4)
                Else
                    Exit Do
                End If
            Loop
            bytVk = VirtualKeyFromName(strKey)
            If bytVk <> 0 Then
                PressKey(bytVk, intShiftState, intDelay)
                Exit Sub
            End If
        End If

        For Each chrChar As Char In strChars
            Dim intScan As Short = VkKeyScan(chrChar)
            If intScan = -1 Then Continue For
            PressKey(CByte(intScan And &HFF), (intScan >> 8) And &H7, intDelay)
        Next
    End Sub

    Private Sub PressKey(ByVal bytVk As Byte, ByVal intShiftState As Integer, ByVal intDelay As Integer)
        If (intShiftState And 1) <> 0 Then keybd_event(VK_SHIFT, 0, 0, IntPtr.Zero)
        If (intShiftState And 2) <> 0 Then keybd_event(VK_CONTROL, 0, 0, IntPtr.Zero)
        If (intShiftState And 4) <> 0 Then keybd_event(VK_MENU, 0, 0, IntPtr.Zero)
        ' The receiving window reads the modifiers while it handles the key, so they stay down a
        ' moment before and after it.
        If intShiftState <> 0 Then Pause(20)
        keybd_event(bytVk, 0, 0, IntPtr.Zero)
        If intShiftState <> 0 Then Pause(20)
        keybd_event(bytVk, 0, KEYEVENTF_KEYUP, IntPtr.Zero)
        If (intShiftState And 4) <> 0 Then keybd_event(VK_MENU, 0, KEYEVENTF_KEYUP, IntPtr.Zero)
        If (intShiftState And 2) <> 0 Then keybd_event(VK_CONTROL, 0, KEYEVENTF_KEYUP, IntPtr.Zero)
        If (intShiftState And 1) <> 0 Then keybd_event(VK_SHIFT, 0, KEYEVENTF_KEYUP, IntPtr.Zero)
        Pause(intDelay)
    End Sub

    ''' <summary>Milliseconds between keys for the keyboard speed setting.</summary>
    Private Shared Function KeyDelay(ByVal venmKeyboardSpeed As genmSendKeyboard, ByVal blnSlowestOverride As Boolean) As Integer
        If blnSlowestOverride Then Return 100
        Select Case venmKeyboardSpeed
            Case genmSendKeyboard.VeryFast : Return 5
            Case genmSendKeyboard.Fast : Return 10
            Case genmSendKeyboard.Slow : Return 50
            Case genmSendKeyboard.VerySlow : Return 100
            Case Else : Return 25
        End Select
    End Function

    ''' <summary>The virtual key of a key name of a "[^...]" token; 0 when the name is none of them.</summary>
    Private Shared Function VirtualKeyFromName(ByVal strKey As String) As Byte
        Select Case strKey
            Case "TAB" : Return &H9
            Case "ENTER", "RETURN" : Return &HD
            Case "ESC", "ESCAPE" : Return &H1B
            Case "SPACE" : Return &H20
            Case "BACKSPACE", "BKSP", "BS" : Return &H8
            Case "DELETE", "DEL" : Return &H2E
            Case "INSERT", "INS" : Return &H2D
            Case "HOME" : Return &H24
            Case "END" : Return &H23
            Case "PGUP", "PAGEUP" : Return &H21
            Case "PGDN", "PAGEDOWN" : Return &H22
            Case "LEFT" : Return &H25
            Case "UP" : Return &H26
            Case "RIGHT" : Return &H27
            Case "DOWN" : Return &H28
        End Select
        If strKey.Length = 1 AndAlso Char.IsLetterOrDigit(strKey(0)) Then Return CByte(AscW(strKey(0)))
        If strKey.Length >= 2 AndAlso strKey(0) = "F"c AndAlso IsNumeric(strKey.Substring(1)) Then
            Dim intF As Integer = CInt(strKey.Substring(1))
            If intF >= 1 AndAlso intF <= 24 Then Return CByte(&H70 + intF - 1)
        End If
        Return 0
    End Function

    ''' <summary>Waits, letting the program's windows handle their messages meanwhile.</summary>
    Private Shared Sub Pause(ByVal intMilliseconds As Integer)
        Dim dtEnd As Date = Now.AddMilliseconds(intMilliseconds)
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(Math.Min(10, Math.Max(0, CInt((dtEnd - Now).TotalMilliseconds))))
        Loop While Now < dtEnd
    End Sub

    Private Sub TraceInputError(ByVal objException As Exception)
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error: " & objException.Message, 0, 0, True)
        End If
    End Sub

#End Region

End Class
