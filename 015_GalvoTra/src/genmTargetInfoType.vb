Public Enum genmTargetInfoType
   Unknown
   '   Excel
   Excel_ActiveSheetName = 1001
   Excel_ActiveSheetNumber
   Excel_Address
   Excel_Author
   Excel_Category
   Excel_ColumnCount
   Excel_ColumnLetter
   Excel_ColumnNumber
   Excel_Comments
   Excel_Company
   Excel_FirstColumnLetter
   Excel_FirstColumnNumber
   Excel_FirstRowNumber
   Excel_HyperlinkBase
   Excel_IsHidden
   Excel_IsProtected
   Excel_Keywords
   Excel_LastColumnLetter
   Excel_LastColumnNumber
   Excel_LastRowNumber
   Excel_Manager
   Excel_RowCount
   Excel_RowNumber
   Excel_SheetCount
   Excel_Subject
   Excel_Title
   Excel_WorkbookName
   Excel_Zoom
   '   HLLAPI
   Hllapi_ColumnCount = 2000
   Hllapi_ConnectionLetter
   Hllapi_HllapiShortName
   Hllapi_RowCount
   Hllapi_CurrentColumn
   Hllapi_CurrentRow
   '   Table
   Table_CurrentRow = 3000
   Table_CurrentColumn
   Table_IsHighlighted
   Table_RowCount
   Table_ColumnCount
End Enum
