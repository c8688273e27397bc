''' <summary>
''' Values of the elem caption validation setting, as the parts name them.
''' </summary>
Public Enum genmElemCaptionValidation
    NONE = 0
    BestMatch_CompareElemCaption = 1
    celcCompleteMatch = 2
    celcDoNotValidate = 3
    celcLeadingCharMatch = 4
    celcNone = 5
    celcTrailingCharMatch = 6
    CUSTOM = 7
    FULL = 8
    genmElemCaption_VALIDATIONTYPE_LEADINGCHARS = 9
    genmElemCaption_VALIDATIONTYPE_NONE = 10
    genmElemCaption_VALIDATIONTYPE_WHOLE = 11
    LEADING = 12
    TRAILING = 13
End Enum
