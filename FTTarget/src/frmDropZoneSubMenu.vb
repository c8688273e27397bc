' Implements a popup submenu built from image panels, with one group of panels for each display
' mode: Excel cells, columns and rows, HLLAPI, web table and images. Hovering over a panel, or
' clicking it, boxes it as the chosen target: the panel's image is swapped for its "_Selected"
' form and DropZoneTargetSelected is raised. Callers run SetDisplayMode first, which shows one
' group, hides the rest, places the bottom border and sizes the form, and then ShowDropZone to
' place and show it. ShowDropZone does nothing while the mode is DZ_UNINITIALIZED. The boxed state
' is kept in two places, each panel's Tag and mvenmLastBoxedTarget, and BoxInTarget and
' ClearBoxedTargets keep the two in step. Losing focus, or calling HideDropZone, hides the form
' and resets the mode.
Option Strict Off
Option Explicit On
Imports FTTarget.modDebugging
Imports GalvoTra.genmDropZoneTarget
Imports GalvoTra.genmDropZoneSubMenuMode
Imports System.ComponentModel

<ComClass()>
Partial Public Class frmDropZoneSubMenu
    Inherits Form

    ''' <summary>
    ''' Marker stored in a panel's Tag while that panel shows its selected image; ClearBoxedTargets
    ''' and BoxInTarget compare each Tag with this text, so a panel counts as boxed only while its
    ''' Tag holds exactly this value.
    ''' </summary>
    Private Const mstrBOXED_TAG As String = "BOXED"

    Private mblnBoxedIn As Boolean

    ''' <summary>
    ''' Current group shown. DZ_UNINITIALIZED means no layout is in force: ShowDropZone returns
    ''' without showing, and SetDisplayMode's same-mode shortcut cannot fire, so the next
    ''' SetDisplayMode call always lays the form out again.
    ''' </summary>
    Private mvenmDisplayMode As GalvoTra.genmDropZoneSubMenuMode

    'the last target box in a dropzone to be boxed in
    Private mvenmLastBoxedTarget As GalvoTra.genmDropZoneTarget

    Private mintDropZoneLeft As Integer

    Private mblnLastBoxedTarget As Boolean

    ''' <summary>
    ''' Set True by HandleItemClick when a click, not a hover, boxes an item; read through
    ''' ItemClicked. No method in this class sets it back to False.
    ''' </summary>
    Private mblnItemClicked As Boolean

    ''' <summary>
    ''' Chosen on each ShowDropZone call. When True, MouseEnter boxes items and the Click handlers
    ''' return at once; when False, MouseEnter does nothing and a Click boxes the item through
    ''' HandleItemClick.
    ''' </summary>
    Private mblnTargetingMode As Boolean

    ''' <summary>
    ''' Raised by BoxInTarget after the panel images and mvenmLastBoxedTarget are updated, unless
    ''' events are suppressed; in targeting mode the argument can be DZ_ANY when the pointer moves
    ''' onto a border or divider.
    ''' </summary>
    Public Event DropZoneTargetSelected(ByVal venmDropZoneTarget As GalvoTra.genmDropZoneTarget)

#Region " Initialization Methods "

    ''' <summary>
    ''' Lays out every group once from the sizes of its resource images. Each group's first panel
    ''' sits directly under the top border, and each later panel directly under the one before it,
    ''' so all groups share the same space and SetDisplayMode makes only one group visible. A change
    ''' to any image's height in resources shifts the panels below it within that group.
    ''' </summary>
    Public Sub New()

        MyBase.New()

        ' When a step fails, the handler logs the method, error number and text, and Resume Next
        ' carries on at the following statement, so one failed panel setup does not stop the rest;
        ' every method in this class uses the same pattern.
        On Error GoTo Error_Handler

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        ' indicate that the display mode has not yet been set
        mvenmDisplayMode = DZ_UNINITIALIZED

        'set colors of menu
        Me.BackColor = Color.DarkGray
        ' The top border is placed at (1,1), so a one-pixel strip of the DarkGray form background
        ' shows around the panels; SetDisplayMode's width formula (Left * 2 + Width) and height
        ' formula (+ 1) depend on this offset.
        With Me.pnlMenuTopBorder
            .BackgroundImage = My.Resources.Menu_TopBottomBorder
            .Size = .BackgroundImage.Size
            .Location = New Point(1, 1)
            .Visible = True
        End With

        ' Example: with the top border at Top 1 and a height of 6, this first cells item lands at
        ' Left 1, Top 7, and CurrentCell then goes at 7 plus this panel's height.
        With Me.pnlExcel_Cells_ExactCell
            .BackgroundImage = My.Resources.Excel_Cells_ExactCell
            .Size = .BackgroundImage.Size
            .Location = New Point(Me.pnlMenuTopBorder.Left, Me.pnlMenuTopBorder.Top + Me.pnlMenuTopBorder.Height)
            .Visible = False
        End With

        With Me.pnlExcel_Cells_CurrentCell
            .BackgroundImage = My.Resources.Excel_Cells_CurrentCell
            .Size = .BackgroundImage.Size
            .Location = New Point(Me.pnlExcel_Cells_ExactCell.Left, Me.pnlExcel_Cells_ExactCell.Top + Me.pnlExcel_Cells_ExactCell.Height)
            .Visible = False
        End With

        With Me.pnlExcel_Cells_CellRange
            .BackgroundImage = My.Resources.Excel_Cells_CellRange
            .Size = .BackgroundImage.Size
            .Location = New Point(Me.pnlExcel_Cells_CurrentCell.Left, Me.pnlExcel_Cells_CurrentCell.Top + Me.pnlExcel_Cells_CurrentCell.Height)
            .Visible = False
        End With

        ' The divider uses the narrow divider image; it is not a target, and hovering over it in
        ' targeting mode clears the box instead of selecting anything.
        With Me.pnlExcel_Cells_CellRangeDivider
            .BackgroundImage = My.Resources.Menu_Divider
            .Size = .BackgroundImage.Size
            .Location = New Point(Me.pnlExcel_Cells_CellRange.Left, Me.pnlExcel_Cells_CellRange.Top + Me.pnlExcel_Cells_CellRange.Height)
            .Visible = False
        End With

        With Me.pnlExcel_Cells_NamedRange
            .BackgroundImage = My.Resources.Excel_NamedRange
            .Size = .BackgroundImage.Size
            .Location = New Point(Me.pnlExcel_Cells_CellRangeDivider.Left, Me.pnlExcel_Cells_CellRangeDivider.Top + Me.pnlExcel_Cells_CellRangeDivider.Height)
            .Visible = False
        End With

        ' The columns group starts again directly under the top border, on the same coordinates as
        ' the cells group; only visibility keeps the two apart.
        With Me.pnlExcel_Columns_ExactColumn
            .BackgroundImage = My.Resources.Excel_Columns_ExactColumn
            .Size = .BackgroundImage.Size
            .Location = New Point(Me.pnlMenuTopBorder.Left, Me.pnlMenuTopBorder.Top + Me.pnlMenuTopBorder.Height)
            .Visible = False
        End With

        With Me.pnlExcel_Columns_CurrentColumn
            .BackgroundImage = My.Resources.Excel_Columns_CurrentColumn
            .Size = .BackgroundImage.Size
            .Location = New Point(Me.pnlExcel_Columns_ExactColumn.Left, Me.pnlExcel_Columns_ExactColumn.Top + Me.pnlExcel_Columns_ExactColumn.Height)
            .Visible = False
        End With

        With Me.pnlExcel_Columns_ColumnRange
            .BackgroundImage = My.Resources.Excel_Columns_ColumnRange
            .Size = .BackgroundImage.Size
            .Location = New Point(Me.pnlExcel_Columns_CurrentColumn.Left, Me.pnlExcel_Columns_CurrentColumn.Top + Me.pnlExcel_Columns_CurrentColumn.Height)
            .Visible = False
        End With

        ' The rows group also starts under the top border, so its three panels occupy the same
        ' area as the first three panels of the cells and columns groups.
        With Me.pnlExcel_Rows_ExactRow
            .BackgroundImage = My.Resources.Excel_Rows_ExactRow
            .Size = .BackgroundImage.Size
            .Location = New Point(Me.pnlMenuTopBorder.Left, Me.pnlMenuTopBorder.Top + Me.pnlMenuTopBorder.Height)
            .Visible = False
        End With

        With Me.pnlExcel_Rows_CurrentRow
            .BackgroundImage = My.Resources.Excel_Rows_CurrentRow
            .Size = .BackgroundImage.Size
            .Location = New Point(Me.pnlExcel_Rows_ExactRow.Left, Me.pnlExcel_Rows_ExactRow.Top + Me.pnlExcel_Rows_ExactRow.Height)
            .Visible = False
        End With

        With Me.pnlExcel_Rows_RowRange
            .BackgroundImage = My.Resources.Excel_Rows_RowRange
            .Size = .BackgroundImage.Size
            .Location = New Point(Me.pnlExcel_Rows_CurrentRow.Left, Me.pnlExcel_Rows_CurrentRow.Top + Me.pnlExcel_Rows_CurrentRow.Height)
            .Visible = False
        End With

        ' The HLLAPI group has only two items; SetDisplayMode puts the bottom border under
        ' CursorPosition but sizes the width from ExactPosition.
        With Me.pnlHllapi_ExactPosition
            .BackgroundImage = My.Resources.Hllapi_ExactPosition
            .Size = .BackgroundImage.Size
            .Location = New Point(Me.pnlMenuTopBorder.Left, Me.pnlMenuTopBorder.Top + Me.pnlMenuTopBorder.Height)
            .Visible = False
        End With

        With Me.pnlHllapi_CursorPosition
            .BackgroundImage = My.Resources.Hllapi_CursorPosition
            .Size = .BackgroundImage.Size
            .Location = New Point(Me.pnlHllapi_ExactPosition.Left, Me.pnlHllapi_ExactPosition.Top + Me.pnlHllapi_ExactPosition.Height)
            .Visible = False
        End With

        ' The web table group starts under the top border and uses the wide divider; in this mode
        ' SetDisplayMode also gives both borders the wide border image.
        With Me.pnlWebTable_Table
            .BackgroundImage = My.Resources.WebTable_Table
            .Size = .BackgroundImage.Size
            .Location = New Point(Me.pnlMenuTopBorder.Left, Me.pnlMenuTopBorder.Top + Me.pnlMenuTopBorder.Height)
            .Visible = False
        End With

        With Me.pnlWebTable_TableDivider
            .BackgroundImage = My.Resources.Menu_Divider_Wide
            .Size = .BackgroundImage.Size
            .Location = New Point(Me.pnlWebTable_Table.Left, Me.pnlWebTable_Table.Top + Me.pnlWebTable_Table.Height)
            .Visible = False
        End With

        With Me.pnlWebTable_ExactTarget
            .BackgroundImage = My.Resources.WebTable_ExactTarget
            .Size = .BackgroundImage.Size
            .Location = New Point(Me.pnlWebTable_TableDivider.Left, Me.pnlWebTable_TableDivider.Top + Me.pnlWebTable_TableDivider.Height)
            .Visible = False
        End With

        With Me.pnlWebTable_HighlightedTarget
            .BackgroundImage = My.Resources.WebTable_HighlightedTarget
            .Size = .BackgroundImage.Size
            .Location = New Point(Me.pnlWebTable_ExactTarget.Left, Me.pnlWebTable_ExactTarget.Top + Me.pnlWebTable_ExactTarget.Height)
            .Visible = False
        End With

        ' The images group has two items; the second is the control spelled pnlimages_ImageFile,
        ' with a lower-case i.
        With Me.pnlImages_OpenImage
            .BackgroundImage = My.Resources.Images_OpenImage
            .Size = .BackgroundImage.Size
            .Location = New Point(Me.pnlMenuTopBorder.Left, Me.pnlMenuTopBorder.Top + Me.pnlMenuTopBorder.Height)
            .Visible = False
        End With

        With Me.pnlimages_ImageFile
            .BackgroundImage = My.Resources.Images_ImageFile
            .Size = .BackgroundImage.Size
            .Location = New Point(Me.pnlImages_OpenImage.Left, Me.pnlImages_OpenImage.Top + Me.pnlImages_OpenImage.Height)
            .Visible = False
        End With

        ' The bottom border gets only its image and size here; SetDisplayMode sets its location
        ' under the last panel of the group being shown.
        With Me.pnlMenuBottomBorder
            .BackgroundImage = My.Resources.Menu_TopBottomBorder
            .Size = .BackgroundImage.Size
            .Visible = True
        End With

        ' Turns off the jump to Error_Handler before leaving, so nothing after this point can
        ' re-enter the handler.
        On Error Resume Next

        Exit Sub

Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Sub

#End Region

    ''' <summary>
    ''' Any loss of focus hides the menu and resets the display mode, so the next ShowDropZone needs
    ''' a fresh SetDisplayMode first.
    ''' </summary>
    Private Sub frmDropZoneSubMenu_LostFocus(sender As Object, e As EventArgs) Handles Me.LostFocus

        On Error GoTo Error_Handler

        HideDropZone()

        On Error Resume Next

        Exit Sub

Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Sub

#Region "Public Methods"

    ''' <summary>
    ''' Form height, as last set by SetDisplayMode: the bottom border's Top plus its Height plus 1.
    ''' </summary>
    Public ReadOnly Property DropZoneHeight As Integer
        Get
            Return MyBase.Height
        End Get
    End Property

    ''' <summary>
    ''' Form width, as last set by SetDisplayMode from the shown group's left offset and panel
    ''' width.
    ''' </summary>
    Public ReadOnly Property DropZoneWidth As Integer
        Get
            Return MyBase.Width
        End Get
    End Property

    ''' <summary>
    ''' Puts the normal image back on every boxed panel except the one matching venmTargetToIgnore,
    ''' and records DZ_ANY as the last boxed target. It returns at once if DZ_ANY is already
    ''' recorded, so it relies on mvenmLastBoxedTarget matching the panel Tags. BoxInTarget passes
    ''' the target it is about to box, so that panel is not unboxed and then boxed again, which
    ''' would mean two image swaps.
    ''' </summary>
    Public Sub ClearBoxedTargets(Optional venmTargetToIgnore As GalvoTra.genmDropZoneTarget = 0)

        '****************************
        'Purpose: set all the target boxes to un-boxed
        '****************************
        On Error GoTo Error_Handler

        Dim vimgTemp As Image

        ' Example: after BoxInTarget(DZ_ANY), a second clear finds DZ_ANY already stored and skips
        ' every panel check.
        If mvenmLastBoxedTarget = DZ_ANY Then
            Exit Sub
        End If

        ' Recorded before the panels are restored; when BoxInTarget is the caller, it overwrites
        ' this with the new target once boxing is done.
        mvenmLastBoxedTarget = DZ_ANY

        If venmTargetToIgnore <> DZ_EXCEL_CELLS_EXACTCELL Then
            ' The Tag check limits image swaps to panels that are actually boxed, so unboxed
            ' panels keep their current image object and are not repainted.
            If Me.pnlExcel_Cells_ExactCell.Tag = mstrBOXED_TAG Then
                Me.pnlExcel_Cells_ExactCell.Tag = ""
                ' Each panel gets back the same resource image that the constructor gave it;
                ' ReplacePanelImage disposes the selected image being removed.
                vimgTemp = My.Resources.Excel_Cells_ExactCell
                ReplacePanelImage(Me.pnlExcel_Cells_ExactCell, vimgTemp)
            End If
        End If

        If venmTargetToIgnore <> DZ_EXCEL_CELLS_CURRENTCELL Then
            If Me.pnlExcel_Cells_CurrentCell.Tag = mstrBOXED_TAG Then
                Me.pnlExcel_Cells_CurrentCell.Tag = ""
                vimgTemp = My.Resources.Excel_Cells_CurrentCell
                ReplacePanelImage(Me.pnlExcel_Cells_CurrentCell, vimgTemp)
            End If
        End If

        If venmTargetToIgnore <> DZ_EXCEL_CELLS_CELLRANGE Then
            If Me.pnlExcel_Cells_CellRange.Tag = mstrBOXED_TAG Then
                Me.pnlExcel_Cells_CellRange.Tag = ""
                vimgTemp = My.Resources.Excel_Cells_CellRange
                ReplacePanelImage(Me.pnlExcel_Cells_CellRange, vimgTemp)
            End If
        End If

        If venmTargetToIgnore <> DZ_EXCEL_CELLS_NAMEDRANGE Then
            If Me.pnlExcel_Cells_NamedRange.Tag = mstrBOXED_TAG Then
                Me.pnlExcel_Cells_NamedRange.Tag = ""
                ' The named-range panel uses the Excel_NamedRange resource names, with no Cells
                ' part, in both its normal and selected forms.
                vimgTemp = My.Resources.Excel_NamedRange
                ReplacePanelImage(Me.pnlExcel_Cells_NamedRange, vimgTemp)
            End If
        End If

        If venmTargetToIgnore <> DZ_EXCEL_COLUMNS_EXACTCOLUMN Then
            If Me.pnlExcel_Columns_ExactColumn.Tag = mstrBOXED_TAG Then
                Me.pnlExcel_Columns_ExactColumn.Tag = ""
                vimgTemp = My.Resources.Excel_Columns_ExactColumn
                ReplacePanelImage(Me.pnlExcel_Columns_ExactColumn, vimgTemp)
            End If
        End If

        If venmTargetToIgnore <> DZ_EXCEL_COLUMNS_CURRENTCOLUMN Then
            If Me.pnlExcel_Columns_CurrentColumn.Tag = mstrBOXED_TAG Then
                Me.pnlExcel_Columns_CurrentColumn.Tag = ""
                vimgTemp = My.Resources.Excel_Columns_CurrentColumn
                ReplacePanelImage(Me.pnlExcel_Columns_CurrentColumn, vimgTemp)
            End If
        End If

        If venmTargetToIgnore <> DZ_EXCEL_COLUMNS_COLUMNRANGE Then
            If Me.pnlExcel_Columns_ColumnRange.Tag = mstrBOXED_TAG Then
                Me.pnlExcel_Columns_ColumnRange.Tag = ""
                vimgTemp = My.Resources.Excel_Columns_ColumnRange
                ReplacePanelImage(Me.pnlExcel_Columns_ColumnRange, vimgTemp)
            End If
        End If

        If venmTargetToIgnore <> DZ_EXCEL_ROWS_EXACTROW Then
            If Me.pnlExcel_Rows_ExactRow.Tag = mstrBOXED_TAG Then
                Me.pnlExcel_Rows_ExactRow.Tag = ""
                vimgTemp = My.Resources.Excel_Rows_ExactRow
                ReplacePanelImage(Me.pnlExcel_Rows_ExactRow, vimgTemp)
            End If
        End If

        If venmTargetToIgnore <> DZ_EXCEL_ROWS_CURRENTROW Then
            If Me.pnlExcel_Rows_CurrentRow.Tag = mstrBOXED_TAG Then
                Me.pnlExcel_Rows_CurrentRow.Tag = ""
                vimgTemp = My.Resources.Excel_Rows_CurrentRow
                ReplacePanelImage(Me.pnlExcel_Rows_CurrentRow, vimgTemp)
            End If
        End If

        If venmTargetToIgnore <> DZ_EXCEL_ROWS_ROWRANGE Then
            If Me.pnlExcel_Rows_RowRange.Tag = mstrBOXED_TAG Then
                Me.pnlExcel_Rows_RowRange.Tag = ""
                vimgTemp = My.Resources.Excel_Rows_RowRange
                ReplacePanelImage(Me.pnlExcel_Rows_RowRange, vimgTemp)
            End If
        End If

        If venmTargetToIgnore <> DZ_HLLAPI_EXACTPOSITION Then
            If Me.pnlHllapi_ExactPosition.Tag = mstrBOXED_TAG Then
                Me.pnlHllapi_ExactPosition.Tag = ""
                vimgTemp = My.Resources.Hllapi_ExactPosition
                ReplacePanelImage(Me.pnlHllapi_ExactPosition, vimgTemp)
            End If
        End If

        If venmTargetToIgnore <> DZ_HLLAPI_CURSORPOSITION Then
            If Me.pnlHllapi_CursorPosition.Tag = mstrBOXED_TAG Then
                Me.pnlHllapi_CursorPosition.Tag = ""
                vimgTemp = My.Resources.Hllapi_CursorPosition
                ReplacePanelImage(Me.pnlHllapi_CursorPosition, vimgTemp)
            End If
        End If

        ' The table panel is matched by DZ_WEBTABLE_ALLROWSINTABLE, the same constant its Click
        ' and MouseEnter handlers pass.
        If venmTargetToIgnore <> DZ_WEBTABLE_ALLROWSINTABLE Then
            If Me.pnlWebTable_Table.Tag = mstrBOXED_TAG Then
                Me.pnlWebTable_Table.Tag = ""
                vimgTemp = My.Resources.WebTable_Table
                ReplacePanelImage(Me.pnlWebTable_Table, vimgTemp)
            End If
        End If

        If venmTargetToIgnore <> DZ_WEBTABLE_EXACTTARGET Then
            If Me.pnlWebTable_ExactTarget.Tag = mstrBOXED_TAG Then
                Me.pnlWebTable_ExactTarget.Tag = ""
                vimgTemp = My.Resources.WebTable_ExactTarget
                ReplacePanelImage(Me.pnlWebTable_ExactTarget, vimgTemp)
            End If
        End If

        If venmTargetToIgnore <> DZ_WEBTABLE_HIGHLIGHTEDTARGET Then
            If Me.pnlWebTable_HighlightedTarget.Tag = mstrBOXED_TAG Then
                Me.pnlWebTable_HighlightedTarget.Tag = ""
                vimgTemp = My.Resources.WebTable_HighlightedTarget
                ReplacePanelImage(Me.pnlWebTable_HighlightedTarget, vimgTemp)
            End If
        End If

        If venmTargetToIgnore <> DZ_IMAGES_OPENIMAGE Then
            If Me.pnlImages_OpenImage.Tag = mstrBOXED_TAG Then
                Me.pnlImages_OpenImage.Tag = ""
                vimgTemp = My.Resources.Images_OpenImage
                ReplacePanelImage(Me.pnlImages_OpenImage, vimgTemp)
            End If
        End If

        If venmTargetToIgnore <> DZ_IMAGES_IMAGEFILE Then
            If Me.pnlimages_ImageFile.Tag = mstrBOXED_TAG Then
                Me.pnlimages_ImageFile.Tag = ""
                vimgTemp = My.Resources.Images_ImageFile
                ReplacePanelImage(Me.pnlimages_ImageFile, vimgTemp)
            End If
        End If

        On Error Resume Next

        Exit Sub

Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Hides the form and marks the mode as unset, so ShowDropZone returns early until
    ''' SetDisplayMode runs again; the boxed panel and mvenmLastBoxedTarget are left as they were.
    ''' </summary>
    Public Sub HideDropZone()

        On Error GoTo Error_Handler

        mvenmDisplayMode = DZ_UNINITIALIZED
        Me.Hide()

        On Error Resume Next

        Exit Sub

Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Returns True when hwnd is the form itself or any one of its 21 panels, including borders and
    ''' dividers, so callers can tell whether a window belongs to this menu. Panels hidden by the
    ''' current mode still match.
    ''' </summary>
    Public Function IsDropZoneHwnd(ByVal hwnd As Integer) As Boolean

        Dim blnResult As Boolean = False

        On Error GoTo Error_Handler

        ' Under Option Strict Off, the Integer hwnd is compared with each IntPtr Handle through
        ' implicit conversion; reading Handle also creates a control's window if it does not exist
        ' yet.
        Select Case hwnd

            Case Me.Handle, Me.pnlMenuTopBorder.Handle, Me.pnlExcel_Cells_ExactCell.Handle, Me.pnlExcel_Cells_CurrentCell.Handle, Me.pnlExcel_Cells_CellRange.Handle, Me.pnlExcel_Cells_CellRangeDivider.Handle, Me.pnlExcel_Cells_NamedRange.Handle, Me.pnlExcel_Columns_ExactColumn.Handle, Me.pnlExcel_Columns_CurrentColumn.Handle, Me.pnlExcel_Columns_ColumnRange.Handle, Me.pnlExcel_Rows_ExactRow.Handle, Me.pnlExcel_Rows_CurrentRow.Handle, Me.pnlExcel_Rows_RowRange.Handle, Me.pnlHllapi_ExactPosition.Handle, Me.pnlHllapi_CursorPosition.Handle, Me.pnlWebTable_Table.Handle, Me.pnlWebTable_TableDivider.Handle, Me.pnlWebTable_ExactTarget.Handle, Me.pnlWebTable_HighlightedTarget.Handle, Me.pnlMenuBottomBorder.Handle, Me.pnlimages_ImageFile.Handle, Me.pnlImages_OpenImage.Handle
                blnResult = True

        End Select

        On Error Resume Next
        ' blnResult starts False and only the Case list sets it, so any window not in the list
        ' gives False.
        IsDropZoneHwnd = blnResult

        Exit Function

Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Function

    ''' <summary>
    ''' Refresh invalidates the form and its child panels and repaints them at once, instead of
    ''' waiting for later paint messages.
    ''' </summary>
    Public Sub RepaintDropZone()

        On Error GoTo Error_Handler

        Me.Refresh()

        On Error Resume Next

        Exit Sub

Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub


    ''' <summary>
    ''' Shows only the panels of one group, picks the border images for the mode, moves the bottom
    ''' border under that group, resizes the form to fit, then clears any box. A call with the mode
    ''' already in force changes nothing, the boxed panel included.
    ''' </summary>
    Public Sub SetDisplayMode(ByVal venmDisplayMode As GalvoTra.genmDropZoneSubMenuMode)

        ' sets the visibility of the menu item groups based on display mode

        Dim blnVisible As Boolean
        Dim intHeight As Integer
        Dim intWidth As Integer

        On Error GoTo Error_Handler

        ' This early return is why repeated calls keep a boxed panel; HideDropZone's reset to
        ' DZ_UNINITIALIZED is what forces the next call to lay the form out again.
        If mvenmDisplayMode = venmDisplayMode Then
            Exit Sub
        Else
            mvenmDisplayMode = venmDisplayMode
        End If

        ' The web table mode uses the wide border image. Size is copied from the new image because
        ' assigning BackgroundImage alone does not resize a panel.
        With Me.pnlMenuTopBorder
            Select Case venmDisplayMode
                Case DZ_WEBTABLE
                    .BackgroundImage = My.Resources.Menu_TopBottomBorder_Wide
                Case Else
                    .BackgroundImage = My.Resources.Menu_TopBottomBorder
            End Select
            .Size = .BackgroundImage.Size
        End With

        ' Every group repeats this pattern: blnVisible is True only for the matching mode, and
        ' Visible is assigned only when it differs, so panels already in the right state are not
        ' touched.
        Select Case venmDisplayMode
            Case DZ_EXCEL_CELLS
                blnVisible = True
            Case Else
                blnVisible = False
        End Select

        If Me.pnlExcel_Cells_ExactCell.Visible <> blnVisible Then Me.pnlExcel_Cells_ExactCell.Visible = blnVisible
        If Me.pnlExcel_Cells_CurrentCell.Visible <> blnVisible Then Me.pnlExcel_Cells_CurrentCell.Visible = blnVisible
        If Me.pnlExcel_Cells_CellRange.Visible <> blnVisible Then Me.pnlExcel_Cells_CellRange.Visible = blnVisible
        If Me.pnlExcel_Cells_CellRangeDivider.Visible <> blnVisible Then Me.pnlExcel_Cells_CellRangeDivider.Visible = blnVisible
        If Me.pnlExcel_Cells_NamedRange.Visible <> blnVisible Then Me.pnlExcel_Cells_NamedRange.Visible = blnVisible

        Select Case venmDisplayMode
            Case DZ_EXCEL_COLUMNS
                blnVisible = True
            Case Else
                blnVisible = False
        End Select

        If Me.pnlExcel_Columns_ExactColumn.Visible <> blnVisible Then Me.pnlExcel_Columns_ExactColumn.Visible = blnVisible
        If Me.pnlExcel_Columns_CurrentColumn.Visible <> blnVisible Then Me.pnlExcel_Columns_CurrentColumn.Visible = blnVisible
        If Me.pnlExcel_Columns_ColumnRange.Visible <> blnVisible Then Me.pnlExcel_Columns_ColumnRange.Visible = blnVisible

        Select Case venmDisplayMode
            Case DZ_EXCEL_ROWS
                blnVisible = True
            Case Else
                blnVisible = False
        End Select

        If Me.pnlExcel_Rows_ExactRow.Visible <> blnVisible Then Me.pnlExcel_Rows_ExactRow.Visible = blnVisible
        If Me.pnlExcel_Rows_CurrentRow.Visible <> blnVisible Then Me.pnlExcel_Rows_CurrentRow.Visible = blnVisible
        If Me.pnlExcel_Rows_RowRange.Visible <> blnVisible Then Me.pnlExcel_Rows_RowRange.Visible = blnVisible

        Select Case venmDisplayMode
            Case DZ_HLLAPI
                blnVisible = True
            Case Else
                blnVisible = False
        End Select

        If Me.pnlHllapi_ExactPosition.Visible <> blnVisible Then Me.pnlHllapi_ExactPosition.Visible = blnVisible
        If Me.pnlHllapi_CursorPosition.Visible <> blnVisible Then Me.pnlHllapi_CursorPosition.Visible = blnVisible

        Select Case venmDisplayMode
            Case DZ_WEBTABLE
                blnVisible = True
            Case Else
                blnVisible = False
        End Select

        If Me.pnlWebTable_Table.Visible <> blnVisible Then Me.pnlWebTable_Table.Visible = blnVisible
        If Me.pnlWebTable_TableDivider.Visible <> blnVisible Then Me.pnlWebTable_TableDivider.Visible = blnVisible
        If Me.pnlWebTable_ExactTarget.Visible <> blnVisible Then Me.pnlWebTable_ExactTarget.Visible = blnVisible
        If Me.pnlWebTable_HighlightedTarget.Visible <> blnVisible Then Me.pnlWebTable_HighlightedTarget.Visible = blnVisible

        Select Case venmDisplayMode
            Case DZ_IMAGES
                blnVisible = True
            Case Else
                blnVisible = False
        End Select

        If Me.pnlImages_OpenImage.Visible <> blnVisible Then Me.pnlImages_OpenImage.Visible = blnVisible
        If Me.pnlimages_ImageFile.Visible <> blnVisible Then Me.pnlimages_ImageFile.Visible = blnVisible

        ' The bottom border goes directly under the last panel of the shown group. Example:
        ' RowRange at Top 55 with Height 24 puts the border at Top 79. A mode with no case here
        ' leaves the border where it was.
        With Me.pnlMenuBottomBorder
            Select Case venmDisplayMode
                Case DZ_EXCEL_CELLS
                    .Location = New Point(Me.pnlExcel_Cells_NamedRange.Left, Me.pnlExcel_Cells_NamedRange.Top + Me.pnlExcel_Cells_NamedRange.Height)
                Case DZ_EXCEL_COLUMNS
                    .Location = New Point(Me.pnlExcel_Columns_ColumnRange.Left, Me.pnlExcel_Columns_ColumnRange.Top + Me.pnlExcel_Columns_ColumnRange.Height)
                Case DZ_EXCEL_ROWS
                    .Location = New Point(Me.pnlExcel_Rows_RowRange.Left, Me.pnlExcel_Rows_RowRange.Top + Me.pnlExcel_Rows_RowRange.Height)
                Case DZ_HLLAPI
                    .Location = New Point(Me.pnlHllapi_CursorPosition.Left, Me.pnlHllapi_CursorPosition.Top + Me.pnlHllapi_CursorPosition.Height)
                Case DZ_WEBTABLE
                    .Location = New Point(Me.pnlWebTable_HighlightedTarget.Left, Me.pnlWebTable_HighlightedTarget.Top + Me.pnlWebTable_HighlightedTarget.Height)
                Case DZ_IMAGES
                    .Location = New Point(Me.pnlimages_ImageFile.Left, Me.pnlimages_ImageFile.Top + Me.pnlimages_ImageFile.Height)
            End Select

            ' The same image choice as the top border, so both borders have the same width in
            ' every mode.
            Select Case venmDisplayMode
                Case DZ_WEBTABLE
                    .BackgroundImage = My.Resources.Menu_TopBottomBorder_Wide
                Case Else
                    .BackgroundImage = My.Resources.Menu_TopBottomBorder
            End Select
            .Size = .BackgroundImage.Size
        End With

        ' Width mirrors the panel's left offset on the right side: Left 1 and Width 180 give 1 * 2
        ' + 180 = 182, a one-pixel margin on each side. HLLAPI measures its exact-position panel;
        ' the other modes measure their group's last panel. For a mode with no case, intWidth
        ' stays 0.
        Select Case venmDisplayMode
            Case DZ_EXCEL_CELLS
                intWidth = Me.pnlExcel_Cells_NamedRange.Left * 2 + Me.pnlExcel_Cells_NamedRange.Width
            Case DZ_EXCEL_COLUMNS
                intWidth = Me.pnlExcel_Columns_ColumnRange.Left * 2 + Me.pnlExcel_Columns_ColumnRange.Width
            Case DZ_EXCEL_ROWS
                intWidth = Me.pnlExcel_Rows_RowRange.Left * 2 + Me.pnlExcel_Rows_RowRange.Width
            Case DZ_HLLAPI
                intWidth = Me.pnlHllapi_ExactPosition.Left * 2 + Me.pnlHllapi_ExactPosition.Width
            Case DZ_WEBTABLE
                intWidth = Me.pnlWebTable_HighlightedTarget.Left * 2 + Me.pnlWebTable_HighlightedTarget.Width
            Case DZ_IMAGES
                intWidth = Me.pnlimages_ImageFile.Left * 2 + Me.pnlimages_ImageFile.Width
        End Select

        ' Height ends one pixel below the bottom border. Example: a bottom border at Top 79 with
        ' Height 6 gives 79 + 6 + 1 = 86.
        intHeight = Me.pnlMenuBottomBorder.Top + Me.pnlMenuBottomBorder.Height + 1

        If Me.Width <> intWidth Then Me.Width = intWidth
        If Me.Height <> intHeight Then Me.Height = intHeight

        ' A new layout starts with no panel boxed. The call uses the default argument and is
        ' skipped entirely if DZ_ANY is already recorded.
        ClearBoxedTargets()

        On Error Resume Next

        Exit Sub

Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Boxes venmTarget without raising DropZoneTargetSelected, so a preset value does not run the
    ''' event's handlers. Without a forced refresh, nothing happens if that target is already the
    ''' last boxed one.
    ''' </summary>
    Public Sub SetInitialSelection(ByVal venmTarget As GalvoTra.genmDropZoneTarget)
        On Error GoTo Error_Handler

        BoxInTarget(venmTarget, False, True)

        On Error Resume Next

        Exit Sub

Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Moves the menu to (intLeft, intTop), keeps its bottom inside the screen's working area,
    ''' records the interaction mode, and shows it on top. SetDisplayMode must run first: while the
    ''' mode is unset, this returns without showing and leaves mblnTargetingMode unchanged.
    ''' </summary>
    Public Sub ShowDropZone(ByVal intLeft As Integer, ByVal intTop As Integer, Optional ByVal blnTargetingMode As Boolean = True)

        Dim intBottomOfWorkArea As Integer

        On Error GoTo Error_Handler

        If mvenmDisplayMode = DZ_UNINITIALIZED Then
            Exit Sub
        End If

        mblnTargetingMode = blnTargetingMode

        ' This is the highest Top that keeps the whole form on the working area. Example: a
        ' working area with Top 0 and Height 1040, and a form 86 high, give 954; a request for Top
        ' 1000 becomes 954, while Top 500 is kept. Only the vertical position is limited, and
        ' intLeft is used as given.
        intBottomOfWorkArea = My.Computer.Screen.WorkingArea.Top + My.Computer.Screen.WorkingArea.Height - Me.Height

        ' A form taller than the working area would make the limit negative; the floor of 0 then
        ' pins its top to screen coordinate 0.
        If intBottomOfWorkArea < 0 Then intBottomOfWorkArea = 0

        If intTop > intBottomOfWorkArea Then intTop = intBottomOfWorkArea
        Me.Location = New Point(intLeft, intTop)

        ' TopMost keeps the menu above other windows; TopMost and Visible are assigned only when
        ' they change.
        If Me.TopMost = False Then Me.TopMost = True
        If Me.Visible = False Then Me.Visible = True

        Me.Show()

        ' Repaints at once so the newly shown group draws without delay.
        RepaintDropZone()

        On Error Resume Next

        Exit Sub

Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Sets a panel's background image and disposes the image it replaces.
    ''' </summary>
    Private Sub ReplacePanelImage(pnlTarget As Control, objImage As Image)

        ' The old image is taken before the assignment so it can be disposed once the panel no
        ' longer uses it. It is skipped when it is the same object as the new one, because
        ' disposing the image now on the panel would break its painting.
        Dim objOldImage As Image = pnlTarget.BackgroundImage

        pnlTarget.BackgroundImage = objImage
        If objOldImage IsNot Nothing AndAlso objOldImage IsNot objImage Then objOldImage.Dispose()

    End Sub

    ''' <summary>
    ''' Boxes one target: it unboxes every other panel, swaps the target's panel to its _Selected
    ''' image and marks its Tag, records the target and, unless blnSuppressEvents, raises
    ''' DropZoneTargetSelected. Without blnForceRefresh, a target that is already the last boxed one
    ''' returns early, so entering a panel that is still boxed raises nothing.
    ''' </summary>
    Private Sub BoxInTarget(ByVal venmTarget As GalvoTra.genmDropZoneTarget, Optional ByVal blnForceRefresh As Boolean = False, Optional ByVal blnSuppressEvents As Boolean = False)

        Dim vimgTemp As Image

        On Error GoTo Error_Handler

        ' Example: the pointer enters ExactCell, which is boxed and raises the event, then leaves
        ' and comes back without touching another panel or border; the stored target matches, so
        ' nothing happens. HandleItemClick forces the refresh, so a click always raises the event.
        If blnForceRefresh = False Then
            If mvenmLastBoxedTarget = venmTarget Then
                Exit Sub
            End If
        End If

        'first change whatever target boxes are boxed in and are not needed for the current target
        ClearBoxedTargets(venmTarget)

        ' Each case boxes its panel only if its Tag is not already BOXED, so a forced refresh on a
        ' boxed panel keeps its image object. DZ_ANY has no case of its own, so passing it leaves
        ' every panel unboxed.
        Select Case venmTarget

            Case DZ_EXCEL_CELLS_EXACTCELL
                ' Tag is an Object; with Option Strict Off this comparison is late bound, and a
                ' Tag that is empty or Nothing counts as not boxed.
                If Me.pnlExcel_Cells_ExactCell.Tag <> mstrBOXED_TAG Then
                    Me.pnlExcel_Cells_ExactCell.Tag = mstrBOXED_TAG
                    vimgTemp = My.Resources.Excel_Cells_ExactCell_Selected
                    ReplacePanelImage(Me.pnlExcel_Cells_ExactCell, vimgTemp)
                End If

            Case DZ_EXCEL_CELLS_CURRENTCELL
                If Me.pnlExcel_Cells_CurrentCell.Tag <> mstrBOXED_TAG Then
                    Me.pnlExcel_Cells_CurrentCell.Tag = mstrBOXED_TAG
                    vimgTemp = My.Resources.Excel_Cells_CurrentCell_Selected
                    ReplacePanelImage(Me.pnlExcel_Cells_CurrentCell, vimgTemp)
                End If

            Case DZ_EXCEL_CELLS_CELLRANGE
                If Me.pnlExcel_Cells_CellRange.Tag <> mstrBOXED_TAG Then
                    Me.pnlExcel_Cells_CellRange.Tag = mstrBOXED_TAG
                    vimgTemp = My.Resources.Excel_Cells_CellRange_Selected
                    ReplacePanelImage(Me.pnlExcel_Cells_CellRange, vimgTemp)
                End If

            Case DZ_EXCEL_CELLS_NAMEDRANGE
                If Me.pnlExcel_Cells_NamedRange.Tag <> mstrBOXED_TAG Then
                    Me.pnlExcel_Cells_NamedRange.Tag = mstrBOXED_TAG
                    vimgTemp = My.Resources.Excel_NamedRange_Selected
                    ReplacePanelImage(Me.pnlExcel_Cells_NamedRange, vimgTemp)
                End If

            Case DZ_EXCEL_COLUMNS_EXACTCOLUMN
                If Me.pnlExcel_Columns_ExactColumn.Tag <> mstrBOXED_TAG Then
                    Me.pnlExcel_Columns_ExactColumn.Tag = mstrBOXED_TAG
                    vimgTemp = My.Resources.Excel_Columns_ExactColumn_Selected
                    ReplacePanelImage(Me.pnlExcel_Columns_ExactColumn, vimgTemp)
                End If

            Case DZ_EXCEL_COLUMNS_CURRENTCOLUMN
                If Me.pnlExcel_Columns_CurrentColumn.Tag <> mstrBOXED_TAG Then
                    Me.pnlExcel_Columns_CurrentColumn.Tag = mstrBOXED_TAG
                    vimgTemp = My.Resources.Excel_Columns_CurrentColumn_Selected
                    ReplacePanelImage(Me.pnlExcel_Columns_CurrentColumn, vimgTemp)
                End If

            Case DZ_EXCEL_COLUMNS_COLUMNRANGE
                If Me.pnlExcel_Columns_ColumnRange.Tag <> mstrBOXED_TAG Then
                    Me.pnlExcel_Columns_ColumnRange.Tag = mstrBOXED_TAG
                    vimgTemp = My.Resources.Excel_Columns_ColumnRange_Selected
                    ReplacePanelImage(Me.pnlExcel_Columns_ColumnRange, vimgTemp)
                End If

            Case DZ_EXCEL_ROWS_EXACTROW
                If Me.pnlExcel_Rows_ExactRow.Tag <> mstrBOXED_TAG Then
                    Me.pnlExcel_Rows_ExactRow.Tag = mstrBOXED_TAG
                    vimgTemp = My.Resources.Excel_Rows_ExactRow_Selected
                    ReplacePanelImage(Me.pnlExcel_Rows_ExactRow, vimgTemp)
                End If

            Case DZ_EXCEL_ROWS_CURRENTROW
                If Me.pnlExcel_Rows_CurrentRow.Tag <> mstrBOXED_TAG Then
                    Me.pnlExcel_Rows_CurrentRow.Tag = mstrBOXED_TAG
                    vimgTemp = My.Resources.Excel_Rows_CurrentRow_Selected
                    ReplacePanelImage(Me.pnlExcel_Rows_CurrentRow, vimgTemp)
                End If

            Case DZ_EXCEL_ROWS_ROWRANGE
                If Me.pnlExcel_Rows_RowRange.Tag <> mstrBOXED_TAG Then
                    Me.pnlExcel_Rows_RowRange.Tag = mstrBOXED_TAG
                    vimgTemp = My.Resources.Excel_Rows_RowRange_Selected
                    ReplacePanelImage(Me.pnlExcel_Rows_RowRange, vimgTemp)
                End If

            Case DZ_HLLAPI_EXACTPOSITION
                If Me.pnlHllapi_ExactPosition.Tag <> mstrBOXED_TAG Then
                    Me.pnlHllapi_ExactPosition.Tag = mstrBOXED_TAG
                    vimgTemp = My.Resources.Hllapi_ExactPosition_Selected
                    ReplacePanelImage(Me.pnlHllapi_ExactPosition, vimgTemp)
                End If

            Case DZ_HLLAPI_CURSORPOSITION
                If Me.pnlHllapi_CursorPosition.Tag <> mstrBOXED_TAG Then
                    Me.pnlHllapi_CursorPosition.Tag = mstrBOXED_TAG
                    vimgTemp = My.Resources.Hllapi_CursorPosition_Selected
                    ReplacePanelImage(Me.pnlHllapi_CursorPosition, vimgTemp)
                End If

            Case DZ_WEBTABLE_ALLROWSINTABLE
                If Me.pnlWebTable_Table.Tag <> mstrBOXED_TAG Then
                    Me.pnlWebTable_Table.Tag = mstrBOXED_TAG
                    vimgTemp = My.Resources.WebTable_Table_Selected
                    ReplacePanelImage(Me.pnlWebTable_Table, vimgTemp)
                End If

            Case DZ_WEBTABLE_EXACTTARGET
                If Me.pnlWebTable_ExactTarget.Tag <> mstrBOXED_TAG Then
                    Me.pnlWebTable_ExactTarget.Tag = mstrBOXED_TAG
                    vimgTemp = My.Resources.WebTable_ExactTarget_Selected
                    ReplacePanelImage(Me.pnlWebTable_ExactTarget, vimgTemp)
                End If

            Case DZ_WEBTABLE_HIGHLIGHTEDTARGET
                If Me.pnlWebTable_HighlightedTarget.Tag <> mstrBOXED_TAG Then
                    Me.pnlWebTable_HighlightedTarget.Tag = mstrBOXED_TAG
                    vimgTemp = My.Resources.WebTable_HighlightedTarget_Selected
                    ReplacePanelImage(Me.pnlWebTable_HighlightedTarget, vimgTemp)
                End If

            Case DZ_IMAGES_OPENIMAGE
                If Me.pnlImages_OpenImage.Tag <> mstrBOXED_TAG Then
                    Me.pnlImages_OpenImage.Tag = mstrBOXED_TAG
                    vimgTemp = My.Resources.Images_OpenImage_Selected
                    ReplacePanelImage(Me.pnlImages_OpenImage, vimgTemp)
                End If

            Case DZ_IMAGES_IMAGEFILE
                If Me.pnlimages_ImageFile.Tag <> mstrBOXED_TAG Then
                    Me.pnlimages_ImageFile.Tag = mstrBOXED_TAG
                    vimgTemp = My.Resources.Images_ImageFile_Selected
                    ReplacePanelImage(Me.pnlimages_ImageFile, vimgTemp)
                End If

        End Select

        ' Recorded even when no case matched, so after BoxInTarget(DZ_ANY) the stored value is
        ' DZ_ANY and the next clear returns early.
        mvenmLastBoxedTarget = venmTarget

        ' The event goes out after the images and the stored target are updated, so a handler that
        ' reads LastBoxedTarget sees the new value.
        If Not blnSuppressEvents Then
            RaiseEvent DropZoneTargetSelected(venmTarget)
        End If

        On Error Resume Next

        Exit Sub

Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

#End Region


#Region "Event handlers"

    ''' <summary>
    ''' Shared by every item's Click handler. Those handlers already return in targeting mode before
    ''' calling it, so in the shown flow the check inside repeats theirs.
    ''' </summary>
    Private Sub HandleItemClick(ByVal venmTarget As GalvoTra.genmDropZoneTarget)

        On Error GoTo Error_Handler

        ' If we were not triggered by click, then the dropzone's tooltip simply became visible on click.
        ' So this item could not have truly been clicked, and instead should simply appear boxed.
        If mblnTargetingMode Then Exit Sub

        ' We DID trigger this change, so the item was indeed clicked.
        mblnItemClicked = True
        BoxInTarget(venmTarget, True, False) ' Show the item as boxed no matter what the prior state was.

        On Error Resume Next

        Exit Sub
Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' The top border is a gap above the items. Entering it in targeting mode clears the box, and
    ''' if something was boxed, DropZoneTargetSelected is raised with DZ_ANY.
    ''' </summary>
    Private Sub pnlMenuTopBorder_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlMenuTopBorder.MouseEnter

        On Error GoTo Error_Handler

        If mblnTargetingMode Then
            BoxInTarget(DZ_ANY) ' Ensure none are boxed if the user enters gap.
        End If

        On Error Resume Next

        Exit Sub

Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Click handlers act only outside targeting mode; in targeting mode a hover has already boxed
    ''' the item, so the click is ignored.
    ''' </summary>
    Private Sub pnlExcel_Cells_ExactCell_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlExcel_Cells_ExactCell.Click

        On Error GoTo Error_Handler

        If mblnTargetingMode Then Exit Sub

        HandleItemClick(DZ_EXCEL_CELLS_EXACTCELL)

        On Error Resume Next

        Exit Sub

Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Hover selection: in targeting mode, entering the panel boxes it and raises the event;
    ''' outside targeting mode, hovering changes nothing.
    ''' </summary>
    Private Sub pnlExcel_Cells_ExactCell_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlExcel_Cells_ExactCell.MouseEnter

        On Error GoTo Error_Handler

        If mblnTargetingMode Then
            BoxInTarget(DZ_EXCEL_CELLS_EXACTCELL)
        End If

        On Error Resume Next

        Exit Sub

Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Same click pattern as ExactCell; only the target constant passed on differs.
    ''' </summary>
    Private Sub pnlExcel_Cells_CurrentCell_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlExcel_Cells_CurrentCell.Click
        On Error GoTo Error_Handler

        If mblnTargetingMode Then Exit Sub

        HandleItemClick(DZ_EXCEL_CELLS_CURRENTCELL)

        On Error Resume Next

        Exit Sub

Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    Private Sub pnlExcel_Cells_CurrentCell_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlExcel_Cells_CurrentCell.MouseEnter

        On Error GoTo Error_Handler

        If mblnTargetingMode Then
            BoxInTarget(DZ_EXCEL_CELLS_CURRENTCELL)
        End If

        On Error Resume Next

        Exit Sub

Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' A click on the range item boxes it with a forced refresh, even if it is already the last
    ''' boxed target.
    ''' </summary>
    Private Sub pnlExcel_Cells_CellRange_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlExcel_Cells_CellRange.Click

        On Error GoTo Error_Handler

        If mblnTargetingMode Then Exit Sub

        HandleItemClick(DZ_EXCEL_CELLS_CELLRANGE)

        On Error Resume Next

        Exit Sub

Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    Private Sub pnlExcel_Cells_CellRange_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlExcel_Cells_CellRange.MouseEnter

        On Error GoTo Error_Handler

        If mblnTargetingMode Then
            BoxInTarget(DZ_EXCEL_CELLS_CELLRANGE)
        End If

        On Error Resume Next

        Exit Sub

Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Dividers are not targets and have no Click handler; in targeting mode, hovering over one
    ''' clears the box just as the borders do.
    ''' </summary>
    Private Sub pnlExcel_Cells_CellRangeDivider_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlExcel_Cells_CellRangeDivider.MouseEnter

        On Error GoTo Error_Handler

        If mblnTargetingMode Then
            BoxInTarget(DZ_ANY)
        End If

        On Error Resume Next

        Exit Sub

Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' The named-range item sits below the divider, and clicking it reports
    ''' DZ_EXCEL_CELLS_NAMEDRANGE.
    ''' </summary>
    Private Sub pnlExcel_Cells_NamedRange_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlExcel_Cells_NamedRange.Click

        On Error GoTo Error_Handler

        If mblnTargetingMode Then Exit Sub

        HandleItemClick(DZ_EXCEL_CELLS_NAMEDRANGE)

        On Error Resume Next

        Exit Sub

Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    Private Sub pnlExcel_Cells_NamedRange_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlExcel_Cells_NamedRange.MouseEnter

        On Error GoTo Error_Handler

        If mblnTargetingMode Then
            BoxInTarget(DZ_EXCEL_CELLS_NAMEDRANGE)
        End If

        On Error Resume Next

        Exit Sub

Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' The columns handlers follow the cells pattern; the target constant is the only difference.
    ''' </summary>
    Private Sub pnlExcel_Columns_ExactColumn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlExcel_Columns_ExactColumn.Click

        On Error GoTo Error_Handler

        If mblnTargetingMode Then Exit Sub

        HandleItemClick(DZ_EXCEL_COLUMNS_EXACTCOLUMN)

        On Error Resume Next

        Exit Sub

Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Because all groups share coordinates, only the visible column panel receives this
    ''' MouseEnter, and the hidden cell or row panel at the same place does not.
    ''' </summary>
    Private Sub pnlExcel_Columns_ExactColumn_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlExcel_Columns_ExactColumn.MouseEnter

        On Error GoTo Error_Handler

        If mblnTargetingMode Then
            BoxInTarget(DZ_EXCEL_COLUMNS_EXACTCOLUMN)
        End If

        On Error Resume Next

        Exit Sub

Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    Private Sub pnlExcel_Columns_CurrentColumn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlExcel_Columns_CurrentColumn.Click

        On Error GoTo Error_Handler

        If mblnTargetingMode Then Exit Sub

        HandleItemClick(DZ_EXCEL_COLUMNS_CURRENTCOLUMN)

        On Error Resume Next

        Exit Sub

Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    Private Sub pnlExcel_Columns_CurrentColumn_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlExcel_Columns_CurrentColumn.MouseEnter

        On Error GoTo Error_Handler

        If mblnTargetingMode Then
            BoxInTarget(DZ_EXCEL_COLUMNS_CURRENTCOLUMN)
        End If

        On Error Resume Next

        Exit Sub

Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    Private Sub pnlExcel_Columns_ColumnRange_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlExcel_Columns_ColumnRange.Click

        On Error GoTo Error_Handler

        If mblnTargetingMode Then Exit Sub

        HandleItemClick(DZ_EXCEL_COLUMNS_COLUMNRANGE)

        On Error Resume Next

        Exit Sub

Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    Private Sub pnlExcel_Columns_ColumnRange_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlExcel_Columns_ColumnRange.MouseEnter

        On Error GoTo Error_Handler

        If mblnTargetingMode Then
            BoxInTarget(DZ_EXCEL_COLUMNS_COLUMNRANGE)
        End If

        On Error Resume Next

        Exit Sub

Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' The rows handlers follow the same click and hover pattern, using the DZ_EXCEL_ROWS_
    ''' constants.
    ''' </summary>
    Private Sub pnlExcel_Rows_ExactRow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlExcel_Rows_ExactRow.Click

        On Error GoTo Error_Handler

        If mblnTargetingMode Then Exit Sub

        HandleItemClick(DZ_EXCEL_ROWS_EXACTROW)

        On Error Resume Next

        Exit Sub

Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    Private Sub pnlExcel_Rows_ExactRow_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlExcel_Rows_ExactRow.MouseEnter

        On Error GoTo Error_Handler

        If mblnTargetingMode Then
            BoxInTarget(DZ_EXCEL_ROWS_EXACTROW)
        End If

        On Error Resume Next

        Exit Sub

Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    Private Sub pnlExcel_Rows_CurrentRow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlExcel_Rows_CurrentRow.Click

        On Error GoTo Error_Handler

        If mblnTargetingMode Then Exit Sub

        HandleItemClick(DZ_EXCEL_ROWS_CURRENTROW)

        On Error Resume Next

        Exit Sub

Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    Private Sub pnlExcel_Rows_CurrentRow_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlExcel_Rows_CurrentRow.MouseEnter

        On Error GoTo Error_Handler

        If mblnTargetingMode Then
            BoxInTarget(DZ_EXCEL_ROWS_CURRENTROW)
        End If

        On Error Resume Next

        Exit Sub

Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    Private Sub pnlExcel_Rows_RowRange_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlExcel_Rows_RowRange.Click

        On Error GoTo Error_Handler

        If mblnTargetingMode Then Exit Sub

        HandleItemClick(DZ_EXCEL_ROWS_ROWRANGE)

        On Error Resume Next

        Exit Sub

Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    Private Sub pnlExcel_Rows_RowRange_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlExcel_Rows_RowRange.MouseEnter

        On Error GoTo Error_Handler

        If mblnTargetingMode Then
            BoxInTarget(DZ_EXCEL_ROWS_ROWRANGE)
        End If

        On Error Resume Next

        Exit Sub

Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' The HLLAPI handlers report DZ_HLLAPI_EXACTPOSITION or DZ_HLLAPI_CURSORPOSITION in the same
    ''' way.
    ''' </summary>
    Private Sub pnlHllapi_ExactPosition_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlHllapi_ExactPosition.Click
        On Error GoTo Error_Handler

        If mblnTargetingMode Then Exit Sub

        HandleItemClick(DZ_HLLAPI_EXACTPOSITION)

        On Error Resume Next

        Exit Sub

Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    Private Sub pnlHllapi_ExactPosition_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlHllapi_ExactPosition.MouseEnter

        On Error GoTo Error_Handler

        If mblnTargetingMode Then
            BoxInTarget(DZ_HLLAPI_EXACTPOSITION)
        End If

        On Error Resume Next

        Exit Sub

Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    Private Sub pnlHllapi_CursorPosition_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlHllapi_CursorPosition.Click

        On Error GoTo Error_Handler

        If mblnTargetingMode Then Exit Sub

        HandleItemClick(DZ_HLLAPI_CURSORPOSITION)

        On Error Resume Next

        Exit Sub

Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    Private Sub pnlHllapi_CursorPosition_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlHllapi_CursorPosition.MouseEnter

        On Error GoTo Error_Handler

        If mblnTargetingMode Then
            BoxInTarget(DZ_HLLAPI_CURSORPOSITION)
        End If

        On Error Resume Next

        Exit Sub

Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' The method name is spelled pnlImages, but the Handles clause binds it to the control
    ''' pnlimages_ImageFile.
    ''' </summary>
    Private Sub pnlImages_ImageFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlimages_ImageFile.Click

        On Error GoTo Error_Handler

        If mblnTargetingMode Then Exit Sub

        HandleItemClick(DZ_IMAGES_IMAGEFILE)

        On Error Resume Next

        Exit Sub

Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    Private Sub pnlImages_ImageFile_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlimages_ImageFile.MouseEnter

        On Error GoTo Error_Handler

        If mblnTargetingMode Then
            BoxInTarget(DZ_IMAGES_IMAGEFILE)
        End If

        On Error Resume Next

        Exit Sub

Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    Private Sub pnlImages_OpenImage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlImages_OpenImage.Click

        On Error GoTo Error_Handler

        If mblnTargetingMode Then Exit Sub

        HandleItemClick(DZ_IMAGES_OPENIMAGE)

        On Error Resume Next

        Exit Sub

Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' The double underscore in this method's name has no effect; the Handles clause is what binds
    ''' it to pnlImages_OpenImage.
    ''' </summary>
    Private Sub pnlImages_OpenImage__MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlImages_OpenImage.MouseEnter

        On Error GoTo Error_Handler

        If mblnTargetingMode Then
            BoxInTarget(DZ_IMAGES_OPENIMAGE)
        End If

        On Error Resume Next

        Exit Sub

Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Clicking the table panel reports DZ_WEBTABLE_ALLROWSINTABLE, matching the case that
    ''' ClearBoxedTargets and BoxInTarget use for this panel.
    ''' </summary>
    Private Sub pnlWebTable_Table_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlWebTable_Table.Click

        On Error GoTo Error_Handler

        If mblnTargetingMode Then Exit Sub

        HandleItemClick(DZ_WEBTABLE_ALLROWSINTABLE)

        On Error Resume Next

        Exit Sub

Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    Private Sub pnlWebTable_Table_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlWebTable_Table.MouseEnter

        On Error GoTo Error_Handler

        If mblnTargetingMode Then
            BoxInTarget(DZ_WEBTABLE_ALLROWSINTABLE)
        End If

        On Error Resume Next

        Exit Sub

Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' The wide divider behaves like the cells divider: in targeting mode, hovering over it clears
    ''' the box and may raise DZ_ANY.
    ''' </summary>
    Private Sub pnlWebTable_TableDivider_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlWebTable_TableDivider.MouseEnter

        On Error GoTo Error_Handler

        If mblnTargetingMode Then
            BoxInTarget(DZ_ANY)
        End If

        On Error Resume Next

        Exit Sub

Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    Private Sub pnlWebTable_ExactTarget_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlWebTable_ExactTarget.Click

        On Error GoTo Error_Handler

        If mblnTargetingMode Then Exit Sub

        HandleItemClick(DZ_WEBTABLE_EXACTTARGET)

        On Error Resume Next

        Exit Sub

Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    Private Sub pnlWebTable_ExactTarget_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlWebTable_ExactTarget.MouseEnter

        On Error GoTo Error_Handler

        If mblnTargetingMode Then
            BoxInTarget(DZ_WEBTABLE_EXACTTARGET)
        End If

        On Error Resume Next

        Exit Sub

Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    Private Sub pnlWebTable_HighlightedTarget_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlWebTable_HighlightedTarget.Click

        On Error GoTo Error_Handler

        If mblnTargetingMode Then Exit Sub

        HandleItemClick(DZ_WEBTABLE_HIGHLIGHTEDTARGET)

        On Error Resume Next

        Exit Sub

Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    Private Sub pnlWebTable_HighlightedTarget_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlWebTable_HighlightedTarget.MouseEnter

        On Error GoTo Error_Handler

        If mblnTargetingMode Then
            BoxInTarget(DZ_WEBTABLE_HIGHLIGHTEDTARGET)
        End If

        On Error Resume Next

        Exit Sub

Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' The bottom border is the gap below the items; entering it in targeting mode clears the box,
    ''' just as the top border does.
    ''' </summary>
    Private Sub pnlMenuBottomBorder_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlMenuBottomBorder.MouseEnter

        On Error GoTo Error_Handler

        If mblnTargetingMode Then
            BoxInTarget(DZ_ANY) ' Ensure none are boxed if the user enters gap.
        End If

        On Error Resume Next

        Exit Sub

Error_Handler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Form position in screen coordinates, after ShowDropZone's clamp to the working area.
    ''' </summary>
    Public ReadOnly Property DropZoneLeft As Integer
        Get
            Return Me.Left
        End Get
    End Property

    Public ReadOnly Property DropZoneTop As Integer
        Get
            Return Me.Top
        End Get
    End Property

    ''' <summary>
    ''' The target recorded by the last BoxInTarget, or DZ_ANY after a clear or a hover over a
    ''' border or divider.
    ''' </summary>
    Public ReadOnly Property LastBoxedTarget As GalvoTra.genmDropZoneTarget
        Get
            Return mvenmLastBoxedTarget
        End Get
    End Property

    ''' <summary>
    ''' True once any item has been selected by a click outside targeting mode.
    ''' </summary>
    Public ReadOnly Property ItemClicked As Boolean
        Get
            Return mblnItemClicked
        End Get
    End Property

#End Region

End Class
