' Runs a borderless floating menu whose stacked image panels offer drop targets for one
' application group at a time: Excel, HLLAPI, Adobe Acrobat or Adobe Reader. The host calls
' SetDisplayMode to choose the group and then ShowDropZone to place the form, which starts
' collapsed to its header strip. Moving the mouse onto the header expands the form to show the
' group's panels. Entering a panel calls BoxInTarget, which swaps in a "selected" image, tags the
' panel and records the target in mvenmLastBoxedTarget. The Cells, Columns and Rows panels also
' open a frmDropZoneSubMenu beside the form, and that submenu's DropZoneTargetSelected event
' writes its own choice back into the same field, which the host reads through LastBoxedTarget.
#Region " Imports "

Imports GalvoTra

#End Region

''' <summary>
''' The ComClass attribute makes the public members of this form callable from COM clients as well
''' as from .NET code.
''' </summary>
<ComClass()>
Public Class frmDropZone

#Region " Variables "

    'Constants 
    Private Const mstrBOXED_TAG As String = "BOXED"

    'Variables
    Private mblnBoxedIn As Boolean

    ''' <summary>
    ''' Current group shown by the form. SetDisplayMode compares against it to skip repeat calls,
    ''' and ShowDropZone refuses to show the form while it is the None mode.
    ''' </summary>
    Private mvenmDisplayMode As genmDropZoneMode

    ''' <summary>
    ''' Target currently highlighted, or BlankSpace when nothing is boxed. BoxInTarget uses it to
    ''' ignore repeated MouseEnter events, ClearBoxedTargets uses it to skip work, and the submenu's
    ''' event overwrites it with a target chosen there.
    ''' </summary>
    Private mvenmLastBoxedTarget As genmDropZoneTarget

    Private mintDropZoneLeft As Integer

    Private mblnLastBoxedTarget As Boolean

    ''' <summary>
    ''' Created once in the constructor and reused. It is declared WithEvents so that
    ''' mobjDropZoneSubMenu_DropZoneTargetSelected receives its selections.
    ''' </summary>
    Private WithEvents mobjDropZoneSubMenu As frmDropZoneSubMenu

#End Region

#Region " Public Properties "

    ''' <summary>
    ''' Returns the live form height. This is only the header height while collapsed, and it grows
    ''' once pnlHeader_MouseEnter expands the form.
    ''' </summary>
    Public ReadOnly Property DropZoneHeight As Integer

        Get
            Return Height
        End Get

    End Property

    Public ReadOnly Property DropZoneWidth As Integer

        Get
            Return Width
        End Get

    End Property

#End Region

#Region " Constructors "


    ''' <summary>
    ''' Builds the layout in code. Each panel takes the size of its background image and sits
    ''' directly under the panel before it, so every Top depends on the panels already placed. Every
    ''' group panel starts hidden until SetDisplayMode picks a group.
    ''' </summary>
    Public Sub New()

        ' Every method here uses the same pattern: an error jumps to ErrorHandler, which logs it
        ' through PrintDebugMessage and resumes at the statement after the one that failed. A
        ' failing step is therefore skipped rather than aborting the whole method.
        On Error GoTo ErrorHandler

        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        mvenmDisplayMode = genmDropZoneMode.genmDropZoneMode_None

        Me.BackColor = Color.DarkGray

        ' The submenu form is only constructed here, not shown. ShowDropZoneSubMenu positions and
        ' shows it on demand.
        mobjDropZoneSubMenu = New frmDropZoneSubMenu

        ' The header sits at the form origin. SetDisplayMode later sizes the whole form to the
        ' header's right and bottom edges, so the header's image fixes the collapsed size.
        With Me.pnlHeader
            .BackgroundImage = My.Resources.Header
            .Size = .BackgroundImage.Size
            .Location = New Point(0, 0)
            .Visible = True
        End With

        With Me.pnlMenuTopBorder
            .BackgroundImage = My.Resources.Menu_TopBottomBorder
            .Size = .BackgroundImage.Size
            ' Menu content is inset one pixel from the left edge and starts at the header's bottom
            ' edge. For example, a 30-pixel-high header at Top 0 puts this border at (1, 30).
            .Location = New Point(1, Me.pnlHeader.Top + Me.pnlHeader.Height)
            .Visible = True
        End With

        ' Excel ----------------------------------------------------------

        With Me.pnlExcel_Excel
            .BackgroundImage = My.Resources.Excel_Excel
            .Size = .BackgroundImage.Size
            ' The Excel group is chained from the top border: each following panel copies the Left
            ' of the panel above it and uses that panel's Top + Height as its own Top.
            .Location = New Point(Me.pnlMenuTopBorder.Left, Me.pnlMenuTopBorder.Top + Me.pnlMenuTopBorder.Height)
            .Visible = False
        End With

        With Me.pnlExcel_ExcelDivider
            .BackgroundImage = My.Resources.Menu_Divider
            .Size = .BackgroundImage.Size
            .Location = New Point(Me.pnlExcel_Excel.Left, Me.pnlExcel_Excel.Top + Me.pnlExcel_Excel.Height)
            .Visible = False
        End With

        With Me.pnlExcel_Workbook
            .BackgroundImage = My.Resources.Excel_Workbook
            .Size = .BackgroundImage.Size
            .Location = New Point(Me.pnlExcel_ExcelDivider.Left, Me.pnlExcel_ExcelDivider.Top + Me.pnlExcel_ExcelDivider.Height)
            .Visible = False
        End With

        With Me.pnlExcel_Sheets
            .BackgroundImage = My.Resources.Excel_Sheets
            .Size = .BackgroundImage.Size
            .Location = New Point(Me.pnlExcel_Workbook.Left, Me.pnlExcel_Workbook.Top + Me.pnlExcel_Workbook.Height)
            .Visible = False
        End With

        With Me.pnlExcel_SheetsDivider
            .BackgroundImage = My.Resources.Menu_Divider
            .Size = .BackgroundImage.Size
            .Location = New Point(Me.pnlExcel_Sheets.Left, Me.pnlExcel_Sheets.Top + Me.pnlExcel_Sheets.Height)
            .Visible = False
        End With

        With Me.pnlExcel_Cells
            .BackgroundImage = My.Resources.Excel_Cells
            .Size = .BackgroundImage.Size
            .Location = New Point(Me.pnlExcel_SheetsDivider.Left, Me.pnlExcel_SheetsDivider.Top + Me.pnlExcel_SheetsDivider.Height)
            .Visible = False
        End With

        With Me.pnlExcel_Columns
            .BackgroundImage = My.Resources.Excel_Columns
            .Size = .BackgroundImage.Size
            .Location = New Point(Me.pnlExcel_Cells.Left, Me.pnlExcel_Cells.Top + Me.pnlExcel_Cells.Height)
            .Visible = False
        End With

        With Me.pnlExcel_Rows
            .BackgroundImage = My.Resources.Excel_Rows
            .Size = .BackgroundImage.Size
            .Location = New Point(Me.pnlExcel_Columns.Left, Me.pnlExcel_Columns.Top + Me.pnlExcel_Columns.Height)
            .Visible = False
        End With

        ' HLLAPI ---------------------------------------------------------

        With Me.pnlHllapi_Screen
            .BackgroundImage = My.Resources.Hllapi_Screen
            .Size = .BackgroundImage.Size
            ' The HLLAPI group starts at the same point as the Excel group, so the two stacks
            ' overlap. Only one group is ever made visible, so they never show together.
            .Location = New Point(Me.pnlMenuTopBorder.Left, Me.pnlMenuTopBorder.Top + Me.pnlMenuTopBorder.Height)
            .Visible = False
        End With

        With Me.pnlHllapi_ScreenDivider
            .BackgroundImage = My.Resources.Menu_Divider
            .Size = .BackgroundImage.Size
            .Location = New Point(Me.pnlHllapi_Screen.Left, Me.pnlHllapi_Screen.Top + Me.pnlHllapi_Screen.Height)
            .Visible = False
        End With

        With Me.pnlHllapi_ExactPosition
            .BackgroundImage = My.Resources.Hllapi_ExactPosition
            .Size = .BackgroundImage.Size
            .Location = New Point(Me.pnlHllapi_ScreenDivider.Left, Me.pnlHllapi_ScreenDivider.Top + Me.pnlHllapi_ScreenDivider.Height)
            .Visible = False
        End With

        With Me.pnlHllapi_CursorPosition
            .BackgroundImage = My.Resources.Hllapi_CursorPosition
            .Size = .BackgroundImage.Size
            .Location = New Point(Me.pnlHllapi_ExactPosition.Left, Me.pnlHllapi_ExactPosition.Top + Me.pnlHllapi_ExactPosition.Height)
            .Visible = False
        End With

        ' Adobe Acrobat --------------------------------------------------

        With Me.pnlPDF_AdobeAcrobat
            .BackgroundImage = My.Resources.PDF_AdobeAcrobat
            .Size = .BackgroundImage.Size
            ' Acrobat and Reader share one position because they are alternatives, and
            ' SetDisplayMode shows at most one of them.
            .Location = New Point(Me.pnlMenuTopBorder.Left, Me.pnlMenuTopBorder.Top + Me.pnlMenuTopBorder.Height)
            .Visible = False
        End With

        With Me.pnlPDF_AdobeReader
            .BackgroundImage = My.Resources.PDF_AdobeReader
            .Size = .BackgroundImage.Size
            .Location = New Point(Me.pnlMenuTopBorder.Left, Me.pnlMenuTopBorder.Top + Me.pnlMenuTopBorder.Height)
            .Visible = False
        End With

        With Me.pnlPDF_AdobeDivider
            .BackgroundImage = My.Resources.Menu_Divider
            .Size = .BackgroundImage.Size
            ' The divider and the document panel are placed below the Acrobat panel's bounds. Both
            ' PDF modes use these two panels.
            .Location = New Point(Me.pnlPDF_AdobeAcrobat.Left, Me.pnlPDF_AdobeAcrobat.Top + Me.pnlPDF_AdobeAcrobat.Height)
            .Visible = False
        End With

        With Me.pnlPDF_PDFDocument
            .BackgroundImage = My.Resources.PDF_PDFDocument
            .Size = .BackgroundImage.Size
            .Location = New Point(Me.pnlPDF_AdobeDivider.Left, Me.pnlPDF_AdobeDivider.Top + Me.pnlPDF_AdobeDivider.Height)
            .Visible = False
        End With

        ' No location is set here. SetDisplayMode moves this border under the last panel of
        ' whichever group it shows.
        With Me.pnlMenuBottomBorder
            .BackgroundImage = My.Resources.Menu_TopBottomBorder
            .Size = .BackgroundImage.Size
            .Visible = True
        End With

        ' Switching to Resume Next before Exit Sub stops errors raised while leaving the method
        ' from re-entering ErrorHandler.
        On Error Resume Next

        Exit Sub
ErrorHandler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub

#End Region

#Region " Private Functions "

    ''' <summary>
    ''' Sets a panel's background image and disposes the image it replaces.
    ''' </summary>
    Private Sub ReplacePanelImage(pnlTarget As Control, objImage As Image)

        ' The old image is captured before the assignment so that it can still be disposed after
        ' the panel stops referencing it.
        Dim objOldImage As Image = pnlTarget.BackgroundImage

        pnlTarget.BackgroundImage = objImage
        ' The identity check keeps the method from disposing the image it has just assigned when
        ' the same object is passed in again.
        If objOldImage IsNot Nothing AndAlso objOldImage IsNot objImage Then objOldImage.Dispose()

    End Sub

    ''' <summary>
    ''' Highlights one target and un-highlights all others. Mouse-enter handlers call this without
    ''' blnForceRefresh, so re-entering the already boxed panel does nothing. Passing BlankSpace
    ''' matches no Case below, so it only clears the highlight and records BlankSpace.
    ''' </summary>
    Private Sub BoxInTarget(venmTarget As genmDropZoneTarget, Optional blnForceRefresh As Boolean = False)

        Dim objImage As Image

        On Error GoTo ErrorHandler

        If Not blnForceRefresh Then
            ' The early exit jumps past the final assignment, so mvenmLastBoxedTarget stays
            ' unchanged for a repeat call.
            If mvenmLastBoxedTarget = venmTarget Then GoTo ExitSub
        End If

        ' Clearing runs first and spares venmTarget. A panel that is already boxed therefore keeps
        ' its selected image instead of being reset and then reloaded, and the submenu stays open
        ' when moving among Cells, Columns and Rows.
        ClearBoxedTargets(venmTarget)

        Select Case venmTarget
            Case genmDropZoneTarget.genmDropZoneTarget_Excel_Excel
                ' The Tag marker records whether a panel currently shows its selected image. The
                ' image is replaced only when the state actually changes, which avoids loading and
                ' disposing images on every call.
                If pnlExcel_Excel.Tag <> mstrBOXED_TAG Then
                    pnlExcel_Excel.Tag = mstrBOXED_TAG
                    objImage = My.Resources.Excel_Excel_Selected
                    ReplacePanelImage(pnlExcel_Excel, objImage)
                End If
            Case genmDropZoneTarget.genmDropZoneTarget_Excel_Workbook
                If pnlExcel_Workbook.Tag <> mstrBOXED_TAG Then
                    pnlExcel_Workbook.Tag = mstrBOXED_TAG
                    objImage = My.Resources.Excel_Workbook_Selected
                    ReplacePanelImage(pnlExcel_Workbook, objImage)
                End If
            Case genmDropZoneTarget.genmDropZoneTarget_Excel_Sheets
                If pnlExcel_Sheets.Tag <> mstrBOXED_TAG Then
                    pnlExcel_Sheets.Tag = mstrBOXED_TAG
                    objImage = My.Resources.Excel_Sheets_Selected
                    ReplacePanelImage(pnlExcel_Sheets, objImage)
                End If
            Case genmDropZoneTarget.genmDropZoneTarget_Excel_Cells
                If pnlExcel_Cells.Tag <> mstrBOXED_TAG Then
                    pnlExcel_Cells.Tag = mstrBOXED_TAG
                    objImage = My.Resources.Excel_Cells_Selected
                    ReplacePanelImage(pnlExcel_Cells, objImage)
                End If
                ' The submenu is shown outside the Tag check on purpose. It is re-shown and
                ' repositioned even when Cells was already boxed, for example after the submenu
                ' reported its own target and the mouse came back to Cells.
                ShowDropZoneSubMenu(genmDropZoneSubMenuMode.genmDropZoneSubMenuMode_Cells)
            Case genmDropZoneTarget.genmDropZoneTarget_Excel_Columns
                If pnlExcel_Columns.Tag <> mstrBOXED_TAG Then
                    pnlExcel_Columns.Tag = mstrBOXED_TAG
                    objImage = My.Resources.Excel_Columns_Selected
                    ReplacePanelImage(pnlExcel_Columns, objImage)
                End If
                ShowDropZoneSubMenu(genmDropZoneSubMenuMode.genmDropZoneSubMenuMode_Columns)
            Case genmDropZoneTarget.genmDropZoneTarget_Excel_Rows
                If pnlExcel_Rows.Tag <> mstrBOXED_TAG Then
                    pnlExcel_Rows.Tag = mstrBOXED_TAG
                    objImage = My.Resources.Excel_Rows_Selected
                    ReplacePanelImage(pnlExcel_Rows, objImage)
                End If
                ShowDropZoneSubMenu(genmDropZoneSubMenuMode.genmDropZoneSubMenuMode_Rows)
            Case genmDropZoneTarget.genmDropZoneTarget_Hllapi_Screen
                If pnlHllapi_Screen.Tag <> mstrBOXED_TAG Then
                    pnlHllapi_Screen.Tag = mstrBOXED_TAG
                    objImage = My.Resources.Hllapi_Screen_Selected
                    ReplacePanelImage(pnlHllapi_Screen, objImage)
                End If
            Case genmDropZoneTarget.genmDropZoneTarget_Hllapi_ExactPosition
                If pnlHllapi_ExactPosition.Tag <> mstrBOXED_TAG Then
                    pnlHllapi_ExactPosition.Tag = mstrBOXED_TAG
                    objImage = My.Resources.Hllapi_ExactPosition_Selected
                    ReplacePanelImage(pnlHllapi_ExactPosition, objImage)
                End If
            Case genmDropZoneTarget.genmDropZoneTarget_Hllapi_CursorPosition
                If pnlHllapi_CursorPosition.Tag <> mstrBOXED_TAG Then
                    pnlHllapi_CursorPosition.Tag = mstrBOXED_TAG
                    objImage = My.Resources.Hllapi_CursorPosition_Selected
                    ReplacePanelImage(pnlHllapi_CursorPosition, objImage)
                End If
            Case genmDropZoneTarget.genmDropZoneTarget_PDF_AdobeAcrobat
                If pnlPDF_AdobeAcrobat.Tag <> mstrBOXED_TAG Then
                    pnlPDF_AdobeAcrobat.Tag = mstrBOXED_TAG
                    objImage = My.Resources.PDF_AdobeAcrobat_Selected
                    ReplacePanelImage(pnlPDF_AdobeAcrobat, objImage)
                End If
            Case genmDropZoneTarget.genmDropZoneTarget_PDF_AdobeReader
                If pnlPDF_AdobeReader.Tag <> mstrBOXED_TAG Then
                    pnlPDF_AdobeReader.Tag = mstrBOXED_TAG
                    objImage = My.Resources.PDF_AdobeReader_Selected
                    ReplacePanelImage(pnlPDF_AdobeReader, objImage)
                End If
            Case genmDropZoneTarget.genmDropZoneTarget_PDF_PDFDocument
                If pnlPDF_PDFDocument.Tag <> mstrBOXED_TAG Then
                    pnlPDF_PDFDocument.Tag = mstrBOXED_TAG
                    objImage = My.Resources.PDF_PDFDocument_Selected
                    ReplacePanelImage(pnlPDF_PDFDocument, objImage)
                End If
        End Select

        ' This is recorded only after the highlight is applied. A later call for the same target
        ' then short-circuits at the top of the method.
        mvenmLastBoxedTarget = venmTarget

ExitSub:
        On Error Resume Next
        Exit Sub

ErrorHandler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Resets every boxed panel except venmTargetToIgnore to its normal image. Because it is
    ''' public, the host can also call it with no argument to clear everything and hide the submenu.
    ''' </summary>
    Public Sub ClearBoxedTargets(Optional venmTargetToIgnore As genmDropZoneTarget = genmDropZoneTarget.genmDropZoneTarget_None)

        Dim objImage As Image

        On Error GoTo ErrorHandler

        ' BlankSpace in mvenmLastBoxedTarget means nothing is boxed, so the panel sweep is
        ' skipped. A panel tagged while the field says BlankSpace would not be cleared by this
        ' call.
        If mvenmLastBoxedTarget = genmDropZoneTarget.genmDropZoneTarget_BlankSpace Then Exit Sub

        ' The field is reset before the sweep. BoxInTarget then writes the real target afterwards,
        ' and a plain clear leaves it at BlankSpace.
        mvenmLastBoxedTarget = genmDropZoneTarget.genmDropZoneTarget_BlankSpace

        ' The submenu belongs to Cells, Columns and Rows only. It stays open when one of those is
        ' about to be boxed, because BoxInTarget re-shows it in the new mode. Any other target
        ' hides it.
        If venmTargetToIgnore <> genmDropZoneTarget.genmDropZoneTarget_Excel_Cells And
           venmTargetToIgnore <> genmDropZoneTarget.genmDropZoneTarget_Excel_Columns And
           venmTargetToIgnore <> genmDropZoneTarget.genmDropZoneTarget_Excel_Rows Then
            mobjDropZoneSubMenu.HideDropZone()
        End If

        ' Each block clears a panel only if it is not the ignored target and currently carries the
        ' boxed Tag. For example, with Cells ignored and Columns boxed, only Columns reverts to
        ' its normal image.
        If venmTargetToIgnore <> genmDropZoneTarget.genmDropZoneTarget_Excel_Excel Then
            If pnlExcel_Excel.Tag = mstrBOXED_TAG Then
                pnlExcel_Excel.Tag = ""
                objImage = My.Resources.Excel_Excel
                ReplacePanelImage(pnlExcel_Excel, objImage)
            End If
        End If

        If venmTargetToIgnore <> genmDropZoneTarget.genmDropZoneTarget_Excel_Workbook Then
            If pnlExcel_Workbook.Tag = mstrBOXED_TAG Then
                pnlExcel_Workbook.Tag = ""
                objImage = My.Resources.Excel_Workbook
                ReplacePanelImage(pnlExcel_Workbook, objImage)
            End If
        End If

        If venmTargetToIgnore <> genmDropZoneTarget.genmDropZoneTarget_Excel_Sheets Then
            If pnlExcel_Sheets.Tag = mstrBOXED_TAG Then
                pnlExcel_Sheets.Tag = ""
                objImage = My.Resources.Excel_Sheets
                ReplacePanelImage(pnlExcel_Sheets, objImage)
            End If
        End If

        If venmTargetToIgnore <> genmDropZoneTarget.genmDropZoneTarget_Excel_Cells Then
            If pnlExcel_Cells.Tag = mstrBOXED_TAG Then
                pnlExcel_Cells.Tag = ""
                objImage = My.Resources.Excel_Cells
                ReplacePanelImage(pnlExcel_Cells, objImage)
            End If
        End If

        If venmTargetToIgnore <> genmDropZoneTarget.genmDropZoneTarget_Excel_Columns Then
            If pnlExcel_Columns.Tag = mstrBOXED_TAG Then
                pnlExcel_Columns.Tag = ""
                objImage = My.Resources.Excel_Columns
                ReplacePanelImage(pnlExcel_Columns, objImage)
            End If
        End If

        If venmTargetToIgnore <> genmDropZoneTarget.genmDropZoneTarget_Excel_Rows Then
            If pnlExcel_Rows.Tag = mstrBOXED_TAG Then
                pnlExcel_Rows.Tag = ""
                objImage = My.Resources.Excel_Rows
                ReplacePanelImage(pnlExcel_Rows, objImage)
            End If
        End If

        If venmTargetToIgnore <> genmDropZoneTarget.genmDropZoneTarget_Hllapi_Screen Then
            If pnlHllapi_Screen.Tag = mstrBOXED_TAG Then
                pnlHllapi_Screen.Tag = ""
                objImage = My.Resources.Hllapi_Screen
                ReplacePanelImage(pnlHllapi_Screen, objImage)
            End If
        End If

        If venmTargetToIgnore <> genmDropZoneTarget.genmDropZoneTarget_Hllapi_ExactPosition Then
            If pnlHllapi_ExactPosition.Tag = mstrBOXED_TAG Then
                pnlHllapi_ExactPosition.Tag = ""
                objImage = My.Resources.Hllapi_ExactPosition
                ReplacePanelImage(pnlHllapi_ExactPosition, objImage)
            End If
        End If

        If venmTargetToIgnore <> genmDropZoneTarget.genmDropZoneTarget_Hllapi_CursorPosition Then
            If pnlHllapi_CursorPosition.Tag = mstrBOXED_TAG Then
                pnlHllapi_CursorPosition.Tag = ""
                objImage = My.Resources.Hllapi_CursorPosition
                ReplacePanelImage(pnlHllapi_CursorPosition, objImage)
            End If
        End If

        If venmTargetToIgnore <> genmDropZoneTarget.genmDropZoneTarget_PDF_AdobeAcrobat Then
            If pnlPDF_AdobeAcrobat.Tag = mstrBOXED_TAG Then
                pnlPDF_AdobeAcrobat.Tag = ""
                objImage = My.Resources.PDF_AdobeAcrobat
                ReplacePanelImage(pnlPDF_AdobeAcrobat, objImage)
            End If
        End If

        If venmTargetToIgnore <> genmDropZoneTarget.genmDropZoneTarget_PDF_AdobeReader Then
            If pnlPDF_AdobeReader.Tag = mstrBOXED_TAG Then
                pnlPDF_AdobeReader.Tag = ""
                objImage = My.Resources.PDF_AdobeReader
                ReplacePanelImage(pnlPDF_AdobeReader, objImage)
            End If
        End If

        If venmTargetToIgnore <> genmDropZoneTarget.genmDropZoneTarget_PDF_PDFDocument Then
            If pnlPDF_PDFDocument.Tag = mstrBOXED_TAG Then
                pnlPDF_PDFDocument.Tag = ""
                objImage = My.Resources.PDF_PDFDocument
                ReplacePanelImage(pnlPDF_PDFDocument, objImage)
            End If
        End If

        On Error Resume Next
        Exit Sub

ErrorHandler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' The submenu is hidden before this form closes so it is not left showing on its own.
    ''' </summary>
    Public Sub HideDropZone()

        On Error GoTo ErrorHandler

        mobjDropZoneSubMenu.HideDropZone()
        Close()

        On Error Resume Next
        Exit Sub

ErrorHandler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Reports whether a window handle belongs to this menu: the form itself, any of its panels, or
    ''' anything owned by the submenu. The host can use this to tell whether a point under the
    ''' cursor is over the drop zone.
    ''' </summary>
    Public Function IsDropZoneHwnd(hwnd As Integer) As Boolean

        Dim blnDropZoneHwnd As Boolean

        On Error GoTo ErrorHandler

        Select Case hwnd
            Case Handle, pnlHeader.Handle, pnlMenuTopBorder.Handle, pnlExcel_Excel.Handle, pnlExcel_ExcelDivider.Handle,
                    pnlExcel_Workbook.Handle, pnlExcel_Sheets.Handle, pnlExcel_SheetsDivider.Handle,
                    pnlExcel_Cells.Handle, pnlExcel_Columns.Handle, pnlExcel_Rows.Handle,
                    pnlHllapi_Screen.Handle, pnlHllapi_ScreenDivider.Handle,
                    pnlHllapi_ExactPosition.Handle, pnlHllapi_CursorPosition.Handle, pnlPDF_AdobeAcrobat.Handle,
                    pnlPDF_AdobeReader.Handle, pnlPDF_AdobeDivider.Handle, pnlPDF_PDFDocument.Handle, pnlMenuBottomBorder.Handle
                blnDropZoneHwnd = True
            Case Else
                ' Handles not found on this form are passed to the submenu's own check. The result
                ' is True only if the submenu recognises the handle.
                If Not mobjDropZoneSubMenu Is Nothing Then
                    If mobjDropZoneSubMenu.IsDropZoneHwnd(hwnd) Then blnDropZoneHwnd = True
                End If
        End Select

        On Error Resume Next
        Return blnDropZoneHwnd

ErrorHandler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Function

    ''' <summary>
    ''' Refresh invalidates the form and its child panels and repaints them at once, rather than
    ''' waiting for the next paint cycle.
    ''' </summary>
    Public Sub RepaintDropZone()

        On Error GoTo ErrorHandler

        Refresh()

        On Error Resume Next
        Exit Sub

ErrorHandler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Shows only the panels of the chosen group, moves the bottom border under that group and
    ''' collapses the form to the header. It does not show the form; ShowDropZone does that.
    ''' </summary>
    Public Sub SetDisplayMode(venmDisplayMode As genmDropZoneMode)

        Dim blnModeVisible As Boolean
        Dim YMaxValue As Integer
        Dim XMaxValue As Integer

        On Error GoTo ErrorHandler

        ' Returning early when the mode has not changed avoids collapsing an already expanded form
        ' on repeated calls.
        If mvenmDisplayMode = venmDisplayMode Then Exit Sub

        mvenmDisplayMode = venmDisplayMode

        ' Set visibility of Excel groups

        blnModeVisible = (mvenmDisplayMode = genmDropZoneMode.genmDropZoneMode_Excel)

        ' Visible is written only when it differs, so panels that are already in the right state
        ' are not touched.
        If pnlExcel_Excel.Visible <> blnModeVisible Then pnlExcel_Excel.Visible = blnModeVisible
        If pnlExcel_ExcelDivider.Visible <> blnModeVisible Then pnlExcel_ExcelDivider.Visible = blnModeVisible
        If pnlExcel_Workbook.Visible <> blnModeVisible Then pnlExcel_Workbook.Visible = blnModeVisible
        If pnlExcel_Sheets.Visible <> blnModeVisible Then pnlExcel_Sheets.Visible = blnModeVisible
        If pnlExcel_SheetsDivider.Visible <> blnModeVisible Then pnlExcel_SheetsDivider.Visible = blnModeVisible
        If pnlExcel_Cells.Visible <> blnModeVisible Then pnlExcel_Cells.Visible = blnModeVisible
        If pnlExcel_Columns.Visible <> blnModeVisible Then pnlExcel_Columns.Visible = blnModeVisible
        If pnlExcel_Rows.Visible <> blnModeVisible Then pnlExcel_Rows.Visible = blnModeVisible

        ' Set visibility of HLLAPI groups

        blnModeVisible = (mvenmDisplayMode = genmDropZoneMode.genmDropZoneMode_Hllapi)

        If pnlHllapi_Screen.Visible <> blnModeVisible Then pnlHllapi_Screen.Visible = blnModeVisible
        If pnlHllapi_ScreenDivider.Visible <> blnModeVisible Then pnlHllapi_ScreenDivider.Visible = blnModeVisible
        If pnlHllapi_ExactPosition.Visible <> blnModeVisible Then pnlHllapi_ExactPosition.Visible = blnModeVisible
        If pnlHllapi_CursorPosition.Visible <> blnModeVisible Then pnlHllapi_CursorPosition.Visible = blnModeVisible

        ' Set visibility of Adobe Acrobat groups

        blnModeVisible = (mvenmDisplayMode = genmDropZoneMode.genmDropZoneMode_PDFAdobeAcrobat)
        If pnlPDF_AdobeAcrobat.Visible <> blnModeVisible Then pnlPDF_AdobeAcrobat.Visible = blnModeVisible

        ' Set visibility of Adobe Reader groups

        blnModeVisible = (mvenmDisplayMode = genmDropZoneMode.genmDropZoneMode_PDFAdobeReader)
        If pnlPDF_AdobeReader.Visible <> blnModeVisible Then pnlPDF_AdobeReader.Visible = blnModeVisible


        ' The divider and the document panel belong to both PDF modes, so they are visible when
        ' either Acrobat or Reader is chosen.
        blnModeVisible = (mvenmDisplayMode = genmDropZoneMode.genmDropZoneMode_PDFAdobeAcrobat) Or
                            (mvenmDisplayMode = genmDropZoneMode.genmDropZoneMode_PDFAdobeReader)
        If pnlPDF_AdobeDivider.Visible <> blnModeVisible Then pnlPDF_AdobeDivider.Visible = blnModeVisible
        If pnlPDF_PDFDocument.Visible <> blnModeVisible Then pnlPDF_PDFDocument.Visible = blnModeVisible

        ' Set position of Menu Bottom Border

        Select Case mvenmDisplayMode
            ' Each case places the border at the bottom edge of its group's last panel. Any mode
            ' not listed here, such as None, leaves the border where it was.
            Case genmDropZoneMode.genmDropZoneMode_Hllapi
                pnlMenuBottomBorder.Location =
                        New Point(1, Me.pnlHllapi_CursorPosition.Top + Me.pnlHllapi_CursorPosition.Height)
            Case genmDropZoneMode.genmDropZoneMode_Excel
                pnlMenuBottomBorder.Location =
                        New Point(1, Me.pnlExcel_Rows.Top + Me.pnlExcel_Rows.Height)
            Case genmDropZoneMode.genmDropZoneMode_PDFAdobeAcrobat,
                     genmDropZoneMode.genmDropZoneMode_PDFAdobeReader
                pnlMenuBottomBorder.Location =
                            New Point(1, Me.pnlPDF_PDFDocument.Top + Me.pnlPDF_PDFDocument.Height)
        End Select

        ' Resize DropZone

        XMaxValue = Me.pnlHeader.Left + Me.pnlHeader.Width
        ' The form collapses to the header's right and bottom edges. For example, a 200×30 header
        ' at (0, 0) makes the form 200×30, hiding the panels until pnlHeader_MouseEnter expands
        ' it.
        YMaxValue = Me.pnlHeader.Top + Me.pnlHeader.Height

        ' Width and Height are assigned only when they differ, which avoids needless resize work.
        With Me
            If .Width <> XMaxValue Then .Width = XMaxValue
            If .Height <> YMaxValue Then .Height = YMaxValue
        End With

        On Error Resume Next
        Exit Sub

ErrorHandler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Places the form with its top-left at the given screen point and brings it up above other
    ''' windows. It relies on SetDisplayMode having been called first.
    ''' </summary>
    Public Sub ShowDropZone(intLeft As Integer, intTop As Integer)

        On Error GoTo ErrorHandler

        ' In the None mode there is nothing to show, so the form stays hidden.
        If mvenmDisplayMode = genmDropZoneMode.genmDropZoneMode_None Then Exit Sub

        Me.Location = New Point(intLeft, intTop)

        ' TopMost keeps the menu above the windows being dragged over while it is on screen.
        If Not Me.TopMost Then Me.TopMost = True
        If Not Visible Then Visible = True

        Show()
        RepaintDropZone()

        On Error Resume Next
        Exit Sub

ErrorHandler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Opens the submenu against the right edge of this form, lined up with the Cells, Columns or
    ''' Rows panel that requested it.
    ''' </summary>
    Private Sub ShowDropZoneSubMenu(venmDropZoneSubMenuMode As genmDropZoneSubMenuMode)

        Dim lngLeft As Integer
        Dim lngTop As Integer

        On Error GoTo ErrorHandler

        With Me.mobjDropZoneSubMenu

            ' The mode is set before the position is worked out and the submenu is shown, so it is
            ' shown already in the requested mode.
            .SetDisplayMode(venmDropZoneSubMenuMode)

            ' The submenu's left edge touches this form's right edge. For example, a form at Left
            ' 500 with Width 200 puts the submenu at X 700.
            lngLeft = Me.Left + Me.Width

            Select Case venmDropZoneSubMenuMode
                Case genmDropZoneSubMenuMode.genmDropZoneSubMenuMode_Cells
                    ' The top is the panel's screen Y, found as the form's Top plus the panel's
                    ' Top, nudged up slightly. For example, a form Top of 100 and a Cells Top of
                    ' 150 give 249. Columns and Rows use a 4-pixel nudge instead of 1. Any other
                    ' mode leaves the top at 0.
                    lngTop = Me.Top + Me.pnlExcel_Cells.Top - 1
                Case genmDropZoneSubMenuMode.genmDropZoneSubMenuMode_Columns
                    lngTop = Me.Top + Me.pnlExcel_Columns.Top - 4
                Case genmDropZoneSubMenuMode.genmDropZoneSubMenuMode_Rows
                    lngTop = Me.Top + Me.pnlExcel_Rows.Top - 4
            End Select

            ' The submenu receives absolute screen coordinates worked out above.
            .ShowDropZone(lngLeft, lngTop, True)

        End With

        On Error Resume Next
        Exit Sub

ErrorHandler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub

#End Region

#Region " Events "

    ''' <summary>
    ''' Entering the header expands the collapsed form to full height, clears any highlight and
    ''' pulls the form up if it would run off the bottom of the screen. The height must change
    ''' before the clamp, because the clamp uses the new Height.
    ''' </summary>
    Private Sub pnlHeader_MouseEnter(sender As Object, e As EventArgs) Handles pnlHeader.MouseEnter

        Dim lngYPos As Integer, lngYMaxBottom As Integer

        On Error GoTo ErrorHandler

        ' Set Height of Drop Zone to fit contents of morphing Drop Zone

        Select Case mvenmDisplayMode
            Case genmDropZoneMode.genmDropZoneMode_Excel,
                    genmDropZoneMode.genmDropZoneMode_Hllapi,
                    genmDropZoneMode.genmDropZoneMode_PDFAdobeAcrobat,
                    genmDropZoneMode.genmDropZoneMode_PDFAdobeReader
                ' Full height is the bottom edge of the bottom border plus one pixel. For example,
                ' a border at Top 250 with Height 5 gives 256. For any other mode the form stays
                ' at header height.
                lngYPos = Me.pnlMenuBottomBorder.Top + Me.pnlMenuBottomBorder.Height + 1
            Case Else
                lngYPos = Me.pnlHeader.Top + Me.pnlHeader.Height
        End Select

        With Me
            If .Height <> lngYPos Then .Height = lngYPos
        End With

        ' Select Drop Zone
        BoxInTarget(genmDropZoneTarget.genmDropZoneTarget_BlankSpace)

        ' Set Top of Drop Zone so that it fits on screen
        lngYMaxBottom = My.Computer.Screen.WorkingArea.Top + My.Computer.Screen.WorkingArea.Height - Height
        ' The lowest allowed Top keeps the whole form inside the working area. For example, with a
        ' working area from 0 to 1040 and a form height of 300, the limit is 740, so a Top of 800
        ' moves up to 740.
        If Top > lngYMaxBottom Then Top = lngYMaxBottom

        On Error Resume Next
        Exit Sub

ErrorHandler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Borders and dividers are not targets. Entering them maps to BlankSpace, which clears the
    ''' current highlight and closes any submenu.
    ''' </summary>
    Private Sub pnlMenuTopBorder_MouseEnter(sender As Object, e As EventArgs) Handles pnlMenuTopBorder.MouseEnter

        On Error GoTo ErrorHandler

        BoxInTarget(genmDropZoneTarget.genmDropZoneTarget_BlankSpace)

        On Error Resume Next
        Exit Sub

ErrorHandler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Each target panel's MouseEnter boxes its own target without forcing a refresh. Moving within
    ''' the same panel, or re-entering it, therefore changes nothing.
    ''' </summary>
    Private Sub pnlHllapi_Screen_MouseEnter(sender As Object, e As EventArgs) Handles pnlHllapi_Screen.MouseEnter

        On Error GoTo ErrorHandler

        BoxInTarget(genmDropZoneTarget.genmDropZoneTarget_Hllapi_Screen)

        On Error Resume Next
        Exit Sub

ErrorHandler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' A divider between targets counts as blank space, so crossing it drops the highlight of the
    ''' panel just left.
    ''' </summary>
    Private Sub pnlHllapi_ScreenDivider_MouseEnter(sender As Object, e As EventArgs) Handles pnlHllapi_ScreenDivider.MouseEnter

        On Error GoTo ErrorHandler

        BoxInTarget(genmDropZoneTarget.genmDropZoneTarget_BlankSpace)

        On Error Resume Next
        Exit Sub

ErrorHandler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub

    Private Sub pnlHllapi_ExactPosition_MouseEnter(sender As Object, e As EventArgs) Handles pnlHllapi_ExactPosition.MouseEnter

        On Error GoTo ErrorHandler

        BoxInTarget(genmDropZoneTarget.genmDropZoneTarget_Hllapi_ExactPosition)

        On Error Resume Next
        Exit Sub

ErrorHandler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub

    Private Sub pnlHllapi_CursorPosition_MouseEnter(sender As Object, e As EventArgs) Handles pnlHllapi_CursorPosition.MouseEnter

        On Error GoTo ErrorHandler

        BoxInTarget(genmDropZoneTarget.genmDropZoneTarget_Hllapi_CursorPosition)

        On Error Resume Next
        Exit Sub

ErrorHandler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub

    Private Sub pnlExcel_Excel_MouseEnter(sender As Object, e As EventArgs) Handles pnlExcel_Excel.MouseEnter

        On Error GoTo ErrorHandler

        BoxInTarget(genmDropZoneTarget.genmDropZoneTarget_Excel_Excel)

        On Error Resume Next
        Exit Sub

ErrorHandler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub

    Private Sub pnlExcel_ExcelDivider_MouseEnter(sender As Object, e As EventArgs) Handles pnlExcel_ExcelDivider.MouseEnter

        On Error GoTo ErrorHandler

        BoxInTarget(genmDropZoneTarget.genmDropZoneTarget_BlankSpace)

        On Error Resume Next
        Exit Sub

ErrorHandler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub

    Private Sub pnlExcel_Workbook_MouseEnter(sender As Object, e As EventArgs) Handles pnlExcel_Workbook.MouseEnter

        On Error GoTo ErrorHandler

        BoxInTarget(genmDropZoneTarget.genmDropZoneTarget_Excel_Workbook)

        On Error Resume Next
        Exit Sub

ErrorHandler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub

    Private Sub pnlExcel_Sheets_MouseEnter(sender As Object, e As EventArgs) Handles pnlExcel_Sheets.MouseEnter

        On Error GoTo ErrorHandler

        BoxInTarget(genmDropZoneTarget.genmDropZoneTarget_Excel_Sheets)

        On Error Resume Next
        Exit Sub

ErrorHandler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub

    Private Sub pnlExcel_SheetsDivider_MouseEnter(sender As Object, e As EventArgs) Handles pnlExcel_SheetsDivider.MouseEnter

        On Error GoTo ErrorHandler

        BoxInTarget(genmDropZoneTarget.genmDropZoneTarget_BlankSpace)

        On Error Resume Next
        Exit Sub

ErrorHandler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Boxing Cells also opens the submenu in Cells mode. Columns and Rows below do the same for
    ''' their own modes.
    ''' </summary>
    Private Sub pnlExcel_Cells_MouseEnter(sender As Object, e As EventArgs) Handles pnlExcel_Cells.MouseEnter

        On Error GoTo ErrorHandler

        BoxInTarget(genmDropZoneTarget.genmDropZoneTarget_Excel_Cells)

        On Error Resume Next
        Exit Sub

ErrorHandler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub

    Private Sub pnlExcel_Columns_MouseEnter(sender As Object, e As EventArgs) Handles pnlExcel_Columns.MouseEnter

        On Error GoTo ErrorHandler

        BoxInTarget(genmDropZoneTarget.genmDropZoneTarget_Excel_Columns)

        On Error Resume Next
        Exit Sub

ErrorHandler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub

    Private Sub pnlExcel_Rows_MouseEnter(sender As Object, e As EventArgs) Handles pnlExcel_Rows.MouseEnter

        On Error GoTo ErrorHandler

        BoxInTarget(genmDropZoneTarget.genmDropZoneTarget_Excel_Rows)

        On Error Resume Next
        Exit Sub

ErrorHandler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub

    Private Sub pnlExcel_RowsDivider_MouseEnter(sender As Object, e As EventArgs)

        On Error GoTo ErrorHandler

        BoxInTarget(genmDropZoneTarget.genmDropZoneTarget_BlankSpace)

        On Error Resume Next
        Exit Sub

ErrorHandler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' In Acrobat mode this panel shares its spot with the Reader panel, and only the visible one
    ''' of the two raises events.
    ''' </summary>
    Private Sub pnlPDF_AdobeAcrobat_MouseEnter(sender As Object, e As EventArgs) Handles pnlPDF_AdobeAcrobat.MouseEnter

        On Error GoTo ErrorHandler

        BoxInTarget(genmDropZoneTarget.genmDropZoneTarget_PDF_AdobeAcrobat)

        On Error Resume Next
        Exit Sub

ErrorHandler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub

    Private Sub pnlPDF_AdobeReader_MouseEnter(sender As Object, e As EventArgs) Handles pnlPDF_AdobeReader.MouseEnter

        On Error GoTo ErrorHandler

        BoxInTarget(genmDropZoneTarget.genmDropZoneTarget_PDF_AdobeReader)

        On Error Resume Next
        Exit Sub

ErrorHandler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub

    Private Sub pnlPDF_AdobeDivider_MouseEnter(sender As Object, e As EventArgs) Handles pnlPDF_AdobeDivider.MouseEnter

        On Error GoTo ErrorHandler

        BoxInTarget(genmDropZoneTarget.genmDropZoneTarget_BlankSpace)

        On Error Resume Next
        Exit Sub

ErrorHandler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub

    Private Sub pnlPDF_PDFDocument_MouseEnter(sender As Object, e As EventArgs) Handles pnlPDF_PDFDocument.MouseEnter

        On Error GoTo ErrorHandler

        BoxInTarget(genmDropZoneTarget.genmDropZoneTarget_PDF_PDFDocument)

        On Error Resume Next
        Exit Sub

ErrorHandler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' The bottom border also maps to BlankSpace, so leaving the last target downward clears its
    ''' highlight.
    ''' </summary>
    Private Sub pnlMenuBottomBorder_MouseEnter(sender As Object, e As EventArgs) Handles pnlMenuBottomBorder.MouseEnter

        On Error GoTo ErrorHandler

        BoxInTarget(genmDropZoneTarget.genmDropZoneTarget_BlankSpace)

        On Error Resume Next
        Exit Sub

ErrorHandler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' A target picked in the submenu replaces the recorded target, so LastBoxedTarget reports the
    ''' submenu's choice. Because the field then differs from Cells, Columns or Rows, re-entering
    ''' that panel runs BoxInTarget again and re-shows the submenu.
    ''' </summary>
    Private Sub mobjDropZoneSubMenu_DropZoneTargetSelected(venmDropZoneTarget As genmDropZoneTarget) Handles mobjDropZoneSubMenu.DropZoneTargetSelected

        On Error GoTo ErrorHandler

        mvenmLastBoxedTarget = venmDropZoneTarget

        On Error Resume Next
        Exit Sub

ErrorHandler:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub

#End Region

#Region " Public Properties "

    ''' <summary>
    ''' These return the form's current screen position, which ShowDropZone sets and
    ''' pnlHeader_MouseEnter may pull upward.
    ''' </summary>
    Public ReadOnly Property DropZoneLeft As Integer
        Get
            Return Left
        End Get
    End Property

    Public ReadOnly Property DropZoneTop As Integer
        Get
            Return Top
        End Get
    End Property

    ''' <summary>
    ''' Exposes the most recent highlighted or submenu-selected target, or BlankSpace after a clear,
    ''' so the host can decide where a drop lands.
    ''' </summary>
    Public ReadOnly Property LastBoxedTarget As genmDropZoneTarget

        Get
            Return mvenmLastBoxedTarget
        End Get

    End Property

#End Region


End Class
