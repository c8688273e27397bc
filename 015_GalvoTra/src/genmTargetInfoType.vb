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
   ' Meanings the parts name that the members above did not hold.
   ActiveSheetName = 3005
   ActiveSheetNumber = 3006
   Address = 3007
   Author = 3008
   Category = 3009
   ColumnCount = 3010
   ColumnCountExcel = 3011
   ColumnCountTable = 3012
   ColumnLetter = 3013
   ColumnNumber = 3014
   Comments = 3015
   Company = 3016
   ConnectionLetter = 3017
   CurrentColumn = 3018
   CurrentColumnTable = 3019
   CurrentRow = 3020
   CurrentRowTable = 3021
   FirstColumnLetter = 3022
   FirstColumnNumber = 3023
   FirstRowNumber = 3024
   ftmCurrentColumn = 3025
   ftmCurrentRow = 3026
   ftmIsHighLighted = 3027
   ftmNoInfo = 3028
   ftmTotalColumns = 3029
   ftmTotalRows = 3030
   gintNONE = 3031
   HighlightExists = 3032
   HllapiShortName = 3033
   HyperlinkBase = 3034
   IsHidden = 3035
   IsProtected = 3036
   Keywords = 3037
   LastColumnLetter = 3038
   LastColumnNumber = 3039
   LastRowNumber = 3040
   Manager = 3041
   RowCount = 3042
   RowCountExcel = 3043
   RowCountTable = 3044
   RowNumber = 3045
   SheetCount = 3046
   Subject = 3047
   Title = 3048
   WorkbookName = 3049
   ZoomExcel = 3050
End Enum
