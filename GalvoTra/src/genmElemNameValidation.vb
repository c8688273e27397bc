''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmElemNameValidation
    Ignore = 0
    CompleteMatch = 1
    LeadingCharMatch = 2
    TrailingCharMatch = 3
    BestMatch = 4
    TagNameOrID = 5
    ' Aliases of the members above.
    enmElemNameValidation_BestMatch = BestMatch
    enmElemNameValidation_CompleteMatch = CompleteMatch
    eenmElemNameVal_ElemName_DoNOTUse = Ignore
    enmElemNameValidation_Ignore = Ignore
    enmElemNameValidation_LeadingCharMatch = LeadingCharMatch
    genmElemNameValidationTagNameOrID = TagNameOrID
    enmElemNameValidation_TrailingCharMatch = TrailingCharMatch
End Enum
