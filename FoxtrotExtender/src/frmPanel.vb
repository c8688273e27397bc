' Shows one docked panel form holding a single package button, stacked above the bottom-right
' corner of the desktop work area according to PanelPosition. Two timers animate the panel by
' growing or shrinking its height 20 pixels per tick while its bottom edge stays fixed. A click
' either runs the button's package actions straight away or builds a context menu from the
' button's flat, level-numbered item list and runs the actions of the item picked. Actions open a
' task through the helper, launch a file, or open a URL. Callers assign PkgBtn, ImageList,
' Diagnostics, Helper, Panels and ScriptProject and call InitializeForm before the form loads. The
' form refuses to close until a hide animation or AnimatedHide(True) allows it.
Imports MiraRex

Public Class frmPanel

#Region "Global Class Objects"

    ''' <summary>
    ''' Win32 helper created in the constructor; Run_Process uses it to test that a file exists and
    ''' to launch it.
    ''' </summary>
    Protected mobjFTWin32 As FTWin32.CWin32Helper = Nothing
    Protected mobjScriptProject As FTScriptProject.CScriptProject = Nothing
    Protected mobjPkgBtn As FTScriptProject.CPackage_Button = Nothing
    Private mobjImageList As ImageList = Nothing
    Private mobjDiagnostics As EvlaRo.CDiag = Nothing
    Private mobjHelper As FoxtrotExtender.CHelper = Nothing
    ''' <summary>
    ''' Every panel form of the extender; Run_Process disables all of them while a task runs and
    ''' enables them again afterwards, so it must be assigned before any action runs.
    ''' </summary>
    Private mobjPanels As FoxtrotExtender.CPanels
    ''' <summary>
    ''' Declared WithEvents, so each new strip assigned in btnMain_Click is wired to
    ''' m_objMenuStrip_ItemClicked without an explicit AddHandler.
    ''' </summary>
    Public WithEvents mobjMenuStrip As ContextMenuStrip

    ''' <summary>
    ''' Window handle that FTX_System_Caption and FTX_System_Menu test with Has_SysMenu; while it is
    ''' 0 they still call Has_SysMenu with 0.
    ''' </summary>
    Private mintTargetAppHandle As Int32 = 0

    Private mintMargin_Top As Int32 = Nothing
    Private mintMargin_Bottom As Int32 = Nothing
    Private mintMargin_Left As Int32 = Nothing
    Private mintMargin_Right As Int32 = Nothing
    Private mintButton_Height As Int32 = 50
    Private mintButton_Width As Int32 = 50
    Private mvenmButton_Type As CEnums.enum_ButtonType
    ''' <summary>
    ''' Count of actions not yet started in the current click; Do_HotButton_Action and
    ''' Do_MenuButton_Action reset it and count it down.
    ''' </summary>
    Private mintActionsRemaining As Int32

    Private mblnUnfoldPanel As Boolean
    ''' <summary>
    ''' One-based slot in the panel stack: slot 1 sits lowest, and each higher slot is raised by one
    ''' full form height.
    ''' </summary>
    Private mintPanelPosition As Int32
    Private mintFORM_HEIGHT As Int32 'Height of the form for the minimized view
    ''' <summary>
    ''' Gate read by frmPanel_FormClosing; it is set only when the hide timer finishes or
    ''' AnimatedHide is asked to close.
    ''' </summary>
    Private mblnPanelCanClose As Boolean
    ''' <summary>
    ''' True once the show animation has reached full height; AnimateShow uses it to avoid
    ''' restarting the animation from zero.
    ''' </summary>
    Private mblnPanelShowing As Boolean

#End Region

#Region "Standard - Constructor"

    ''' <summary>
    ''' Any exception from InitializeComponent is swallowed, and in that case the Win32 helper is
    ''' not created either.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        Try
            InitializeComponent()
            mobjFTWin32 = New FTWin32.CWin32Helper
        Catch exc As Exception

        End Try
        ' Add any initialization after the InitializeComponent() call.

    End Sub

#End Region

#Region "PROPERTIES - Public"

    ''' <summary>
    ''' Readable from outside while actions run, to see how many actions of the current click are
    ''' still queued after the one executing now.
    ''' </summary>
    Public Property ActionsRemaining() As Int32
        Get
            ActionsRemaining = mintActionsRemaining
        End Get
        Set(ByVal Value As Int32)
            mintActionsRemaining = Value
        End Set
    End Property

    Public Property Diagnostics() As EvlaRo.CDiag
        Get
            Return mobjDiagnostics
        End Get
        Set(ByVal Value As EvlaRo.CDiag)
            mobjDiagnostics = Value
        End Set
    End Property

    ''' <summary>
    ''' Default 50. btnMain_Click compares it with the form's window height to decide whether to
    ''' correct the menu's vertical position.
    ''' </summary>
    Public Overridable Property FTX_Button_Height() As Int32
        Get
            FTX_Button_Height = mintButton_Height
        End Get
        Set(ByVal Value As Int32)
            mintButton_Height = Value
        End Set
    End Property

    Public Property FTX_Button_Width() As Int32
        Get
            FTX_Button_Width = mintButton_Width
        End Get
        Set(ByVal Value As Int32)
            mintButton_Width = Value
        End Set
    End Property

    Public Property FTX_Button_Type() As CEnums.enum_ButtonType
        Get
            Return mvenmButton_Type
        End Get
        Set(ByVal Value As CEnums.enum_ButtonType)
            mvenmButton_Type = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the GetSystemMetrics value for index 4 only when Has_SysMenu reports true for the
    ''' target handle, otherwise 0; it is read fresh on each get.
    ''' </summary>
    Public ReadOnly Property FTX_System_Caption() As Int32
        Get
            Dim lngCaption_Height As Int32 = Nothing

            If Has_SysMenu(mintTargetAppHandle) = True Then
                lngCaption_Height = GetSystemMetrics(4)
            End If

            Return lngCaption_Height

        End Get
    End Property

    ''' <summary>
    ''' Read fresh on every get; btnMain_Click takes half of it as an inset when placing the menu.
    ''' </summary>
    Public ReadOnly Property FTX_GetSysMetrics_BorderThickness() As Int32
        Get
            'Border thickness does not take into account the title bar, main menu, and toolbar
            Dim lngBorder_Thickness As Int32 = Nothing

            lngBorder_Thickness = GetSystemMetrics(32)

            Return lngBorder_Thickness
        End Get
    End Property

    Public ReadOnly Property FTX_System_Menu() As Int32
        Get
            Dim lngMenu_Height As Int32 = Nothing

            If Has_SysMenu(mintTargetAppHandle) = True Then
                lngMenu_Height = GetSystemMetrics(15)
            End If

            Return lngMenu_Height
        End Get
    End Property

    ''' <summary>
    ''' This and the other metric properties below pass a fixed index straight to GetSystemMetrics
    ''' and cache nothing.
    ''' </summary>
    Public ReadOnly Property FTX_Screen_Width() As Int32
        Get
            FTX_Screen_Width = GetSystemMetrics(0)
        End Get
    End Property

    Public ReadOnly Property FTX_Screen_Height() As Int32
        Get
            FTX_Screen_Height = GetSystemMetrics(1)
        End Get
    End Property

    ''' <summary>
    ''' Default property, so panel(hwnd) returns this value. It reads the window style of any handle
    ''' and returns True when the WS_VSCROLL bit is set, because a nonzero result of the bitwise And
    ''' counts as True.
    ''' </summary>
    Default Public ReadOnly Property FTX_ClientApp_VScrollbarExist(ByVal hwnd As Int32) As Boolean
        Get
            Dim lngWindow_Style As Int32 = Nothing
            FTX_ClientApp_VScrollbarExist = False

            lngWindow_Style = GetWindowLong(hwnd, GWL_STYLE)

            If lngWindow_Style And WS_VSCROLL Then
                FTX_ClientApp_VScrollbarExist = True
            End If

        End Get
    End Property

    Public ReadOnly Property FTX_ClientApp_HScrollbarExist(ByVal hwnd As Int32) As Boolean
        Get
            Dim lngWindow_Style As Int32 = Nothing
            FTX_ClientApp_HScrollbarExist = False
            lngWindow_Style = GetWindowLong(hwnd, GWL_STYLE)

            If lngWindow_Style And WS_HSCROLL Then
                FTX_ClientApp_HScrollbarExist = True
            End If

        End Get
    End Property

    Public ReadOnly Property FTX_System_VScrollbar_Width() As Int32
        Get
            FTX_System_VScrollbar_Width = GetSystemMetrics(2)
        End Get
    End Property

    Public ReadOnly Property FTX_System_VScrollbar_Height() As Int32
        Get
            FTX_System_VScrollbar_Height = GetSystemMetrics(20)
        End Get
    End Property

    Public ReadOnly Property FTX_System_HScrollbar_Width() As Int32
        Get
            FTX_System_HScrollbar_Width = GetSystemMetrics(21)
        End Get
    End Property

    Public ReadOnly Property FTX_System_HScrollbar_Height() As Int32
        Get
            FTX_System_HScrollbar_Height = GetSystemMetrics(3)
        End Get
    End Property

    Public Property FTX_ScriptProject() As FTScriptProject.CScriptProject
        Get
            FTX_ScriptProject = mobjScriptProject
        End Get
        Set(ByVal Value As FTScriptProject.CScriptProject)
            mobjScriptProject = Value
        End Set
    End Property

    Public Property FTX_PkgBtn() As FTScriptProject.CPackage_Button
        Get
            FTX_PkgBtn = mobjPkgBtn
        End Get
        Set(ByVal Value As FTScriptProject.CPackage_Button)
            mobjPkgBtn = Value
        End Set
    End Property

    Public Property FTX_ImageList() As ImageList
        Get
            FTX_ImageList = mobjImageList
        End Get
        Set(ByVal Value As ImageList)
            mobjImageList = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored as Int32, so handles are kept in 32 bits.
    ''' </summary>
    Public Property FTX_TargetAppHandle() As Int32
        Get
            FTX_TargetAppHandle = mintTargetAppHandle
        End Get
        Set(ByVal Value As Int32)
            mintTargetAppHandle = Value
        End Set
    End Property

    Public Property Helper() As FoxtrotExtender.CHelper
        Get
            Helper = mobjHelper
        End Get
        Set(ByVal Value As FoxtrotExtender.CHelper)
            mobjHelper = Value
        End Set
    End Property

    ''' <summary>
    ''' Read-only from outside; only the hide timer and AnimatedHide(True) set the underlying flag.
    ''' </summary>
    Public ReadOnly Property PanelCanClose() As Boolean
        Get
            PanelCanClose = mblnPanelCanClose
        End Get
    End Property

    ''' <summary>
    ''' Takes effect only on the next UnfoldPanel, RepositionPanel or timer tick, because nothing
    ''' repositions the form when it is set.
    ''' </summary>
    Public Property PanelPosition() As Int32
        Get
            PanelPosition = mintPanelPosition
        End Get
        Set(ByVal Value As Int32)
            mintPanelPosition = Value
        End Set
    End Property

    Public Property Panels() As CPanels
        Get
            Panels = mobjPanels
        End Get
        Set(ByVal Value As CPanels)
            mobjPanels = Value
        End Set
    End Property

#End Region

#Region "EVENT HANDLERS"

    Private Sub frmPanel_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        'Purpose: Refresh the form to get the repaint properly after a window closed
        'Requires: Nothing
        'Return: Nothing
        Try
            Me.Refresh()
        Catch exc As Exception
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodInfo.GetCurrentMethod, "Error = '" & exc.ToString & "'")
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Cancels every close until mblnPanelCanClose is set, so a user close or a plain Close call
    ''' leaves the panel open.
    ''' </summary>
    Private Sub frmPanel_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        On Error GoTo L0

        If mblnPanelCanClose = False Then e.Cancel = True

        ' The strip reference is dropped even when the close is cancelled; the next menu click
        ' builds a new strip anyway.
        If mobjMenuStrip Is Nothing = False Then mobjMenuStrip = Nothing

L0:
    End Sub

    ''' <summary>
    ''' Order matters here: the button type and width are copied before InitFTXButton styles the
    ''' button, and InitFTXButton reads btnMain.ImageList, which InitializeForm must already have
    ''' filled.
    ''' </summary>
    Private Sub frmPanel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            mblnPanelShowing = False

            ' Parks the form just past the left edge of the screen until the show animation places
            ' it in its slot.
            Me.Left = -Me.Width

            CopyFTXButtonProperties()

            ' Adds whichever strip is currently assigned, which before the first menu click is the
            ' one set by the caller, if any.
            Me.Controls.Add(mobjMenuStrip)

            InitFTXButton()

        Catch exc As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Starts the grow animation once the form is first shown; errors fall through to Resume Next.
    ''' </summary>
    Private Sub frmPanel_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        On Error GoTo L0

        AnimateShow()

        Exit Sub

L0:
        On Error Resume Next
        Resume Next
    End Sub

    ''' <summary>
    ''' A menu button rebuilds its whole menu on every click, so edits to the package's menu items
    ''' show up on the next click. A hot button runs its actions directly.
    ''' </summary>
    Private Sub btnMain_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMain.Click
        'Purpose: Handles the button click and displays the form if necessary for a menu
        'and click
        'Requires: None
        'Return: Note
        Dim lngMenuPoint As New System.Drawing.Point
        Dim lngError As Int32
        Dim strError As String = String.Empty
        Dim lngPanelLoc As Int32 = Nothing
        Dim rectPFTX As RECT
        Dim rectBtn As RECT

        Try
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodInfo.GetCurrentMethod, "Before handling the Click")
            End If

            ' NotSet has the same value as MenuButton, so the menu is built and shown on every
            ' click of a menu button.
            If FTX_Button_Type = CEnums.enum_ButtonType.ButtonType_NotSet Then
                FTX_Button_Type = CEnums.enum_ButtonType.ButtonType_MenuButton

                'GetWindowRect the parent form
                GetWindowRect(Me.Handle, rectPFTX)

                'Create a menu strip for the button
                mobjMenuStrip = New ContextMenuStrip
                ' Fills the new strip from the package button's item list, starting at item 1 and
                ' level 1.
                Load_MenuButton(mobjMenuStrip)

                'Set menu properties
                mobjMenuStrip.Left = btnMain.Left
                mobjMenuStrip.Top = btnMain.Bottom

                'GetWindowRect the MY LOCATION button
                GetWindowRect(btnMain.Handle, rectBtn)

                'Set the menu to only appear in the PageManager window
                lngMenuPoint.X = rectPFTX.Left + (FTX_GetSysMetrics_BorderThickness / 2)
                ' The menu's left edge is set half a border inside the panel's left edge, and its
                ' top half a border above the button's bottom edge. For example, Left 1600 and a
                ' border of 8 give X = 1604. Point fields are integers, so a half border of 2.5 is
                ' rounded when assigned.
                lngMenuPoint.Y = rectBtn.Bottom - (FTX_GetSysMetrics_BorderThickness / 2)

                'Fix for WinXP and Win7 issues where the rect.top doesn't equal what rect.left is reportedly equaling
                If rectPFTX.Height < FTX_Button_Height Then
                    ' While the form is shorter than a button, for example part-way through an
                    ' animation, the button rectangle overhangs the form. Y is raised by that
                    ' overhang: a button bottom of 900, a button height of 50, a form height of 30
                    ' and a border of 8 give 900 - 20 - 4 = 876.
                    lngMenuPoint.Y = rectBtn.Bottom - (rectBtn.Height - rectPFTX.Height) - (FTX_GetSysMetrics_BorderThickness / 2)
                End If

                'Display menu
                mobjMenuStrip.Show(lngMenuPoint)

            ElseIf FTX_Button_Type = CEnums.enum_ButtonType.ButtonType_HotButton Then
                FTX_Button_Type = CEnums.enum_ButtonType.ButtonType_HotButton

                ' Runs every package action of the button in order on the UI thread.
                Do_HotButton_Action()
            End If

Any_Exit:
            Exit Sub

        Catch exc As Exception
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodInfo.GetCurrentMethod, "Error = '" & exc.ToString & "'")
            End If
        Finally
            lngMenuPoint = Nothing

            rectBtn = Nothing
        End Try
    End Sub

    Private Sub picBackground_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picBackground.Click

    End Sub

    ''' <summary>
    ''' Each tick moves the form through the same geometry as UnfoldPanel, but 20 pixels shorter, so
    ''' it shrinks toward its fixed bottom edge. From 95 the heights are 75, 55, 35, 15 and 0, and
    ''' the timer stops on the fifth tick.
    ''' </summary>
    Private Sub tmrHide_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrHide.Tick
        'Purpose: Shrink the form (if necessary) to simulate the 'Hide' Effect
        'Requires: None
        'Return: Nothing
        Dim intNewHeight As Int32
        Dim rectPageManger As RECT
        Dim intPanelAbove As Int32

        ' A form that is already collapsed stops the timer and unlocks closing at once.
        If Me.Height <= 0 Then GoTo Any_Exit

        intNewHeight = Me.Height - 20
        If intNewHeight < 0 Then intNewHeight = 0

        ' SPI_GETWORKAREA fills the rectangle with the desktop work area, which excludes the
        ' taskbar.
        SystemParametersInfo(SPI_GETWORKAREA, 0, rectPageManger, 0)

        ' Height taken by the panels in lower slots. With a form height of 95, slot 3 is raised by
        ' 190 pixels.
        intPanelAbove = (PanelPosition - 1) * mintFORM_HEIGHT

        ' Right-aligned with a 10-pixel gap, and the top is chosen so the bottom edge stays put.
        ' With a work area from 0 to 1040, slot 2, a form height of 95 and a new height of 75, the
        ' top is 1040 - 75 - 95 - 10 = 860 and the bottom stays at 935.
        Me.SetBounds(rectPageManger.Left + rectPageManger.Width - (picBackground.Width) - 10, _
                     rectPageManger.Top + rectPageManger.Height - intNewHeight - intPanelAbove - 10, _
                                                 picBackground.Width, intNewHeight)

        'Form is minimized so hide and stop timer
        If intNewHeight = 0 Then
            Me.Visible = False
        Else
            Me.Visible = True
        End If

        Me.Refresh()

        ' The hide ends when little height is left, when the form refused to shrink as far as
        ' asked (for example because of a minimum size), or when it is already invisible;
        ' otherwise the timer keeps ticking.
        If intNewHeight <= 2 Or Me.Height > intNewHeight Or Me.Visible = False Then
            Me.Visible = False
        Else
            Exit Sub
        End If

' Stopping the timer is what ends the wait loop in AnimatedHide, and setting the flag lets
' FormClosing go ahead.
Any_Exit:
        tmrHide.Enabled = False
        mblnPanelCanClose = True
    End Sub

    Private Sub tmrShow_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrShow.Tick
        'Purpose: Show the programmed form
        'Requires: None
        'Return: Nothing

        Dim intNewHeight As Int32

        'Unfold the form
        If Me.Height < mintFORM_HEIGHT Then
            ' Grows by 20 pixels and clamps to full height. From 0 the heights are 20, 40, 60, 80
            ' and 95, and one more tick is needed to see that full height was reached.
            intNewHeight = Me.Height + 20
            If intNewHeight > mintFORM_HEIGHT Then intNewHeight = mintFORM_HEIGHT

            UnfoldPanel(intNewHeight)
        Else
            tmrShow.Enabled = False
            ' Only now does AnimateShow treat the panel as showing, so a call made during the
            ' unfold restarts it from height 0.
            mblnPanelShowing = True
        End If
    End Sub
#End Region

#Region "GENERAL METHODS - PUBLIC"

    ''' <summary>
    ''' Collapses the form to height 0 and lets tmrShow unfold it. The call returns at once and does
    ''' not wait for the animation.
    ''' </summary>
    Public Sub AnimateShow()
        On Error GoTo L0

        If mblnPanelShowing = True Then GoTo Any_Exit
        Me.Height = 0
        Me.tmrShow.Enabled = True

Any_Exit:
        Exit Sub

L0:
        On Error Resume Next
        Resume Next
    End Sub

    ''' <summary>
    ''' Blocks the caller until the hide animation ends, pumping messages with DoEvents so the timer
    ''' ticks can run. Passing True then closes the form for real.
    ''' </summary>
    Public Sub AnimatedHide(ByVal blnCloseAfterHide As Boolean)
        On Error GoTo L0

        If Me.Visible Then
            mblnPanelShowing = False
            Me.tmrHide.Enabled = True
            Do While (Me.tmrHide.Enabled = True)
                System.Windows.Forms.Application.DoEvents()
            Loop
        End If

        If blnCloseAfterHide Then
            ' Set before Close, because FormClosing would cancel the close otherwise; this also
            ' covers a form that was already invisible and never ran the timer.
            mblnPanelCanClose = True
            Me.Close()
        End If

        Exit Sub

L0:
        On Error Resume Next
        Resume Next
    End Sub

    ''' <summary>
    ''' Only hot-button and menu-button types are mapped; any other package type leaves the current
    ''' button type unchanged. Only the width is copied, so the height keeps its default of 50
    ''' unless set.
    ''' </summary>
    Public Sub CopyFTXButtonProperties()
        Try
            With FTX_PkgBtn
                Select Case .ButtonType
                    Case GalvoTra.genmPackageButtonType.BtnType_HotButton
                        FTX_Button_Type = CEnums.enum_ButtonType.ButtonType_HotButton
                    Case GalvoTra.genmPackageButtonType.BtnType_MenuButton
                        FTX_Button_Type = CEnums.enum_ButtonType.ButtonType_MenuButton
                End Select

                FTX_Button_Width = .ButtonWidth
            End With
        Catch exc As Exception
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodInfo.GetCurrentMethod, "Error = '" & exc.ToString & "'")
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Must run before the form loads: it fixes the full panel height and gives the button the
    ''' image list that InitFTXButton and the menu icons rely on.
    ''' </summary>
    Public Sub InitializeForm()
        Try
            With Me.btnMain
                tmrShow.Enabled = False
                tmrHide.Enabled = False

                'Set the picture size before the sizes of the two objects are set
                'This size will be the 'minimized' height and width of the form
                picBackground.SetBounds(0, 0, 225, 95)
                ' Every stacking offset and both animations use this height, 95 here.
                mintFORM_HEIGHT = picBackground.Height

                ' Shrinks the form to one pixel just off the top-left corner until the animation
                ' positions it.
                Me.SetBounds(-10, -10, 1, 1)

                'Form control button nBtnMain
                .AutoSizeMode = AutoSizeMode.GrowAndShrink
                ' Attaches the strip assigned at this moment; strips built later by btnMain_Click
                ' are shown directly and not attached here.
                .ContextMenuStrip = mobjMenuStrip
                .Cursor = Cursors.Hand
                ' Centers the button inside the 225 by 95 picture. A button 150 wide and 40 high
                ' lands at (37.5, 27.5), and the integer conversion rounds these to 38 and 28.
                .Location = New System.Drawing.Point(
                    (picBackground.Width - .Width) / 2,
                    ((mintFORM_HEIGHT - .Height) / 2))
                .Margin = New System.Windows.Forms.Padding(0)
                .Name = "btnMain"
                .TabIndex = 3
                .TabStop = False
                .ImageAlign = ContentAlignment.MiddleLeft
                .TextAlign = ContentAlignment.MiddleLeft

                .BackColor = System.Drawing.SystemColors.ButtonFace
                .UseVisualStyleBackColor = True

                .ImageList = FTX_ImageList
            End With

        Catch exc As Exception
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodInfo.GetCurrentMethod, "Error = '" & exc.ToString & "'")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Re-lays the form at full height in its current slot, for example after PanelPosition
    ''' changes.
    ''' </summary>
    Public Sub RepositionPanel()
        'Puts the panel in the correct vertical position
        '  (if multiple panels added to Foxtrot Extender)
        UnfoldPanel(mintFORM_HEIGHT)
    End Sub

    ''' <summary>
    ''' Places the form bottom-right in the work area with a 10-pixel gap. The bottom edge stays
    ''' fixed and the top moves with intNewHeight, so tmrShow_Tick can grow it upward.
    ''' </summary>
    Public Sub UnfoldPanel(ByVal intNewHeight As Int32)
        Dim rectPageManger As RECT
        Dim intPanelAbove As Int32

        SystemParametersInfo(SPI_GETWORKAREA, 0, rectPageManger, 0)

        intPanelAbove = (PanelPosition - 1) * mintFORM_HEIGHT

        Me.SetBounds(rectPageManger.Left + rectPageManger.Width - (picBackground.Width) - 10, _
                     rectPageManger.Top + rectPageManger.Height - 10 - intPanelAbove - intNewHeight, _
                                                 picBackground.Width, intNewHeight)

        ' Made visible on every call, including the first small step of an unfold.
        Me.Visible = True
        Me.Refresh()

    End Sub

#End Region

#Region "GENERAL METHODS - PROTECTED"

    ''' <summary>
    ''' Applies the package button's text and preset icon only when its style is icon-and-text;
    ''' other styles keep the defaults set by InitializeForm.
    ''' </summary>
    Protected Sub InitFTXButton()

        Dim objPkgBtn As FTScriptProject.CPackage_Button

        Try
            objPkgBtn = mobjPkgBtn

            If mobjDiagnostics.IsTraceOn = True Then
                ' Concatenating ButtonStyle into the trace text relies on implicit conversion of
                ' the enum.
                mobjDiagnostics.AddTraceItem(Reflection.MethodInfo.GetCurrentMethod, "Button Text=" & objPkgBtn.ButtonText & "Button Style=" & objPkgBtn.ButtonStyle)
            End If

            'We can determine the type of button (hotbutton or menubutton) by the ButtonStyle property
            If objPkgBtn.ButtonStyle = GalvoTra.genmPackageButtonStyle.BtnStyle_IconAndText Then
                'One or both text and icon: 
                'Set button text
                If objPkgBtn.ButtonText = "" = False Then
                    'Add 5 spaces at the beginning of the button text so the icon does not touch the text
                    If objPkgBtn.ButtonPresetIcon <> GalvoTra.genmPackagePresetIcons.[Nothing] Then
                        btnMain.Text = "     " & objPkgBtn.ButtonText
                    Else
                        btnMain.Text = objPkgBtn.ButtonText
                    End If
                End If
                'Add preset icon to the button 
                If objPkgBtn.ButtonPresetIcon <> GalvoTra.genmPackagePresetIcons.[Nothing] Then btnMain.Image = btnMain.ImageList.Images(objPkgBtn.ButtonPresetIcon)

                'Align the text & icon
                If objPkgBtn.ButtonText = "" = False And objPkgBtn.ButtonPresetIcon <> GalvoTra.genmPackagePresetIcons.[Nothing] Then
                    'Text & Image - Push content to the left
                    btnMain.TextAlign = ContentAlignment.MiddleLeft
                    ' The test ButtonText = "" = False reads as "text is not empty". Text with an
                    ' icon is left-aligned, text alone is centered, and an icon alone is centered.
                    ' With neither, the MiddleLeft alignment from InitializeForm stays.
                    btnMain.ImageAlign = ContentAlignment.MiddleLeft
                ElseIf objPkgBtn.ButtonText = "" = False And objPkgBtn.ButtonPresetIcon = GalvoTra.genmPackagePresetIcons.[Nothing] Then
                    'Text Only - Center text
                    btnMain.TextAlign = ContentAlignment.MiddleCenter
                ElseIf objPkgBtn.ButtonText = "" And objPkgBtn.ButtonPresetIcon <> GalvoTra.genmPackagePresetIcons.[Nothing] Then
                    'Image Only - Center image
                    btnMain.ImageAlign = ContentAlignment.MiddleCenter
                End If
            End If

        Catch exc As Exception
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodInfo.GetCurrentMethod, "Error = '" & exc.ToString & "'")
            End If
        Finally
            objPkgBtn = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Runs the button's actions in list order, starting at index 1. An exception stops the
    ''' remaining actions, and an action type not listed is skipped silently.
    ''' </summary>
    Private Sub Do_HotButton_Action()
        Dim objPkgAction As FTScriptProject.CPackage_Action = Nothing
        Dim objTask As FTScriptProject.CTask = Nothing
        Dim strMessage As String = String.Empty
        Dim blnSaveScriptProjectAfterRun As Boolean

        Try
            With FTX_PkgBtn

                mintActionsRemaining = .PackageActions.Count

                For lngActionCount As Int32 = 1 To .PackageActions.Count
                    objPkgAction = .PackageActions.PackageActionByIndex(lngActionCount)

                    ' Decremented before the action runs, so with three actions the value is 2, 1
                    ' and 0 while actions 1, 2 and 3 execute.
                    mintActionsRemaining = mintActionsRemaining - 1

                    Select Case objPkgAction.PackageActionType
                        Case GalvoTra.genmPackageActionTypes.PackageActType_RunTask
                            ' The task is found by the GUID stored in the action's TASKGUID
                            ' property and run from the current script project's path.
                            objTask = FTX_ScriptProject.TaskByGUID(objPkgAction.ExtProp.Value("TASKGUID"))
                            If mobjDiagnostics.IsTraceOn = True Then
                                strMessage = "Run Task - Script Project Path: " & mobjScriptProject.FullPath & ", Task Name: " & objTask.TaskName
                            End If

                            ' -1 is the numeric form of True, so only that stored value asks for
                            ' the project to be saved after the run.
                            If objPkgAction.ExtProp.Value("SAVESCRIPTPROJECT") = -1 Then
                                blnSaveScriptProjectAfterRun = True
                            Else
                                blnSaveScriptProjectAfterRun = False
                            End If
                            Run_Process(True, mobjScriptProject.FullPath, objTask.TaskName, blnSaveScriptProjectAfterRun)

                        Case GalvoTra.genmPackageActionTypes.PackageActType_RunApp
                            If mobjDiagnostics.IsTraceOn = True Then
                                strMessage = "Launch Application - Application Path: " & objPkgAction.ExtProp.Value("EXEPATH")
                            End If

                            Run_Process(False, objPkgAction.ExtProp.Value("EXEPATH"), String.Empty, False)
                        Case GalvoTra.genmPackageActionTypes.PackageActType_LaunchURL
                            If mobjDiagnostics.IsTraceOn = True Then
                                strMessage = "Launch URL - URL: " & objPkgAction.ExtProp.Value("URL")
                            End If

                            ' A URL is handed to the system's default handler through
                            ' Process.Start, with no existence check.
                            Process.Start(objPkgAction.ExtProp.Value("URL"))
                    End Select
                Next

            End With

            ' Only the message of the last action is traced, because each action overwrites
            ' strMessage.
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodInfo.GetCurrentMethod, strMessage)
            End If
        Catch exc As Exception
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodInfo.GetCurrentMethod, "Error = '" & exc.ToString & "'")
            End If
        Finally
            objPkgAction = Nothing
            objTask = Nothing
            strMessage = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Handles both menu click paths. Only ordinary menu items run actions; separators, submenu
    ''' headers and a Nothing tag fall through to an empty trace.
    ''' </summary>
    Private Sub Do_MenuButton_Action(ByVal objPkgMenuItem As FTScriptProject.CPackage_MenuItem)
        Dim objPkgAction As FTScriptProject.CPackage_Action = Nothing
        Dim objTask As FTScriptProject.CTask = Nothing
        Dim strMessage As String = String.Empty
        Dim blnSaveScriptProjectAfterRun As Boolean

        Try
            If objPkgMenuItem Is Nothing = False Then
                If objPkgMenuItem.MenuItemType = GalvoTra.genmPackageMenuItemType.MenuItemType_MenuItem Then
                    mintActionsRemaining = objPkgMenuItem.PackageActions.Count

                    For lngActionCount As Int32 = 1 To objPkgMenuItem.PackageActions.Count
                        objPkgAction = objPkgMenuItem.PackageActions.PackageActionByIndex(lngActionCount)

                        mintActionsRemaining = mintActionsRemaining - 1

                        Select Case objPkgAction.PackageActionType
                            Case GalvoTra.genmPackageActionTypes.PackageActType_RunTask
                                objTask = FTX_ScriptProject.TaskByGUID(objPkgAction.ExtProp.Value("TASKGUID"))
                                If mobjDiagnostics.IsTraceOn = True Then
                                    strMessage = "Run Task - Script Project Path: " & mobjScriptProject.FullPath & ", Task Name: " & objTask.TaskName
                                End If

                                If objPkgAction.ExtProp.Value("SAVESCRIPTPROJECT") = -1 Then
                                    blnSaveScriptProjectAfterRun = True
                                Else
                                    blnSaveScriptProjectAfterRun = False
                                End If
                                Run_Process(True, mobjScriptProject.FullPath, objTask.TaskName, blnSaveScriptProjectAfterRun)

                            Case GalvoTra.genmPackageActionTypes.PackageActType_RunApp
                                If mobjDiagnostics.IsTraceOn = True Then
                                    strMessage = "Launch Application - Application Path: " & objPkgAction.ExtProp.Value("EXEPATH")
                                End If

                                Run_Process(False, objPkgAction.ExtProp.Value("EXEPATH"), String.Empty, False)
                            Case GalvoTra.genmPackageActionTypes.PackageActType_LaunchURL
                                If mobjDiagnostics.IsTraceOn = True Then
                                    strMessage = "Launch URL - URL: " & objPkgAction.ExtProp.Value("URL")
                                End If

                                Process.Start(objPkgAction.ExtProp.Value("URL"))
                        End Select
                    Next
                End If
            End If

            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodInfo.GetCurrentMethod, strMessage)
            End If
        Catch exc As Exception
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodInfo.GetCurrentMethod, "Error = '" & exc.ToString & "'")
            End If
        Finally
            objPkgMenuItem = Nothing
            objPkgAction = Nothing
            objTask = Nothing
            strMessage = Nothing

        End Try

    End Sub

#Region "Methods for Menu Button"

    ''' <summary>
    ''' Adds one package item under the strip (level 1) or under the given parent, with the package
    ''' item kept in Tag. It returns the new item only for a submenu item and Nothing otherwise, and
    ''' Load_MenuButton uses that return as the parent for deeper items.
    ''' </summary>
    Private Function AddMenuItem(ByVal objMainMenuStrip As ContextMenuStrip, ByVal objParentMenuItem As ToolStripMenuItem, ByVal objPkgMenuItem As FTScriptProject.CPackage_MenuItem) As ToolStripMenuItem
        Dim objMenuItem As ToolStripMenuItem = Nothing
        Dim objIcon As System.Drawing.Image = Nothing

        Try
            AddMenuItem = Nothing

            If objPkgMenuItem Is Nothing = False Then
                With objPkgMenuItem
                    Select Case .MenuItemType
                        Case GalvoTra.genmPackageMenuItemType.MenuItemType_Separator
                            If .ItemLevel = 1 Then
                                ' Separators are attached by level alone, so a level above 1 needs
                                ' a non-Nothing parent.
                                objMainMenuStrip.Items.Add(New ToolStripSeparator)
                            Else
                                objParentMenuItem.DropDownItems.Add(New ToolStripSeparator)
                            End If
                        Case GalvoTra.genmPackageMenuItemType.MenuItemType_MenuItem,
                             GalvoTra.genmPackageMenuItemType.MenuItemType_SubMenuItem
                            ' The preset icon value is used as the index into the image list, so
                            ' the list's order must match the icon enumeration.
                            If .ItemPresetIcon <> GalvoTra.genmPackagePresetIcons.[Nothing] Then objIcon = FTX_ImageList.Images(objPkgMenuItem.ItemPresetIcon) Else objIcon = Nothing

                            'Add menu item types
                            If .MenuItemType = GalvoTra.genmPackageMenuItemType.MenuItemType_SubMenuItem Then
                                objMenuItem = New ToolStripMenuItem(.ItemText, objIcon)
                            Else
                                objMenuItem = New ToolStripMenuItem(.ItemText, objIcon)
                            End If

                            objMenuItem.Visible = .Visible
                            ' Tag is how both click handlers get back the package item and its
                            ' actions.
                            objMenuItem.Tag = objPkgMenuItem

                            If .ItemLevel = 1 Then
                                objMainMenuStrip.Items.Add(objMenuItem)
                            Else
                                ' Nested items need their own Click handler, because the strip's
                                ' ItemClicked event fires only for its top-level items.
                                AddHandler objMenuItem.Click, AddressOf MenuItem_Click
                                objParentMenuItem.DropDownItems.Add(objMenuItem)
                            End If

                            If .MenuItemType = GalvoTra.genmPackageMenuItemType.MenuItemType_SubMenuItem Then
                                AddMenuItem = objMenuItem
                            End If
                    End Select

                End With
            End If

        Catch exc As Exception
            AddMenuItem = Nothing
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodInfo.GetCurrentMethod, "Error = '" & exc.ToString & "'")
            End If
        Finally
            objMenuItem = Nothing
            objIcon = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Rebuilds a tree from a flat list whose items carry a level number. intMenuItemPositionIndex
    ''' is a shared ByRef cursor (one-based), so a recursive call leaves it on the first item it did
    ''' not consume.
    ''' </summary>
    Private Sub Load_MenuButton(ByVal objMainMenuStrip As ContextMenuStrip, Optional ByVal objParentMenuItem As ToolStripMenuItem = Nothing, Optional ByRef intMenuItemPositionIndex As Int32 = 1, Optional ByVal intIndentationLev As Int32 = 1)
        Dim objPkgMenu As FTScriptProject.CPackage_MenuItem = Nothing
        Dim objCurrMenuItem As ToolStripMenuItem = Nothing

        Try
            objCurrMenuItem = objParentMenuItem
            objPkgMenu = mobjPkgBtn.MenuItems.ItemByIndex(intMenuItemPositionIndex)
            ' The loop ends at the end of the list, when ItemByIndex gives Nothing, or at the
            ' first item shallower than this level.
            While objPkgMenu Is Nothing = False AndAlso objPkgMenu.ItemLevel >= intIndentationLev
                If objPkgMenu.ItemLevel = intIndentationLev Then
                    objCurrMenuItem = AddMenuItem(objMainMenuStrip, objParentMenuItem, objPkgMenu)
                Else
                    ' A deeper item opens a recursive pass under the most recent submenu. For
                    ' levels 1, 2, 2, 1: item 1 is added, the pass for level 2 adds items 2 and 3
                    ' and stops at item 4, and item 4 is then added at level 1.
                    Load_MenuButton(objMainMenuStrip, objCurrMenuItem, intMenuItemPositionIndex, objPkgMenu.ItemLevel)
                    ' Cancels the +1 below, because the recursive pass already left the cursor on
                    ' the next unread item.
                    intMenuItemPositionIndex = intMenuItemPositionIndex - 1
                End If
                intMenuItemPositionIndex = intMenuItemPositionIndex + 1
                objPkgMenu = mobjPkgBtn.MenuItems.ItemByIndex(intMenuItemPositionIndex)
            End While

        Catch exc As Exception
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodInfo.GetCurrentMethod, "Error = '" & exc.ToString & "'")
            End If
        Finally
            objPkgMenu = Nothing
            objCurrMenuItem = Nothing

        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Either launches a file or, when blnRunTask is True, asks the helper to open the project and
    ''' run the named task. Every panel is enabled again at the end, and errors go to L0, which
    ''' resumes at the next statement.
    ''' </summary>
    Private Sub Run_Process(ByVal blnRunTask As Boolean, ByVal strFileName As String, ByVal strArgument As String, Optional ByVal blnSaveScriptProjectAfterRun As Boolean = False)
        Dim strCommandLineArguments As String = String.Empty

        On Error GoTo L0

        If blnRunTask = False Then
            If mobjFTWin32.FileExists(strFileName) = False Then
                MsgBox("File does not exist in the path you provided." & String.Concat(vbCrLf, vbCrLf) & strFileName, MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "Launch Application")

                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(Reflection.MethodInfo.GetCurrentMethod, "'Launch Application' Failed -> Invalid Path: '" & strFileName & "'")
                End If
            Else
                ' Update checks are turned off only around the launch call and turned back on
                ' after it.
                mobjHelper.ApplyCheckForScriptProjectUpdates = False

                mobjFTWin32.LaunchApp(strFileName, "")

                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(Reflection.MethodInfo.GetCurrentMethod, "Executed 'Launch Application' -> Path: '" & strFileName & "'")
                End If

                mobjHelper.ApplyCheckForScriptProjectUpdates = True
            End If
        Else
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodInfo.GetCurrentMethod, "Execute 'Run Task' Button -> Task Name = '" & strArgument & "' -> DISABLE FoxtrotX Buttons")
            End If

            ' Every panel, including this one, is disabled so that no second action can start
            ' while the task call is in progress.
            For Each pnlPanel As CPanel In mobjPanels
                If pnlPanel.PanelForm Is Me = True Then
                    Me.Enabled = False
                Else
                    pnlPanel.PanelForm.Enabled = False
                End If
            Next

            ' For project P and task T this builds "/Open P, NORELOAD /SetStartup T /RunSpeed Full
            ' /Run SAVE", or ends with "/Run " when no save is wanted. The path is inserted
            ' without quotes.
            strCommandLineArguments = "/Open " & strFileName & ", NORELOAD /SetStartup " & strArgument & " /RunSpeed Full /Run " & IIf(blnSaveScriptProjectAfterRun = True, "SAVE", "")

            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodInfo.GetCurrentMethod, "'Run Task' -> strCommandLineArguments passed (to Foxtrot.exe) => [" & strCommandLineArguments & "]")
            End If

            mobjHelper.OpenFoxtrotOne(strCommandLineArguments)

        End If

        ' From here a failure in one panel does not stop the others from being re-enabled; this
        ' loop also runs after a file launch.
        On Error Resume Next

        If mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceItem(Reflection.MethodInfo.GetCurrentMethod, "ENABLE FoxtrotX Buttons")
        End If

        'If the workflow task performs an action on the parent app, need this reenable to be last
        For Each pnlPanel As CPanel In mobjPanels
            If pnlPanel.PanelForm Is Me = True Then
                Me.Enabled = True
            Else
                pnlPanel.PanelForm.Enabled = True
            End If
        Next

        Exit Sub

' Traces the error when tracing is on and continues with the statement after the one that failed,
' so the re-enable loop is still reached.
L0:
        If mobjDiagnostics Is Nothing = False Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, Err.Number, Err.Description, , GalvoTra.genmTraceLineColor.ClrError)
            End If
        End If
        Resume Next
    End Sub

    Private Sub m_objMenuStrip_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles mobjMenuStrip.ItemClicked
        Try
            ' The item's Tag becomes the package item through implicit conversion; a separator has
            ' no Tag, so nothing runs.
            Do_MenuButton_Action(e.ClickedItem.Tag)
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodInfo.GetCurrentMethod, "Menu Clicked: " & e.ClickedItem.Name)
            End If
        Catch exc As Exception
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodInfo.GetCurrentMethod, "Error = '" & exc.ToString & "'")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Wired only by AddMenuItem to nested ToolStripMenuItems, which makes the DirectCast hold.
    ''' </summary>
    Private Sub MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim objClickedMenu As ToolStripMenuItem = Nothing

        Try
            objClickedMenu = DirectCast(sender, ToolStripMenuItem)

            Do_MenuButton_Action(objClickedMenu.Tag)

            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodInfo.GetCurrentMethod, "Menu Item Clicked: " & objClickedMenu.Text)
            End If
        Catch exc As Exception
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodInfo.GetCurrentMethod, "Error = '" & exc.ToString & "'")
            End If
        Finally
            objClickedMenu = Nothing

        End Try
    End Sub

#Region "Utility - Private Method"

    ''' <summary>
    ''' True only when an underscore appears after the first character: "Run_1" gives True, while
    ''' "_Run" and "Run" give False. On a failure the function returns its default, False.
    ''' </summary>
    Private Function IsActionMenuType(ByVal strItemName As String) As Boolean
        Try
            If strItemName.IndexOf("_") > 0 Then
                IsActionMenuType = True
            Else
                IsActionMenuType = False
            End If
        Catch exc As Exception
        End Try

    End Function

    Private Function Get_ActionMenuItemName(ByVal strItemName As String) As String
        Try
            ' Keeps the text before the first underscore, so "Run_1" gives "Run". Without an
            ' underscore IndexOf returns -1, Substring throws, and the result is the empty string.
            strItemName = strItemName.Substring(0, strItemName.IndexOf("_"))

            Get_ActionMenuItemName = strItemName
        Catch exc As Exception
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodInfo.GetCurrentMethod, "Error = '" & exc.ToString & "'")
            End If

            Get_ActionMenuItemName = String.Empty
        End Try

    End Function


#End Region

#End Region

End Class
