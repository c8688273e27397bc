''' <summary>
''' Describes one menu entry of a package: its type, text, preset or custom icon, level and order,
''' visibility, and the actions and sub-menu items under it. The constructor gives each item its own
''' upper-case GUID, an empty-item type and visible defaults, and creates empty action and sub-item
''' collections. Setting Diagnostics or Dirty passes the same object down to both collections, so
''' everything under an item shares one tracer and change tracker. Copy pulls field values and
''' actions from another item, copying the GUID only when asked.
''' </summary>
<ComClass()>
Public Class CPackage_MenuItem
    Private mobjPackageActions As CPackage_Actions
    Private mobjSubMenuItems As CPackage_MenuItems
    Private mobjDiagnostics As EvlaRo.CDiag
    Private mobjDirty As JalriRel.CDirty

    Private mstrGUID As String
    Private mvenmMenuItemType As GalvoTra.genmPackageMenuItemType
    Private mblnItemHideable As Boolean
    ''' <summary>
    ''' Visible and VisibleDefault both start True in the constructor; nothing in this class ties
    ''' their values together.
    ''' </summary>
    Private mblnVisible As Boolean
    Private mblnVisibleDefault As Boolean
    ''' <summary>
    ''' Level and order both start at 0; how they place the item is decided by the code that reads
    ''' them.
    ''' </summary>
    Private mintItemLevel As Integer
    Private mintItemOrder As Integer
    Private mvenmItemPresetIcon As GalvoTra.genmPackagePresetIcons
    Private mstrItemText As String
    Private mpicItemCustomIcon As stdole.StdPicture
    Private mintItemCustomIconHandle As Integer

    Public Property Diagnostics As EvlaRo.CDiag
        Get
            Diagnostics = mobjDiagnostics
        End Get
        Set(value As EvlaRo.CDiag)
            mobjDiagnostics = value
            ' Both collections must be non-null here. Collections swapped in through their setters
            ' do not get the tracer or Dirty object, so set these properties after replacing them.
            mobjPackageActions.Diagnostics = mobjDiagnostics
            mobjSubMenuItems.Diagnostics = mobjDiagnostics
        End Set
    End Property
    Public Property Dirty As JalriRel.CDirty
        Get
            Dirty = mobjDirty
        End Get
        Set(value As JalriRel.CDirty)
            mobjDirty = value
            mobjPackageActions.Dirty = value
            mobjSubMenuItems.Dirty = value
        End Set
    End Property
    Public Property GUID As String
        Get
            GUID = mstrGUID
        End Get
        Set(value As String)
            mstrGUID = value
        End Set
    End Property
    Public Property ItemCustomIcon As stdole.StdPicture
        Get
            ItemCustomIcon = mpicItemCustomIcon
        End Get
        Set(value As stdole.StdPicture)
            mpicItemCustomIcon = value
        End Set
    End Property
    Public Property ItemCustomIconHandle As Integer
        Get
            ItemCustomIconHandle = mintItemCustomIconHandle
        End Get
        Set(value As Integer)
            mintItemCustomIconHandle = value
        End Set
    End Property
    Public Property ItemHideable As Boolean
        Get
            ItemHideable = mblnItemHideable
        End Get
        Set(value As Boolean)
            mblnItemHideable = value
        End Set
    End Property
    Public Property ItemLevel As Integer
        Get
            ItemLevel = mintItemLevel
        End Get
        Set(value As Integer)
            mintItemLevel = value
        End Set
    End Property
    Public Property ItemOrder As Integer
        Get
            ItemOrder = mintItemOrder
        End Get
        Set(value As Integer)
            mintItemOrder = value
        End Set
    End Property
    Public Property ItemPresetIcon As GalvoTra.genmPackagePresetIcons
        Get
            ItemPresetIcon = mvenmItemPresetIcon
        End Get
        Set(value As GalvoTra.genmPackagePresetIcons)
            mvenmItemPresetIcon = value
        End Set
    End Property
    Public Property ItemText As String
        Get
            ItemText = mstrItemText
        End Get
        Set(value As String)
            mstrItemText = value
        End Set
    End Property
    Public Property MenuItemType As GalvoTra.genmPackageMenuItemType
        Get
            MenuItemType = mvenmMenuItemType
        End Get
        Set(value As GalvoTra.genmPackageMenuItemType)
            mvenmMenuItemType = value
        End Set
    End Property
    Public Property PackageActions As CPackage_Actions
        Get
            PackageActions = mobjPackageActions
        End Get
        Set(value As CPackage_Actions)
            ' Assigning a new collection does not pass on the current Diagnostics or Dirty object.
            mobjPackageActions = value
        End Set
    End Property
    Public Property SubMenuItems As CPackage_MenuItems
        Get
            SubMenuItems = mobjSubMenuItems
        End Get
        Set(value As CPackage_MenuItems)
            mobjSubMenuItems = value
        End Set
    End Property
    Public Property Visible As Boolean
        Get
            Visible = mblnVisible
        End Get
        Set(value As Boolean)
            mblnVisible = value
        End Set
    End Property
    Public Property VisibleDefault As Boolean
        Get
            VisibleDefault = mblnVisibleDefault
        End Get
        Set(value As Boolean)
            mblnVisibleDefault = value
        End Set
    End Property
    Public Sub New()
        ' No Diagnostics object can be attached while the constructor runs, so an error here is
        ' never traced; Resume Next just moves on to the next default.
        On Error GoTo HandleError

        mobjPackageActions = New CPackage_Actions
        mobjSubMenuItems = New CPackage_MenuItems
        mstrGUID = System.Guid.NewGuid.ToString.ToUpper
        mvenmMenuItemType = GalvoTra.genmPackageMenuItemType.Enum_Empty_Item
        mblnItemHideable = False
        mblnVisible = True
        mblnVisibleDefault = True
        mintItemLevel = 0
        mintItemOrder = 0
        mvenmItemPresetIcon = GalvoTra.genmPackagePresetIcons.Icon_0
        mstrItemText = ""

        Exit Sub
HandleError:
        If Not Me.Diagnostics Is Nothing Then
            If Me.Diagnostics.IsTraceOn Then
                Me.Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'")
            End If
        End If
        Resume Next
    End Sub
    ''' <summary>
    ''' Without blnCopyGUID, Me keeps its own GUID, giving a duplicate with a separate identity;
    ''' with it, both items carry the same GUID. Sub-menu items are left as they are.
    ''' </summary>
    Public Sub Copy(ByRef objSourceMenuItem As CPackage_MenuItem, Optional ByVal blnCopyGUID As Boolean = False)
        On Error GoTo HandleError

        If blnCopyGUID Then
            Me.GUID = objSourceMenuItem.GUID
        End If
        Me.MenuItemType = objSourceMenuItem.MenuItemType
        Me.Visible = objSourceMenuItem.Visible
        Me.VisibleDefault = objSourceMenuItem.VisibleDefault
        Me.ItemCustomIcon = objSourceMenuItem.ItemCustomIcon
        Me.ItemCustomIconHandle = objSourceMenuItem.ItemCustomIconHandle
        Me.ItemHideable = objSourceMenuItem.ItemHideable
        Me.ItemLevel = objSourceMenuItem.ItemLevel
        Me.ItemOrder = objSourceMenuItem.ItemOrder
        Me.ItemPresetIcon = objSourceMenuItem.ItemPresetIcon
        Me.ItemText = objSourceMenuItem.ItemText
        Me.VisibleDefault = objSourceMenuItem.VisibleDefault
        Me.Visible = objSourceMenuItem.Visible
        ' Forwards the GUID flag, so the actions follow the same identity rule as the item itself.
        Me.PackageActions.Copy(objSourceMenuItem.PackageActions, blnCopyGUID)

        Exit Sub
HandleError:
        If Not Me.Diagnostics Is Nothing Then
            If Me.Diagnostics.IsTraceOn Then
                Me.Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'")
            End If
        End If
        ' A Nothing source makes each property read fail in turn. Resume Next skips every failed
        ' assignment, leaving Me unchanged, with one trace line per failure when tracing is on.
        Resume Next
    End Sub
End Class
