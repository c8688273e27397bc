' Resolves which display a window sits on and exposes that display's size, working area, origin,
' device name and primary flag as COM-visible properties. Setting hwnd, or calling SetupScreenInfo
' directly, looks up the screen with Screen.FromHandle and caches it, and every getter reads from
' that cache. Until setup has run, the getters return an empty string, zero or False. If a
' diagnostics object has been assigned before setup and tracing is on, setup writes enter, dump,
' exit and error trace lines through it.
Imports System.Reflection
Imports System.Windows.Forms
Namespace FTWin32
<ComClass()>
Public Class CScreenInfo
    Private mobjFTWin32 As CWin32Helper
    ''' <summary>
    ''' Cached screen; stays Nothing until SetupScreenInfo succeeds, which is why each getter checks
    ''' it first.
    ''' </summary>
    Private mobjScreenScreenInfo As Screen
    ''' <summary>
    ''' Optional; every use is null-checked, so with no diagnostics assigned, setup runs without
    ''' tracing.
    ''' </summary>
    Private mobjDiagnostics As EvlaRo.CDiag
    Private mhwnd As IntPtr
    Public ReadOnly Property DeviceName() As String
        Get
            If mobjScreenScreenInfo IsNot Nothing Then
                DeviceName = mobjScreenScreenInfo.DeviceName
            Else
                DeviceName = ""
            End If
        End Get
    End Property
    Public WriteOnly Property Diagnostics() As EvlaRo.CDiag
        Set(Value As EvlaRo.CDiag)
            mobjDiagnostics = Value
        End Set
    End Property
    ''' <summary>
    ''' Full display bounds, including any taskbar; for a 1920x1080 display with a 40-pixel bottom
    ''' taskbar this is 1080 while WorkAreaHeight is 1040.
    ''' </summary>
    Public ReadOnly Property Height() As Integer
        Get
            If mobjScreenScreenInfo IsNot Nothing Then
                Height = mobjScreenScreenInfo.Bounds.Height
            Else
                Height = 0
            End If
        End Get
    End Property
    Public ReadOnly Property WorkAreaHeight() As Integer
        Get
            If mobjScreenScreenInfo IsNot Nothing Then
                WorkAreaHeight = mobjScreenScreenInfo.WorkingArea.Height
            Else
                WorkAreaHeight = 0
            End If
        End Get
    End Property
    ''' <summary>
    ''' Each assignment re-resolves the screen, even for the same handle, so reassigning after a
    ''' window moves to another monitor refreshes every getter.
    ''' </summary>
    Public Property hwnd() As IntPtr
        Get
            hwnd = mhwnd
        End Get
        Set(Value As IntPtr)
            mhwnd = Value
            ' This will end up setting up the Screen object based on the passed in hwnd (which
            ' should be the form to check)
            SetupScreenInfo(mhwnd)
        End Set
    End Property
    Public ReadOnly Property Primary() As Boolean
        Get
            If mobjScreenScreenInfo IsNot Nothing Then
                Primary = mobjScreenScreenInfo.Primary
            Else
                Primary = False
            End If
        End Get
    End Property
    Public ReadOnly Property Width() As Integer
        Get
            If mobjScreenScreenInfo IsNot Nothing Then
                Width = mobjScreenScreenInfo.Bounds.Width
            Else
                Width = 0
            End If
        End Get
    End Property
    Public ReadOnly Property WorkAreaWidth() As Integer
        Get
            If mobjScreenScreenInfo IsNot Nothing Then
                WorkAreaWidth = mobjScreenScreenInfo.WorkingArea.Width
            Else
                WorkAreaWidth = 0
            End If
        End Get
    End Property
    ''' <summary>
    ''' Taken from WorkingArea, not Bounds, so with a 40-pixel taskbar docked on the left of a
    ''' display starting at 0, X is 40.
    ''' </summary>
    Public ReadOnly Property X() As Integer
        Get
            If mobjScreenScreenInfo IsNot Nothing Then
                X = mobjScreenScreenInfo.WorkingArea.X
            Else
                X = 0
            End If
        End Get
    End Property
    Public ReadOnly Property Y() As Integer
        Get
            If mobjScreenScreenInfo IsNot Nothing Then
                Y = mobjScreenScreenInfo.WorkingArea.Y
            Else
                Y = 0
            End If
        End Get
    End Property

    Public Sub New()
        MyBase.New()
        ' Create automatically to help reduce coding complexity
        Try
            ' A failure creating the helper is swallowed, so construction always completes and the
            ' field may stay Nothing.
            mobjFTWin32 = New CWin32Helper
        Catch ex As Exception
        End Try
    End Sub

    ' Setup (initialize the object to current screen size)
    Public Sub SetupScreenInfo(ByVal hwnd As IntPtr)
        ' Any runtime error jumps to ErrorHandler, which logs it and resumes, so this method never
        ' raises an error to its caller.
        On Error GoTo ErrorHandler

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod, 3, GalvoTra.genmTraceLineColor.Normal)
            End If
        End If

        '   Determine which Screen we are working with
        mobjScreenScreenInfo = Screen.FromHandle(hwnd)
        If mobjScreenScreenInfo IsNot Nothing Then
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    ' The dump happens only when a screen was resolved and tracing is on; all
                    ' lines use trace level 3 like the enter and exit lines.
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "ScreenInfoDump -> " & _
                        "(BitsPerPixel=" & mobjScreenScreenInfo.BitsPerPixel & ")", 3, 0, False, GalvoTra.genmTraceLineColor.Normal, True, False)
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "ScreenInfoDump -> " &
                            "(Bounds=" & mobjScreenScreenInfo.Bounds.ToString & ")", 3, 0, False, GalvoTra.genmTraceLineColor.Normal, True, False)
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "ScreenInfoDump -> " &
                            "(DeviceName='" & mobjScreenScreenInfo.DeviceName & "')", 3, 0, False, GalvoTra.genmTraceLineColor.Normal, True, False)
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "ScreenInfoDump -> " &
                            "(Primary=" & mobjScreenScreenInfo.Primary & ")", 3, 0, False, GalvoTra.genmTraceLineColor.Normal, True, False)
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "ScreenInfoDump -> " &
                            "(WorkingArea=" & mobjScreenScreenInfo.WorkingArea.ToString & ")", 3, 0, False, GalvoTra.genmTraceLineColor.Normal, True, False)
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "ScreenInfoDump -> " &
                            "(WorkAreaWidth=" & mobjScreenScreenInfo.WorkingArea.Width.ToString & ")", 3, 0, False, GalvoTra.genmTraceLineColor.Normal, True, False)
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "ScreenInfoDump -> " &
                            "(InfoBounds= " & mobjScreenScreenInfo.Bounds.Width.ToString & ")", 3, 0, False, GalvoTra.genmTraceLineColor.Normal, True, False)

                End If
            End If
        Else
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "mobjScreenScreenInfo is Nothing!)", 3, 0, False, GalvoTra.genmTraceLineColor.Normal, True, False)
                End If
            End If
        End If

        ' From here on, errors are ignored in place rather than re-entering the handler, so a
        ' failing exit trace cannot loop back into the error path.
        On Error Resume Next
        ' Cleanup after ourselves
        If mobjDiagnostics Is Nothing Then Exit Sub
        If Me.mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod, 3, GalvoTra.genmTraceLineColor.Normal)
        End If

        ' Needed so the normal path does not fall through into ErrorHandler.
        Exit Sub
ErrorHandler:
        ' Err is copied before any further calls, because the tracing calls could reset it.
        Dim _error_number As Integer = Err.Number
        Dim _error_description As String = Err.Description
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, _error_number, _error_description, 3, GalvoTra.genmTraceLineColor.Red)
            End If
        End If
        ' Returns to the statement after the one that failed, so the remaining setup and tracing
        ' steps still run.
        Resume Next
    End Sub


End Class
End Namespace
