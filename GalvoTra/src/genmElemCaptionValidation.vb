''' <summary>
''' The elem caption validation values the parts use. Names that mean the same thing are aliases of
''' one number, so a value set under one part's name reads back under another's.
''' </summary>
Public Enum genmElemCaptionValidation
    NONE = 0
    DoNotValidate = 1
    CompleteMatch = 2
    LeadingCharMatch = 3
    TrailingCharMatch = 4
    BestMatch = 5
    CUSTOM = 6
    ' Other names the parts use for the members above; each reads back as that member.
    BestMatch_CompareElemCaption = BestMatch
    celcCompleteMatch = CompleteMatch
    FULL = CompleteMatch
    genmElemCaption_VALIDATIONTYPE_WHOLE = CompleteMatch
    celcDoNotValidate = DoNotValidate
    celcLeadingCharMatch = LeadingCharMatch
    genmElemCaption_VALIDATIONTYPE_LEADINGCHARS = LeadingCharMatch
    LEADING = LeadingCharMatch
    celcNone = NONE
    genmElemCaption_VALIDATIONTYPE_NONE = NONE
    celcTrailingCharMatch = TrailingCharMatch
    TRAILING = TrailingCharMatch
End Enum
