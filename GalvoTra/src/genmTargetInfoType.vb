''' <summary>
''' Numbers the pieces of information that can be read from a target, in three blocks that each
''' count up from their first line: Excel_ from 1001, Hllapi_ from 2000 and Table_ from 3000.
''' Aliases follow, giving shorter names to the same numbers, with Unknown and two aliases at 0 for
''' none.
''' </summary>
Public Enum genmTargetInfoType
   Unknown
   '   Excel
   Excel_ActiveSheetName = 1001
   ''' <summary>
   ''' This block counts up from 1001, not from a round thousand like the other two, so
   ''' Excel_ActiveSheetNumber is 1002 and Excel_Zoom ends it at 1028.
   ''' </summary>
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
   ''' <summary>
   ''' Here the counts come before the positions (ColumnCount 2000, RowCount 2003, CurrentColumn
   ''' 2004, CurrentRow 2005), the reverse of the Table_ block. Matching names therefore do not sit
   ''' at the same offset in each block.
   ''' </summary>
   Hllapi_CurrentColumn
   Hllapi_CurrentRow
   '   Table
   Table_CurrentRow = 3000
   Table_CurrentColumn
   Table_IsHighlighted
   Table_RowCount
   Table_ColumnCount
   ' Aliases of the members above.
   ActiveSheetName = Excel_ActiveSheetName
   ActiveSheetNumber = Excel_ActiveSheetNumber
   Address = Excel_Address
   Author = Excel_Author
   Category = Excel_Category
   ColumnCountExcel = Excel_ColumnCount
   ColumnLetter = Excel_ColumnLetter
   ColumnNumber = Excel_ColumnNumber
   Comments = Excel_Comments
   Company = Excel_Company
   FirstColumnLetter = Excel_FirstColumnLetter
   FirstColumnNumber = Excel_FirstColumnNumber
   FirstRowNumber = Excel_FirstRowNumber
   HyperlinkBase = Excel_HyperlinkBase
   IsHidden = Excel_IsHidden
   IsProtected = Excel_IsProtected
   Keywords = Excel_Keywords
   LastColumnLetter = Excel_LastColumnLetter
   LastColumnNumber = Excel_LastColumnNumber
   LastRowNumber = Excel_LastRowNumber
   Manager = Excel_Manager
   RowCountExcel = Excel_RowCount
   RowNumber = Excel_RowNumber
   SheetCount = Excel_SheetCount
   Subject = Excel_Subject
   Title = Excel_Title
   WorkbookName = Excel_WorkbookName
   ZoomExcel = Excel_Zoom
   ''' <summary>
   ''' The unsuffixed ColumnCount, RowCount, CurrentColumn and CurrentRow read as the Hllapi_
   ''' numbers. The other blocks need suffixed names, such as RowCountExcel (1022) and RowCountTable
   ''' (3003).
   ''' </summary>
   ColumnCount = Hllapi_ColumnCount
   ConnectionLetter = Hllapi_ConnectionLetter
   CurrentColumn = Hllapi_CurrentColumn
   CurrentRow = Hllapi_CurrentRow
   HllapiShortName = Hllapi_HllapiShortName
   RowCount = Hllapi_RowCount
   ColumnCountTable = Table_ColumnCount
   ftmTotalColumns = Table_ColumnCount
   CurrentColumnTable = Table_CurrentColumn
   ftmCurrentColumn = Table_CurrentColumn
   CurrentRowTable = Table_CurrentRow
   ftmCurrentRow = Table_CurrentRow
   ftmIsHighLighted = Table_IsHighlighted
   HighlightExists = Table_IsHighlighted
   ftmTotalRows = Table_RowCount
   RowCountTable = Table_RowCount
   ftmNoInfo = Unknown
   gintNONE = Unknown
End Enum
