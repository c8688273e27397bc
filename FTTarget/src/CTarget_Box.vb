' Draws a colored frame around the working area of every attached monitor for a set time, then
' hides and closes it. Each frame is built from four borderless, top-most forms per screen.
' DisplayBoxOnAllScreens drives the run: it resolves the color from BoxColor, asks
' CreateTopBanner, CreateBottomBanner, CreateRightBanner and CreateLeftBanner to size each strip
' and report its screen position through ByRef integers, and shows all strips. It then blocks in
' DisplayTimeWait, which polls a high-performance timer, posts a countdown through RunSettings and
' stops early on a break or pause. Thickness, opacity and time units come from enum properties
' that private helpers map to pixels, opacity and a unit flag, each falling back to a default on
' an unexpected value. RunSettings must be assigned before a display call, while Diagnostics is
' optional because every trace call is guarded by a check for Nothing.
Imports System.Drawing
Imports System.Windows.Forms
Imports GalvoTra
Imports FTWin32
Imports EvlaRo
Imports JalriRel
Imports FTTimer

<ComClass()> Partial Public Class CTarget_Box

    ' The window that the suspcious code is going to occur in
    Private mobjFoxtrotScreen As CScreenInfo

    ' Win32 Helper unmanaged class for all the ByRef calls
    Private mobjFTWin32 As CWin32Helper

    ' Diagnostics and tracing
    Private mobjDiagnostics As CDiag

    ' Sleep is handled here
    Private mobjTimer As CHighPerformanceTimer

    ''' <summary>
    ''' Supplies the status line that DisplayTimeWait writes its countdown to, and the break and
    ''' pause state it polls; DisplayTimeWait uses it without checking it for Nothing, so it must be
    ''' assigned before a box is displayed.
    ''' </summary>
    Private mobjRunSettings As CRunSettings


    '  Box Colors

    Private moleBOXCOLOR_MAROON As Color = Color.FromArgb(&HB3, &H1, &H1)
    Private moleBOXCOLOR_RED As Color = Color.FromArgb(&HFF, &H0, &H0)
    Private moleBOXCOLOR_ORANGE As Color = Color.FromArgb(&HFF, &H82, &H4)
    Private moleBOXCOLOR_GOLD As Color = Color.FromArgb(&HFF, &HC0, &H0)
    Private moleBOXCOLOR_YELLOW As Color = Color.FromArgb(&HFF, &HFC, &H0)
    Private moleBOXCOLOR_LIME As Color = Color.FromArgb(&H92, &HD0, &H50)
    Private moleBOXCOLOR_GREEN As Color = Color.FromArgb(&H0, &HB0, &H50)
    Private moleBOXCOLOR_AQUA As Color = Color.FromArgb(&H51, &HBA, &HFF)
    Private moleBOXCOLOR_BLUE As Color = Color.FromArgb(&HE, &H73, &HFF)
    Private moleBOXCOLOR_NAVY As Color = Color.FromArgb(&H0, &H5, &HE0)
    Private moleBOXCOLOR_PURPLE As Color = Color.FromArgb(&H94, &H37, &HFD)
    Private moleBOXCOLOR_VIOLET As Color = Color.FromArgb(&HD7, &H53, &HFD)
    Private moleBOXCOLOR_PINK As Color = Color.FromArgb(&HFE, &H9C, &HED)
    Private moleBOXCOLOR_SILVER As Color = Color.FromArgb(&HB2, &HB2, &HB2)
    Private moleBOXCOLOR_GRAY As Color = Color.FromArgb(&H86, &H86, &H86)
    ''' <summary>
    ''' GetColorFromEnum copies one of these sixteen values into moleBoxColor. They are instance
    ''' fields rather than constants, so each CTarget_Box carries its own copy.
    ''' </summary>
    Private moleBOXCOLOR_BLACK As Color = Color.FromArgb(&H1, &H1, &H1)

    '  Transparency
    Private mdblBOXTRANSPARENCY_NONE As Double = 1.0
    ''' <summary>
    ''' Used as Form.Opacity values, where 1.0 is fully opaque and smaller values let more of the
    ''' screen show through. The NONE value is also the fallback for an unexpected transparency
    ''' enum.
    ''' </summary>
    Private mdblBOXTRANSPARENCY_SOME As Double = 0.4
    Private mdblBOXTRANSPARENCY_VERY As Double = 0.25

    '  Thickness
    Private mintTHICKNESS_TINY As Integer = 6
    ''' <summary>
    ''' Pixel widths of each strip. The top and bottom strips are this tall; the side strips are
    ''' this wide and are shortened by twice this value so they fit between the top and bottom
    ''' strips.
    ''' </summary>
    Private mintTHICKNESS_SMALL As Integer = 12
    Private mintTHICKNESS_MEDIUM As Integer = 30
    Private mintTHICKNESS_LARGE As Integer = 60

    ''' <summary>
    ''' The resolved box color. Only GetColorFromEnum writes it, and every Create*Banner method
    ''' reads it as the form BackColor. A caller that uses a public Create*Banner method directly
    ''' gets whatever color the last GetColorFromEnum call left here.
    ''' </summary>
    Private moleBoxColor As Color
    Private mhwnd As IntPtr
    Private mintMonitorCount As Integer
    ''' <summary>
    ''' Chosen by BoxColor; has no effect until GetColorFromEnum turns it into moleBoxColor at the
    ''' start of DisplayBoxOnAllScreens.
    ''' </summary>
    Private mvenmBoxColor As genmBoxColor
    Private mvenmBoxThickness As genmBoxThickness
    Private mvenmBoxTransparency As genmBoxTransparency
    ''' <summary>
    ''' Decides whether DisplayTime counts seconds or milliseconds; GetDiplayTimeTypeFromEnum treats
    ''' any unexpected value as seconds.
    ''' </summary>
    Private mvenmBoxDisplayTimeType As genmBoxDisplayTimeType
    Private mstrMessage As String
    ''' <summary>
    ''' Display length in the unit chosen by mvenmBoxDisplayTimeType. DisplayBoxOnAllScreens
    ''' replaces 0 with 1, while a negative value reaches DisplayTimeWait and makes it fail.
    ''' </summary>
    Private mdblDisplayTime As Double
    ''' <summary>
    ''' Filled by the constructor with a new GUID in upper case; the GUID property can replace it.
    ''' </summary>
    Private mstrGUID As String


    ''' <summary>
    ''' Forwards the new diagnostics object to the screen-info helper when that helper exists, so
    ''' both objects trace to the same place even when Diagnostics is set after construction.
    ''' </summary>
    Public Property Diagnostics As CDiag
        Get
            ' Returns the stored reference; Nothing here disables all tracing in this class.
            Diagnostics = mobjDiagnostics
        End Get
        Set(ByVal value As CDiag)
            mobjDiagnostics = value
            ' The constructor may have failed to create mobjFoxtrotScreen, so the forward is
            ' skipped in that case rather than raising an error.
            If Not IsNothing(mobjFoxtrotScreen) Then
                mobjFoxtrotScreen.Diagnostics = mobjDiagnostics
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only the enum is stored here; the matching Color is looked up later by GetColorFromEnum.
    ''' </summary>
    Public Property BoxColor() As genmBoxColor
        Get
            BoxColor = mvenmBoxColor
        End Get
        Set(ByVal value As genmBoxColor)
            ' Setting this after a display has started changes nothing on screen, because
            ' moleBoxColor is resolved once per DisplayBoxOnAllScreens call.
            mvenmBoxColor = value
        End Set
    End Property

    ''' <summary>
    ''' Read by GetThicknessFromEnum each time a banner is created, so a change applies to the next
    ''' banner built.
    ''' </summary>
    Public Property BoxThickness() As genmBoxThickness
        Get
            BoxThickness = mvenmBoxThickness
        End Get
        Set(ByVal value As genmBoxThickness)
            mvenmBoxThickness = value
        End Set
    End Property

    ''' <summary>
    ''' Besides setting Opacity, the NONE value makes DisplayBoxOnAllScreens refresh the forms twice
    ''' after the wait.
    ''' </summary>
    Public Property BoxTransparency() As genmBoxTransparency
        Get
            BoxTransparency = mvenmBoxTransparency
        End Get
        Set(ByVal value As genmBoxTransparency)
            mvenmBoxTransparency = value
        End Set
    End Property

    ''' <summary>
    ''' Read by DisplayTimeWait through GetDiplayTimeTypeFromEnum to decide whether DisplayTime is
    ''' multiplied by 1000.
    ''' </summary>
    Public Property BoxDisplayTimeType() As genmBoxDisplayTimeType
        Get
            BoxDisplayTimeType = mvenmBoxDisplayTimeType
        End Get
        Set(ByVal value As genmBoxDisplayTimeType)
            mvenmBoxDisplayTimeType = value
        End Set
    End Property

    ''' <summary>
    ''' For example, 2.5 with the seconds type gives a 2500 ms wait, and 2.5 with the milliseconds
    ''' type gives 2.5 ms.
    ''' </summary>
    Public Property DisplayTime() As Double
        Get
            DisplayTime = mdblDisplayTime
        End Get
        Set(ByVal value As Double)
            mdblDisplayTime = value
        End Set
    End Property

    ''' <summary>
    ''' Like Diagnostics, the handle is pushed to the screen-info helper when that helper exists,
    ''' keeping the two in step.
    ''' </summary>
    Public Property hwnd() As IntPtr
        Get
            hwnd = mhwnd
        End Get
        Set(ByVal value As IntPtr)
            mhwnd = value
            If Not IsNothing(mobjFoxtrotScreen) Then
                ' The forward happens on each assignment, so the helper always sees the latest
                ' handle that was set here.
                mobjFoxtrotScreen.hwnd = mhwnd
            End If
        End Set
    End Property


    ''' <summary>
    ''' The setter accepts any string, including one that is not a GUID.
    ''' </summary>
    Public Property GUID() As String
        Get
            GUID = mstrGUID
        End Get
        Set(ByVal value As String)
            mstrGUID = value
        End Set
    End Property

    ''' <summary>
    ''' The text that CreateMessageBanner places in a centered label; none of the other banner
    ''' methods read it.
    ''' </summary>
    Public Property Messaage() As String
        Get
            Messaage = mstrMessage
        End Get
        Set(ByVal value As String)
            mstrMessage = value
        End Set
    End Property

    ''' <summary>
    ''' DisplayTimeWait calls UpdateExecutionStatus, BreakButtonClicked and RunState on this object,
    ''' so it must be set before DisplayBoxOnAllScreens or DisplayTimeWait runs.
    ''' </summary>
    Public Property RunSettings() As CRunSettings
        Get
            RunSettings = mobjRunSettings
        End Get
        Set(ByVal value As CRunSettings)
            mobjRunSettings = value
        End Set
    End Property

    ''' <summary>
    ''' Creates the helper objects and a fresh GUID. Any exception is only printed to the debug
    ''' output, so a failed construction leaves the later fields as Nothing instead of raising an
    ''' error to the caller.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Try
            ' The helpers are created in this order, so if one constructor throws, the fields
            ' assigned after it, including mstrGUID, stay unset.
            mobjFTWin32 = New CWin32Helper
            mobjFoxtrotScreen = New CScreenInfo
            mobjTimer = New CHighPerformanceTimer
            ' For example, a new GUID becomes its upper-case hexadecimal text with dashes, so
            ' repeated instances get distinct identifiers.
            mstrGUID = System.Guid.NewGuid.ToString.ToUpper
        Catch e As Exception
            ' The exception goes no further than the debug output; the caller cannot tell from the
            ' return that construction failed.
            System.Diagnostics.Debug.Print(e.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Works in two passes over Screen.AllScreens: the first creates and sizes four forms per
    ''' screen, and the second places and shows them. It then blocks in DisplayTimeWait, refreshes
    ''' opaque boxes, hides everything and waits 100 ms. CleanUp closes all the forms on both
    ''' success and failure, and strError is set only on the failure paths that name a cause.
    ''' </summary>
    Public Function DisplayBoxOnAllScreens(ByRef strError As String) As Boolean
        'A function that displays a colored box around every screen and returns
        'true or false based on whether the box was displayed successfully.
        '
        'Exceptions: None

        Dim objScreen As Screen = Nothing
        ' Left empty until the ReDim below. If the method leaves before that point, the CleanUp
        ' loops index into these empty arrays, and On Error Resume Next skips the resulting
        ' errors.
        Dim objFrmTopBanner() As Form = {}
        Dim objFrmBottomBanner() As Form = {}
        Dim objFrmRightBanner() As Form = {}
        Dim objFrmLeftBanner() As Form = {}
        ' These integer arrays receive the screen coordinates that each Create*Banner method
        ' writes through its ByRef parameters; the second loop reads them back to place each form.
        Dim intTopTop() As Integer = {}
        Dim intTopLeft() As Integer = {}
        Dim intBottomLeft() As Integer = {}
        Dim intBottomTop() As Integer = {}
        Dim intRightLeft() As Integer = {}
        Dim intRightTop() As Integer = {}
        Dim intLeftLeft() As Integer = {}
        Dim intLeftTop() As Integer = {}
        Dim intMonitorCount As Integer
        Dim intWinIndex As Integer
        Dim dblAlertDelay As Double
        ' Both trace settings are passed to every trace call this method makes, so all its entries
        ' share one level and line style.
        Dim intTraceLevel As Integer = 1
        Dim enmTraceLineColor As genmTraceLineColor = CType(3, genmTraceLineColor)
        Dim objHighPerformanceTimer As CHighPerformanceTimer = Nothing
        Dim blnReturnCode As Boolean = False

        ' The handler logs the error and resumes at the next statement, so an exception in any
        ' step does not abort the method; execution simply carries on past the failing line.
        On Error GoTo ErrorHandler


        ' Tracing happens only when a diagnostics object exists and its IsTraceOn flag is set; the
        ' same double check guards every trace call below.
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod(), intTraceLevel,
                                              enmTraceLineColor)
            End If
        End If

        ' Sets the return value to False first, so that any early jump to CleanUp reports failure.
        DisplayBoxOnAllScreens = blnReturnCode


        ' For example, two monitors give an upper bound of 1, so intMonitorCount becomes 2; the
        ' loops below run from 0 to the upper bound, once per monitor.
        Dim objAllScreens As Array = Screen.AllScreens()
        intMonitorCount = objAllScreens.GetUpperBound(0) + 1
        ' When this branch is taken, the method reports the failure in strError and jumps to
        ' CleanUp with a False return.
        If objAllScreens Is Nothing Then
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                 "The call to allscreens failed.")
                End If
            End If
            strError = "The call to allscreens failed."
            GoTo CleanUp
        Else

            ' The color must be resolved before any banner is created, because each Create*Banner
            ' method copies moleBoxColor into the form's BackColor.
            If GetColorFromEnum() = False Then
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                     "The attempt to obtain the form color FAILED.")
                    End If
                End If
                ' This message text starts with an apostrophe, unlike the trace text above it;
                ' callers reading strError see it exactly as written here.
                strError = "'The attempt to obtain the form color FAILED."
                GoTo CleanUp
            Else
                ' ReDim with intMonitorCount gives indexes 0 to intMonitorCount, one more than the
                ' number of screens; the loops only touch indexes 0 to intMonitorCount - 1.
                ReDim objFrmTopBanner(intMonitorCount)
                ReDim objFrmBottomBanner(intMonitorCount)
                ReDim objFrmLeftBanner(intMonitorCount)
                ReDim objFrmRightBanner(intMonitorCount)
                ReDim intTopTop(intMonitorCount)
                ReDim intTopLeft(intMonitorCount)
                ReDim intBottomLeft(intMonitorCount)
                ReDim intBottomTop(intMonitorCount)
                ReDim intRightLeft(intMonitorCount)
                ReDim intRightTop(intMonitorCount)
                ReDim intLeftLeft(intMonitorCount)
                ReDim intLeftTop(intMonitorCount)
                ' This first pass only builds and sizes the forms. None of them is shown until
                ' every strip on every screen has been created, so a failure on any screen
                ' abandons the whole frame before anything appears.
                For intWinIndex = 0 To objAllScreens.GetUpperBound(0)
                    ' Array.GetValue returns Object; the assignment to a Screen variable depends
                    ' on implicit late-bound conversion.
                    objScreen = objAllScreens.GetValue(intWinIndex)

                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            ' Dumps the screen's bounds and working area; the banners are laid out
                            ' from WorkingArea, which can be smaller than Bounds when the taskbar
                            ' takes up space.
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                         "ScreenInfoDump -> (BitsPerPixel=" & objScreen.BitsPerPixel &
                                                         ")",
                                                         intTraceLevel, 0, False,
                                                         enmTraceLineColor)
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                         "ScreenInfoDump -> (Bounds=" & objScreen.Bounds.ToString & ")",
                                                         intTraceLevel, 0, False,
                                                         enmTraceLineColor)

                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                         "ScreenInfoDump -> (DeviceName='" & objScreen.DeviceName & "')",
                                                         intTraceLevel, 0, False,
                                                         enmTraceLineColor)


                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                         "ScreenInfoDump -> (Primary=" & objScreen.Primary & ")",
                                                         intTraceLevel, 0, False,
                                                         enmTraceLineColor)


                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                         "ScreenInfoDump -> (WorkingArea=" &
                                                         objScreen.WorkingArea.ToString & ")", intTraceLevel, 0, False,
                                                         enmTraceLineColor)
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                         "ScreenInfoDump -> (workAreaWidth=" &
                                                         objScreen.WorkingArea.Width.ToString & ")", intTraceLevel, 0,
                                                         False,
                                                         enmTraceLineColor)
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                         "ScreenInfoDump -> (InforBounds= " &
                                                         objScreen.Bounds.Width.ToString & ")", intTraceLevel, 0, False,
                                                         enmTraceLineColor)
                        End If
                    End If

                    ' Four new forms per monitor, for example eight forms for two monitors. They
                    ' are created here so that the Create*Banner methods only configure forms they
                    ' are handed.
                    objFrmTopBanner(intWinIndex) = New Form
                    objFrmBottomBanner(intWinIndex) = New Form
                    objFrmRightBanner(intWinIndex) = New Form
                    objFrmLeftBanner(intWinIndex) = New Form


                    ' The array elements are passed ByRef, so CreateTopBanner writes the computed
                    ' left and top straight into intTopLeft and intTopTop for this screen.
                    If CreateTopBanner(objFrmTopBanner(intWinIndex), objScreen, intTopLeft(intWinIndex),
                                      intTopTop(intWinIndex)) = False Then

                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                             "The plain top banner failed to be created.", intTraceLevel,
                                                             enmTraceLineColor)
                            End If
                        End If
                        ' One failed strip on any screen ends the whole display. CleanUp then
                        ' closes every form created so far, because Close is called only on
                        ' non-Nothing entries.
                        strError = "The top banner failed to be created."
                        GoTo CleanUp
                    Else
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                ' The top strip here always comes from CreateTopBanner;
                                ' CreateMessageBanner is not called by this method, so no message
                                ' label is added.
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                             "The form aryFrmTopBanner(" & intWinIndex &
                                                             ") is NOT a MESSAGE BANNER.", intTraceLevel, enmTraceLineColor)
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                             "The form aryFrmTopBanner(" & intWinIndex & ").Width ->[" &
                                                             objFrmTopBanner(intWinIndex).Width & "].", intTraceLevel,
                                                             enmTraceLineColor)
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                             "The form aryFrmTopBanner(" & intWinIndex & ").Height ->[" &
                                                             objFrmTopBanner(intWinIndex).Height & "].", intTraceLevel,
                                                             enmTraceLineColor)
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                             "The form aryIntTopTop(" & intWinIndex & ") ->[" &
                                                             intTopTop(intWinIndex) & "].", intTraceLevel,
                                                             enmTraceLineColor)
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                             "The form aryIntTopLeft(" & intWinIndex & ") ->[" &
                                                             intTopLeft(intWinIndex) & "].", intTraceLevel,
                                                             enmTraceLineColor)
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                             "The form objfrm backcolor is ->[" & moleBoxColor.ToString &
                                                             "].", intTraceLevel, enmTraceLineColor)
                            End If
                        End If
                    End If


                    ' The bottom strip's top coordinate depends on the thickness, so it is
                    ' computed by CreateBottomBanner rather than here.
                    If CreateBottomBanner(objFrmBottomBanner(intWinIndex), objScreen, intBottomLeft(intWinIndex),
                                          intBottomTop(intWinIndex)) = False Then

                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                             "The bottom banner failed to be created.", intTraceLevel,
                                                             enmTraceLineColor)
                            End If
                        End If
                        strError = "The bottom banner failed to be created."
                        GoTo CleanUp
                    Else
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                             "The form aryFrmBottomBanner(" & intWinIndex & ").Width ->[" &
                                                             objFrmBottomBanner(intWinIndex).Width & "].", intTraceLevel,
                                                             enmTraceLineColor)
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                             "The form aryFrmBottomBanner(" & intWinIndex & ").Height ->[" &
                                                             objFrmBottomBanner(intWinIndex).Height & "].", intTraceLevel,
                                                             enmTraceLineColor)
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                             "The form aryIntBottomLeft(" & intWinIndex & ") ->[" &
                                                             intBottomLeft(intWinIndex) & "].", intTraceLevel,
                                                             enmTraceLineColor)
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                             "The form aryIntBottomTop(" & intWinIndex & ") ->[" &
                                                             intBottomTop(intWinIndex) & "].", intTraceLevel,
                                                             enmTraceLineColor)
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                             "The form objfrm backcolor is ->[" & moleBoxColor.ToString &
                                                             "].", intTraceLevel, enmTraceLineColor)
                            End If
                        End If
                    End If

                    ' The right strip sits below the top strip; CreateRightBanner offsets its top
                    ' by one thickness and shortens it by two.
                    If CreateRightBanner(objFrmRightBanner(intWinIndex), objScreen, intRightLeft(intWinIndex),
                                         intRightTop(intWinIndex)) = False Then

                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                             "The right banner failed to be created.", intTraceLevel,
                                                             enmTraceLineColor)
                            End If
                        End If
                        strError = "The right banner failed to be created."
                        GoTo CleanUp
                    Else
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                             "The form aryFrmRightBanner(" & intWinIndex & ").Width ->[" &
                                                             objFrmRightBanner(intWinIndex).Width & "].", intTraceLevel,
                                                             enmTraceLineColor)
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                             "The form aryFrmRightBanner(" & intWinIndex & ").Height ->[" &
                                                             objFrmRightBanner(intWinIndex).Height & "].", intTraceLevel,
                                                             enmTraceLineColor)
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                             "The form aryIntRightLeft(" & intWinIndex & ") ->[" &
                                                             intRightLeft(intWinIndex) & "].", intTraceLevel,
                                                             enmTraceLineColor)
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                             "The form aryIntRightTop(" & intWinIndex & ") ->[" &
                                                             intRightTop(intWinIndex) & "].", intTraceLevel,
                                                             enmTraceLineColor)
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                             "The form objfrm backcolor is ->[" & moleBoxColor.ToString &
                                                             "].", intTraceLevel, enmTraceLineColor)
                            End If
                        End If
                    End If

                    ' The left strip mirrors the right one at the working area's left edge, again
                    ' fitting between the top and bottom strips.
                    If CreateLeftBanner(objFrmLeftBanner(intWinIndex), objScreen, intLeftLeft(intWinIndex),
                                        intLeftTop(intWinIndex)) = False Then

                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                             "The left banner failed to be created.", intTraceLevel,
                                                             enmTraceLineColor)
                            End If
                        End If
                        strError = "The left banner failed to be created."
                        GoTo CleanUp
                    Else
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                             "The form aryFrmLeftBanner(" & intWinIndex & ").Width ->[" &
                                                             objFrmLeftBanner(intWinIndex).Width & "].", intTraceLevel,
                                                             enmTraceLineColor)
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                             "The form aryFrmLeftBanner(" & intWinIndex & ").Height ->[" &
                                                             objFrmLeftBanner(intWinIndex).Height & "].", intTraceLevel,
                                                             enmTraceLineColor)
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                             "The form aryIntLeftLeft(" & intWinIndex & ") ->[" &
                                                             intLeftLeft(intWinIndex) & "].", intTraceLevel,
                                                             enmTraceLineColor)
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                             "The form aryIntLeftTop(" & intWinIndex & ") ->[" &
                                                             intLeftTop(intWinIndex) & "].", intTraceLevel,
                                                             enmTraceLineColor)
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                             "The form objfrm backcolor is ->[" & moleBoxColor.ToString &
                                                             "].", intTraceLevel, enmTraceLineColor)
                            End If
                        End If
                    End If

                Next

                ' A DisplayTime of 0 is treated as unset and becomes 1, which means 1 second or 1
                ' millisecond depending on BoxDisplayTimeType.
                If mdblDisplayTime = 0 Then
                    dblAlertDelay = 1
                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                         "The delay time property is not set use the default value of -> [" &
                                                         dblAlertDelay & "].", intTraceLevel, enmTraceLineColor)
                        End If
                    End If
                Else
                    ' Any other value is passed through unchanged; a negative value makes
                    ' DisplayTimeWait return False with an error message.
                    dblAlertDelay = mdblDisplayTime
                End If


                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                     "Before The Forms are shown.", intTraceLevel, enmTraceLineColor)
                    End If
                End If

                ' Set the coordinates for each individual border
                ' corresponding to the current monitor
                For intWinIndex = 0 To objAllScreens.GetUpperBound(0)


                    'set top banner on screen
                    objFrmTopBanner(intWinIndex).Location() = New Point(intTopLeft(intWinIndex),
                                                                        intTopTop(intWinIndex))
                    ' Show is non-modal and returns at once, letting all strips on all screens
                    ' appear before the wait begins.
                    objFrmTopBanner(intWinIndex).Show()

                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            ' Trace entries in this loop use fixed level and color arguments
                            ' instead of the method's own settings.
                            mobjDiagnostics.AddTraceDivider("=", 0, 100)
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), " ")
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                         "Top banner [" & intWinIndex & "]:")
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                         "The form aryIntTopLeft(" & intWinIndex & ") ->[" &
                                                         intTopLeft(intWinIndex) & "].", 2, 1)
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                         "The form aryIntTopTop(" & intWinIndex & ") ->[" &
                                                         intTopTop(intWinIndex) & "].", 2, 1)
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), " ")
                        End If
                    End If

                    'set bottom banner on screen

                    objFrmBottomBanner(intWinIndex).Location() = New Point(intBottomLeft(intWinIndex),
                                                                           intBottomTop(intWinIndex))

                    ' The bottom strip is placed at intBottomTop, which CreateBottomBanner
                    ' computed as the working area's bottom edge minus one thickness.
                    objFrmBottomBanner(intWinIndex).Show()

                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceDivider("=", 0, 100)
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), " ")
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                         "Bottom banner [" & intWinIndex & "]:")
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                         "The form aryIntBottomLeft(" & intWinIndex & ") ->[" &
                                                         intBottomLeft(intWinIndex) & "].", 2, 1)
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                         "The form aryIntBottomTop(" & intWinIndex & ") ->[" &
                                                         intBottomTop(intWinIndex) & "].", 2, 1)
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), " ")
                        End If
                    End If

                    'set Right banner on screen

                    objFrmRightBanner(intWinIndex).Location() = New Point(intRightLeft(intWinIndex),
                                                                          intRightTop(intWinIndex))

                    ' Shown after the top and bottom strips of the same screen; every strip of a
                    ' screen is placed and shown before the next screen is handled.
                    objFrmRightBanner(intWinIndex).Show()


                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceDivider("=", 0, 100)
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), " ")
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                         "Right banner [" & intWinIndex & "]:")
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                         "The form aryIntRightLeft(" & intWinIndex & ") ->[" &
                                                         intRightLeft(intWinIndex) & "].", 2, 1)
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                         "The form AryIntRightTop(" & intWinIndex & ") ->[" &
                                                         intRightTop(intWinIndex) & "].", 2, 1)
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), " ")
                        End If
                    End If

                    'set left banner on screen
                    objFrmLeftBanner(intWinIndex).Location() = New Point(intLeftLeft(intWinIndex),
                                                                         intLeftTop(intWinIndex))

                    ' After this Show, all four strips of this screen are visible and together
                    ' form a closed frame.
                    objFrmLeftBanner(intWinIndex).Show()

                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceDivider("=", 0, 100)
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), " ")
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                         "Left banner [" & intWinIndex & "]:")
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                         "The form aryIntLeftLeft(" & intWinIndex & ") ->[" &
                                                         intLeftLeft(intWinIndex) & "].", 2, 1)
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                         "The form aryIntLeftTop(" & intWinIndex & ") ->[" &
                                                         intLeftTop(intWinIndex) & "].", 2, 1)
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), " ")
                        End If
                    End If

                Next

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                     "After the Forms are shown.", intTraceLevel, enmTraceLineColor)
                    End If
                End If

                ' Blocks this thread for the display time while posting a countdown. A break, a
                ' pause or a non-positive time makes it return False.
                If DisplayTimeWait(dblAlertDelay, strError) Then
                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                         "The timer was successful.")
                        End If
                    End If
                Else
                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                         "The timer failed.")
                        End If
                    End If
                    ' On failure the forms are still closed by CleanUp and the method returns
                    ' False; strError holds text only when DisplayTimeWait set it for a
                    ' non-positive time.
                    GoTo CleanUp
                End If

                ' Only fully opaque boxes get this extra repaint; translucent boxes skip it.
                If mvenmBoxTransparency = genmBoxTransparency.BOXTRANSPARENCY_NONE Then
                    Dim i As Integer = 1
                    ' Runs two passes, each repainting all four strips of every screen.
                    Do While i <= 2
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                             "The refresh count is -> [" & i & "].")
                            End If
                        End If
                        For intWinIndex = 0 To objAllScreens.GetUpperBound(0)
                            objFrmRightBanner(intWinIndex).Refresh()
                            objFrmLeftBanner(intWinIndex).Refresh()
                            objFrmTopBanner(intWinIndex).Refresh()
                            objFrmBottomBanner(intWinIndex).Refresh()
                        Next
                        i = i + 1
                    Loop
                End If

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                     "BEFORE the top and bottom forms visibility is set to false to reduce flicker.",
                                                     intTraceLevel, enmTraceLineColor)
                    End If
                End If

                ' The strips are hidden and repainted before they are closed in CleanUp, so they
                ' leave the screen together rather than one at a time during closing.
                For intWinIndex = 0 To objAllScreens.GetUpperBound(0)
                    objFrmRightBanner(intWinIndex).Visible = False
                    objFrmLeftBanner(intWinIndex).Visible = False
                    objFrmTopBanner(intWinIndex).Visible = False
                    objFrmBottomBanner(intWinIndex).Visible = False
                    objFrmRightBanner(intWinIndex).Refresh()
                    objFrmLeftBanner(intWinIndex).Refresh()
                    objFrmTopBanner(intWinIndex).Refresh()
                    objFrmBottomBanner(intWinIndex).Refresh()
                Next

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                     "AFTER the forms visibility is set to None to reduce flicker.",
                                                     intTraceLevel, enmTraceLineColor)
                    End If
                End If


                ' A separate local timer adds a 100 ms pause after hiding, before success is
                ' recorded and the forms are closed.
                objHighPerformanceTimer = New CHighPerformanceTimer
                objHighPerformanceTimer.Pause(100)

                ' True is reached only after creation, display, the full wait and hiding have all
                ' run without a jump to CleanUp.
                blnReturnCode = True


            End If
        End If


' Reached on success and on every failure path. With errors now ignored, each cleanup step is
' attempted even if an earlier one throws.
CleanUp:

        On Error Resume Next
        ' Copies the outcome into the return value; blnReturnCode is still False unless the
        ' success line above ran.
        DisplayBoxOnAllScreens = blnReturnCode

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                             "BEFORE the forms are closed.", intTraceLevel,
                                             enmTraceLineColor)
            End If
        End If
        ' Closes only the slots that hold a form, so a run that stopped partway through the first
        ' loop closes just the forms it created.
        For intWinIndex = 0 To objAllScreens.GetUpperBound(0)
            If Not objFrmTopBanner(intWinIndex) Is Nothing Then
                objFrmTopBanner(intWinIndex).Close()
            End If
            If Not objFrmBottomBanner(intWinIndex) Is Nothing Then
                objFrmBottomBanner(intWinIndex).Close()
            End If
            If Not objFrmRightBanner(intWinIndex) Is Nothing Then
                objFrmRightBanner(intWinIndex).Close()
            End If
            If Not objFrmLeftBanner(intWinIndex) Is Nothing Then
                objFrmLeftBanner(intWinIndex).Close()
            End If
        Next

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                             "AFTER the forms are closed.", intTraceLevel,
                                             enmTraceLineColor)
            End If
        End If

        ' Drops the array references after closing, so nothing in this method still points at the
        ' closed forms.
        For intWinIndex = 0 To objAllScreens.GetUpperBound(0)
            objFrmTopBanner(intWinIndex) = Nothing
            objFrmBottomBanner(intWinIndex) = Nothing
            objFrmRightBanner(intWinIndex) = Nothing
            objFrmLeftBanner(intWinIndex) = Nothing
        Next

        objScreen = Nothing
        objHighPerformanceTimer = Nothing
        ' End the function after release memory
        If mobjDiagnostics Is Nothing Then
            Exit Function
        End If
        If mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod(), intTraceLevel,
                                         enmTraceLineColor)
        End If

        Exit Function

' The error number and description are copied first, because the trace call below could reset Err.
ErrorHandler:
        Dim intErrNum As Integer = Err.Number
        Dim strErrDes As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                             "Error " & intErrNum & ": '" & strErrDes)
            End If
        End If

        ' Resumes at the statement after the one that failed. For example, if one Show call
        ' throws, the loop goes on to the next strip and the method can still reach the success
        ' line.
        Resume Next

    End Function


    ''' <summary>
    ''' Sizes the top strip to the working-area width and the thickness height, applies color,
    ''' opacity and borderless top-most settings, and reports the strip's screen position through
    ''' intWindowLeft and intWindowTop. The form is neither placed nor shown; the caller does both.
    ''' </summary>
    Public Function CreateTopBanner(ByRef frmTop As Form, ByRef objScreen As Screen, ByRef intWindowLeft As Integer,
                                    ByRef intWindowTop As Integer) As Boolean
        '
        'Use this function to update the suspiciious window properties.  The effect is to surround a section of
        'the screen with a colored border.
        '
        'Exceptions: None

        ' local declarations
        Dim intTraceLevel As Integer = 0
        Dim enmTraceLineColor As genmTraceLineColor
        Dim intThickness As Integer
        Dim dblTransparency As Double
        ' The trace entry is written before On Error is set, so an error in tracing is not caught
        ' by this method's handler.
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod(), intTraceLevel,
                                              enmTraceLineColor)
            End If
        End If

        On Error GoTo ErrorHandler

        ' Defaults to False, so the Nothing-screen check and the lookup failures return False.
        CreateTopBanner = False

        ' A missing screen returns False without touching the form or the output coordinates.
        If objScreen Is Nothing Then
            GoTo CleanUp
        End If

        ' GetThicknessFromEnum returns False only if an exception stops it; an unexpected enum
        ' value still returns True with the medium thickness.
        If GetThicknessFromEnum(intThickness) = False Then
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                 "Failed to obtain the form thickness.")
                End If
            End If
            GoTo CleanUp
        Else
            ' Opacity is resolved after thickness, so a thickness failure skips this lookup
            ' entirely.
            If GetTransparencyFromEnum(dblTransparency) = False Then
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                     "Failed to obtain the transparency for the form.")
                    End If
                End If
                GoTo CleanUp
            End If

            ' Uses WorkingArea rather than Bounds, so the strip starts below or beside any
            ' taskbar. For example, a second monitor to the right of a 1920-pixel primary gives a
            ' left value of 1920.
            intWindowLeft = objScreen.WorkingArea.X
            intWindowTop = objScreen.WorkingArea.Y

            With frmTop
                .FormBorderStyle = FormBorderStyle.None
                .ControlBox = False
                .AutoSize = False
                .SizeGripStyle = SizeGripStyle.Hide
                .AllowTransparency = True
                ' Note transparency is a double ie 75% opacity
                .Opacity = dblTransparency
                .MinimumSize = New Size(1, 1)
                ' For example, a 1920 by 1040 working area with medium thickness gives a 1920 by
                ' 30 strip.
                .Size = New Size(objScreen.WorkingArea.Width, intThickness)
                ' Placeholder position only; DisplayBoxOnAllScreens sets the real Location from
                ' the ByRef outputs before calling Show.
                .Left = 0
                .Top = 0
                .BackColor = moleBoxColor
                ' TopMost keeps the strip above other windows, and ShowInTaskbar False keeps the
                ' strips out of the taskbar.
                .TopMost = True
                .ShowInTaskbar = False
                .StartPosition = FormStartPosition.Manual

            End With
        End If

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                             "The form frmTop.Width ->[" & frmTop.Width & "].", intTraceLevel,
                                             enmTraceLineColor)
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                             "The form frmTop.Height ->[" & frmTop.Height & "] intThickness is ->[" &
                                             intThickness & "].", intTraceLevel,
                                             enmTraceLineColor)
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                             "The form intWindowTop ->[" & intWindowTop & "].", intTraceLevel,
                                             enmTraceLineColor)
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                             "The form intWindowLeft ->[" & intWindowLeft & "].", intTraceLevel,
                                             enmTraceLineColor)
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                             "The form frmTop backcolor is ->[" & moleBoxColor.ToString & "].",
                                             intTraceLevel, enmTraceLineColor)
            End If
        End If


        ' Reached after the form is configured, and also after any error inside the With block,
        ' because the handler resumes at the next statement.
        CreateTopBanner = True

' Shared exit for success and failure; it only writes the exit trace.
CleanUp:
        On Error Resume Next
        If mobjDiagnostics Is Nothing Then
            Exit Function
        End If
        If mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod(), intTraceLevel,
                                         enmTraceLineColor)
        End If

        Exit Function

ErrorHandler:
        Dim intErrNum As Integer = Err.Number
        Dim strErrDes As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                             "Error " & intErrNum & ": '" & strErrDes)
            End If
        End If

        ' Resume Next continues within the function, so a property that throws while being set is
        ' logged and skipped rather than making the function return False.
        Resume Next

    End Function

    ''' <summary>
    ''' Like CreateTopBanner, but the strip is aligned with the bottom edge of the working area, so
    ''' its top depends on the thickness and is computed here for the caller to apply.
    ''' </summary>
    Public Function CreateBottomBanner(ByRef frmBottom As Form, ByRef objScreen As Screen, ByRef intWindowLeft As Integer,
                                       ByRef intWindowTop As Integer) As Boolean

        ' Local declarations
        Dim intTraceLevel As Integer = 0
        Dim enmTraceLineColor As genmTraceLineColor
        Dim dblTransparency As Double
        Dim intThickness As Integer
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod(), intTraceLevel,
                                              enmTraceLineColor)
            End If
        End If


        On Error GoTo ErrorHandler
        ' Defaults to False, so the early exits for a missing screen or a failed lookup report
        ' failure.
        CreateBottomBanner = False

        If objScreen Is Nothing Then
            GoTo CleanUp
        End If

        If GetThicknessFromEnum(intThickness) = False Then
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                 "Failed to obtain the form thickness.")
                End If
            End If
            GoTo CleanUp
        Else
            If GetTransparencyFromEnum(dblTransparency) = False Then
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                     "Failed to obtain the transparency for the form.")
                    End If
                End If
                GoTo CleanUp
            End If


            ' For example, a working area at Y 0 with height 1040 and thickness 30 gives a top of
            ' 1010, so the strip covers rows 1010 to 1039.
            intWindowTop = objScreen.WorkingArea.Y + objScreen.WorkingArea.Height - intThickness
            intWindowLeft = objScreen.WorkingArea.X

            With frmBottom
                .FormBorderStyle = FormBorderStyle.None
                .ControlBox = False
                .AutoSize = False
                .SizeGripStyle = SizeGripStyle.Hide
                .AllowTransparency = True
                ' Note transparency is a double ie 75% opacity
                .Opacity = dblTransparency
                .MinimumSize = New Size(1, 1)
                ' The width matches the top strip, so the top and bottom strips both span the full
                ' working width, including the corners.
                .Size = New Size(objScreen.WorkingArea.Width, intThickness)
                .Left = 0
                .Top = 0
                .BackColor = moleBoxColor
                .TopMost = True
                .ShowInTaskbar = False
                .StartPosition = FormStartPosition.Manual
            End With

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                 "The form objFrmBottom.Width ->[" & frmBottom.Width & "].",
                                                 intTraceLevel,
                                                 enmTraceLineColor)


                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                 "The form objFrmBottom.Height ->[" & frmBottom.Height &
                                                 "] intThickness is ->[" &
                                                 intThickness & "].", intTraceLevel,
                                                 enmTraceLineColor)
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                 "The form intWindowTop ->[" & intWindowTop & "].", intTraceLevel,
                                                 enmTraceLineColor)
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                 "The form intWindowLeft ->[" & intWindowLeft & "].", intTraceLevel,
                                                 enmTraceLineColor)
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                 "The form objfrm backcolor is ->[" & moleBoxColor.ToString & "].",
                                                 intTraceLevel, enmTraceLineColor)
                End If
            End If

        End If


        ' As in CreateTopBanner, an error inside the body is logged and skipped, and execution
        ' still arrives here.
        CreateBottomBanner = True

CleanUp:
        On Error Resume Next
        If mobjDiagnostics Is Nothing Then
            Exit Function
        End If
        If mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod(), intTraceLevel,
                                         enmTraceLineColor)
        End If

        Exit Function

ErrorHandler:
        Dim intErrNum As Integer = Err.Number
        Dim strErrDes As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                             "Error " & intErrNum & ": '" & strErrDes)
            End If
        End If

        Resume Next

    End Function

    ''' <summary>
    ''' Builds the right-hand side strip: one thickness wide, placed at the working area's right
    ''' edge, and fitted between the top and bottom strips so the corners are not covered twice.
    ''' </summary>
    Public Function CreateRightBanner(ByRef frmRight As Form, ByRef objScreen As Screen, ByRef intWindowLeft As Integer,
                                      ByRef intWindowTop As Integer) As Boolean

        ' Use this function to update the suspiciious window properties.
        ' Local declarations
        Dim intTraceLevel As Integer = 0
        Dim enmTraceLineColor As genmTraceLineColor
        Dim dblTransparency As Double
        Dim intThickness As Integer
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod(), intTraceLevel,
                                              enmTraceLineColor)
            End If
        End If


        On Error GoTo ErrorHandler
        CreateRightBanner = False

        If objScreen Is Nothing Then
            GoTo CleanUp
        End If

        If GetThicknessFromEnum(intThickness) = False Then
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                 "Failed to obtain the form thickness.")
                End If
            End If
            GoTo CleanUp
        Else
            If GetTransparencyFromEnum(dblTransparency) = False Then
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                     "Failed to obtain the transparency for the form.")
                    End If
                End If
                GoTo CleanUp
            End If

            ' For example, X 0, width 1920 and thickness 30 give a left of 1890, so the strip
            ' covers columns 1890 to 1919.
            intWindowLeft = objScreen.WorkingArea.X + objScreen.WorkingArea.Width - intThickness
            ' Starts one thickness below the working area's top, directly under the top strip;
            ' with Y 0 and thickness 30 the top is 30.
            intWindowTop = objScreen.WorkingArea.Y + intThickness

            With frmRight
                .FormBorderStyle = FormBorderStyle.None
                .ControlBox = False
                .AutoSize = False
                .SizeGripStyle = SizeGripStyle.Hide
                .AllowTransparency = True
                ' Note transparency is a double ie 75% opacity
                .Opacity = dblTransparency
                .MinimumSize = New Size(1, 1)
                ' The height excludes the top and bottom strips; a 1040-pixel working area with
                ' thickness 30 gives 1040 - 60 = 980.
                .Size = New Size(intThickness, objScreen.WorkingArea.Height - (2 * intThickness))
                .Left = 0
                .Top = 0
                .BackColor = moleBoxColor
                .TopMost = True
                .ShowInTaskbar = False
                .StartPosition = FormStartPosition.Manual
            End With
        End If

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                             "The form frmRight.Width ->[" & frmRight.Width & "] intThickness is ->[" &
                                             intThickness & "].", intTraceLevel,
                                             enmTraceLineColor)
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                             "The form frmRight.Height ->[" & frmRight.Height & "].", intTraceLevel,
                                             enmTraceLineColor)
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                             "The form intWindowTop ->[" & intWindowTop & "].", intTraceLevel,
                                             enmTraceLineColor)
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                             "The form intWindowLeft ->[" & intWindowLeft & "].", intTraceLevel,
                                             enmTraceLineColor)
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                             "The form objfrm backcolor is ->[" & moleBoxColor.ToString & "].",
                                             intTraceLevel, enmTraceLineColor)
            End If
        End If

        ' As in the other banner methods, reaching this line does not show that every property was
        ' set, because errors resume at the next statement.
        CreateRightBanner = True

CleanUp:
        On Error Resume Next
        If mobjDiagnostics Is Nothing Then
            Exit Function
        End If
        If mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod(), intTraceLevel,
                                         enmTraceLineColor)
        End If

        Exit Function

ErrorHandler:
        Dim intErrNum As Integer = Err.Number
        Dim strErrDes As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                             "Error " & intErrNum & ": '" & strErrDes)
            End If
        End If

        Resume Next

    End Function

    ''' <summary>
    ''' Builds the left-hand side strip, mirroring CreateRightBanner at the working area's left edge
    ''' with the same fitted height.
    ''' </summary>
    Public Function CreateLeftBanner(ByRef frmLeft As Form, ByRef objScreen As Screen, ByRef intWindowLeft As Integer,
                                     ByRef intWindowTop As Integer) As Boolean

        ' Local declarations
        Dim intTraceLevel As Integer = 0
        Dim enmTraceLineColor As genmTraceLineColor
        Dim dblTransparency As Double
        Dim intThickness As Integer
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod(), intTraceLevel,
                                              enmTraceLineColor)
            End If
        End If

        On Error GoTo ErrorHandler

        CreateLeftBanner = False

        If objScreen Is Nothing Then
            GoTo CleanUp
        End If

        If GetThicknessFromEnum(intThickness) = False Then
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                 "Failed to obtain the form thickness.")
                End If
            End If
            GoTo CleanUp
        Else
            If GetTransparencyFromEnum(dblTransparency) = False Then
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                     "Failed to obtain the transparency for the form.")
                    End If
                End If
                GoTo CleanUp
            End If

            ' The strip's left edge is the working area's left edge, so for a monitor at X -1280
            ' the strip starts at -1280.
            intWindowLeft = objScreen.WorkingArea.X
            ' Starts directly under the top strip; for example, with Y 0 and thickness 30 the top
            ' is 30, which is the same top as the right strip.
            intWindowTop = objScreen.WorkingArea.Y + intThickness

            With frmLeft
                .FormBorderStyle = FormBorderStyle.None
                .ControlBox = False
                .AutoSize = False
                .SizeGripStyle = SizeGripStyle.Hide
                ' Note transparency is a double ie 75% opacity
                .Opacity = dblTransparency
                .MinimumSize = New Size(1, 1)
                ' With a 1040-pixel working area and thickness 60, the height is 1040 - 120 = 920.
                .Size = New Size(intThickness, objScreen.WorkingArea.Height - (2 * intThickness))
                .Left = 0
                .Top = 0
                .BackColor = moleBoxColor
                .TopMost = True
                .ShowInTaskbar = False
                .StartPosition = FormStartPosition.Manual
            End With

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                 "The form frmLeft.Width ->[" & frmLeft.Width & "] intThickness is ->[" &
                                                 intThickness & "].", intTraceLevel,
                                                 enmTraceLineColor)
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                 "The form frmLeft.Height ->[" & frmLeft.Height & "].", intTraceLevel,
                                                 enmTraceLineColor)
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                 "The form intWindowTop ->[" & intWindowTop & "].", intTraceLevel,
                                                 enmTraceLineColor)
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                 "The form intWindowLeft ->[" & intWindowLeft & "].", intTraceLevel,
                                                 enmTraceLineColor)
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                 "The form objfrm backcolor is ->[" & moleBoxColor.ToString & "].",
                                                 intTraceLevel, enmTraceLineColor)

                End If
            End If

        End If


        ' After this, the left, right, top and bottom outputs together cover the working area's
        ' outline exactly once.
        CreateLeftBanner = True


CleanUp:
        On Error Resume Next
        If mobjDiagnostics Is Nothing Then
            Exit Function
        End If
        If mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod(), intTraceLevel,
                                         enmTraceLineColor)
        End If

        Exit Function

ErrorHandler:
        Dim intErrNum As Integer = Err.Number
        Dim strErrDes As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                             "Error " & intErrNum & ": '" & strErrDes)
            End If
        End If

        Resume Next
    End Function


    ''' <summary>
    ''' Builds a top strip like CreateTopBanner, but adds a label showing the Messaage text centered
    ''' horizontally. Its ByRef outputs give the working area's top-left corner, for the caller to
    ''' use as the form's Location.
    ''' </summary>
    Public Function CreateMessageBanner(ByRef frmTop As Form, ByRef objScreen As Screen, ByRef intWindowLeft As Integer,
                                        ByRef intWindowTop As Integer) As Boolean
        ' Local declarations
        Dim objLabel As New Label
        Dim intTraceLevel As Integer = 0
        Dim enmTraceLineColor As genmTraceLineColor
        Dim intThickness As Integer
        Dim dblTransparency As Double
        Dim intMessageXPosition As Integer
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod(), intTraceLevel,
                                              enmTraceLineColor)
            End If
        End If

        On Error GoTo ErrorHandler

        ' Defaults to False, so the early exits report failure, as in the other banner methods.
        CreateMessageBanner = False

        If objScreen Is Nothing Then
            GoTo CleanUp
        End If

        If GetThicknessFromEnum(intThickness) = False Then
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                 "Failed to obtain the form thickness.")
                End If
            End If
            GoTo CleanUp
        Else
            If GetTransparencyFromEnum(dblTransparency) = False Then
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                     "Failed to obtain the transparency for the form.")
                    End If
                End If
                GoTo CleanUp
            End If

            intWindowLeft = objScreen.WorkingArea.X
            intWindowTop = objScreen.WorkingArea.Y
            ' AutoSize lets the label size itself to its text, so PreferredWidth below reflects
            ' the message length.
            objLabel.AutoSize = True
            objLabel.Text = mstrMessage
            ' Reads the BoxColor enum directly rather than moleBoxColor: white text only on the
            ' black box, black text on every other color.
            If BoxColor = genmBoxColor.BOXCOLOR_BLACK Then
                objLabel.ForeColor = Color.White
            Else
                objLabel.ForeColor = Color.Black
            End If
            ' A 12-pixel bold font in the label's current family; the size is in pixels rather
            ' than points.
            objLabel.Font = New Font(objLabel.Font.FontFamily, 12, FontStyle.Bold, GraphicsUnit.Pixel)
            ' Centers the label: a 1920-pixel working width and a 200-pixel label give (1920 -
            ' 200) / 2 = 860. The Double result is rounded when it is stored in the Integer.
            intMessageXPosition = (objScreen.WorkingArea.Width - objLabel.PreferredWidth) / 2
            ' The label sits 2 pixels below the top of the strip, so the strip's visible height
            ' depends on the thickness setting.
            objLabel.Location = New Point(intMessageXPosition, 2)

            With frmTop
                ' The label is added before the form is sized, so its position is relative to the
                ' strip's client area.
                .Controls.Add(objLabel)
                .FormBorderStyle = FormBorderStyle.None
                .ControlBox = False
                .AutoSize = False
                .SizeGripStyle = SizeGripStyle.Hide
                ' Note transparency is a double ie 75% opacity
                .Opacity = dblTransparency
                .MinimumSize = New Size(1, 1)
                .Size = New Size(objScreen.WorkingArea.Width, intThickness)
                .Left = 0
                .Top = 0
                .BackColor = moleBoxColor
                .TopMost = True
                .ShowInTaskbar = False
                .StartPosition = FormStartPosition.Manual
            End With
        End If

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                             "The form frmTop.Width ->[" & frmTop.Width & "].", intTraceLevel,
                                             enmTraceLineColor)
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                             "The form frmTop.Height ->[" & frmTop.Height & "] intThickness is ->[" &
                                             intThickness & "].", intTraceLevel,
                                             enmTraceLineColor)
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                             "The form intWindowTop ->[" & intWindowTop & "].", intTraceLevel,
                                             enmTraceLineColor)
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                             "The form intWindowLeft ->[" & intWindowLeft & "].", intTraceLevel,
                                             enmTraceLineColor)
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                             "The form frmTop backcolor is ->[" & moleBoxColor.ToString & "].",
                                             intTraceLevel, enmTraceLineColor)
            End If
        End If


        ' Returns True after configuration, including when an error inside the body was logged and
        ' skipped.
        CreateMessageBanner = True

CleanUp:

        On Error Resume Next
        If mobjDiagnostics Is Nothing Then
            Exit Function
        End If
        If mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod(), intTraceLevel,
                                         enmTraceLineColor)
        End If

        Exit Function

ErrorHandler:
        Dim intErrNum As Integer = Err.Number
        Dim strErrDes As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                             "Error " & intErrNum & ": '" & strErrDes)
            End If
        End If

        Resume Next

    End Function


    ''' <summary>
    ''' Turns mvenmBoxColor into the matching Color and stores it in moleBoxColor for the banner
    ''' methods. An unrecognized value falls back to green and still returns True; False comes only
    ''' from an exception.
    ''' </summary>
    Private Function GetColorFromEnum() As Boolean
        '
        'Obtain the intuitative matching windows form color
        'for the box color enumeration.
        '
        'Exceptions: None


        Dim intTraceLevel As Integer = 0
        Dim enmTraceLineColor As genmTraceLineColor

        On Error GoTo ErrorHandler

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod(), intTraceLevel,
                                              enmTraceLineColor)
            End If
        End If

        ' Stays False if an exception sends control through the handler, which jumps straight to
        ' CleanUp without reaching the True below.
        GetColorFromEnum = False
        ' Sixteen enum cases map one-to-one to the sixteen color fields declared above.
        Select Case mvenmBoxColor

            Case genmBoxColor.BOXCOLOR_MAROON
                moleBoxColor = moleBOXCOLOR_MAROON

            Case genmBoxColor.BOXCOLOR_RED
                moleBoxColor = moleBOXCOLOR_RED

            Case genmBoxColor.BOXCOLOR_ORANGE
                moleBoxColor = moleBOXCOLOR_ORANGE

            Case genmBoxColor.BOXCOLOR_GOLD
                moleBoxColor = moleBOXCOLOR_GOLD

            Case genmBoxColor.BOXCOLOR_YELLOW
                moleBoxColor = moleBOXCOLOR_YELLOW

            Case genmBoxColor.BOXCOLOR_LIME
                moleBoxColor = moleBOXCOLOR_LIME

            Case genmBoxColor.BOXCOLOR_GREEN
                moleBoxColor = moleBOXCOLOR_GREEN

            Case genmBoxColor.BOXCOLOR_AQUA
                moleBoxColor = moleBOXCOLOR_AQUA

            Case genmBoxColor.BOXCOLOR_BLUE
                moleBoxColor = moleBOXCOLOR_BLUE

            Case genmBoxColor.BOXCOLOR_NAVY
                moleBoxColor = moleBOXCOLOR_NAVY

            Case genmBoxColor.BOXCOLOR_PURPLE
                moleBoxColor = moleBOXCOLOR_PURPLE

            Case genmBoxColor.BOXCOLOR_VIOLET
                moleBoxColor = moleBOXCOLOR_VIOLET

            Case genmBoxColor.BOXCOLOR_PINK
                moleBoxColor = moleBOXCOLOR_PINK

            Case genmBoxColor.BOXCOLOR_SILVER
                moleBoxColor = moleBOXCOLOR_SILVER

            Case genmBoxColor.BOXCOLOR_GRAY
                moleBoxColor = moleBOXCOLOR_GRAY

            Case genmBoxColor.BOXCOLOR_BLACK
                moleBoxColor = moleBOXCOLOR_BLACK

            ' The fallback color is green, and the method still succeeds, so callers cannot tell a
            ' fallback from a recognized value except through the trace.
            Case Else
                moleBoxColor = moleBOXCOLOR_GREEN
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                     "Unexpected GalvoTra.genmAlertBannerColor.")
                    End If
                End If
        End Select
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                             "The form frmTop backcolor is ->[" & moleBoxColor.ToString & "].",
                                             intTraceLevel, enmTraceLineColor)
            End If
        End If


        ' Success is recorded only after the color has been stored and traced.
        GetColorFromEnum = True

CleanUp:
        On Error Resume Next
        If mobjDiagnostics Is Nothing Then
            Exit Function
        End If
        If mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod(), intTraceLevel,
                                         enmTraceLineColor)
        End If
        Exit Function

' Unlike the banner methods, this handler jumps to CleanUp, so an exception ends the method with a
' False return.
ErrorHandler:
        Dim intErrNum As Integer = Err.Number
        Dim strErrDes As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                             "Error " & intErrNum & ": '" & strErrDes)
            End If
        End If

        'OK to continue
        GoTo CleanUp

    End Function

    ''' <summary>
    ''' Turns mvenmBoxThickness into a pixel count in intThickness, which every banner method uses.
    ''' An unexpected value falls back to the medium thickness of 30 and still returns True.
    ''' </summary>
    Private Function GetThicknessFromEnum(ByRef intThickness As Integer) As Boolean
        '
        'Convert the GalvoTra.genmBoxThickness values into a thickness
        ' in pixels.
        '
        'Exceptions: None
        Dim intTraceLevel As Integer = 0
        Dim enmTraceLineColor As genmTraceLineColor

        On Error GoTo ErrorHandler
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod(), intTraceLevel,
                                              enmTraceLineColor)
            End If
        End If

        ' Stays False only when an exception sends control through the handler to CleanUp.
        GetThicknessFromEnum = False
        Select Case mvenmBoxThickness
            Case genmBoxThickness.BOXTHICKNESS_TINY
                intThickness = mintTHICKNESS_TINY

            Case genmBoxThickness.BOXTHICKNESS_SMALL
                intThickness = mintTHICKNESS_SMALL

            Case genmBoxThickness.BOXTHICKNESS_MEDIUM
                intThickness = mintTHICKNESS_MEDIUM

            Case genmBoxThickness.BOXTHICKNESS_LARGE
                intThickness = mintTHICKNESS_LARGE

            ' With the fallback to medium, a strip with an unrecognized thickness is 30 pixels
            ' deep.
            Case Else
                intThickness = mintTHICKNESS_MEDIUM
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                     "Unexpected GalvoTra.genmBoxThickness.")
                    End If
                End If
        End Select

        GetThicknessFromEnum = True

CleanUp:
        On Error Resume Next
        If mobjDiagnostics Is Nothing Then
            Exit Function
        End If
        If mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod(), intTraceLevel,
                                         enmTraceLineColor)
        End If



        Exit Function

' Jumps to CleanUp rather than resuming, so after an exception intThickness may be left unchanged
' and the method returns False.
ErrorHandler:
        Dim intErrNum As Integer = Err.Number
        Dim strErrDes As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                             "Error " & intErrNum & ": '" & strErrDes)
            End If
        End If

        'OK to continue
        GoTo CleanUp

    End Function


    ''' <summary>
    ''' Turns mvenmBoxTransparency into a Form.Opacity value: NONE gives 1.0, SOME 0.4 and VERY
    ''' 0.25. Any other value falls back to fully opaque and still returns True.
    ''' </summary>
    Private Function GetTransparencyFromEnum(ByRef dblTransparency As Double) As Boolean
        '
        'Round the transparent value using the transparency enumeration
        '          VERY = 25% Opacity
        '          SOME = 40% Opacity
        '          NONE = 100% Opacity
        '          Note Transparency is backwards to the tranparency level =100% no trasparency
        '
        'Exceptions: None
        Dim intTraceLevel As Integer = 0
        Dim enmTraceLineColor As genmTraceLineColor
        On Error GoTo ErrorHandler

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod(), intTraceLevel,
                                              enmTraceLineColor)
            End If
        End If

        GetTransparencyFromEnum = False

        Select Case mvenmBoxTransparency
            Case genmBoxTransparency.BOXTRANSPARENCY_NONE
                dblTransparency = mdblBOXTRANSPARENCY_NONE

            Case genmBoxTransparency.BOXTRANSPARENCY_SOME
                dblTransparency = mdblBOXTRANSPARENCY_SOME

            Case genmBoxTransparency.BOXTRANSPARENCY_VERY
                dblTransparency = mdblBOXTRANSPARENCY_VERY

            ' Falling back to NONE also means DisplayBoxOnAllScreens skips its extra refresh
            ' passes, because that check compares the enum itself, not the opacity.
            Case Else
                dblTransparency = mdblBOXTRANSPARENCY_NONE
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                     "Unexpected GalvoTra.genmBoxTransparency.")
                    End If
                End If
        End Select
        GetTransparencyFromEnum = True

CleanUp:
        On Error Resume Next
        If mobjDiagnostics Is Nothing Then
            Exit Function
        End If
        If mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod(), intTraceLevel,
                                         enmTraceLineColor)
        End If

        Exit Function

' As in the other lookups, the handler jumps to CleanUp, so an exception leaves the return value
' False.
ErrorHandler:
        Dim intErrNum As Integer = Err.Number
        Dim strErrDes As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                             "Error " & intErrNum & ": '" & strErrDes)
            End If
        End If

        'OK to continue
        GoTo CleanUp

    End Function

    ''' <summary>
    ''' Sets blnSeconds from mvenmBoxDisplayTimeType: True for seconds, False for milliseconds, and
    ''' True for any other value. DisplayTimeWait uses this flag to choose its unit, its poll
    ''' interval and its messages.
    ''' </summary>
    Private Function GetDiplayTimeTypeFromEnum(ByRef blnSeconds As Boolean) As Boolean
        '
        'Convert the GalvoTra.genmBoxDisplayTime values into a flag
        ' telling whether the display time is in seconds.
        '
        'Exceptions: None
        Dim intTraceLevel As Integer = 0
        Dim enmTraceLineColor As genmTraceLineColor

        On Error GoTo ErrorHandler

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod(), intTraceLevel,
                                              enmTraceLineColor)
            End If
        End If

        GetDiplayTimeTypeFromEnum = False
        Select Case mvenmBoxDisplayTimeType
            Case genmBoxDisplayTimeType.BOXDISPLAYTIMETYPE_SECONDS
                blnSeconds = True
            Case genmBoxDisplayTimeType.BOXDISPLAYTIMETYPE_MILLISECONDS
                blnSeconds = False
            ' Unrecognized types are treated as seconds, so a DisplayTime of 2 then waits 2000 ms.
            Case Else
                blnSeconds = True
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                     "Unexpected GalvoTra.genmBoxDisplayTimeType.")
                    End If
                End If
        End Select

        GetDiplayTimeTypeFromEnum = True

        ' There is no CleanUp label here: the success path falls straight through to this exit
        ' code after setting True.
        On Error Resume Next
        If mobjDiagnostics Is Nothing Then
            Exit Function
        End If
        If mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod(), intTraceLevel,
                                         enmTraceLineColor)
        End If

        Exit Function

ErrorHandler:
        Dim intErrNum As Integer = Err.Number
        Dim strErrDes As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                             "Error " & intErrNum & ": '" & strErrDes)
            End If
        End If

        ' Resume Next continues with the statement after the failure, so this method can still
        ' reach the True assignment after an error.
        Resume Next
    End Function


    ''' <summary>
    ''' Converts the duration into milliseconds, posts an initial status message and pauses briefly.
    ''' It then polls a stopwatch every 200 ms (seconds mode) or 100 ms (milliseconds mode) until
    ''' the full time has elapsed, rewriting the countdown whenever the whole-second value changes.
    ''' It returns True when the time runs out, and False on a break, a pause or a non-positive
    ''' time. Durations under one second in milliseconds mode skip the loop.
    ''' </summary>
    Public Function DisplayTimeWait(ByVal dblDuration As Double, ByRef strError As String) As Boolean
        '
        'This routine waits for the time given in dblDuration, which is measured in
        'seconds or milliseconds depending on the display time type.  The Gui is updated
        'with a countdown message displayed in seconds or milliseconds units.
        '
        'The routine sleeps for short periods of time and then measures the amount of
        'time it has slept by getting a running count from the delay timer.
        '
        'Exceptions: None

        Dim objSleepyTimer As New CHighPerformanceTimer
        Dim objDelayTimer As New CHighPerformanceTimer
        Dim dblMillisecondsElapsed As Double = 0
        Dim dblMaximumWait As Double = 0
        Dim dblTimeLeft As Double = 0
        Dim strUnits As String = ""
        Dim strMessage As String = ""
        Dim blnReturnCode As Boolean = False
        Dim intTraceLevel As Integer = 0
        Dim enmTraceLineColor As genmTraceLineColor
        ' Starts as seconds; GetDiplayTimeTypeFromEnum overwrites it before any use.
        Dim blnSeconds As Boolean = True


        On Error GoTo ErrorHandler

        '  debug information only shown
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod(), intTraceLevel,
                                              enmTraceLineColor)


            End If
        End If

        ' Set to False first; the real result is copied from blnReturnCode in CleanUp.
        DisplayTimeWait = False

        ' Get the display time (Seconds or Milliseconds)
        If GetDiplayTimeTypeFromEnum(blnSeconds) = False Then
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                 "The delay type failed to be obtained.")
                End If
            End If
            GoTo CleanUp
        Else
            ' Display seconds.  Don't update more than once per second
            If blnSeconds = True Then
                ' Seconds are turned into milliseconds, for example 2.5 into 2500, so the loop can
                ' compare against the stopwatch in one unit.
                dblMaximumWait = CDbl(dblDuration * 1000)
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                     "The Displayt time type is seconds and dblMaximumWait is -> [" &
                                                     dblMaximumWait & "].")
                    End If
                End If
            Else
                ' Display milliseconds
                dblMaximumWait = dblDuration
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                     "The Displayt time type is milliseconds and dblMaximumWait is -> [" &
                                                     dblMaximumWait & "].")
                    End If
                End If
            End If

            ' Zero or negative waits are refused: strError is set, blnReturnCode stays False, and
            ' control falls through to CleanUp.
            If dblMaximumWait <= 0 Then
                strError = "The Display time is less than or equal to 0"
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                     "The Display time is less than or equal to 0  ->[" & dblMaximumWait &
                                                     "].")
                    End If
                End If
            Else
                ' The remaining time in seconds, used for the first message and as the last value
                ' shown; 2500 ms gives 2.5, and 600 ms in milliseconds mode gives 0.6.
                dblTimeLeft = dblMaximumWait / 1000
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                     "The maximum wiat is valid and the inital wait time is ->[" & dblTimeLeft &
                                                     "].")
                    End If
                End If

                If blnSeconds Then
                    ' The time left in seconds so need to round up/down the set similar to a timer.
                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                         "The display and count will be in seconds.")
                        End If
                    End If
                    ' Chooses the plural: 1000 ms or less shows "second", so 1 second reads "1
                    ' second remaining", while 3000 ms reads "3 seconds remaining".
                    If dblMaximumWait <= 1000 Then
                        strUnits = ""
                    Else
                        strUnits = "s"
                    End If
                    strMessage = "Displaying box:  " & dblTimeLeft & " second" & strUnits & " remaining"
                    ' The first countdown message appears before the stopwatch starts, so the user
                    ' sees the full time at once.
                    mobjRunSettings.UpdateExecutionStatus(strMessage)
                    ' This 300 ms pause comes before the delay timer starts, so the box stays up
                    ' about 300 ms longer than the requested time.
                    objSleepyTimer.Pause(300)
                Else
                    'The timing will be considered to be in milliseconds in this logic
                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                         "The display and count will be in milliseconds.")
                        End If
                    End If

                    ' time left less than 1000 millisssconds
                    If dblMaximumWait < 1000 Then
                        objDelayTimer.StartTimer()
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                             "Less than 1000 miliseconds to wait -> [" & dblMaximumWait &
                                                             "].")
                            End If
                        End If

                        strUnits = "s"
                        ' For a 600 ms wait the status reads "Displaying box:  600 milliseconds
                        ' remaining" for the whole pause, with no countdown.
                        strMessage = "Displaying box:  " & dblMaximumWait & " millisecond" & strUnits & " remaining"
                        mobjRunSettings.UpdateExecutionStatus(strMessage)
                        objSleepyTimer.Pause(dblMaximumWait)
                        ' Success is recorded right after the single pause, before the elapsed
                        ' time is measured for the trace.
                        blnReturnCode = True
                        Dim dblTimeElapsed As Double = objDelayTimer.CalculateElapsedTime(False)
                        objDelayTimer.StopTimer()

                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                             "The time Elapsed is -> [" & dblTimeElapsed & "].")
                            End If
                        End If
                        ' Skips the polling loop and goes straight to CleanUp, which clears the
                        ' status line.
                        GoTo CleanUp

                    Else
                        ' More than 1000 milliseconds to wait
                        Dim dblNextCheck As Integer = dblMaximumWait Mod 1000
                        dblNextCheck = dblNextCheck - 100
                        ' In milliseconds mode with a wait of one second or more, the countdown is
                        ' still shown in seconds, for example "2.5 seconds remaining".
                        strMessage = "Displaying box:  " & dblTimeLeft & " seconds remaining"
                        mobjRunSettings.UpdateExecutionStatus(strMessage)
                        objSleepyTimer.Pause(dblNextCheck)

                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                             "More than 1000 miliseconds to wait -> [" & dblMaximumWait &
                                                             "] and the display start time is -> [" & dblTimeLeft & "].")
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                             "The inital message is ->[" & strMessage & "].")
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                             "The inital pause time is ->[" & dblNextCheck & "].")
                            End If
                        End If
                    End If

                End If

                ' The stopwatch starts only after the initial pause, so the measured wait covers
                ' just the polling loop.
                objDelayTimer.StartTimer()

                '  Begin refresh until termination condition is met
                Do

                    '  sleep for standard period
                    If blnSeconds Then
                        ' Poll interval: 200 ms in seconds mode and 100 ms in milliseconds mode,
                        ' which bounds how late the loop notices the end or a break.
                        objSleepyTimer.Pause(200)
                    Else
                        objSleepyTimer.Pause(100)
                    End If

                    ' The state has changed by someone clickng a pause or break button
                    If mobjRunSettings.BreakButtonClicked = True Or mobjRunSettings.RunState = genmRunState.RUNSTATE_PAUSED Then
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                             ">>>>>>>>>There has been a change in the run state, and the wait has been stopped by a BREAK or a PAUSE.<<<<<<<<<<<<<")
                            End If
                        End If
                        blnReturnCode = False
                        GoTo CleanUp

                    End If


                    ' Get milliseconds elapsed from stopwatch
                    dblMillisecondsElapsed = objDelayTimer.CalculateElapsedTime(False)

                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                         "The milliseconds elapsed is -> [" & dblMillisecondsElapsed & "].")
                        End If
                    End If
                    '  loop until milliseconds are up
                    If dblMillisecondsElapsed >= dblMaximumWait Then
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                             "The Display time has been reached.  Time elapsed is -> [" &
                                                             dblMillisecondsElapsed & "] and the display time is -> [" &
                                                             dblMaximumWait & "].")
                            End If
                        End If

                        blnReturnCode = True
                        Exit Do
                    Else
                        '  are fewer than 1500 milliseconds remaining, don't display Unit label.
                        If dblMaximumWait - (dblMillisecondsElapsed - (dblMillisecondsElapsed Mod 1000)) < 1500 Then
                            strUnits = ""
                            If Not mobjDiagnostics Is Nothing Then
                                If mobjDiagnostics.IsTraceOn Then
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                                 "The display time left is -> [" & dblMaximumWait -
                                                                 (dblMillisecondsElapsed - (dblMillisecondsElapsed Mod 1000)) &
                                                                 "] is less than or equal to -> [1500], strUnits is -> [" &
                                                                 strUnits & "].")
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                                 "The dblMillisecondsElapsed is ->[" & dblMillisecondsElapsed &
                                                                 "].")
                                End If
                            End If

                        Else

                            strUnits = "s"
                            If Not mobjDiagnostics Is Nothing Then
                                If mobjDiagnostics.IsTraceOn Then
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                                 "The display time left is -> [" & dblMaximumWait -
                                                                 (dblMillisecondsElapsed - (dblMillisecondsElapsed Mod 1000)) &
                                                                 "] is greater than  -> [1500], strUnits is -> [" & strUnits &
                                                                 "].")
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                                 "The dblMillisecondsElapsed is ->[" & dblMillisecondsElapsed &
                                                                 "].")
                                End If
                            End If

                        End If
                    End If


                    '  update user display when time left within this period changes by seconds
                    If dblTimeLeft = ((dblMaximumWait - (dblMaximumWait Mod 1000)) -
                                      (dblMillisecondsElapsed - (dblMillisecondsElapsed Mod 1000))) / 1000 Then
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                             "The time left has changed by less then 1 second. dblTimeleft is -> [" &
                                                             dblTimeLeft &
                                                             "] and (((dblMaximumWait Mod(10)) - (dblMillisecondsElapsed - dblMillisecondsElapsed Mod(1000)))/1000) is -> [" &
                                                             ((dblMaximumWait - (dblMaximumWait Mod 1000)) -
                                                              (dblMillisecondsElapsed - (dblMillisecondsElapsed Mod 1000))) / 1000 &
                                                             "].")
                            End If
                        End If

                    Else
                        '  update seconds value and label
                        dblTimeLeft = ((dblMaximumWait - (dblMaximumWait Mod 1000)) -
                                       (dblMillisecondsElapsed - (dblMillisecondsElapsed Mod 1000))) / 1000

                        ' Forces the singular at exactly one second left even when the 1500 ms
                        ' check above still chose the plural, as happens for a 2500 ms wait after
                        ' 1000 ms.
                        If dblTimeLeft = 1 And strUnits <> "" Then
                            strUnits = ""
                        End If

                        ' When the truncated value reaches 0, the previous message is kept and
                        ' posted again instead of showing "0 seconds".
                        If dblTimeLeft <> 0 Then
                            strMessage = "Displaying box:  " & dblTimeLeft & " second" & strUnits & " remaining"
                        End If

                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                             "The time left has changed by greater then 1 second: dblTimeleft is -> [" &
                                                             dblTimeLeft &
                                                             "] and (((dblMaximumWait Mod(10)) - (dblMillisecondsElapsed - dblMillisecondsElapsed Mod(1000)))/1000) is -> [" &
                                                             ((dblMaximumWait - (dblMaximumWait Mod 1000)) -
                                                              (dblMillisecondsElapsed - (dblMillisecondsElapsed Mod 1000))) / 1000 &
                                                             "].")
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                                             "Update the interface message -> [" & strMessage & "].")
                            End If
                        End If
                        ' Posted only when the whole-second value changes, so the status updates
                        ' about once per second rather than on every poll.
                        mobjRunSettings.UpdateExecutionStatus(strMessage)
                    End If

                Loop

                ' Reached only through Exit Do, after the full time has passed.
                objDelayTimer.StopTimer()
            End If

        End If
' Reached from every path, including errors, the sub-second path and an early break or pause.
CleanUp:


        On Error Resume Next

        ' The return value is set from blnReturnCode here, so each earlier path only needs to set
        ' that flag.
        DisplayTimeWait = blnReturnCode
        ' Clears the countdown from the status line whatever the outcome, so no stale time is left
        ' showing.
        mobjRunSettings.UpdateExecutionStatus("")
        objSleepyTimer = Nothing
        objDelayTimer = Nothing
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(),
                                             "Returning " & DisplayTimeWait & " -> (Error'" & strError & "')",
                                             intTraceLevel, 0, False, enmTraceLineColor)
            End If
        End If

        If mobjDiagnostics Is Nothing Then
            Exit Function
        End If

        If mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod())
        End If

        Exit Function

' Unlike the other methods in this class, the error is logged through AddTraceErr and is also
' passed to modDebugging.PrintDebugMessage.
ErrorHandler:
        Dim intErrNum As Integer = Err.Number
        Dim strErrDes As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), intErrNum, strErrDes,
                                            intTraceLevel, genmTraceLineColor.TRACE_UNEXPECTED)
            End If
        End If

        ' Written whether or not tracing is on, so errors here are reported even without a
        ' diagnostics object.
        modDebugging.PrintDebugMessage(System.Reflection.MethodInfo.GetCurrentMethod(), intErrNum, strErrDes)
        'OK to continue
        Resume Next


    End Function

End Class
