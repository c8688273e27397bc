''' <summary>
''' Three merge kinds numbered 1 to 3; the default zero names none.
''' </summary>
Public Enum genmExcelMergeType
    genmExcelMergeType_MergeAcross = 1
    genmExcelMergeType_MergeAndCenter = 2
    genmExcelMergeType_MergeCells = 3
End Enum
