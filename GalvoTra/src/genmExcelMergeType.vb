''' <summary>
''' The excel merge type values the parts use. Names that mean the same thing are aliases of one
''' number, so a value set under one part's name reads back under another's.
''' </summary>
Public Enum genmExcelMergeType
    genmExcelMergeType_MergeAcross = 1
    genmExcelMergeType_MergeAndCenter = 2
    genmExcelMergeType_MergeCells = 3
End Enum
