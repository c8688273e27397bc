''' <summary>
''' Values of the caption validation setting, as the parts name them.
''' </summary>
Public Enum genmCaptionValidation
    genmCaptionValidationBestMatch = 1
    genmCaptionValidationComplete = 2
    genmCaptionValidationLeading = 3
    genmCaptionValidationTrailing = 4
End Enum
