' Builds a toolbar menu as a ToolStripDropDownMenu plus an ordered list of CToolbarMenuItem
' wrappers whose strip items are added to the drop-down as each wrapper is added. The menu takes
' the toolbar's MainImageList and registers itself with the toolbar when it is built. Lookups by
' key or by hot key walk the list in order and descend into the sub menus of items that have one,
' returning the first match. Items should be added through AddMenuItem so the wrapper list and the
' drop-down keep the same order.
Option Explicit On

Namespace Global.FOXCommonControls

    ''' <summary>A menu of a ccToolbar (a toolbar item's drop-down or a menu item's sub menu).</summary>
    Public Class CToolbarMenu

        Private ReadOnly mobjToolbar As ccToolbar
        Private ReadOnly mobjDropDown As ToolStripDropDownMenu
        Private ReadOnly mobjMenuItems As CToolbarMenuItems

        ''' <summary>
        ''' A Nothing toolbar is allowed: the menu then gets no image list and is not registered.
        ''' </summary>
        Friend Sub New(ByVal objToolbar As ccToolbar)
            mobjToolbar = objToolbar
            mobjDropDown = New ToolStripDropDownMenu
            If objToolbar IsNot Nothing Then mobjDropDown.ImageList = objToolbar.MainImageList
            mobjMenuItems = New CToolbarMenuItems(Me)
            If objToolbar IsNot Nothing Then objToolbar.RegisterMenu(Me)
        End Sub

        Friend Sub DisposeDropDown()
            mobjDropDown.Dispose()
        End Sub

        Friend ReadOnly Property DropDown As ToolStripDropDownMenu
            Get
                ' Picks up a replaced MainImageList each time the drop-down is asked for, so image
                ' keys resolve against the toolbar's current list.
                If mobjToolbar IsNot Nothing AndAlso mobjDropDown.ImageList IsNot mobjToolbar.MainImageList Then mobjDropDown.ImageList = mobjToolbar.MainImageList
                Return mobjDropDown
            End Get
        End Property

        ''' <summary>The width the menu takes when shown.</summary>
        Public ReadOnly Property StandardWidth As Integer
            Get
                ' Measured from the drop-down's current items, so the value changes as items are
                ' added, hidden or cleared.
                Return mobjDropDown.PreferredSize.Width
            End Get
        End Property

        Friend ReadOnly Property Toolbar As ccToolbar
            Get
                Return mobjToolbar
            End Get
        End Property

        ''' <summary>The menu's items, in order (Clear empties the menu).</summary>
        Public ReadOnly Property MenuItems As CToolbarMenuItems
            Get
                Return mobjMenuItems
            End Get
        End Property

        ''' <summary>The item of this menu with the key (Nothing when there is none).</summary>
        Public Function Item(ByVal strKey As String) As CToolbarMenuItem
            ' Searches only this level, case-insensitively, and returns the first of any duplicate
            ' keys.
            For Each objItem As CToolbarMenuItem In mobjMenuItems
                If String.Equals(objItem.Key, strKey, StringComparison.OrdinalIgnoreCase) Then Return objItem
            Next
            Return Nothing
        End Function

        ''' <summary>Adds a menu item and returns it.</summary>
        Public Function AddMenuItem(ByVal strKey As String,
                                    Optional ByVal venmMenuItemType As ccToolbar.genmMenuItemType = ccToolbar.genmMenuItemType.Button,
                                    Optional ByVal strText As String = "", Optional ByVal strIconKey As String = "",
                                    Optional ByVal blnEnabled As Boolean = True, Optional ByVal blnVisible As Boolean = True,
                                    Optional ByVal objHotkey As KeyEventArgs = Nothing,
                                    Optional ByVal clrCustomBackcolor As Color = Nothing, Optional ByVal clrCustomForecolor As Color = Nothing,
                                    Optional ByVal clrCustomBackcolorHovered As Color = Nothing, Optional ByVal clrCustomForecolorHovered As Color = Nothing,
                                    Optional ByVal strDetail As String = "") As CToolbarMenuItem
            ' A zero type is treated as Button, the same as leaving the argument out.
            If venmMenuItemType = 0 Then venmMenuItemType = ccToolbar.genmMenuItemType.Button
            Dim objItem As New CToolbarMenuItem(Me, strKey, venmMenuItemType, If(strText, String.Empty), strIconKey, objHotkey, If(strDetail, String.Empty))
            With objItem
                .CustomBackcolor = clrCustomBackcolor
                .CustomForecolor = clrCustomForecolor
                .CustomBackcolorHovered = clrCustomBackcolorHovered
                .CustomForecolorHovered = clrCustomForecolorHovered
                .Enabled = blnEnabled
                .Visible = blnVisible
            End With
            ' Adding last, after colours and state are set, puts the strip item into the drop-down
            ' already styled.
            mobjMenuItems.Add(objItem)
            Return objItem
        End Function

        ''' <summary>The item with the key in this menu or its sub menus.</summary>
        Friend Function FindMenuItem(ByVal strKey As String) As CToolbarMenuItem
            ' Depth-first in item order: an item is tested before its own sub menu, so a key used
            ' twice returns the earlier one in that walk.
            For Each objItem As CToolbarMenuItem In mobjMenuItems
                If String.Equals(objItem.Key, strKey, StringComparison.OrdinalIgnoreCase) Then Return objItem
                If objItem.HasMenu Then
                    Dim objFound As CToolbarMenuItem = objItem.Menu.FindMenuItem(strKey)
                    If objFound IsNot Nothing Then Return objFound
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>The enabled, shown item whose hot key is venmKeys, in this menu or its sub menus.</summary>
        Friend Function FindByHotkey(ByVal venmKeys As Keys) As CToolbarMenuItem
            For Each objItem As CToolbarMenuItem In mobjMenuItems
                ' A disabled item never matches, but its sub menu is still searched, because the
                ' HasMenu step does not look at Enabled.
                If objItem.Hotkey IsNot Nothing AndAlso objItem.Hotkey.KeyData = venmKeys AndAlso objItem.Enabled Then Return objItem
                If objItem.HasMenu Then
                    Dim objFound As CToolbarMenuItem = objItem.Menu.FindByHotkey(venmKeys)
                    If objFound IsNot Nothing Then Return objFound
                End If
            Next
            Return Nothing
        End Function

    End Class

    ''' <summary>The items of a CToolbarMenu, kept in step with its drop-down.</summary>
    Public Class CToolbarMenuItems
        Implements IEnumerable(Of CToolbarMenuItem)

        Private ReadOnly mobjMenu As CToolbarMenu
        Private ReadOnly mobjItems As New List(Of CToolbarMenuItem)

        Friend Sub New(ByVal objMenu As CToolbarMenu)
            mobjMenu = objMenu
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return mobjItems.Count
            End Get
        End Property

        ''' <summary>The item at a 0-based position.</summary>
        Default Public ReadOnly Property Item(ByVal intIndex As Integer) As CToolbarMenuItem
            Get
                ' A position outside 0 to Count − 1 throws, as List indexing does.
                Return mobjItems(intIndex)
            End Get
        End Property

        Friend Sub Add(ByVal objItem As CToolbarMenuItem)
            mobjItems.Add(objItem)
            ' Adding to both lists keeps wrapper positions equal to drop-down positions.
            mobjMenu.DropDown.Items.Add(objItem.StripItem)
        End Sub

        Public Sub Clear()
            mobjItems.Clear()
            ' Empties both lists together, so Count and the drop-down stay in step.
            mobjMenu.DropDown.Items.Clear()
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of CToolbarMenuItem) Implements IEnumerable(Of CToolbarMenuItem).GetEnumerator
            ' Enumerates the wrapper list directly, so adding or clearing items during a For Each
            ' throws InvalidOperationException.
            Return mobjItems.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mobjItems.GetEnumerator()
        End Function

    End Class

End Namespace
