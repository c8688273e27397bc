''' <summary>
''' The excel rename sheet behavior values the parts use. Names that mean the same thing are aliases
''' of one number, so a value set under one part's name reads back under another's.
''' </summary>
Public Enum genmExcelRenameSheetBehavior
    genmExcelRenameSheetBehavior_AppendAtEnd = 1
    genmExcelRenameSheetBehavior_InsertAtBeginning = 2
End Enum
