''' <summary>
''' The caption check mode values the parts use. Names that mean the same thing are aliases of one
''' number, so a value set under one part's name reads back under another's.
''' </summary>
Public Enum genmCaptionCheckMode
    ' The numbers a step stores as CaptionCheckMode (CScriptProject.21 reads 0 none, 1 whole,
    ' 2 leading characters).
    genmCaptionCheckModeIgnoreCaption = 0
    genmCaptionCheckModeRequireCaption = 1
    genmCaptionCheckModeHasCaption = 2
    ' Meanings the parts name that the members above did not hold.
    CaptionCheckMode_IsBestMatch = 4
    ' Other names the parts use for the members above; each reads back as that member.
    enumCaptionMode_Ignore = genmCaptionCheckModeIgnoreCaption
    enumCaptionMode_Whole = genmCaptionCheckModeRequireCaption
    enumCaptionMode_Partial = genmCaptionCheckModeHasCaption
End Enum
