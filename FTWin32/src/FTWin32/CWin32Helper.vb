' Reads version data for the running assembly, brings windows to the foreground or to the top of
' the z-order, and centers a window on a chosen monitor. Most Win32 work is handed to the
' CWin32APIHelper held in mobjFenreBex, which the constructor creates; the Diagnostics setter
' passes the same CDiag down to it. Methods with an error handler catch any runtime error and
' record it through AddTraceErr instead of raising it to the caller. The centering methods all
' work the same way: read the window's current screen rectangle, pick a monitor area, and move the
' window so that its unchanged size sits in the middle of that area.
Option Strict Off
Option Explicit On

Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.ComTypes
Imports EvlaRo
Imports GalvoTra
Imports FTTimer
Imports FenreBex
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.Win32

Namespace FTWin32
Partial Public Class CWin32Helper
#Region "New Interfaces"
    ''' <summary>
    ''' May be Nothing; every trace call in this class first checks that it is not Nothing and that
    ''' IsTraceOn is set, so tracing is optional everywhere.
    ''' </summary>
    Private mobjDiagnostics As CDiag

#End Region

    Private Const mvenmDEFAULT_WATERMARK_FONT_COLOR As genmScreenshotWatermarkFontColor = genmScreenshotWatermarkFontColor.Black
    Private Const mstrDEFAULT_WATERMARK_FONT_NAME As String = "Verdana"
    Private Const mintDEFAULT_WATERMARK_FONT_SIZE As Integer = 26
    Private Const mintDEFAULT_WATERMARK_VISIBILITY As Integer = 18
    Private Const mintDEFAULT_WATERMARK_FONT_ROTATION As Integer = -7

    Private mintPixelsPerInchX As Integer
    Private mintPixelsPerInchY As Integer

    Public Property Diagnostics() As CDiag
        Get
            Diagnostics = mobjDiagnostics
        End Get
        Set
            mobjDiagnostics = Value
            ' The same CDiag is handed to mobjFenreBex so both layers trace to one sink.
            mobjFenreBex.Diagnostics = mobjDiagnostics
        End Set
    End Property

    ''' <summary>
    ''' Returns only the folder of the running executable, without a trailing separator; a program
    ''' at \Tools\App.exe yields \Tools. It is recomputed on every read.
    ''' </summary>
    Public ReadOnly Property GetLocalExePath() As String
        Get
            Dim strResult As String = String.Empty

            Dim stCurrentDirectory As String

            stCurrentDirectory = System.IO.Path.GetDirectoryName(Application.ExecutablePath)

            Return stCurrentDirectory

        End Get
    End Property

    Public ReadOnly Property ProductVersion() As String
        Get
            ' Version data comes from the file of the assembly that contains this class, which may
            ' differ from the host executable, and is read from disk on each property access.
            Dim f As System.Diagnostics.FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location)
            Return f.ProductVersion()
        End Get
    End Property

    Public ReadOnly Property VersionMajor As System.Int32
        Get
            Dim f As System.Diagnostics.FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location)
            Return f.ProductMajorPart()
        End Get
    End Property

    Public ReadOnly Property VersionMinor() As Int32
        Get
            Dim f As System.Diagnostics.FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location)
            Return f.ProductMinorPart()
        End Get
    End Property

    Public ReadOnly Property VersionRevision() As Int32
        Get
            Dim f As System.Diagnostics.FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location)
            Return f.ProductBuildPart()
        End Get
    End Property

    Public ReadOnly Property VersionPrivate() As Int32
        Get
            Dim f As System.Diagnostics.FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location)
            Return f.ProductPrivatePart()
        End Get
    End Property

    ''' <summary>
    ''' Exposes the same helper instance that the Diagnostics setter updates, so callers and this
    ''' class share its state.
    ''' </summary>
    Public ReadOnly Property Win32APIHelper As CWin32APIHelper
        Get
            Return mobjFenreBex
        End Get
    End Property

    ''' <summary>
    ''' ComClass needs this public parameterless constructor for COM creation. Errors are swallowed,
    ''' so if CWin32APIHelper cannot be created mobjFenreBex stays Nothing and later calls raise
    ''' errors that their handlers trace.
    ''' </summary>
    Public Sub New()

        Try
            mobjFenreBex = New CWin32APIHelper

            Call InitializePixelsPerInchValues()

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Brings hwndTarget to the front and makes sure it is visible.
    ''' </summary>
    Public Sub ActivateWindow(ByVal hwndTarget As System.IntPtr)
        On Error GoTo ErrorHandler

        'activates the window that we want.
        Dim lPF_Window As UInteger
        Dim lTheApp As UInteger

        ' If the target already has the foreground, nothing else is done, not even restoring it
        ' from a minimized state.
        If hwndTarget = Me.mobjFenreBex.GetForegroundWindow_API() Then
            Exit Sub
        Else
            ' GetWindowThreadProcessId_API yields the thread that owns each window. The foreground
            ' window's thread is compared with the target's to decide whether their input must be
            ' joined.
            lPF_Window = Me.mobjFenreBex.GetWindowThreadProcessId_API(Me.mobjFenreBex.GetForegroundWindow_API(), IntPtr.Zero)
            lTheApp = Me.mobjFenreBex.GetWindowThreadProcessId_API(hwndTarget, IntPtr.Zero)

            If Not lPF_Window = lTheApp Then

                ' The two threads' input stays joined only for the duration of
                ' SetForegroundWindow, so that the foreground change is accepted across threads.
                ' The attachment is removed straight afterwards so the threads do not stay linked.
                AttachThreadInput(lPF_Window, lTheApp, True)
                SetForegroundWindow(hwndTarget)
                AttachThreadInput(lPF_Window, lTheApp, False)

            Else
                SetForegroundWindow(hwndTarget)
            End If

            ' A minimized window is restored to its previous size; any other window is only shown,
            ' which leaves a maximized window maximized.
            If IsIconic(hwndTarget) Then
                ShowWindow(hwndTarget, FenreBex.genmShowWindow.SW_RESTORE)
            Else
                ShowWindow(hwndTarget, FenreBex.genmShowWindow.SW_SHOW)
            End If
        End If

        On Error Resume Next

        Exit Sub

' Resume Next returns to the statement after the one that failed, so a failing call is traced and
' the remaining steps still run.
ErrorHandler:
        Dim lngErrNum As Integer
        Dim strErrDesc As String

        lngErrNum = Err.Number
        strErrDesc = Err.Description

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, 1)
        End If

        Resume Next

    End Sub
    ''' <summary>
    ''' Passes the call straight to the API helper. On any error the trace is written and False is
    ''' returned.
    ''' </summary>
    Public Function AttachThreadInput(uintThreadIDToAttach As UInteger, uintThreadIDToAttachTo As UInteger, blnAttached As Boolean) As Boolean
        On Error GoTo ErrorHandler
        Dim blnResult As Boolean = False

        blnResult = Me.mobjFenreBex.AttachThreadInput_API(uintThreadIDToAttach, uintThreadIDToAttachTo, blnAttached)

ErrorHandler_ResumeLine:
        On Error Resume Next

        Return blnResult
ErrorHandler:
        Dim lngErrNum As Integer
        Dim strErrDesc As String

        lngErrNum = Err.Number
        strErrDesc = Err.Description

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, 1)
        End If

        ' GoTo rather than Resume leaves the handler for the common exit, which returns blnResult
        ' while it still holds False.
        GoTo ErrorHandler_ResumeLine
    End Function

    ''' <summary>
    ''' When blnTopMost is set, raises the top-level window of hwndTarget above the others.
    ''' Otherwise it drops that window's topmost status and, in NORMAL mode, gives focus back to
    ''' hwndWindowToReactivate after a delay.
    ''' </summary>
    Public Sub BringWindowTopMost(ByVal hwndTarget As IntPtr, ByVal hwndWindowToReactivate As IntPtr, Optional blnTopMost As Boolean = True, Optional intTimeDelay As Integer = 50, Optional venmOpMode As genmOpMode = genmOpMode.NORMAL, Optional blnForceWindowRefresh As Boolean = False, Optional intRefreshWaitInMilliseconds As Integer = 500)
        On Error GoTo ErrorHandler
        Dim lngErrNum As Integer
        Dim strErrDesc As String

        Dim objFTWin32Helper As CWin32Helper
        objFTWin32Helper = New CWin32Helper

        ' Climbs the parent chain until MyGetParent returns zero, so a child control's handle acts
        ' on its top-level window. MyGetParent runs twice per level.
        Dim lParent As IntPtr
        lParent = hwndTarget
        While MyGetParent(lParent) <> IntPtr.Zero
            lParent = MyGetParent(lParent)
        End While

        ' One timer serves every pause below, and the delay parameters are passed to Pause
        ' unchanged.
        Dim dhpt As CHighPerformanceTimer = New CHighPerformanceTimer

        If blnTopMost = True Then
            ' On the topmost path the window is also shown and asked to take the foreground, all
            ' on the top-level ancestor found above.
            SetWindowPos(lParent, New IntPtr(-1), 0, 0, 0, 0, 11)
            ShowWindowAsync(lParent, 5)
            SetForegroundWindow(lParent)

            If blnForceWindowRefresh = True Then
                Dim objFTRect As FenreBex.StructTypes.RECT
                Dim lngWindowHandle As IntPtr
                lngWindowHandle = lParent

                ' The current screen rectangle is kept so that the final MoveWindow can put the
                ' window back in exactly the same place and size.
                Call mobjFenreBex.GetWindowScreenRect(lngWindowHandle, objFTRect)

                Dim intLeft As Integer
                Dim intTop As Integer
                Dim intWidth As Integer
                Dim intHeight As Integer

                intLeft = objFTRect.Left
                intTop = objFTRect.Top
                intWidth = objFTRect.Right - objFTRect.Left
                intHeight = objFTRect.Bottom - objFTRect.Top

                Dim venmOS As genmOperatingSystem
                venmOS = Me.GetOperatingSystem()

                'this technique was discovered by trial and error

                Select Case venmOS
                    ' Only the listed operating-system values get the off-screen resize; any other
                    ' value skips it but still waits below.
                    Case 3, 4, 5, 6, 7, 9, 10, 11, 12, 13, 14, 18

                        InvalidateRgn(lngWindowHandle, IntPtr.Zero, CBool(1))
                        ' The window is moved to three times the primary screen size plus 100,
                        ' e.g. x 5860 and y 3340 on a 1920x1080 screen. It is enlarged by 5
                        ' pixels, shrunk back, then returned with repaint set. These first moves
                        ' pass 0 for repaint, and the size change forces the redraw.
                        MoveWindow(lngWindowHandle, My.Computer.Screen.Bounds.Width * 3 + 100, My.Computer.Screen.Bounds.Height * 3 + 100, intWidth + 5, intHeight + 5, 0)
                        MoveWindow(lngWindowHandle, My.Computer.Screen.Bounds.Width * 3 + 100, My.Computer.Screen.Bounds.Height * 3 + 100, intWidth, intHeight, 0)
                        MoveWindow(lngWindowHandle, intLeft, intTop, intWidth, intHeight, 1)
                End Select

                ' A zero or negative wait skips the pause.
                If intRefreshWaitInMilliseconds > 0 Then
                    dhpt.Pause(intRefreshWaitInMilliseconds, 0)
                End If

            End If

        Else
            ' The topmost status is removed between two pauses, the second one intTimeDelay long.
            ' Focus goes back to hwndWindowToReactivate only in NORMAL mode, so other modes leave
            ' focus where it is.
            dhpt.Pause(10, 0)
            SetWindowPos(lParent, New IntPtr(-2), 0, 0, 0, 0, 3)
            dhpt.Pause(intTimeDelay, 0)

            If venmOpMode = genmOpMode.NORMAL Then
                ActivateWindow(hwndWindowToReactivate)
            End If

        End If

        On Error Resume Next

        dhpt = Nothing

        Exit Sub
ErrorHandler:
        lngErrNum = Err.Number
        strErrDesc = Err.Description

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, 1)
        End If

        Resume Next
    End Sub

    ''' <summary>
    ''' Centers the window on the full bounds described by objScreenInfo, using its X, Y, Width and
    ''' Height rather than the work-area values it also carries.
    ''' </summary>
    Public Sub CenterFormByMonitorFromScreenInfo(ByVal hwndFormToCenter As System.IntPtr, ByVal objScreenInfo As CScreenInfo)
        On Error GoTo ErrorHandler
        Dim lngErrNum As Integer
        Dim strErrDesc As String

        Dim tmpRECT As RECT
        Dim wrRect As Rectangle

        ' The entry trace dumps every field of objScreenInfo, with handles in hex, so a misplaced
        ' window can be matched to the monitor data it was given.
        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 0, 6)
            With objScreenInfo
                Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Inbound params -> (hwndFormToCenter=" & Hex(CInt(hwndFormToCenter)).ToString & ")" & "(objScreenInfo: Hwnd=" & Hex(CInt(.hwnd)).ToString & ", X=" & .X & ", Y=" & .Y & ", DeviceName='" & .DeviceName & "', Primary=" & .Primary & ", WorkAreaWidth=" & .WorkAreaWidth & ", WorkAreaHeight=" & .WorkAreaHeight & ", Width=" & .Width & ", Height=" & .Height & ")", 0, 0, False, 6, True, False)
            End With

        End If

        ' Only the size of the current rectangle is used; its position is discarded.
        Call GetWindowScreenRect(hwndFormToCenter, tmpRECT)

        wrRect.X = tmpRECT.Left
        wrRect.Y = tmpRECT.Top
        wrRect.Width = tmpRECT.Right - tmpRECT.Left
        wrRect.Height = tmpRECT.Bottom - tmpRECT.Top

        ' With Option Strict Off the halving yields a Double that is converted to an integer
        ' coordinate with round-half-to-even. An 801-pixel-wide window on a screen at X 1920 that
        ' is 1920 wide gives 1920 + 559.5 = 2479.5, which becomes 2480.
        MoveWindow(hwndFormToCenter, objScreenInfo.X + (objScreenInfo.Width - wrRect.Width) / 2, objScreenInfo.Y + (objScreenInfo.Height - wrRect.Height) / 2, wrRect.Width, wrRect.Height, 1)

        On Error Resume Next
        tmpRECT = Nothing
        wrRect = Nothing

        ' The exit trace is written only when diagnostics exist, matching the guarded entry trace.
        If Me.mobjDiagnostics Is Nothing Then
            Exit Sub
        End If

        If Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 0, 6)
        End If

        Exit Sub
' Errors resume on the next line, so a failed step is traced and the move and the exit trace still
' run.
ErrorHandler:
        lngErrNum = Err.Number
        strErrDesc = Err.Description

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, 1)
        End If

        Resume Next
    End Sub
    ''' <summary>
    ''' Centers the window in the working area of the monitor that Screen.FromHandle picks for
    ''' hwndSourceForm, so the taskbar area is left out.
    ''' </summary>
    Public Sub CenterFormByMonitorFromWindow(ByVal hwndFormToCenter As System.IntPtr, ByVal hwndSourceForm As IntPtr)
        On Error GoTo ErrorHandler

        Dim lngErrNum As Integer
        Dim strErrDesc As String

        Dim tmpRECT As RECT
        Dim wrRect As Rectangle

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 0, 6)
            Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Inbound params -> (hwndFormToCenter=" & Hex(CInt(hwndFormToCenter)).ToString & ")" & "(hwndSourceForm=" & Hex(CInt(hwndSourceForm)).ToString & ")", 0, 0, False, 6, True, False)

        End If

        Dim objTheSourceScreen As Screen

        ' Screen.FromHandle returns the display holding the largest part of the window, or the
        ' nearest one, so a screen is available even when the source window lies off every
        ' monitor.
        objTheSourceScreen = Screen.FromHandle(hwndSourceForm)

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "ScreenInfoDump -> (BitsPerPixel=" & objTheSourceScreen.BitsPerPixel & ")", 0, 0, False, 6, True, False)
            Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "ScreenInfoDump -> (Bounds=" & objTheSourceScreen.Bounds.ToString & ")", 0, 0, False, 6, True, False)
            Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "ScreenInfoDump -> (DeviceName=" & objTheSourceScreen.DeviceName & ")", 0, 0, False, 6, True, False)
            Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "ScreenInfoDump -> (Primary=" & objTheSourceScreen.Primary & ")", 0, 0, False, 6, True, False)
            Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "ScreenInfoDump -> (WorkingArea=" & objTheSourceScreen.WorkingArea.ToString & ")", 0, 0, False, 6, True, False)

            ' The exit trace is written here, before the move, so the trace shows the exit even
            ' when the move later fails.
            Me.mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 0, 6)

        End If

        Call GetWindowScreenRect(hwndFormToCenter, tmpRECT)

        wrRect.X = tmpRECT.Left
        wrRect.Y = tmpRECT.Top
        wrRect.Width = tmpRECT.Right - tmpRECT.Left
        wrRect.Height = tmpRECT.Bottom - tmpRECT.Top

        ' Uses the same halving and rounding as the other centering methods, but measured against
        ' WorkingArea rather than Bounds.
        MoveWindow(hwndFormToCenter, objTheSourceScreen.WorkingArea.X + (objTheSourceScreen.WorkingArea.Width - wrRect.Width) / 2, objTheSourceScreen.WorkingArea.Y + (objTheSourceScreen.WorkingArea.Height - wrRect.Height) / 2, wrRect.Width, wrRect.Height, 1)

        On Error Resume Next

        Exit Sub
ErrorHandler:
        lngErrNum = Err.Number
        strErrDesc = Err.Description

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, 1)

        End If

        Resume Next

    End Sub
    ''' <summary>
    ''' Picks the monitor whose working area overlaps the parent form the widest and centers the
    ''' window in that monitor's whole working area, keeping the window's size.
    ''' </summary>
    Public Sub CenterFormOnParentFormScreen(ByVal hwndFormToCenter As System.IntPtr, ByVal hwndParentForm As System.IntPtr)
        On Error GoTo ErrorHandler

        Dim lngErrNum As Integer
        Dim strErrDesc As String

        Dim moveTargetWidth As Integer
        Dim moveTargetHeight As Integer
        Dim i As Integer
        Dim MonitorCount As Integer
        Dim ps As Rectangle
        Dim target As Rectangle
        Dim overlap As Rectangle
        Dim larget As Rectangle
        Dim screenIndex As Integer
        Dim intPrimaryScreenIndex As Integer
        Dim parent As RECT
        Dim target2 As RECT
        Dim targetWindow As Rectangle

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 0, 6)
            Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Inbound params -> (hwndFormToCenter=" & Hex(CInt(hwndFormToCenter)).ToString & ")" & "(hwndParentForm=" & Hex(CInt(hwndParentForm)).ToString & ")", 0, 0, False, 6, True, False)

        End If

        ' The loop bound comes from GetMonitorCount while the rectangles come from
        ' Screen.AllScreens, so the two must agree on the number of monitors.
        MonitorCount = Me.GetMonitorCount()

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Monitor count -> (intMonitorCount=" & MonitorCount.ToString & ")", 0, 0, False, 6, True, False)
        End If

        Dim s As Screen()
        Dim d As Screen

        s = Screen.AllScreens
        d = Screen.PrimaryScreen

        ' The primary index is only traced; it plays no part in choosing the monitor.
        intPrimaryScreenIndex = Array.IndexOf(s, d)

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Primary Screen index (zero-based) -> (intPrimaryScreenIndex=" & intPrimaryScreenIndex.ToString & ")", 0, 0, False, 6, True, False)
        End If

        ' The parent's rectangle is used only for the overlap test; the child's rectangle supplies
        ' the size to keep.
        Call GetWindowScreenRect(hwndParentForm, parent)

        Call GetWindowScreenRect(hwndFormToCenter, target2)

        targetWindow.X = target2.Left
        targetWindow.Y = target2.Top
        targetWindow.Width = target2.Right - target2.Left
        targetWindow.Height = target2.Bottom - target2.Top

        ' Only width decides, and ties keep the earlier monitor. A parent spanning x 1700 to 2300
        ' over monitors covering 0 to 1920 and 1920 to 3840 overlaps them by 220 and 380, so index
        ' 1 wins. With no overlap, screenIndex stays 0, the first entry of AllScreens, which need
        ' not be the primary.
        For i = 0 To MonitorCount - 1
            ps = New Rectangle(s(i).WorkingArea.X, s(i).WorkingArea.Y, s(i).WorkingArea.Width, s(i).WorkingArea.Height)
            ' The overlap is measured against the rectangle of the parent form.
            overlap = Rectangle.Intersect(ps, Rectangle.FromLTRB(parent.Left, parent.Top, parent.Right, parent.Bottom))
            If Not overlap.IsEmpty Then
                If larget.IsEmpty OrElse larget.Width < overlap.Width Then
                    larget.X = overlap.X
                    larget.Y = overlap.Y
                    larget.Width = overlap.Width
                    larget.Height = overlap.Height
                    screenIndex = i
                End If
            End If
        Next

        moveTargetWidth = targetWindow.Width
        moveTargetHeight = targetWindow.Height

        ' The overlap rectangle is replaced by the chosen monitor's full working area before
        ' centering.
        larget = s(screenIndex).WorkingArea

        MoveWindow(hwndFormToCenter, larget.X + (larget.Width - targetWindow.Width) / 2, larget.Y + (larget.Height - targetWindow.Height) / 2, targetWindow.Width, targetWindow.Height, 1)

' This label is reached by GoTo from the handler, not by Resume Next, so a failure skips every
' remaining step and only the exit trace runs.
ErrorHandler_ResumeLine:
        On Error Resume Next

        If Me.mobjDiagnostics Is Nothing Then
            Exit Sub
        End If

        If Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 0, 6)
        End If

        Exit Sub
ErrorHandler:
        lngErrNum = Err.Number
        strErrDesc = Err.Description

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, 1)
        End If

        GoTo ErrorHandler_ResumeLine

    End Sub
    ''' <summary>
    ''' Chooses the monitor the same way as CenterFormOnParentFormScreen, but the parent area comes
    ''' from a CRect instead of a window handle, and each monitor and overlap is traced.
    ''' </summary>
    Public Sub CenterFormOnScreenContainingRect(ByVal hwndFormToCenter As System.IntPtr, ByVal objParentFormRect As CRect)
        On Error GoTo ErrorHandler

        Dim lngErrNum As Integer
        Dim strErrDesc As String

        Dim moveTargetWidth As Integer
        Dim moveTargetHeight As Integer
        Dim i As Integer
        Dim MonitorCount As Integer
        Dim ps As Rectangle
        Dim target As Rectangle
        Dim overlap As Rectangle
        Dim larget As Rectangle
        Dim screenIndex As Integer
        Dim intPrimaryScreenIndex As Integer
        Dim targetWindowRect As RECT
        Dim objChildFormRectangle As Rectangle
        Dim objParentFormRectangle As Rectangle

        Dim intMoveCoordX As Integer
        Dim intMoveCoordY As Integer
        Dim intMoveWidth As Integer
        Dim intMoveHeight As Integer

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 0, 6)
            Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Inbound params -> (hwndFormToCenter=" & Hex(CInt(hwndFormToCenter)).ToString & ")" & "(objParentFormRect: L=" & objParentFormRect.Left & ", T=" & objParentFormRect.Top & ", W=" & objParentFormRect.Width & ", H=" & objParentFormRect.Height & ")", 0, 0, False, 6, True, False)

        End If

        MonitorCount = Me.GetMonitorCount()

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Monitor count -> (intMonitorCount=" & MonitorCount.ToString & ")", 0, 0, False, 6, True, False)
        End If

        Dim s As Screen()
        Dim d As Screen

        s = Screen.AllScreens
        d = Screen.PrimaryScreen

        intPrimaryScreenIndex = Array.IndexOf(s, d)

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Primary Screen index (zero-based) -> (intPrimaryScreenIndex=" & intPrimaryScreenIndex.ToString & ")", 0, 0, False, 6, True, False)
        End If

        Call GetWindowScreenRect(hwndFormToCenter, targetWindowRect)

        objChildFormRectangle.X = targetWindowRect.Left
        objChildFormRectangle.Y = targetWindowRect.Top
        objChildFormRectangle.Width = targetWindowRect.Right - targetWindowRect.Left
        objChildFormRectangle.Height = targetWindowRect.Bottom - targetWindowRect.Top

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then

            Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Child form (objChildFormRectangle) -> (X=" & objChildFormRectangle.X & ")(Y=" & objChildFormRectangle.Y & ")(Width=" & objChildFormRectangle.Width & ")(Height=" & objChildFormRectangle.Height & ")", 0, 0, False, 6, True, False)
        End If

        objParentFormRectangle.X = objParentFormRect.Left
        objParentFormRectangle.Y = objParentFormRect.Top
        ' Width and height are derived from Right minus Left and Bottom minus Top, not from the
        ' CRect Width and Height values that the entry trace prints.
        objParentFormRectangle.Width = objParentFormRect.Right - objParentFormRect.Left
        objParentFormRectangle.Height = objParentFormRect.Bottom - objParentFormRect.Top

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then

            Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Parent form (objParentFormRectangle) -> (X=" & objParentFormRectangle.X & ")(Y=" & objParentFormRectangle.Y & ")(Width=" & objParentFormRectangle.Width & ")(Height=" & objParentFormRectangle.Height & ")", 0, 0, False, 6, True, False)
        End If

        For i = 0 To MonitorCount - 1
            ps = New Rectangle(s(i).WorkingArea.X, s(i).WorkingArea.Y, s(i).WorkingArea.Width, s(i).WorkingArea.Height)

            If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceDivider("-", 0, 20, 6)
                ' Monitors are numbered from 1 in this trace line, while the keeper line reports
                ' the zero-based screenIndex.
                Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Monitor " & (i + 1).ToString & " Screen ->(X=" & ps.X & ")(Y=" & ps.Y & ")(Width=" & ps.Width & ")(Height=" & ps.Height & ")", 0, 0, False, 6, True, False)
            End If

            overlap = Rectangle.Intersect(ps, objParentFormRectangle)

            If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Overlap ->(X=" & overlap.X & ")(Y=" & overlap.Y & ")(Width=" & overlap.Width & ")(Height=" & overlap.Height & ")", 0, 0, False, 6, True, False)

            End If

            If Not overlap.IsEmpty Then
                If larget.IsEmpty OrElse larget.Width < overlap.Width Then
                    larget.X = overlap.X
                    larget.Y = overlap.Y
                    larget.Width = overlap.Width
                    larget.Height = overlap.Height
                    screenIndex = i

                    If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
                        Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "New Keeper Monitor -> " & screenIndex.ToString, 0, 0, False, 6, True, False)

                    End If

                End If
            End If
        Next

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceDivider("-", 0, 20, 6)
        End If

        moveTargetWidth = objChildFormRectangle.Width
        moveTargetHeight = objChildFormRectangle.Height

        ' If no monitor overlaps the parent rectangle, index 0 is used, as in the handle-based
        ' version.
        larget = s(screenIndex).WorkingArea

        ' The target is computed into variables first so it can be traced before MoveWindow;
        ' rounding works as in the other centering methods.
        intMoveCoordX = larget.X + (larget.Width - objChildFormRectangle.Width) / 2
        intMoveCoordY = larget.Y + (larget.Height - objChildFormRectangle.Height) / 2

        intMoveWidth = objChildFormRectangle.Width
        intMoveHeight = objChildFormRectangle.Height

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Move window to -> (L=" & intMoveCoordX & ")(T=" & intMoveCoordY & ")(W=" & intMoveWidth & ")(H=" & intMoveHeight & ")", 0, 0, False, 6, True, False)
        End If

        MoveWindow(hwndFormToCenter, intMoveCoordX, intMoveCoordY, intMoveWidth, intMoveHeight, 1)

ErrorHandler_ResumeLine:
        On Error Resume Next

        If Me.mobjDiagnostics Is Nothing Then
            Exit Sub
        End If

        If Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 0, 6)
        End If

        Exit Sub
ErrorHandler:
        lngErrNum = Err.Number
        strErrDesc = Err.Description

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, 1)
        End If

        ' As in the handle-based version, a failure jumps past the move to the exit trace.
        GoTo ErrorHandler_ResumeLine

    End Sub
    ''' <summary>
    ''' Returns False when the call into mobjFenreBex raises, because blnResult is still at its
    ''' default; on success Return leaves before the handler.
    ''' </summary>
    Public Function CloseFoxtrot64Exe(blnForceClose As Boolean) As Boolean
        On Error GoTo ErrorHandler

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Call Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Bef calling -> mobjFenreBex.CloseFoxtrot64Exe()", 1, 0, False, 0, True, False)
        End If

        Dim blnResult As Boolean
        ' blnForceClose is forwarded unchanged and the helper's result is returned as it is. The
        ' before and after trace items bracket the call, so a hang or error inside it shows up in
        ' the trace.
        blnResult = Me.mobjFenreBex.CloseFoxtrot64Exe(blnForceClose)

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Call Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Aft calling -> mobjFenreBex.CloseFoxtrot64Exe() -> Returned -> " & blnResult.ToString(), 1, 0, False, 0, True, False)
        End If

        On Error Resume Next

        Return blnResult

ErrorHandler:
        Dim lngErrNum As Integer
        Dim strErrDesc As String

        lngErrNum = Err.Number
        strErrDesc = Err.Description

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Call Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDesc, 0, 1)
        End If

        Return blnResult

    End Function

End Class
End Namespace
