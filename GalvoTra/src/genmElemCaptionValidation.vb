''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmElemCaptionValidation
    NONE = 0
    DoNotValidate = 1
    CompleteMatch = 2
    LeadingCharMatch = 3
    TrailingCharMatch = 4
    BestMatch = 5
    CUSTOM = 6
    ' Aliases of the members above.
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
