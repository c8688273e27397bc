''' <summary>
''' Values of the excel rename sheet behavior setting, as the parts name them.
''' </summary>
Public Enum genmExcelRenameSheetBehavior
    genmExcelRenameSheetBehavior_AppendAtEnd = 1
    genmExcelRenameSheetBehavior_InsertAtBeginning = 2
End Enum
