' Keeps one palette of colours for the chosen theme and publishes it as public Color properties.
' The field mvenmThemeType says which theme is in use. SetPalette fills every colour property from
' that theme and also reads the field through IsMenuThemeDark. The constructor and SwitchTheme are
' the only callers of SetPalette. Setting ThemeType on its own changes the field but repaints
' nothing until SwitchTheme runs.
Option Explicit On

Namespace Global.FOXThemes

    ''' <summary>
    ''' The colours of the program's look. SwitchTheme picks the palette of a theme (the user's
    ''' preference genmFTO.Current_Theme) and, when asked, raises ThemeChanged so that the main form
    ''' applies it to every bar and panel.
    ''' </summary>
    Public Class CTheme

        ''' <summary>
        ''' Raised only by SwitchTheme, and only when its caller asks, so the palette can change
        ''' silently at start-up.
        ''' </summary>
        Public Event ThemeChanged()

        ''' <summary>
        ''' Starts as blue, so a new CTheme already holds the blue palette before any SwitchTheme
        ''' call.
        ''' </summary>
        Private mvenmThemeType As genmAppThemes = genmAppThemes.eAT_Blue

        Public Sub New()
            ' Reads the field rather than passing a literal, so the palette always matches the
            ' initial ThemeType.
            SetPalette(mvenmThemeType)
        End Sub

        ''' <summary>The theme in use (set it, then SwitchTheme to apply it).</summary>
        Public Property ThemeType As genmAppThemes
            Get
                Return mvenmThemeType
            End Get
            Set(value As genmAppThemes)
                ' The colour properties keep the old palette until SwitchTheme is called.
                mvenmThemeType = value
            End Set
        End Property

        Public ReadOnly Property IsThemeDark As Boolean
            Get
                ' Only these two themes count as dark.
                Return mvenmThemeType = genmAppThemes.Dark OrElse mvenmThemeType = genmAppThemes.aptGrayOnGrayMono
            End Get
        End Property

        ''' <summary>Menus are dark in the dark themes and in the blue theme.</summary>
        Public ReadOnly Property IsMenuThemeDark As Boolean
            Get
                ' Blue is included because its header and menu colours are deep blue, so their
                ' text must be light.
                Return IsThemeDark OrElse mvenmThemeType = genmAppThemes.eAT_Blue
            End Get
        End Property

#Region "Colours"
        Public Property BackgroundColor_Enabled As Color
        Public Property ForegroundColor_Enabled As Color
        Public Property BackgroundColor_Disabled As Color
        Public Property ForegroundColor_Disabled As Color
        Public Property HeaderBackcolor As Color
        Public Property HeaderForecolor As Color
        Public Property SecondaryHeaderBackcolor As Color
        Public Property AccentColor As Color
        Public Property BlackoutColor As Color
        Public Property MainDividerBackcolor As Color
        Public Property RunBarBackcolor As Color
        Public Property AboutBoxBackcolor As Color
        Public Property AboutBoxForecolor As Color
        Public Property AboutBoxSecondaryForecolor As Color
        Public Property MenuBackcolor As Color
        Public Property MenuBackcolorHovered As Color
        Public Property MenuForecolor As Color
        Public Property MenuForecolorHovered As Color
        Public Property MenuLineColor As Color
        Public Property DiagMenuBackcolor As Color
        Public Property DiagMenuBackcolorHovered As Color
        Public Property DiagMenuForecolor As Color
        Public Property DiagMenuForecolorHovered As Color
        Public Property DiagMenuLineColor As Color
        Public Property DiagToolbarBackcolor As Color
        Public Property DiagToolbarBackcolorExpanded As Color
        Public Property DiagToolbarBackcolorHovered As Color
        Public Property DiagToolbarForecolorExpanded As Color
        Public Property DiagToolbarLabelDimmedForecolor As Color
        Public Property DiagToolbarLineColor As Color
#End Region

        ''' <summary>Applies the palette of venmTheme; raises ThemeChanged when blnRaiseEvent.</summary>
        Public Sub SwitchTheme(ByVal venmTheme As genmAppThemes, ByVal blnRaiseEvent As Boolean)
            ' Must come before SetPalette, because SetPalette's foreground choices read
            ' IsMenuThemeDark, which reads this field and not venmTheme.
            mvenmThemeType = venmTheme
            SetPalette(venmTheme)
            If blnRaiseEvent Then RaiseEvent ThemeChanged()
        End Sub

        ''' <summary>
        ''' Chooses seven base colours per theme, then derives every property from them or from
        ''' fixed values.
        ''' </summary>
        Private Sub SetPalette(ByVal venmTheme As genmAppThemes)
            Dim clrBack, clrFore, clrHeader, clrSecondary, clrAccent, clrMenu, clrMenuHover As Color
            Select Case venmTheme
                Case genmAppThemes.Dark
                    clrBack = Color.FromArgb(37, 37, 38) : clrFore = Color.FromArgb(230, 230, 230)
                    clrHeader = Color.FromArgb(30, 30, 30) : clrSecondary = Color.FromArgb(51, 51, 55)
                    clrAccent = Color.FromArgb(0, 122, 204)
                    clrMenu = Color.FromArgb(45, 45, 48) : clrMenuHover = Color.FromArgb(62, 62, 66)
                Case genmAppThemes.aptGrayOnGrayMono
                    clrBack = Color.FromArgb(64, 64, 64) : clrFore = Color.FromArgb(220, 220, 220)
                    clrHeader = Color.FromArgb(48, 48, 48) : clrSecondary = Color.FromArgb(80, 80, 80)
                    clrAccent = Color.FromArgb(160, 160, 160)
                    clrMenu = Color.FromArgb(56, 56, 56) : clrMenuHover = Color.FromArgb(96, 96, 96)
                ' The two light themes share one palette.
                Case genmAppThemes.eThemeLight_Foxtrot, genmAppThemes.eThemeOriginal
                    clrBack = Color.White : clrFore = Color.FromArgb(32, 32, 32)
                    clrHeader = Color.FromArgb(240, 240, 240) : clrSecondary = Color.FromArgb(225, 225, 225)
                    clrAccent = Color.FromArgb(230, 120, 30)
                    clrMenu = Color.FromArgb(250, 250, 250) : clrMenuHover = Color.FromArgb(220, 230, 245)
                ' Any value not named above, blue included, gets the blue palette.
                Case Else 'eAT_Blue
                    clrBack = Color.FromArgb(245, 247, 250) : clrFore = Color.FromArgb(30, 30, 30)
                    clrHeader = Color.FromArgb(0, 51, 102) : clrSecondary = Color.FromArgb(0, 76, 140)
                    clrAccent = Color.FromArgb(255, 140, 0)
                    clrMenu = Color.FromArgb(0, 51, 102) : clrMenuHover = Color.FromArgb(0, 92, 170)
            End Select

            BackgroundColor_Enabled = clrBack
            ForegroundColor_Enabled = clrFore
            ' The disabled background is the base background darkened by 5%, so it tracks each
            ' theme. For example, white becomes a slightly grey shade.
            BackgroundColor_Disabled = ControlPaint.Dark(clrBack, 0.05F)
            ForegroundColor_Disabled = Color.Gray
            HeaderBackcolor = clrHeader
            ' For the light themes IsMenuThemeDark is False, so header text is the base foreground
            ' (32,32,32). For blue it is True, giving white text on the (0,51,102) header.
            HeaderForecolor = If(IsMenuThemeDark, Color.White, clrFore)
            SecondaryHeaderBackcolor = clrSecondary
            AccentColor = clrAccent
            ' Alpha 160 of 255 makes a partly transparent black overlay that is the same in every
            ' theme.
            BlackoutColor = Color.FromArgb(160, 0, 0, 0)
            MainDividerBackcolor = clrSecondary
            RunBarBackcolor = clrHeader
            AboutBoxBackcolor = clrHeader
            AboutBoxForecolor = Color.White
            AboutBoxSecondaryForecolor = Color.FromArgb(200, 200, 200)
            MenuBackcolor = clrMenu
            MenuBackcolorHovered = clrMenuHover
            MenuForecolor = If(IsMenuThemeDark, Color.White, clrFore)
            ' Hovered menu text stays the same colour, so only the background marks the hover.
            MenuForecolorHovered = MenuForecolor
            MenuLineColor = clrSecondary
            ' The diagnostic menu and toolbar colours below are fixed and ignore the theme, so
            ' they look the same under every palette.
            DiagMenuBackcolor = Color.FromArgb(45, 45, 48)
            DiagMenuBackcolorHovered = Color.FromArgb(62, 62, 66)
            DiagMenuForecolor = Color.FromArgb(220, 220, 220)
            DiagMenuForecolorHovered = Color.White
            DiagMenuLineColor = Color.FromArgb(80, 80, 80)
            DiagToolbarBackcolor = Color.FromArgb(60, 0, 0)
            DiagToolbarBackcolorExpanded = Color.FromArgb(90, 0, 0)
            DiagToolbarBackcolorHovered = Color.FromArgb(110, 20, 20)
            DiagToolbarForecolorExpanded = Color.White
            DiagToolbarLabelDimmedForecolor = Color.FromArgb(170, 140, 140)
            DiagToolbarLineColor = Color.FromArgb(120, 40, 40)
        End Sub

    End Class

End Namespace
