''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmExcelMergeType
    genmExcelMergeType_MergeAcross = 1
    genmExcelMergeType_MergeAndCenter = 2
    genmExcelMergeType_MergeCells = 3
End Enum
