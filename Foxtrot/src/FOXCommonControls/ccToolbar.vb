Option Explicit On

Namespace Global.FOXCommonControls

    ''' <summary>
    ''' The program's toolbars (main, search and diagnostics): a strip of keyed items (buttons,
    ''' drop-down menus, labels, dividers, a text box, a combo box) whose menus hold keyed menu
    ''' items. Clicks come back as ItemClicked (toolbar item) and MenuItemClicked (menu item, also
    ''' reached by its hot key through HandleHotkeys); a menu can also be shown as a context menu.
    ''' Drawn by a Windows Forms ToolStrip with the toolbar's colours.
    ''' </summary>
    Public Class ccToolbar
        Inherits UserControl

#Region "Enums"
        Public Enum genmToolbarItemType
            'A button with an image (and optional text).
            Button = 1
            genmToolbarItemImage = Button
            eTIT_Image = Button
            'A button that opens a panel (home, account).
            ButtonPanel = 2
            genmToolbarItemButton = ButtonPanel
            'A button that drops a menu down.
            ButtonDropDown = 3
            genmToolbarItemMenu = ButtonDropDown
            eTIT_Menu = ButtonDropDown
            'A text label.
            ButtonLabel = 4
            genmToolbarItemLabel = ButtonLabel
            'A divider line.
            Divider = 5
            genmToolbarItemDivider = Divider
            eTIT_Divider = Divider
            'An image that is not clicked.
            Icon = 6
            genmToolbarItemIcon = Icon
            TextBox = 7
            genmToolbarItemTextbox = TextBox
            ComboBox = 8
            genmToolbarItemCombobox = ComboBox
            'A label shown only with the advanced diagnostic tools.
            eTIT_HiddenOption = 9
        End Enum

        Public Enum genmMenuItemType
            'A clickable menu item.
            Button = 1
            eTMT_Item = Button
            genmMenuItemText = Button
            menmMenuItemTypeRegular = Button
            'A divider line.
            Divider = 2
            eTMT_Divider = Divider
            genmMenuItemDivider = Divider
            'A holder of a sub menu (e.g. the colour palette).
            Popup = 3
            'A gray heading above a group of items.
            menmMenuItemTypeGrayHeading = 4
        End Enum

        Public Enum genmToolbarColorStyle
            'The toolbar's own colours (BackColor, ForeColor ...).
            Cooereate = 0
            'Each item keeps the colours it was added with.
            ByObjects = 1
            'The theme's header colours.
            genmToolbarColorStyleHeader = 2
        End Enum
#End Region

#Region "Events"
        Public Event ItemClicked(ByVal venmItemType As genmToolbarItemType, ByVal strKey As String, ByVal rectItemLoc As Rectangle)
        Public Event MenuItemClicked(ByVal strKey As String, ByVal strDetail As String, ByRef blnKeyHandled As Boolean)
        Public Event ComboBeforeExpand(ByRef objSender As Object)
        Public Event ComboSelectChanged(ByRef objSender As Object)
        Public Event TextBoxTextChanged(ByRef objSender As Object, ByVal e As EventArgs)
        Public Event TextboxKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
#End Region

        Private WithEvents mobjStrip As ToolStrip
        Private ReadOnly mobjItems As New List(Of CToolbarItem)
        ' Every drop-down menu made for this toolbar: they are top-level windows the form's Dispose doesn't reach.
        Private ReadOnly mobjMenus As New List(Of CToolbarMenu)
        Private mobjMainImageList As ImageList
        Private WithEvents mobjTheme As FOXThemes.CTheme
        Private mobjSession As FOXSession.CSession
        Private mblnRedraw As Boolean = True
        Private mblnBlackedOut As Boolean
        Private mvenmColorStyle As genmToolbarColorStyle = genmToolbarColorStyle.Cooereate

        Friend Sub RegisterMenu(ByVal objMenu As CToolbarMenu)
            mobjMenus.Add(objMenu)
        End Sub

        ''' <summary>Disposes the toolbar's drop-down menus with it (builder, for the coordinator: each window
        ''' left behind slowed every later start's window walk).</summary>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                For Each objMenu As CToolbarMenu In mobjMenus
                    objMenu.DisposeDropDown()
                Next
                mobjMenus.Clear()
            End If
            MyBase.Dispose(disposing)
        End Sub

        Public Sub New()
            mobjStrip = New ToolStrip With {.Dock = DockStyle.Fill, .GripStyle = ToolStripGripStyle.Hidden, .CanOverflow = True,
                                            .RenderMode = ToolStripRenderMode.System, .AutoSize = False}
            Me.Controls.Add(mobjStrip)
            Me.Height = StandardHeight
        End Sub

#Region "Properties"
        ''' <summary>The height the main window gives a toolbar.</summary>
        Public ReadOnly Property StandardHeight As Integer
            Get
                Return 36
            End Get
        End Property

        Public Property MainImageList As ImageList
            Get
                Return mobjMainImageList
            End Get
            Set(value As ImageList)
                mobjMainImageList = value
                mobjStrip.ImageList = value
                If value IsNot Nothing Then mobjStrip.ImageScalingSize = value.ImageSize
            End Set
        End Property

        ''' <summary>The theme whose header colours the toolbar takes.</summary>
        Public Property Theme As FOXThemes.CTheme
            Get
                Return mobjTheme
            End Get
            Set(value As FOXThemes.CTheme)
                mobjTheme = value
                ApplyColors()
            End Set
        End Property

        Public Property Session As FOXSession.CSession
            Get
                Return mobjSession
            End Get
            Set(value As FOXSession.CSession)
                mobjSession = value
            End Set
        End Property

        ''' <summary>The object of the core the designer hands in (not used by the toolbar itself).</summary>
        Public Property ControlCore As Object

        Public Property ColorStyle As genmToolbarColorStyle
            Get
                Return mvenmColorStyle
            End Get
            Set(value As genmToolbarColorStyle)
                mvenmColorStyle = value
                ApplyColors()
            End Set
        End Property

        ''' <summary>False while many items are added: the strip is laid out once when it turns True.</summary>
        Public Property Redraw As Boolean
            Get
                Return mblnRedraw
            End Get
            Set(value As Boolean)
                If value = mblnRedraw Then Return
                mblnRedraw = value
                If value Then
                    mobjStrip.ResumeLayout(True)
                    mobjStrip.Invalidate()
                Else
                    mobjStrip.SuspendLayout()
                End If
            End Set
        End Property

        ''' <summary>A blacked-out toolbar is covered by BlackOutColor and takes no clicks.</summary>
        Public Property BlackedOut As Boolean
            Get
                Return mblnBlackedOut
            End Get
            Set(value As Boolean)
                mblnBlackedOut = value
                mobjStrip.Enabled = Not value
                ApplyColors()
            End Set
        End Property

        Public Property BlackOutColor As Color = Color.FromArgb(200, 0, 0, 0)
        Public Property BackcolorExpanded As Color = Color.White
        Public Property BackcolorHovered As Color = Color.DarkBlue
        Public Property ForecolorExpanded As Color = Color.Black
        Public Property ForecolorHovered As Color = Color.White
        Public Property LabelForecolor As Color = Color.Gray
        Public Property LabelDimmedForecolor As Color = Color.Gray
        Public Property LineColor As Color = Color.Gray
        Public Property MenuBackcolor As Color = SystemColors.Menu
        Public Property MenuBackcolorHovered As Color = SystemColors.Highlight
        Public Property MenuForecolor As Color = SystemColors.MenuText
        Public Property MenuForecolorHovered As Color = SystemColors.HighlightText
        Public Property MenuLineColor As Color = Color.Gray

        ''' <summary>The toolbar's items, in the order they were added.</summary>
        Public ReadOnly Property MenuItems As List(Of CToolbarItem)
            Get
                Return mobjItems
            End Get
        End Property

        ''' <summary>The toolbar item with the key (Nothing when there is none).</summary>
        Public Function Item(ByVal strKey As String) As CToolbarItem
            For Each objItem As CToolbarItem In mobjItems
                If String.Equals(objItem.Key, strKey, StringComparison.OrdinalIgnoreCase) Then Return objItem
            Next
            Return Nothing
        End Function

        Public Function ToolbarItem(ByVal strKey As String) As CToolbarItem
            Return Item(strKey)
        End Function

        ''' <summary>The menu item with the key in any menu of the toolbar (Nothing when there is none).</summary>
        Public Function MenuItem(ByVal strKey As String) As CToolbarMenuItem
            For Each objItem As CToolbarItem In mobjItems
                If objItem.HasMenu Then
                    Dim objFound As CToolbarMenuItem = objItem.Menu.FindMenuItem(strKey)
                    If objFound IsNot Nothing Then Return objFound
                End If
            Next
            Return Nothing
        End Function

        Friend ReadOnly Property Strip As ToolStrip
            Get
                Return mobjStrip
            End Get
        End Property
#End Region

#Region "Methods"
        ''' <summary>Adds a toolbar item and returns it.</summary>
        Public Function AddItem(ByVal strKey As String, ByVal venmItemType As genmToolbarItemType,
                                Optional ByVal strIconKey As String = "", Optional ByVal strText As String = "",
                                Optional ByVal objHotkey As KeyEventArgs = Nothing, Optional ByVal blnRightAligned As Boolean = False,
                                Optional ByVal blnEnabled As Boolean = True, Optional ByVal blnVisible As Boolean = True,
                                Optional ByVal clrBackcolor As Color = Nothing, Optional ByVal clrForecolor As Color = Nothing,
                                Optional ByVal intMenuOffsetX As Integer = 0, Optional ByVal intWidth As Integer = 0,
                                Optional ByVal intDropDownWidth As Integer = 0,
                                Optional ByVal venmTextboxButtonType As ucTextbox.genmTextboxButtonTypes = ucTextbox.genmTextboxButtonTypes.genmTextboxButtonNone) As CToolbarItem
            Dim objItem As New CToolbarItem(Me, strKey, venmItemType, strIconKey, If(strText, String.Empty), objHotkey, blnRightAligned,
                                            clrBackcolor, clrForecolor, intMenuOffsetX, intWidth, intDropDownWidth, venmTextboxButtonType)
            mobjItems.Add(objItem)
            mobjStrip.Items.Add(objItem.StripItem)
            objItem.Enabled = blnEnabled
            objItem.Visible = blnVisible
            Return objItem
        End Function

        ''' <summary>Shows the menu of the toolbar item strKey as a context menu at a screen point.</summary>
        Public Sub ShowContextMenu(ByVal strKey As String, ByVal pntScreenLoc As Point)
            Dim objItem As CToolbarItem = Item(strKey)
            If objItem Is Nothing OrElse Not objItem.HasMenu Then Exit Sub
            ' Shown at a point, the menu hangs from no item of the strip (its item is mostly a hidden
            ' one, where Mono finds no place to paint the drop-down from).
            objItem.Menu.DropDown.OwnerItem = Nothing
            objItem.Menu.DropDown.Show(pntScreenLoc)
        End Sub

        ''' <summary>
        ''' Carries out the menu item or toolbar button whose hot key is venmKeyData. True when one did.
        ''' </summary>
        Public Function HandleHotkeys(ByVal venmKeyData As Keys) As Boolean
            If Not Me.Enabled OrElse mblnBlackedOut Then Return False
            For Each objItem As CToolbarItem In mobjItems
                If objItem.Hotkey IsNot Nothing AndAlso objItem.Hotkey.KeyData = venmKeyData AndAlso objItem.Enabled AndAlso objItem.Visible Then
                    OnItemClicked(objItem)
                    Return True
                End If
                If objItem.HasMenu Then
                    Dim objMenuItem As CToolbarMenuItem = objItem.Menu.FindByHotkey(venmKeyData)
                    If objMenuItem IsNot Nothing Then
                        Dim blnHandled As Boolean = False
                        OnMenuItemClicked(objMenuItem, blnHandled)
                        Return True
                    End If
                End If
            Next
            Return False
        End Function

        Friend Sub OnItemClicked(ByVal objItem As CToolbarItem)
            If objItem.Locked OrElse mblnBlackedOut Then Exit Sub
            RaiseEvent ItemClicked(objItem.ItemType, objItem.Key, objItem.StripItem.Bounds)
        End Sub

        Friend Sub OnMenuItemClicked(ByVal objMenuItem As CToolbarMenuItem, ByRef blnKeyHandled As Boolean)
            RaiseEvent MenuItemClicked(objMenuItem.Key, objMenuItem.Detail, blnKeyHandled)
        End Sub

        Friend Sub OnComboBeforeExpand(ByVal objSender As Object)
            RaiseEvent ComboBeforeExpand(objSender)
        End Sub

        Friend Sub OnComboSelectChanged(ByVal objSender As Object)
            RaiseEvent ComboSelectChanged(objSender)
        End Sub

        Friend Sub OnTextBoxTextChanged(ByVal objSender As Object, ByVal e As EventArgs)
            RaiseEvent TextBoxTextChanged(objSender, e)
        End Sub

        Friend Sub OnTextboxKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            RaiseEvent TextboxKeyDown(sender, e)
        End Sub

        ''' <summary>Applies the colours (theme header colours, or the toolbar's own); again when the theme switches.</summary>
        Private Sub ApplyColors() Handles mobjTheme.ThemeChanged
            Dim clrBack As Color = Me.BackColor
            Dim clrFore As Color = Me.ForeColor
            If mvenmColorStyle <> genmToolbarColorStyle.ByObjects AndAlso mobjTheme IsNot Nothing Then
                clrBack = mobjTheme.HeaderBackcolor
                clrFore = mobjTheme.HeaderForecolor
            End If
            If mblnBlackedOut Then clrBack = Color.FromArgb(255, BlackOutColor.R, BlackOutColor.G, BlackOutColor.B)
            mobjStrip.BackColor = clrBack
            mobjStrip.ForeColor = clrFore
        End Sub

        Protected Overrides Sub OnBackColorChanged(ByVal e As EventArgs)
            MyBase.OnBackColorChanged(e)
            If mobjStrip IsNot Nothing Then ApplyColors()
        End Sub

        Protected Overrides Sub OnForeColorChanged(ByVal e As EventArgs)
            MyBase.OnForeColorChanged(e)
            If mobjStrip IsNot Nothing Then ApplyColors()
        End Sub
#End Region

    End Class

End Namespace
