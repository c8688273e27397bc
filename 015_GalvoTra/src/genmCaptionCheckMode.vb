''' <summary>
''' The caption check mode values the parts use. Names that mean the same thing are aliases of one
''' number, so a value set under one part's name reads back under another's.
''' </summary>
Public Enum genmCaptionCheckMode
    genmCaptionCheckModeHasCaption = 1
    genmCaptionCheckModeIgnoreCaption = 2
    genmCaptionCheckModeRequireCaption = 3
End Enum
