''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmCaptionCheckMode
    ' The numbers a step stores as CaptionCheckMode (CScriptProject reads 0 none, 1 whole,
    ' 2 leading characters).
    genmCaptionCheckModeIgnoreCaption = 0
    genmCaptionCheckModeRequireCaption = 1
    genmCaptionCheckModeHasCaption = 2
    CaptionCheckMode_IsBestMatch = 4
    ' Aliases of the members above.
    enumCaptionMode_Ignore = genmCaptionCheckModeIgnoreCaption
    enumCaptionMode_Whole = genmCaptionCheckModeRequireCaption
    enumCaptionMode_Partial = genmCaptionCheckModeHasCaption
End Enum
