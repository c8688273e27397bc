''' <summary>
''' Shows a popup palette of 70 colour swatches, lays them out in code at load, frames the swatch
''' under the mouse, and returns a chosen colour through the ColorPicked event. Load builds a
''' ten-column, six-row block under a "Theme Colors" header and one row of ten under a "Standard
''' Colors" header, lined up with the columns above. Every swatch's MouseEnter calls HighlightColor,
''' which moves the shared pnlHighlight frame and its picColorCopy inset onto that swatch.
''' HandlePickedColor parses an HTML colour string, raises ColorPicked with it in "#RRGGBB" form,
''' then closes the form; the form also closes itself on deactivation.
''' </summary>
Public Class frmColorPicker
    '
    Private Const mstrFORM_WIDTH As Integer = 185
    Private Const mstrFORM_HEIGHT As Integer = 200
    '
    Private mstrInitialHexColor As String
    ''' <summary>
    ''' Raised by HandlePickedColor with the colour rebuilt as "#RRGGBB": each channel goes through
    ''' Hex and is left-padded to two digits, so R = 10 gives "0A" and R = 255 gives "FF" (Right
    ''' trims "0FF"). It fires before Me.Close, so subscribers run while the form is still open.
    ''' </summary>
    Public Event ColorPicked(ByVal strHexColor As String)
    '
    ' frmColorPicker
    '
    Private Sub frmColorPicker_Deactivate(sender As Object, e As EventArgs) Handles Me.Deactivate
        ' Closing on Deactivate dismisses the palette as soon as another window is activated,
        ' whether or not a colour was picked.
        Me.Close()
    End Sub

    Private Sub frmColorPicker_Leave(sender As Object, e As EventArgs) Handles Me.Leave
    End Sub

    Private Sub frmColorPicker_LostFocus(sender As Object, e As EventArgs) Handles Me.LostFocus
    End Sub

    Private Sub frmColorPicker_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '
        Me.TopMost = True
        Me.Text = "Colors"
        '
        Dim vTableLayoutPanel As TableLayoutPanel = Me.TableLayoutPanel1
        With vTableLayoutPanel
            .Margin = New Padding(0)
            ' The table and Panel1 are docked with zero margin, so the 4 px offsets used below
            ' start right at Panel1's edge with no extra gap.
            .Dock = DockStyle.Fill
        End With
        '
        Dim vpnlThemeColors As Panel = Me.Panel1
        With vpnlThemeColors
            .Margin = New Padding(0)
            .Dock = DockStyle.Fill
        End With
        '
        Dim vpnlTCHeader As Panel = Me.pnlThemeColorsHeader
        With vpnlTCHeader
            .BackColor = Color.Gainsboro
            .Left = 4
            .Top = 4
            ' Left 4 plus Width minus 8 leaves a 4 px margin on each side; Panel1 is docked before
            ' this is read, so the width follows its filled size.
            .Width = Me.Panel1.Width - 8
            .Height = 20
        End With
        '
        Dim vlblThemeColors As Label = Me.lblThemeColors
        With vlblThemeColors
            .AutoSize = True
            .Text = "Theme Colors"
            ' AutoSize and Text are set first so .Height here is the label's fitted height; the
            ' label is then centred in the 20 px header and nudged up 1 px. With a 13 px label:
            ' (20 - 13) / 2 = 3.5, CInt rounds half to even giving 4, minus 1 gives Top 3.
            .Location = New Point(3, CInt((Me.pnlThemeColorsHeader.Height - .Height) / 2) - 1)
        End With
        '
        Dim vpnlHighlight As Panel = Me.pnlHighlight
        With vpnlHighlight
            ' The frame is 17 px square and is later placed 2 px up and left of a swatch, so it
            ' shows a 2 px border around a 13 px swatch; it stays hidden until the first hover.
            .Size = New Size(17, 17)
            .Visible = False
        End With
        '
        ''#  Column 1
        picColor1.Location = New Point(Me.pnlThemeColorsHeader.Left, Me.pnlThemeColorsHeader.Top + Me.pnlThemeColorsHeader.Height + 5)
        ' The second swatch of each column drops an extra 5 px, setting the first row apart; rows
        ' 3 to 6 then stack flush with no gap. picColor1 starts at the header's Left (4) and 5 px
        ' under it, at Top 4 + 20 + 5 = 29.
        picColor2.Location = New Point(Me.picColor1.Left, Me.picColor1.Top + Me.picColor1.Height + 5)
        picColor3.Location = New Point(Me.picColor2.Left, Me.picColor2.Top + Me.picColor2.Height)
        picColor4.Location = New Point(Me.picColor3.Left, Me.picColor3.Top + Me.picColor3.Height)
        picColor5.Location = New Point(Me.picColor4.Left, Me.picColor4.Top + Me.picColor4.Height)
        picColor6.Location = New Point(Me.picColor5.Left, Me.picColor5.Top + Me.picColor5.Height)
        ''#  Column 2
        picColor7.Location = New Point(Me.picColor1.Left + Me.picColor1.Width + 5, picColor1.Top)
        picColor8.Location = New Point(Me.picColor7.Left, Me.picColor7.Top + Me.picColor7.Height + 5)
        picColor9.Location = New Point(Me.picColor8.Left, Me.picColor8.Top + Me.picColor8.Height)
        picColor10.Location = New Point(Me.picColor9.Left, Me.picColor9.Top + Me.picColor9.Height)
        picColor11.Location = New Point(Me.picColor10.Left, Me.picColor10.Top + Me.picColor10.Height)
        picColor12.Location = New Point(Me.picColor11.Left, Me.picColor11.Top + Me.picColor11.Height)
        ''#  Column 3
        picColor13.Location = New Point(Me.picColor7.Left + Me.picColor7.Width + 5, picColor7.Top)
        picColor14.Location = New Point(Me.picColor13.Left, Me.picColor13.Top + Me.picColor13.Height + 5)
        picColor15.Location = New Point(Me.picColor14.Left, Me.picColor14.Top + Me.picColor14.Height)
        picColor16.Location = New Point(Me.picColor15.Left, Me.picColor15.Top + Me.picColor15.Height)
        picColor17.Location = New Point(Me.picColor16.Left, Me.picColor16.Top + Me.picColor16.Height)
        picColor18.Location = New Point(Me.picColor17.Left, Me.picColor17.Top + Me.picColor17.Height)
        ''#  Column 4
        picColor19.Location = New Point(Me.picColor13.Left + Me.picColor13.Width + 5, picColor13.Top)
        picColor20.Location = New Point(Me.picColor19.Left, Me.picColor19.Top + Me.picColor19.Height + 5)
        picColor21.Location = New Point(Me.picColor20.Left, Me.picColor20.Top + Me.picColor20.Height)
        picColor22.Location = New Point(Me.picColor21.Left, Me.picColor21.Top + Me.picColor21.Height)
        picColor23.Location = New Point(Me.picColor22.Left, Me.picColor22.Top + Me.picColor22.Height)
        picColor24.Location = New Point(Me.picColor23.Left, Me.picColor23.Top + Me.picColor23.Height)
        ''#  Column 5
        picColor25.Location = New Point(Me.picColor19.Left + Me.picColor19.Width + 5, picColor19.Top)
        picColor26.Location = New Point(Me.picColor25.Left, Me.picColor25.Top + Me.picColor25.Height + 5)
        picColor27.Location = New Point(Me.picColor26.Left, Me.picColor26.Top + Me.picColor26.Height)
        picColor28.Location = New Point(Me.picColor27.Left, Me.picColor27.Top + Me.picColor27.Height)
        picColor29.Location = New Point(Me.picColor28.Left, Me.picColor28.Top + Me.picColor28.Height)
        picColor30.Location = New Point(Me.picColor29.Left, Me.picColor29.Top + Me.picColor29.Height)
        ''#  Column 6
        picColor31.Location = New Point(Me.picColor25.Left + Me.picColor25.Width + 5, picColor25.Top)
        picColor32.Location = New Point(Me.picColor31.Left, Me.picColor31.Top + Me.picColor31.Height + 5)
        picColor33.Location = New Point(Me.picColor32.Left, Me.picColor32.Top + Me.picColor32.Height)
        picColor34.Location = New Point(Me.picColor33.Left, Me.picColor33.Top + Me.picColor33.Height)
        picColor35.Location = New Point(Me.picColor34.Left, Me.picColor34.Top + Me.picColor34.Height)
        picColor36.Location = New Point(Me.picColor35.Left, Me.picColor35.Top + Me.picColor35.Height)
        ''#  Column 7
        picColor37.Location = New Point(Me.picColor31.Left + Me.picColor31.Width + 5, picColor31.Top)
        picColor38.Location = New Point(Me.picColor37.Left, Me.picColor37.Top + Me.picColor37.Height + 5)
        picColor39.Location = New Point(Me.picColor38.Left, Me.picColor38.Top + Me.picColor38.Height)
        picColor40.Location = New Point(Me.picColor39.Left, Me.picColor39.Top + Me.picColor39.Height)
        picColor41.Location = New Point(Me.picColor40.Left, Me.picColor40.Top + Me.picColor40.Height)
        picColor42.Location = New Point(Me.picColor41.Left, Me.picColor41.Top + Me.picColor41.Height)
        ''#  Column 8
        picColor43.Location = New Point(Me.picColor37.Left + Me.picColor37.Width + 5, picColor37.Top)
        picColor44.Location = New Point(Me.picColor43.Left, Me.picColor43.Top + Me.picColor43.Height + 5)
        picColor45.Location = New Point(Me.picColor44.Left, Me.picColor44.Top + Me.picColor44.Height)
        picColor46.Location = New Point(Me.picColor45.Left, Me.picColor45.Top + Me.picColor45.Height)
        picColor47.Location = New Point(Me.picColor46.Left, Me.picColor46.Top + Me.picColor46.Height)
        picColor48.Location = New Point(Me.picColor47.Left, Me.picColor47.Top + Me.picColor47.Height)
        ''#  Column 9
        picColor49.Location = New Point(Me.picColor43.Left + Me.picColor43.Width + 5, picColor43.Top)
        picColor50.Location = New Point(Me.picColor49.Left, Me.picColor49.Top + Me.picColor49.Height + 5)
        picColor51.Location = New Point(Me.picColor50.Left, Me.picColor50.Top + Me.picColor50.Height)
        picColor52.Location = New Point(Me.picColor51.Left, Me.picColor51.Top + Me.picColor51.Height)
        picColor53.Location = New Point(Me.picColor52.Left, Me.picColor52.Top + Me.picColor52.Height)
        picColor54.Location = New Point(Me.picColor53.Left, Me.picColor53.Top + Me.picColor53.Height)
        ''#  Column 10
        picColor55.Location = New Point(Me.picColor49.Left + Me.picColor49.Width + 5, picColor49.Top)
        picColor56.Location = New Point(Me.picColor55.Left, Me.picColor55.Top + Me.picColor55.Height + 5)
        picColor57.Location = New Point(Me.picColor56.Left, Me.picColor56.Top + Me.picColor56.Height)
        picColor58.Location = New Point(Me.picColor57.Left, Me.picColor57.Top + Me.picColor57.Height)
        picColor59.Location = New Point(Me.picColor58.Left, Me.picColor58.Top + Me.picColor58.Height)
        picColor60.Location = New Point(Me.picColor59.Left, Me.picColor59.Top + Me.picColor59.Height)
        '
        Dim vpnlSCHeader As Panel = Me.pnlStandardColorsHeader
        With vpnlSCHeader
            .BackColor = Color.Gainsboro
            .Left = 4
            ' The standard header starts 5 px below the bottom of picColor6, the last theme row,
            ' so moving or resizing the theme rows shifts this whole section too.
            .Top = Me.picColor6.Top + Me.picColor6.Height + 5
            .Width = Me.pnlThemeColorsHeader.Width
            .Height = 20
        End With
        '
        Dim vlblStandardColors As Label = Me.Label1
        With vlblStandardColors
            .AutoSize = True
            .Text = "Standard Colors"
            ' The standard label reuses the offset already computed for lblThemeColors instead of
            ' measuring itself; both headers are 20 px tall, so the same offset fits.
            .Location = New Point(Me.lblThemeColors.Left, Me.lblThemeColors.Top)
        End With
        '
        picColor61.Location = New Point(Me.picColor6.Left, Me.pnlStandardColorsHeader.Top + Me.pnlStandardColorsHeader.Height + 5)
        picColor62.Location = New Point(Me.picColor12.Left, Me.picColor61.Top)
        picColor63.Location = New Point(Me.picColor18.Left, Me.picColor61.Top)
        picColor64.Location = New Point(Me.picColor24.Left, Me.picColor61.Top)
        picColor65.Location = New Point(Me.picColor30.Left, Me.picColor61.Top)
        picColor66.Location = New Point(Me.picColor36.Left, Me.picColor61.Top)
        picColor67.Location = New Point(Me.picColor42.Left, Me.picColor61.Top)
        picColor68.Location = New Point(Me.picColor48.Left, Me.picColor61.Top)
        picColor69.Location = New Point(Me.picColor54.Left, Me.picColor61.Top)
        picColor70.Location = New Point(Me.picColor60.Left, Me.picColor61.Top)
        '
    End Sub
    '
    Public WriteOnly Property InitialHexColor As String
        Set(value As String)
            mstrInitialHexColor = value
            ' The value is stored and passed straight to FindColor, so that call runs at
            ' assignment time, before or after Load depending on when the caller sets it.
            FindColor(mstrInitialHexColor)
        End Set
    End Property

    Public ReadOnly Property ColorPickerWidth As Integer
        Get
            ' Returns the 185 px constant, not the form's current Width.
            Return mstrFORM_WIDTH
        End Get
    End Property

    Public ReadOnly Property ColorPickerHeight As Integer
        Get
            ' Returns a fixed 170 px rather than a value measured from the layout built in Load.
            Return 170
        End Get
    End Property
    '
    '
    Private Sub Button1_Click(sender As Object, e As EventArgs)
    End Sub
    '
    Public Sub HandlePickedColor(ByVal strPickedHexColor As String)
        '
        Dim vcolorPicked As Color = ColorTranslator.FromHtml(strPickedHexColor)
        '
        Dim vstrPickedHexColor As String = "#" & Strings.Right("0" & Hex(vcolorPicked.R), 2) & Strings.Right("0" & Hex(vcolorPicked.G), 2) & Strings.Right("0" & Hex(vcolorPicked.B), 2)
        '
        RaiseEvent ColorPicked(vstrPickedHexColor)
        '
        Me.Close()
        '
    End Sub
    '
    Public Sub FindColor(ByVal strHexColorToFind As String)
    End Sub
    '
    Private Sub picColor1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles picColor1.MouseEnter, picColor10.MouseEnter, picColor11.MouseEnter, picColor12.MouseEnter, picColor13.MouseEnter, picColor14.MouseEnter, picColor15.MouseEnter, picColor16.MouseEnter, picColor17.MouseEnter, picColor18.MouseEnter, picColor19.MouseEnter, picColor2.MouseEnter, picColor20.MouseEnter, picColor21.MouseEnter, picColor22.MouseEnter, picColor23.MouseEnter, picColor24.MouseEnter, picColor25.MouseEnter, picColor26.MouseEnter, picColor27.MouseEnter, picColor28.MouseEnter, picColor29.MouseEnter, picColor3.MouseEnter, picColor30.MouseEnter, picColor31.MouseEnter, picColor32.MouseEnter, picColor33.MouseEnter, picColor34.MouseEnter, picColor35.MouseEnter, picColor36.MouseEnter, picColor37.MouseEnter, picColor38.MouseEnter, picColor39.MouseEnter, picColor4.MouseEnter, picColor40.MouseEnter, picColor41.MouseEnter, picColor42.MouseEnter, picColor43.MouseEnter, picColor44.MouseEnter, picColor45.MouseEnter, picColor46.MouseEnter, picColor47.MouseEnter, picColor48.MouseEnter, picColor49.MouseEnter, picColor5.MouseEnter, picColor50.MouseEnter, picColor51.MouseEnter, picColor52.MouseEnter, picColor53.MouseEnter, picColor54.MouseEnter, picColor55.MouseEnter, picColor56.MouseEnter, picColor57.MouseEnter, picColor58.MouseEnter, picColor59.MouseEnter, picColor6.MouseEnter, picColor60.MouseEnter, picColor61.MouseEnter, picColor62.MouseEnter, picColor63.MouseEnter, picColor64.MouseEnter, picColor65.MouseEnter, picColor66.MouseEnter, picColor67.MouseEnter, picColor68.MouseEnter, picColor69.MouseEnter, picColor7.MouseEnter, picColor70.MouseEnter, picColor8.MouseEnter, picColor9.MouseEnter
        '
        HighlightColor(sender)
        '
    End Sub
    '
    Private Sub HighlightColor(ByRef objColor As PictureBox)
        '
        Dim vpnlHighlight As Panel = Me.pnlHighlight
        With vpnlHighlight
            ' The frame is hidden while it moves and is shown again only after the inset is
            ' updated, so it is not drawn half-updated at the new swatch.
            .Visible = False
            .Location = New Point(objColor.Left - 2, objColor.Top - 2)
            ' BringToFront puts the frame above the swatch it covers, which hides that swatch;
            ' picColorCopy inside the frame redraws the swatch's image so the hovered colour stays
            ' visible.
            .BringToFront()
        End With
        '
        Dim vpicColorCopy As PictureBox = Me.picColorCopy
        With vpicColorCopy
            .Size = New Size(11, 11)
            .Location = New Point(3, 3)
            ' The 11 px inset at (3, 3) leaves a 3 px ring of the 17 px frame on every side. It
            ' copies the swatch's Image, not its BackColor, into BackgroundImage, so the inset
            ' shows only what each swatch carries in its Image.
            .BackgroundImage = objColor.Image
        End With
        '
        vpnlHighlight.Visible = True
        '
    End Sub
    '
End Class
