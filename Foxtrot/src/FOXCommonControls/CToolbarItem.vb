' Wraps one toolbar entry around the WinForms ToolStripItem that draws it, chosen by the item kind
' when the item is built. Clicks, text changes, key presses and combo events go back to the owning
' ccToolbar through its On… handlers, and the strip item's Tag points back to this wrapper. Only a
' drop-down button owns a CToolbarMenu, and only text-box and combo kinds own a hosted control.
' Expanded and the two placeholder colours work together to choose the back colour, with the
' colour given at construction as the fallback.
Option Explicit On

Namespace Global.FOXCommonControls

    ''' <summary>One item of a ccToolbar, drawn by a ToolStrip item of its kind.</summary>
    Public Class CToolbarItem

        Private ReadOnly mobjToolbar As ccToolbar
        Private ReadOnly mstrKey As String
        Private ReadOnly mvenmItemType As ccToolbar.genmToolbarItemType
        Private ReadOnly mobjStripItem As ToolStripItem
        ''' <summary>
        ''' Kept so a tooltip can show the key at construction and so menus can be searched by key
        ''' combination; Nothing means the item has no hot key.
        ''' </summary>
        Private ReadOnly mobjHotkey As KeyEventArgs
        ''' <summary>
        ''' Only one of these three is set, and only for its kind (drop-down, combo, text box); for
        ''' every other kind all three stay Nothing.
        ''' </summary>
        Private mobjMenu As CToolbarMenu
        Private mobjComboBox As ccCombo
        Private mobjTextBox As ucTextbox
        Private mstrIconKey As String
        Private mblnLocked As Boolean
        Private mblnExpanded As Boolean
        Private mblnHovered As Boolean
        ''' <summary>
        ''' The back colour passed at construction; ApplyPlaceholderColor falls back to it when no
        ''' placeholder colour is set.
        ''' </summary>
        Private mclrBackcolor As Color

        Friend Sub New(ByVal objToolbar As ccToolbar, ByVal strKey As String, ByVal venmItemType As ccToolbar.genmToolbarItemType,
                       ByVal strIconKey As String, ByVal strText As String, ByVal objHotkey As KeyEventArgs, ByVal blnRightAligned As Boolean,
                       ByVal clrBackcolor As Color, ByVal clrForecolor As Color, ByVal intMenuOffsetX As Integer, ByVal intWidth As Integer,
                       ByVal intDropDownWidth As Integer, ByVal venmTextboxButtonType As ucTextbox.genmTextboxButtonTypes)
            mobjToolbar = objToolbar
            mstrKey = strKey
            mvenmItemType = venmItemType
            mobjHotkey = objHotkey
            mclrBackcolor = clrBackcolor

            Select Case venmItemType
                Case ccToolbar.genmToolbarItemType.ButtonDropDown
                    Dim objDropDown As New ToolStripDropDownButton(strText) With {.ShowDropDownArrow = True}
                    mobjMenu = New CToolbarMenu(objToolbar)
                    objDropDown.DropDown = mobjMenu.DropDown
                    mobjStripItem = objDropDown
                ' A hidden option is built as a plain label; the ForeColor step below dims it with
                ' the toolbar's LabelDimmedForecolor.
                Case ccToolbar.genmToolbarItemType.ButtonLabel, ccToolbar.genmToolbarItemType.eTIT_HiddenOption
                    mobjStripItem = New ToolStripLabel(strText)
                Case ccToolbar.genmToolbarItemType.Divider
                    mobjStripItem = New ToolStripSeparator
                Case ccToolbar.genmToolbarItemType.Icon
                    mobjStripItem = New ToolStripLabel(strText)
                Case ccToolbar.genmToolbarItemType.TextBox
                    mobjTextBox = New ucTextbox With {.Name = strKey, .ButtonType = venmTextboxButtonType}
                    If intWidth > 0 Then mobjTextBox.Width = intWidth
                    AddHandler mobjTextBox.TextChanged, Sub(s, e) mobjToolbar.OnTextBoxTextChanged(s, e)
                    AddHandler mobjTextBox.KeyDown, Sub(s, e) mobjToolbar.OnTextboxKeyDown(s, e)
                    mobjStripItem = New ToolStripControlHost(mobjTextBox)
                Case ccToolbar.genmToolbarItemType.ComboBox
                    mobjComboBox = New ccCombo With {.Name = strKey}
                    ' The drop-down width wins over the plain width. For example, intDropDownWidth
                    ' 0 and intWidth 200 give 200, and both 0 give 125.
                    mobjComboBox.Width = If(intDropDownWidth > 0, intDropDownWidth, If(intWidth > 0, intWidth, 125))
                    AddHandler mobjComboBox.DropDown, Sub(s, e) mobjToolbar.OnComboBeforeExpand(s)
                    AddHandler mobjComboBox.SelectedIndexChanged, Sub(s, e) mobjToolbar.OnComboSelectChanged(s)
                    mobjStripItem = New ToolStripControlHost(mobjComboBox)
                Case Else 'Button, ButtonPanel
                    Dim objButton As New ToolStripButton(strText)
                    ' Button and ButtonPanel are the only kinds whose click is forwarded, passing
                    ' this wrapper rather than the strip item.
                    AddHandler objButton.Click, Sub(s, e) mobjToolbar.OnItemClicked(Me)
                    mobjStripItem = objButton
            End Select

            With mobjStripItem
                .Name = strKey
                ' Lets code holding only the ToolStripItem find this wrapper again.
                .Tag = Me
                If blnRightAligned Then .Alignment = ToolStripItemAlignment.Right
                If Not clrBackcolor.IsEmpty Then .BackColor = clrBackcolor
                If Not clrForecolor.IsEmpty Then .ForeColor = clrForecolor
                If venmItemType = ccToolbar.genmToolbarItemType.eTIT_HiddenOption Then .ForeColor = objToolbar.LabelDimmedForecolor
                ' With text "Save" and a hot key, the tooltip becomes "Save (" plus the key
                ' combination as KeysConverter writes it, plus ")".
                If objHotkey IsNot Nothing Then .ToolTipText = strText & " (" & HotkeyText(objHotkey.KeyData) & ")"
            End With
            ' Set through the property and after the strip item and its text exist, because the
            ' setter reads Text to pick the display style.
            IconKey = strIconKey
        End Sub

        Public ReadOnly Property Key As String
            Get
                Return mstrKey
            End Get
        End Property

        Public ReadOnly Property ItemType As ccToolbar.genmToolbarItemType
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

        ''' <summary>Key of the item's image in the toolbar's MainImageList.</summary>
        Public Property IconKey As String
            Get
                Return mstrIconKey
            End Get
            Set(value As String)
                ' A Nothing key is stored as an empty string, so the getter never returns Nothing.
                mstrIconKey = If(value, String.Empty)
                ' Hosted controls (text box, combo) show no image, and an empty key leaves any
                ' previous image on the strip item.
                If mstrIconKey <> String.Empty AndAlso Not TypeOf mobjStripItem Is ToolStripControlHost Then
                    mobjStripItem.ImageKey = mstrIconKey
                    ' An item with an icon and empty text shows only the image; with text it shows
                    ' both.
                    mobjStripItem.DisplayStyle = If(Text = String.Empty, ToolStripItemDisplayStyle.Image, ToolStripItemDisplayStyle.ImageAndText)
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

        ''' <summary>Whether the item is shown (its own setting, also while the toolbar is hidden).</summary>
        Public Property Visible As Boolean
            Get
                ' Available is the item's own setting, whereas ToolStripItem.Visible also reports
                ' False while the parent strip is hidden.
                Return mobjStripItem.Available
            End Get
            Set(value As Boolean)
                mobjStripItem.Available = value
            End Set
        End Property

        ''' <summary>A locked item raises no click.</summary>
        Public Property Locked As Boolean
            Get
                Return mblnLocked
            End Get
            Set(value As Boolean)
                mblnLocked = value
            End Set
        End Property

        ''' <summary>An expanded item is drawn pressed, in MenuPlaceholderBackcolorExpanded.</summary>
        Public Property Expanded As Boolean
            Get
                Return mblnExpanded
            End Get
            Set(value As Boolean)
                mblnExpanded = value
                ' Only a plain ToolStripButton can show a pressed state; other kinds show
                ' expansion only through the back colour.
                If TypeOf mobjStripItem Is ToolStripButton Then DirectCast(mobjStripItem, ToolStripButton).Checked = value
                ApplyPlaceholderColor()
            End Set
        End Property

        Public Property Hovered As Boolean
            Get
                Return mblnHovered
            End Get
            Set(value As Boolean)
                mblnHovered = value
            End Set
        End Property

        Public Property MenuPlaceholderBackcolorExpanded As Color
        Public Property MenuPlaceholderBackcolorNotExpanded As Color

        ''' <summary>The menu of a drop-down item (Nothing for other kinds).</summary>
        Public ReadOnly Property Menu As CToolbarMenu
            Get
                Return mobjMenu
            End Get
        End Property

        Friend ReadOnly Property HasMenu As Boolean
            Get
                Return mobjMenu IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property ComboBox As ccCombo
            Get
                Return mobjComboBox
            End Get
        End Property

        Public ReadOnly Property TextBox As ucTextbox
            Get
                Return mobjTextBox
            End Get
        End Property

        Public ReadOnly Property Hotkey As KeyEventArgs
            Get
                Return mobjHotkey
            End Get
        End Property

        Friend ReadOnly Property StripItem As ToolStripItem
            Get
                Return mobjStripItem
            End Get
        End Property

        Private Sub ApplyPlaceholderColor()
            ' The chosen placeholder colour falls back to the constructor's colour and then to the
            ' default. For example, expanded with an empty expanded colour and an empty
            ' constructor colour calls ResetBackColor.
            Dim clrBack As Color = If(mblnExpanded, MenuPlaceholderBackcolorExpanded, MenuPlaceholderBackcolorNotExpanded)
            If clrBack.IsEmpty Then clrBack = mclrBackcolor
            If clrBack.IsEmpty Then
                mobjStripItem.ResetBackColor()
            Else
                mobjStripItem.BackColor = clrBack
            End If
        End Sub

        Friend Shared Function HotkeyText(ByVal venmKeys As Keys) As String
            Return New KeysConverter().ConvertToString(venmKeys)
        End Function

    End Class

End Namespace
