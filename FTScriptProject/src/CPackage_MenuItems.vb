''' <summary>
''' Holds a package's menu items as a flat list ordered by 1-based position, where nesting shows
''' only through each item's ItemLevel: an item whose MenuItemType is 3 owns the run of later items
''' with a greater level. GetLastChildMenusIndexPosition finds where such a run ends, and the move
''' and delete methods use it to handle an item and its children as one block. They change levels,
''' then remove and reinsert the block through the base Add overloads. SynchronizeItemOrder rewrites
''' each ItemOrder from the current position, and AddMenuItem reads ItemOrder back to pick the
''' insert point. The Add overloads log errors and rethrow them; the other methods with error
''' handlers do not pass errors to the caller.
''' </summary>
<ComClass()>
Public Class CPackage_MenuItems
    Inherits FTCollection.CGeneric_Collection

#Region "      ---  Member Variables              "

    ''' <summary>
    ''' Shared with the contained items through the Diagnostics setter, and used by every error
    ''' handler here when tracing is on.
    ''' </summary>
    Private mobjDiagnostics As EvlaRo.CDiag
    ''' <summary>
    ''' Handed to the contained items through the Dirty setter; it is not consulted anywhere else in
    ''' this class.
    ''' </summary>
    Private mobjDirty As JalriRel.CDirty

#End Region


#Region "      ---  Properties                    "


    Public Overrides ReadOnly Property Count() As Integer
        Get
            Return MyBase.Count
        End Get
    End Property

    Public Property Diagnostics() As EvlaRo.CDiag
        Get
            Diagnostics = mobjDiagnostics
        End Get
        Set(ByVal objDiagnostics As EvlaRo.CDiag)
            Dim objItem As CPackage_MenuItem

            ' Only items already in the collection receive the new object, because the Add methods
            ' do not assign Diagnostics to incoming items.
            mobjDiagnostics = objDiagnostics

            For Each objItem In Me
                objItem.Diagnostics = objDiagnostics
            Next objItem

        End Set
    End Property

    Public Property Dirty() As JalriRel.CDirty
        Get
            Dirty = mobjDirty
        End Get
        Set(ByVal objDirty As JalriRel.CDirty)
            Dim objItem As CPackage_MenuItem

            ' As with Diagnostics, only items already present get this object; items added later
            ' keep whatever Dirty they had.
            mobjDirty = objDirty

            For Each objItem In Me
                objItem.Dirty = objDirty
            Next objItem
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing for a position that ItemExists rejects, instead of raising an error.
    ''' </summary>
    Default Public ReadOnly Property Item(intPositionIndex As Integer) As CPackage_MenuItem
        Get
            If ItemExists(intPositionIndex) = True Then
                Item = ItemByIndex(intPositionIndex)
            Else
                Item = Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property ItemCount As Integer
        Get
            Return Count
        End Get
    End Property


#End Region


#Region "      ---  Methods"

#Region "      ---  Methods                       "


    ''' <summary>
    ''' Appends through the base collection with no position handling of its own.
    ''' </summary>
    Public Overloads Sub Add(ByRef objPkgMenuItem As CPackage_MenuItem)

        Try

            MyBase.Add(objPkgMenuItem)

        Catch ex As Exception
            ' Errors are logged only when diagnostics are set and tracing is on; either way they
            ' are passed on to the caller.
            If (mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn = True) Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & ex.ToString & "'")
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Passes the insert-after position straight to the base collection; AddMenuItem and the move
    ''' methods supply it.
    ''' </summary>
    Public Overloads Sub Add(ByRef objPkgMenuItem As CPackage_MenuItem, ByVal intInsertAfter As Integer)

        Try

            MyBase.Add(objPkgMenuItem, intInsertAfter)

        Catch ex As Exception
            If (mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn = True) Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & ex.ToString & "'")
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Inserts the item at the position given by its own ItemOrder, then optionally renumbers;
    ''' returns False for a null item or when Add fails.
    ''' </summary>
    Public Function AddMenuItem(ByRef objMenuItem As CPackage_MenuItem, ByVal blnSynchronizeItemOrder As Boolean) As Boolean

        On Error GoTo errHandler_Error

        AddMenuItem = False

        If (objMenuItem Is Nothing) = True Then Exit Function


        ' With an empty list there is nothing to insert after, so the item is simply appended.
        If Count = 0 Then
            Add(objMenuItem)
        Else
            ' ItemOrder is 1-based, so an item with ItemOrder 3 goes after position 2 and becomes
            ' the third entry.
            Add(objMenuItem, objMenuItem.ItemOrder - 1)
        End If

        ' Renumbering here leaves every ItemOrder matching its position, which later AddMenuItem
        ' calls depend on.
        If blnSynchronizeItemOrder = True Then SynchronizeItemOrder()

        AddMenuItem = True

ErrHandler:
        On Error Resume Next

        Exit Function
errHandler_Error:
        ' This handler has no Resume, so the function ends here and returns the False set at
        ' entry.
        If (mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn = True) Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err().ToString & "'")
    End Function

    ''' <summary>
    ''' Like AddMenuItem, but the position comes from intPosIndex instead of the item's ItemOrder;
    ''' the move methods call it with ItemCount + 1 to append to a scratch list.
    ''' </summary>
    Public Function AddMenuItemByIndex(ByRef objMenuItem As CPackage_MenuItem, ByVal intPosIndex As Integer, Optional blnSynchronizeItemOrder As Boolean = False) As Boolean

        On Error GoTo errHandler_Error

        AddMenuItemByIndex = False

        If (objMenuItem Is Nothing) = True Then Exit Function


        If Count = 0 Then
            Add(objMenuItem)
        Else
            If intPosIndex = 1 Then
                Add(objMenuItem, 0)
            Else
                Add(objMenuItem, intPosIndex - 1)
            End If
        End If


        If blnSynchronizeItemOrder = True Then SynchronizeItemOrder()

        AddMenuItemByIndex = True

ErrHandler:
        On Error Resume Next

        Exit Function
errHandler_Error:
        If (mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn = True) Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err().ToString & "'")
    End Function

    ''' <summary>
    ''' Any error raised by the base Clear is discarded without logging.
    ''' </summary>
    Public Overrides Sub Clear()

        Try

            MyBase.Clear()

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Replaces the contents with new copies of each source item, taking the GUID as well only when
    ''' blnCopyGUID is True.
    ''' </summary>
    Public Sub Copy(ByRef objSourceMenuItems As CPackage_MenuItems, Optional ByVal blnCopyGUID As Boolean = False)



        On Error GoTo errHandler_Error

        Dim objMenuItem As CPackage_MenuItem
        Dim objCopyMenuItem As CPackage_MenuItem

        ' The list is emptied first, so the result holds only the copies.
        Clear()

        For Each objMenuItem In objSourceMenuItems
            objCopyMenuItem = New CPackage_MenuItem
            objCopyMenuItem.Copy(objMenuItem, blnCopyGUID)
            ' Renumbering after each add keeps ItemOrder in step with position before the next
            ' copy is placed by its ItemOrder.
            AddMenuItem(objCopyMenuItem, True)
        Next objMenuItem

        On Error Resume Next

        objMenuItem = Nothing
        objCopyMenuItem = Nothing

Exit Sub
errHandler_Error:
        If (mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn = True) Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err().ToString & "'")
        ' Resume Next continues with the statement after the one that failed, so one failed item
        ' does not stop the copy of the rest.
        Resume Next
    End Sub

    ''' <summary>
    ''' Removes the item at a position. For an item whose MenuItemType is 3, its children are either
    ''' deleted with it or promoted one level to stay in the list.
    ''' </summary>
    Public Function DeleteMenuItem(ByVal intItemIndexToDelete As Integer, Optional blnDeleteChildMenuItems As Boolean = False, Optional blnSynchronizeItemOrder As Boolean = False) As Boolean


        Dim intLastChildItemIndex As Integer
        Dim intX As Integer
        Dim objItem As CPackage_MenuItem
        Dim objMenuItem As CPackage_MenuItem

        On Error GoTo errHandler_Error

        DeleteMenuItem = False

        objMenuItem = ItemByIndex(intItemIndexToDelete)
        If (objMenuItem Is Nothing) = True Then GoTo ErrHandler

        ' Returns intItemIndexToDelete itself when the item has no children, so the promotion and
        ' removal loops below cover only the item.
        intLastChildItemIndex = GetLastChildMenusIndexPosition(intItemIndexToDelete)


        ' Each child moves up one level before its parent goes, so a child at level 3 under a
        ' level-2 parent ends at level 2.
        If blnDeleteChildMenuItems = False Then
            For intX = intItemIndexToDelete + 1 To intLastChildItemIndex
                objItem = ItemByIndex(intX)
                objItem.ItemLevel = objItem.ItemLevel - 1
            Next intX

            ' Removal here goes through the string overload of Remove, while the block delete
            ' below uses RemoveAt.
            Remove(intItemIndexToDelete.ToString)

        Else

            If objMenuItem.MenuItemType = 3 Then

                ' Deleting from the last child back to the parent keeps the lower positions still
                ' pointing at block entries while the higher ones are removed.
                For intX = intLastChildItemIndex To intItemIndexToDelete Step -1
                    RemoveAt(intX)
                Next intX
            Else
                Remove(intItemIndexToDelete.ToString)
            End If

        End If

        If blnSynchronizeItemOrder = True Then SynchronizeItemOrder()

        DeleteMenuItem = True


ErrHandler:
        On Error Resume Next
        objItem = Nothing
        objMenuItem = Nothing

        Exit Function
errHandler_Error:
        If (mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn = True) Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err().ToString & "'")
        Resume Next
    End Function

    ''' <summary>
    ''' Scans forward from a type 3 item for the first entry whose level is not deeper than its own.
    ''' Example levels [1,2,2,1] from position 1 stop at position 4 and return 3.
    ''' </summary>
    Public Function GetLastChildMenusIndexPosition(ByVal intTargetMenuItemIndex As Integer) As Integer

        'Summary:   This method will return integer value
        '           (The Last child MenuItem Index Position Or Passed Index).
        '           -----( Parameter )----- 
        'Summary:   intTargetMenuItemIndex As Integer

        On Error GoTo errHandler_Error

        Dim objMenuItem As CPackage_MenuItem
        Dim objItem As CPackage_MenuItem
        Dim blnFound As Boolean
        Dim intX As Integer

        GetLastChildMenusIndexPosition = intTargetMenuItemIndex

        objMenuItem = ItemByIndex(intTargetMenuItemIndex)
        If (objMenuItem Is Nothing) = True Then GoTo ErrHandler

        ' Items of any other type, and an item in the last position, own no children, so the
        ' passed index is returned unchanged.
        If (objMenuItem.MenuItemType <> 3) OrElse (intTargetMenuItemIndex = Count) Then GoTo ErrHandler

        blnFound = False
        For intX = intTargetMenuItemIndex + 1 To Count
            objItem = ItemByIndex(intX)
            ' An item at the same or a shallower level ends the block; if the very next item
            ' qualifies, the result equals the passed index.
            If objItem.ItemLevel <= objMenuItem.ItemLevel Then
                blnFound = True
                GetLastChildMenusIndexPosition = intX - 1
                Exit For
            End If
        Next intX

        ' No shallower item was found, so the block runs to the end of the list.
        If blnFound = False Then GetLastChildMenusIndexPosition = Count


ErrHandler:
        On Error Resume Next
        objItem = Nothing
        objMenuItem = Nothing

        Exit Function
errHandler_Error:
        If (mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn = True) Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err().ToString & "'")
        Resume Next
    End Function

    ''' <summary>
    ''' Linear search returning the first item whose GUID matches, or Nothing if none does.
    ''' </summary>
    Public Function ItemByGUID(ByVal strGUID As String) As CPackage_MenuItem

        'Summary:   This Method Will Get The MenuItem By It GUID.

        On Error GoTo errHandler_Error

        Dim objMenuItem As CPackage_MenuItem

        ItemByGUID = Nothing

        For Each objMenuItem In Me
            If objMenuItem.GUID = strGUID Then
                ItemByGUID = objMenuItem
                Exit For
            End If
        Next objMenuItem

        On Error Resume Next

        objMenuItem = Nothing

        Exit Function
errHandler_Error:
        If (mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn = True) Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err().ToString & "'")
        Resume Next
    End Function

    ''' <summary>
    ''' Moves an item and its children below the single item that follows the block, re-levelling
    ''' them to fit their new place; returns False when the block already ends the list.
    ''' </summary>
    Public Function MoveDown(ByVal intItemIndexToMoveDown As Integer) As Boolean

        On Error GoTo errHandler_Error

        Dim objPkgMenuItems As CPackage_MenuItems
        Dim objMenuItemToMoveDown As CPackage_MenuItem
        Dim objNextMenuItem As CPackage_MenuItem
        Dim objMenuItem As CPackage_MenuItem
        Dim intLastChildMenusIndexPosition As Integer
        Dim intX As Integer
        Dim intY As Integer
        Dim intOriginalLevel As Integer

        MoveDown = False

        objMenuItemToMoveDown = ItemByIndex(intItemIndexToMoveDown)
        If (objMenuItemToMoveDown Is Nothing) = True Then GoTo ErrHandler

        intLastChildMenusIndexPosition = GetLastChildMenusIndexPosition(intItemIndexToMoveDown)

        If intLastChildMenusIndexPosition = Count Then GoTo ErrHandler

        intOriginalLevel = objMenuItemToMoveDown.ItemLevel
        objNextMenuItem = ItemByIndex(intLastChildMenusIndexPosition + 1)
        If (objNextMenuItem Is Nothing) = True Then GoTo ErrHandler

        ' Following a type 3 item, the block becomes its first child, one level deeper; otherwise
        ' it takes that item's level.
        If objNextMenuItem.MenuItemType = 3 Then
            objMenuItemToMoveDown.ItemLevel = objNextMenuItem.ItemLevel + 1
        Else
            objMenuItemToMoveDown.ItemLevel = objNextMenuItem.ItemLevel
        End If


        ' Each child shifts by the parent's level change. A parent going from 2 to 3 has delta 2 -
        ' 3 = -1, so a level-3 child becomes 4.
        For intX = intItemIndexToMoveDown + 1 To intLastChildMenusIndexPosition
            objMenuItem = ItemByIndex(intX)
            objMenuItem.ItemLevel = objMenuItem.ItemLevel - (intOriginalLevel - objMenuItemToMoveDown.ItemLevel)
        Next intX

        objPkgMenuItems = New CPackage_MenuItems


        ' The block is collected into a scratch collection first, since its positions change once
        ' the removal starts.
        For intX = intItemIndexToMoveDown To intLastChildMenusIndexPosition
            objMenuItem = ItemByIndex(intX)
            objPkgMenuItems.AddMenuItemByIndex(objMenuItem, objPkgMenuItems.ItemCount + 1)
        Next intX


        ' Removing from the end of the block backwards keeps the remaining lower block positions
        ' valid.
        For intX = intLastChildMenusIndexPosition To intItemIndexToMoveDown Step -1
            RemoveAt(intX)
        Next intX


        ' After removal, the item that followed the block sits at the block's old start position.
        ' Inserting after that position places the block just below it: removing position 2 from
        ' five items moves the old item 3 to position 2, and the block goes in at position 3.
        intY = intItemIndexToMoveDown
        For intX = 1 To objPkgMenuItems.ItemCount
            objMenuItem = objPkgMenuItems.ItemByIndex(intX)
            If intY = 0 Then
                Add(objMenuItem, 0)
            Else
                Add(objMenuItem, intY)
            End If
            intY = intY + 1
        Next intX

        ' Renumbering makes ItemOrder match the new layout.
        SynchronizeItemOrder()

        MoveDown = True

ErrHandler:
        On Error Resume Next

        objMenuItemToMoveDown = Nothing
        objNextMenuItem = Nothing
        objMenuItem = Nothing
        objPkgMenuItems = Nothing

        Exit Function
errHandler_Error:
        If (mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn = True) Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err().ToString & "'")
        Resume Next
    End Function

    ''' <summary>
    ''' Indents an item, with its children if it is type 3, by one level, but only as deep as the
    ''' item above allows.
    ''' </summary>
    Public Function MoveIn(ByVal intItemIndexToMoveIn As Integer) As Boolean


        Dim objMenuItem As CPackage_MenuItem
        Dim objMenuItemMoveIn As CPackage_MenuItem
        Dim objMenuItemAbove As CPackage_MenuItem
        Dim intLevel As Integer
        Dim intLastChildItemIndex As Integer
        Dim intX As Integer

        On Error GoTo errHandler_Error

        MoveIn = False

        objMenuItemAbove = ItemByIndex(intItemIndexToMoveIn - 1)

        If (objMenuItemAbove Is Nothing) = True Then GoTo ErrHandler

        objMenuItemMoveIn = ItemByIndex(intItemIndexToMoveIn)

        ' Below a type 3 item, the deepest level allowed is one deeper than that item; below any
        ' other item, it is the same level.
        If objMenuItemAbove.MenuItemType = 3 Then
            intLevel = objMenuItemAbove.ItemLevel + 1
        Else
            intLevel = objMenuItemAbove.ItemLevel
        End If

        ' Example: above is type 3 at level 2, so the limit is 3. An item at level 2 may move in,
        ' but one at level 3 is refused.
        If (objMenuItemMoveIn.ItemLevel + 1) > intLevel Then GoTo ErrHandler

        If objMenuItemMoveIn.MenuItemType = 3 Then
            intLastChildItemIndex = GetLastChildMenusIndexPosition(intItemIndexToMoveIn)

            For intX = intItemIndexToMoveIn To intLastChildItemIndex
                objMenuItem = ItemByIndex(intX)
                objMenuItem.ItemLevel = objMenuItem.ItemLevel + 1
            Next intX

        Else
            objMenuItemMoveIn.ItemLevel = objMenuItemMoveIn.ItemLevel + 1
        End If


        MoveIn = True
ErrHandler:
        On Error Resume Next
        objMenuItemMoveIn = Nothing
        objMenuItemAbove = Nothing
        objMenuItem = Nothing

        Exit Function
errHandler_Error:
        If (mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn = True) Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err().ToString & "'")
        Resume Next
    End Function

    ''' <summary>
    ''' Refuses to go above level 1. For a type 3 item, the whole block of the item and its children
    ''' shifts out together.
    ''' </summary>
    Public Function MoveOut(ByVal intItemIndexToMoveOut As Integer) As Boolean

        'Summary:   This method will move the referenced menu item out by one level.
        '           -----( Parameter's )----- 
        'Summary:   intItemIndexToMoveOut As Integer


        Dim objItem As CPackage_MenuItem
        Dim objMenuItem As CPackage_MenuItem
        Dim intLastChildItemIndex As Integer
        Dim intX As Integer


        On Error GoTo errHandler_Error

        MoveOut = False

        objMenuItem = ItemByIndex(intItemIndexToMoveOut)

        If (objMenuItem Is Nothing) = True Then GoTo ErrHandler
        If objMenuItem.ItemLevel <= 1 Then GoTo ErrHandler


        If objMenuItem.MenuItemType = 3 Then
            intLastChildItemIndex = GetLastChildMenusIndexPosition(intItemIndexToMoveOut)
            For intX = intItemIndexToMoveOut To intLastChildItemIndex
                objItem = ItemByIndex(intX)
                objItem.ItemLevel = objItem.ItemLevel - 1
            Next intX
        Else
            objMenuItem.ItemLevel = objMenuItem.ItemLevel - 1
        End If

        MoveOut = True

ErrHandler:
        On Error Resume Next
        objMenuItem = Nothing
        objItem = Nothing
        Exit Function
errHandler_Error:
        If (mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn = True) Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err().ToString & "'")
        Resume Next
    End Function

    ''' <summary>
    ''' Moves an item and its children above the single item directly above it, re-levelling them to
    ''' fit their new neighbour; position 1 is refused.
    ''' </summary>
    Public Function MoveUp(ByVal intItemIndexToMoveUp As Integer) As Boolean

        Dim objPkgMenuItems As CPackage_MenuItems
        Dim objMenuItemToMoveUp As CPackage_MenuItem
        Dim objPreviousMenuItem As CPackage_MenuItem
        Dim objMenuItem As CPackage_MenuItem
        Dim intLastChildMenusIndexPosition As Integer
        Dim intX As Integer
        Dim intY As Integer
        Dim intOriginalLevel As Integer

        On Error GoTo errHandler_Error

        MoveUp = False

        If intItemIndexToMoveUp = 1 Then GoTo ErrHandler

        objMenuItemToMoveUp = ItemByIndex(intItemIndexToMoveUp)
        If (objMenuItemToMoveUp Is Nothing) = True Then GoTo ErrHandler

        intOriginalLevel = objMenuItemToMoveUp.ItemLevel
        intLastChildMenusIndexPosition = GetLastChildMenusIndexPosition(intItemIndexToMoveUp)

        ' The item two positions up becomes the new neighbour above once the block moves past the
        ' one in between.
        objPreviousMenuItem = ItemByIndex(intItemIndexToMoveUp - 2)
        ' Moving to position 2 leaves nothing above, since position 0 holds no item, so the block
        ' goes to the top level.
        If (objPreviousMenuItem Is Nothing) = True Then
            objMenuItemToMoveUp.ItemLevel = 1
        Else
            If objPreviousMenuItem.MenuItemType = 3 Then
                objMenuItemToMoveUp.ItemLevel = objPreviousMenuItem.ItemLevel + 1
            Else
                objMenuItemToMoveUp.ItemLevel = objPreviousMenuItem.ItemLevel
            End If
        End If


        ' Children keep their depth relative to the moved item, using the same delta as in
        ' MoveDown.
        For intX = intItemIndexToMoveUp + 1 To intLastChildMenusIndexPosition
            objMenuItem = ItemByIndex(intX)
            objMenuItem.ItemLevel = objMenuItem.ItemLevel - (intOriginalLevel - objMenuItemToMoveUp.ItemLevel)
        Next intX

        objPkgMenuItems = New CPackage_MenuItems


        For intX = intItemIndexToMoveUp To intLastChildMenusIndexPosition
            objMenuItem = ItemByIndex(intX)
            objPkgMenuItems.AddMenuItemByIndex(objMenuItem, objPkgMenuItems.ItemCount + 1)
        Next intX


        For intX = intLastChildMenusIndexPosition To intItemIndexToMoveUp Step -1
            RemoveAt(intX)
        Next intX


        ' Example: a block at position 4 is removed and reinserted after position 2, so it takes
        ' position 3 and the old position-3 item follows it.
        intY = intItemIndexToMoveUp - 2

        For intX = 1 To objPkgMenuItems.ItemCount
            objMenuItem = objPkgMenuItems.ItemByIndex(intX)
            If intY = 0 Then
                Add(objMenuItem, 0)
            Else
                Add(objMenuItem, intY)
            End If
            intY = intY + 1
        Next intX

        SynchronizeItemOrder()


        MoveUp = True

ErrHandler:
        On Error Resume Next
        objMenuItemToMoveUp = Nothing
        objPreviousMenuItem = Nothing
        objMenuItem = Nothing
        objPkgMenuItems = Nothing

        Exit Function
errHandler_Error:
        If (mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn = True) Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err().ToString & "'")
        Resume Next
    End Function

    ''' <summary>
    ''' Sets each item's ItemOrder to its current 1-based position, so the first item gets 1 and the
    ''' last gets Count.
    ''' </summary>
    Public Function SynchronizeItemOrder() As Boolean

        On Error GoTo errHandler_Error

        Dim intX As Integer
        Dim objMenuItem As CPackage_MenuItem

        SynchronizeItemOrder = False

        For intX = 1 To Count
            objMenuItem = ItemByIndex(intX)
            objMenuItem.ItemOrder = intX
        Next intX

        SynchronizeItemOrder = True

ErrHandler:
        On Error Resume Next

        objMenuItem = Nothing

        Exit Function
errHandler_Error:
        If (mobjDiagnostics IsNot Nothing) AndAlso (mobjDiagnostics.IsTraceOn = True) Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err().ToString & "'")
        Resume Next
    End Function


#End Region

#End Region


End Class
