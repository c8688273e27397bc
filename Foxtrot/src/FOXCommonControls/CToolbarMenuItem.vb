' Wraps one ToolStrip entry of a toolbar menu and turns its clicks into the owning toolbar's
' MenuItemClicked with this item's key and detail. The constructor picks the strip item from the
' item type: a separator for a divider, otherwise a menu item that gets a click handler unless it
' is a gray heading, and Popup items get a colour palette. A sub menu is made only when Menu is
' first read, and its drop-down is then hung on the strip item. CCheckedList gives palette
' swatches' checked states by position, in the order they were added to the palette.
Option Explicit On

Namespace Global.FOXCommonControls

    ''' <summary>One item of a toolbar menu: a clickable entry, a divider, a gray heading, or a sub menu holder.</summary>
    Public Class CToolbarMenuItem

        ''' <summary>
        ''' The menu this item lives in; its Toolbar, when set, receives the clicks and supplies the
        ''' image list for RightIconKey.
        ''' </summary>
        Private ReadOnly mobjOwnerMenu As CToolbarMenu
        Private ReadOnly mstrKey As String
        Private ReadOnly mvenmItemType As ccToolbar.genmMenuItemType
        Private ReadOnly mobjStripItem As ToolStripItem
        ''' <summary>
        ''' Used here only for the shortcut text shown in the menu; matching a key press to this
        ''' item is left to the menu's FindByHotkey.
        ''' </summary>
        Private ReadOnly mobjHotkey As KeyEventArgs
        Private mobjMenu As CToolbarMenu
        Private mstrIconKey As String = String.Empty
        Private mstrRightIconKey As String = String.Empty
        ''' <summary>
        ''' Sent with every click; a palette swatch click overwrites it with the chosen colour's
        ''' number.
        ''' </summary>
        Private mstrDetail As String
        Private mclrCustomBackcolor As Color
        Private mclrCustomForecolor As Color

        ''' <summary>
        ''' Fields are set before the strip item is built, and IconKey and BuildPalette run last
        ''' because both work on mobjStripItem.
        ''' </summary>
        Friend Sub New(ByVal objOwnerMenu As CToolbarMenu, ByVal strKey As String, ByVal venmItemType As ccToolbar.genmMenuItemType,
                       ByVal strText As String, ByVal strIconKey As String, ByVal objHotkey As KeyEventArgs, ByVal strDetail As String)
            mobjOwnerMenu = objOwnerMenu
            mstrKey = strKey
            mvenmItemType = venmItemType
            mobjHotkey = objHotkey
            mstrDetail = strDetail

            If venmItemType = ccToolbar.genmMenuItemType.Divider Then
                mobjStripItem = New ToolStripSeparator
            Else
                Dim objMenuItem As New ToolStripMenuItem(strText)
                If venmItemType = ccToolbar.genmMenuItemType.menmMenuItemTypeGrayHeading Then
                    objMenuItem.ForeColor = Color.Gray
                    objMenuItem.Font = New Font(objMenuItem.Font, FontStyle.Bold)
                Else
                    ' Gray headings get no handler, so clicking one raises nothing.
                    AddHandler objMenuItem.Click, AddressOf StripItem_Click
                End If
                If objHotkey IsNot Nothing Then objMenuItem.ShortcutKeyDisplayString = CToolbarItem.HotkeyText(objHotkey.KeyData)
                mobjStripItem = objMenuItem
            End If
            ' Name carries the key, and Tag points back to this wrapper so code holding only the
            ' ToolStripItem can reach it.
            mobjStripItem.Name = strKey
            mobjStripItem.Tag = Me
            IconKey = strIconKey
            ' Popup is not Divider, so the strip item is a ToolStripMenuItem here, which the cast
            ' in BuildPalette relies on.
            If venmItemType = ccToolbar.genmMenuItemType.Popup Then BuildPalette()
        End Sub

#Region "Colour palette (Popup items)"
        ''' <summary>The swatches of a palette, in order: the fifteen mild colours, then the twelve light ones.</summary>
        Private Shared ReadOnly mobjPaletteColors As genmActionColors() = {
            genmActionColors.genmColorMildRed, genmActionColors.genmColorMildOrange, genmActionColors.genmColorMildYellow,
            genmActionColors.genmColorMildLime, genmActionColors.genmColorMildGreen, genmActionColors.genmColorMildTurquoise,
            genmActionColors.genmColorMildCyan, genmActionColors.genmColorMildBlue, genmActionColors.genmColorMildPurple,
            genmActionColors.genmColorMildHotPink, genmActionColors.genmColorMildBrown, genmActionColors.genmColorMildPeach,
            genmActionColors.genmColorMildTan, genmActionColors.genmColorMildDarkBlue, genmActionColors.genmColorMildGray,
            genmActionColors.genmColorLightRed, genmActionColors.genmColorLightOrange, genmActionColors.genmColorLightYellow,
            genmActionColors.genmColorLightLime, genmActionColors.genmColorLightGreen, genmActionColors.genmColorLightTurquoise,
            genmActionColors.genmColorLightCyan, genmActionColors.genmColorLightBlue, genmActionColors.genmColorLightPurple,
            genmActionColors.genmColorLightHotPink, genmActionColors.genmColorLightBrown, genmActionColors.genmColorLightPeach}

        ''' <summary>
        ''' Paired by index with mobjPaletteColors: swatch i shows mobjPaletteRGB(i) and reports
        ''' mobjPaletteColors(i), so both arrays must keep the same length (27) and order.
        ''' </summary>
        Private Shared ReadOnly mobjPaletteRGB As Color() = {
            Color.FromArgb(230, 124, 115), Color.FromArgb(246, 178, 107), Color.FromArgb(255, 217, 102),
            Color.FromArgb(182, 215, 100), Color.FromArgb(106, 168, 79), Color.FromArgb(69, 182, 170),
            Color.FromArgb(118, 205, 230), Color.FromArgb(109, 158, 235), Color.FromArgb(142, 124, 195),
            Color.FromArgb(224, 102, 170), Color.FromArgb(166, 124, 82), Color.FromArgb(250, 190, 160),
            Color.FromArgb(210, 180, 140), Color.FromArgb(40, 70, 140), Color.FromArgb(150, 150, 150),
            Color.FromArgb(250, 210, 207), Color.FromArgb(252, 229, 205), Color.FromArgb(255, 242, 204),
            Color.FromArgb(233, 245, 205), Color.FromArgb(217, 234, 211), Color.FromArgb(208, 240, 236),
            Color.FromArgb(214, 240, 248), Color.FromArgb(207, 226, 243), Color.FromArgb(217, 210, 233),
            Color.FromArgb(250, 214, 234), Color.FromArgb(230, 215, 200), Color.FromArgb(253, 234, 224)}

        ''' <summary>
        ''' Only set for Popup items; Nothing for every other type.
        ''' </summary>
        Private mobjCheckedList As CCheckedList

        ''' <summary>Which swatches of a palette are checked (by position).</summary>
        Public ReadOnly Property CheckedList As CCheckedList
            Get
                Return mobjCheckedList
            End Get
        End Property

        ''' <summary>A palette is a sub menu of colour swatches; a click hands back the colour (genmActionColors) as the detail.</summary>
        Private Sub BuildPalette()
            Dim objParent As ToolStripMenuItem = DirectCast(mobjStripItem, ToolStripMenuItem)
            Dim objSwatches As New List(Of ToolStripMenuItem)
            ' Each pass declares its own venmColor, so each swatch's click handler keeps the
            ' colour of that pass, not the last one.
            For intIndex As Integer = 0 To mobjPaletteColors.Length - 1
                Dim venmColor As genmActionColors = mobjPaletteColors(intIndex)
                Dim objBitmap As New Bitmap(16, 16)
                Using objGraphics As Graphics = Graphics.FromImage(objBitmap)
                    objGraphics.Clear(mobjPaletteRGB(intIndex))
                End Using
                ' The caption is the enum name without its prefix, e.g. genmColorMildRed shows as
                ' "MildRed".
                Dim objSwatch As New ToolStripMenuItem(venmColor.ToString().Replace("genmColor", ""), objBitmap)
                AddHandler objSwatch.Click, Sub(s, e)
                                                Dim blnHandled As Boolean = False
                                                ' Detail holds the enum's integer value as text, so
                                                ' a listener reads it back with CInt to get the
                                                ' genmActionColors value.
                                                mstrDetail = CInt(venmColor).ToString()
                                                If mobjOwnerMenu.Toolbar IsNot Nothing Then mobjOwnerMenu.Toolbar.OnMenuItemClicked(Me, blnHandled)
                                            End Sub
                objParent.DropDownItems.Add(objSwatch)
                objSwatches.Add(objSwatch)
            Next
            ' Only an empty caption is replaced; text given at creation is kept.
            If objParent.Text = String.Empty Then objParent.Text = "Palette"
            ' The list shares the swatch objects, so checking through CheckedList changes the
            ' swatches shown in the menu.
            mobjCheckedList = New CCheckedList(objSwatches)
        End Sub
#End Region

        Private Sub StripItem_Click(ByVal sender As Object, ByVal e As EventArgs)
            ' A palette holder reports nothing itself; only its swatches raise MenuItemClicked.
            If mvenmItemType = ccToolbar.genmMenuItemType.Popup Then Exit Sub
            ' An item whose sub menu has entries only opens that sub menu; one with an empty sub
            ' menu still reports its click.
            If HasMenu AndAlso mobjMenu.MenuItems.Count > 0 Then Exit Sub
            Dim blnHandled As Boolean = False
            If mobjOwnerMenu.Toolbar IsNot Nothing Then mobjOwnerMenu.Toolbar.OnMenuItemClicked(Me, blnHandled)
        End Sub

        Public ReadOnly Property Key As String
            Get
                Return mstrKey
            End Get
        End Property

        Public ReadOnly Property ItemType As ccToolbar.genmMenuItemType
            Get
                Return mvenmItemType
            End Get
        End Property

        Public Property Text As String
            Get
                Return mobjStripItem.Text
            End Get
            Set(value As String)
                mobjStripItem.Text = value
            End Set
        End Property

        ''' <summary>The text handed back with MenuItemClicked.</summary>
        Public Property Detail As String
            Get
                Return mstrDetail
            End Get
            Set(value As String)
                mstrDetail = value
            End Set
        End Property

        Public Property IconKey As String
            Get
                Return mstrIconKey
            End Get
            Set(value As String)
                ' Nothing becomes an empty key, and an empty key leaves the strip item's current
                ' ImageKey in place rather than clearing it.
                mstrIconKey = If(value, String.Empty)
                If mstrIconKey <> String.Empty Then mobjStripItem.ImageKey = mstrIconKey
            End Set
        End Property

        ''' <summary>Key of the state image shown at the item's right (e.g. a set bookmark).</summary>
        Public Property RightIconKey As String
            Get
                Return mstrRightIconKey
            End Get
            Set(value As String)
                ' The right-hand image is taken from the toolbar's MainImageList only when that
                ' list holds the key; otherwise the plain icon comes back, or no image when
                ' IconKey is empty too.
                mstrRightIconKey = If(value, String.Empty)
                Dim objMenuItem As ToolStripMenuItem = TryCast(mobjStripItem, ToolStripMenuItem)
                ' Separators have no image to set, so only the key is stored for them.
                If objMenuItem Is Nothing Then Exit Property
                Dim objList As ImageList = If(mobjOwnerMenu.Toolbar Is Nothing, Nothing, mobjOwnerMenu.Toolbar.MainImageList)
                If mstrRightIconKey <> String.Empty AndAlso objList IsNot Nothing AndAlso objList.Images.ContainsKey(mstrRightIconKey) Then
                    objMenuItem.Image = objList.Images(mstrRightIconKey)
                    objMenuItem.ImageAlign = ContentAlignment.MiddleRight
                ElseIf mstrIconKey <> String.Empty Then
                    objMenuItem.ImageKey = mstrIconKey
                Else
                    objMenuItem.Image = Nothing
                End If
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return mobjStripItem.Enabled
            End Get
            Set(value As Boolean)
                mobjStripItem.Enabled = value
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                ' Available reports the item's own setting even while its menu is closed, unlike
                ' ToolStripItem.Visible, which reads False whenever the menu isn't shown.
                Return mobjStripItem.Available
            End Get
            Set(value As Boolean)
                mobjStripItem.Available = value
            End Set
        End Property

        Public Property Checked As Boolean
            Get
                Dim objMenuItem As ToolStripMenuItem = TryCast(mobjStripItem, ToolStripMenuItem)
                ' A divider never reports checked, and setting Checked on it is ignored.
                Return objMenuItem IsNot Nothing AndAlso objMenuItem.Checked
            End Get
            Set(value As Boolean)
                Dim objMenuItem As ToolStripMenuItem = TryCast(mobjStripItem, ToolStripMenuItem)
                If objMenuItem IsNot Nothing Then objMenuItem.Checked = value
            End Set
        End Property

        Public Property CustomBackcolor As Color
            Get
                Return mclrCustomBackcolor
            End Get
            Set(value As Color)
                mclrCustomBackcolor = value
                ' Color.Empty, the default, is stored but leaves the strip item's current colour
                ' unchanged.
                If Not value.IsEmpty Then mobjStripItem.BackColor = value
            End Set
        End Property

        Public Property CustomForecolor As Color
            Get
                Return mclrCustomForecolor
            End Get
            Set(value As Color)
                mclrCustomForecolor = value
                If Not value.IsEmpty Then mobjStripItem.ForeColor = value
            End Set
        End Property

        Public Property CustomBackcolorHovered As Color
        Public Property CustomForecolorHovered As Color

        Public ReadOnly Property Hotkey As KeyEventArgs
            Get
                Return mobjHotkey
            End Get
        End Property

        ''' <summary>The item's sub menu (made on first use).</summary>
        Public ReadOnly Property Menu As CToolbarMenu
            Get
                If mobjMenu Is Nothing Then
                    ' The sub menu gets the owner's toolbar so its items report to the same
                    ' toolbar.
                    mobjMenu = New CToolbarMenu(mobjOwnerMenu.Toolbar)
                    Dim objMenuItem As ToolStripMenuItem = TryCast(mobjStripItem, ToolStripMenuItem)
                    If objMenuItem IsNot Nothing Then objMenuItem.DropDown = mobjMenu.DropDown
                End If
                Return mobjMenu
            End Get
        End Property

        Friend ReadOnly Property HasMenu As Boolean
            Get
                ' Unlike Menu, this does not create the sub menu.
                Return mobjMenu IsNot Nothing
            End Get
        End Property

        ''' <summary>The item of the sub menu with the key.</summary>
        Public Function Item(ByVal strKey As String) As CToolbarMenuItem
            ' Returns Nothing without making a sub menu when there is none.
            If mobjMenu Is Nothing Then Return Nothing
            Return mobjMenu.Item(strKey)
        End Function

        Friend ReadOnly Property StripItem As ToolStripItem
            Get
                Return mobjStripItem
            End Get
        End Property

    End Class

    ''' <summary>The checked states of a palette's swatches, by position.</summary>
    Public Class CCheckedList

        ''' <summary>
        ''' The swatches of one palette in palette order; index i is the swatch of
        ''' mobjPaletteColors(i).
        ''' </summary>
        Private ReadOnly mobjSwatches As List(Of ToolStripMenuItem)

        Friend Sub New(ByVal objSwatches As List(Of ToolStripMenuItem))
            mobjSwatches = objSwatches
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return mobjSwatches.Count
            End Get
        End Property

        Default Public Property Item(ByVal intIndex As Integer) As Boolean
            Get
                ' An index outside 0 to Count - 1 raises the list's ArgumentOutOfRangeException.
                Return mobjSwatches(intIndex).Checked
            End Get
            Set(value As Boolean)
                mobjSwatches(intIndex).Checked = value
            End Set
        End Property

    End Class

End Namespace
