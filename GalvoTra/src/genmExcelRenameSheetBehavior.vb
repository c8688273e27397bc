''' <summary>
''' Whether renaming appends at the end or inserts at the beginning; zero is unnamed.
''' </summary>
Public Enum genmExcelRenameSheetBehavior
    genmExcelRenameSheetBehavior_AppendAtEnd = 1
    genmExcelRenameSheetBehavior_InsertAtBeginning = 2
End Enum
