Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>The drop-zone menus' images (My Project/Resources.resx; blank placeholders).</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("FTTarget.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property Excel_Cells() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Excel_Cells", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Excel_Cells_CellRange() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Excel_Cells_CellRange", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Excel_Cells_CellRange_Selected() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Excel_Cells_CellRange_Selected", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Excel_Cells_CurrentCell() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Excel_Cells_CurrentCell", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Excel_Cells_CurrentCell_Selected() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Excel_Cells_CurrentCell_Selected", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Excel_Cells_ExactCell() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Excel_Cells_ExactCell", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Excel_Cells_ExactCell_Selected() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Excel_Cells_ExactCell_Selected", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Excel_Cells_Selected() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Excel_Cells_Selected", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Excel_Columns() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Excel_Columns", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Excel_Columns_ColumnRange() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Excel_Columns_ColumnRange", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Excel_Columns_ColumnRange_Selected() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Excel_Columns_ColumnRange_Selected", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Excel_Columns_CurrentColumn() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Excel_Columns_CurrentColumn", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Excel_Columns_CurrentColumn_Selected() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Excel_Columns_CurrentColumn_Selected", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Excel_Columns_ExactColumn() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Excel_Columns_ExactColumn", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Excel_Columns_ExactColumn_Selected() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Excel_Columns_ExactColumn_Selected", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Excel_Columns_Selected() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Excel_Columns_Selected", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Excel_Excel() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Excel_Excel", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Excel_Excel_Selected() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Excel_Excel_Selected", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Excel_NamedRange() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Excel_NamedRange", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Excel_NamedRange_Selected() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Excel_NamedRange_Selected", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Excel_Rows() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Excel_Rows", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Excel_Rows_CurrentRow() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Excel_Rows_CurrentRow", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Excel_Rows_CurrentRow_Selected() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Excel_Rows_CurrentRow_Selected", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Excel_Rows_ExactRow() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Excel_Rows_ExactRow", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Excel_Rows_ExactRow_Selected() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Excel_Rows_ExactRow_Selected", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Excel_Rows_RowRange() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Excel_Rows_RowRange", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Excel_Rows_RowRange_Selected() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Excel_Rows_RowRange_Selected", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Excel_Rows_Selected() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Excel_Rows_Selected", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Excel_Sheets() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Excel_Sheets", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Excel_Sheets_Selected() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Excel_Sheets_Selected", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Excel_Workbook() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Excel_Workbook", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Excel_Workbook_Selected() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Excel_Workbook_Selected", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Header() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Header", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Hllapi_CursorPosition() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Hllapi_CursorPosition", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Hllapi_CursorPosition_Selected() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Hllapi_CursorPosition_Selected", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Hllapi_ExactPosition() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Hllapi_ExactPosition", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Hllapi_ExactPosition_Selected() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Hllapi_ExactPosition_Selected", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Hllapi_Screen() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Hllapi_Screen", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Hllapi_Screen_Selected() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Hllapi_Screen_Selected", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Images_ImageFile() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Images_ImageFile", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Images_ImageFile_Selected() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Images_ImageFile_Selected", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Images_OpenImage() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Images_OpenImage", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Images_OpenImage_Selected() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Images_OpenImage_Selected", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Menu_Divider() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Menu_Divider", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Menu_Divider_Wide() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Menu_Divider_Wide", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Menu_TopBottomBorder() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Menu_TopBottomBorder", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Menu_TopBottomBorder_Wide() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Menu_TopBottomBorder_Wide", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PDF_AdobeAcrobat() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PDF_AdobeAcrobat", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PDF_AdobeAcrobat_Selected() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PDF_AdobeAcrobat_Selected", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PDF_AdobeReader() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PDF_AdobeReader", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PDF_AdobeReader_Selected() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PDF_AdobeReader_Selected", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PDF_PDFDocument() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PDF_PDFDocument", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PDF_PDFDocument_Selected() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PDF_PDFDocument_Selected", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property WebTable_ExactTarget() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("WebTable_ExactTarget", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property WebTable_ExactTarget_Selected() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("WebTable_ExactTarget_Selected", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property WebTable_HighlightedTarget() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("WebTable_HighlightedTarget", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property WebTable_HighlightedTarget_Selected() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("WebTable_HighlightedTarget_Selected", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property WebTable_Table() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("WebTable_Table", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property WebTable_Table_Selected() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("WebTable_Table_Selected", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
