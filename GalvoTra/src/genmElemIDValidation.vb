''' <summary>
''' The elem ID validation values the parts use. Names that mean the same thing are aliases of one
''' number, so a value set under one part's name reads back under another's.
''' </summary>
Public Enum genmElemIDValidation
    None = 0
    DoNotValidate = 1
    CompleteMatch = 2
    LeadingCharMatch = 3
    TrailingCharMatch = 4
    BestMatch = 5
    ' Other names the parts use for the members above; each reads back as that member.
    BestMatch_CompareElemID = BestMatch
    CompleteMatch_CompareElemID = CompleteMatch
    elidCompleteMatch = CompleteMatch
    elidDoNotValidate = DoNotValidate
    IgnoreElemID_CompareElemID = DoNotValidate
    elidLeadingCharMatch = LeadingCharMatch
    genmElemIDValidationLeadingChars = LeadingCharMatch
    LeadingCharMatch_CompareElemID = LeadingCharMatch
    elidNone = None
    elidTrailingCharMatch = TrailingCharMatch
    TrailingCharMatch_CompareElemID = TrailingCharMatch
End Enum
