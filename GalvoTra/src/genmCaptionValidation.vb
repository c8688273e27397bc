''' <summary>
''' Four caption match kinds, 1 to 4, so a default 0 matches none.
''' </summary>
Public Enum genmCaptionValidation
    genmCaptionValidationBestMatch = 1
    genmCaptionValidationComplete = 2
    genmCaptionValidationLeading = 3
    genmCaptionValidationTrailing = 4
End Enum
