''' <summary>
''' Values of the caption check mode setting, as the parts name them.
''' </summary>
Public Enum genmCaptionCheckMode
    genmCaptionCheckModeHasCaption = 1
    genmCaptionCheckModeIgnoreCaption = 2
    genmCaptionCheckModeRequireCaption = 3
End Enum
