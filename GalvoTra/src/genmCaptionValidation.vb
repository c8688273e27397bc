''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmCaptionValidation
    genmCaptionValidationBestMatch = 1
    genmCaptionValidationComplete = 2
    genmCaptionValidationLeading = 3
    genmCaptionValidationTrailing = 4
End Enum
