''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmExcelRenameSheetBehavior
    genmExcelRenameSheetBehavior_AppendAtEnd = 1
    genmExcelRenameSheetBehavior_InsertAtBeginning = 2
End Enum
