''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmElemIDValidation
    None = 0
    DoNotValidate = 1
    CompleteMatch = 2
    LeadingCharMatch = 3
    TrailingCharMatch = 4
    BestMatch = 5
    ' Aliases of the members above.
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
