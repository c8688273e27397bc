''' <summary>
''' Values of the elem ID validation setting, as the parts name them.
''' </summary>
Public Enum genmElemIDValidation
    BestMatch_CompareElemID = 1
    CompleteMatch_CompareElemID = 2
    elidCompleteMatch = 3
    elidDoNotValidate = 4
    elidLeadingCharMatch = 5
    elidNone = 6
    elidTrailingCharMatch = 7
    genmElemIDValidationLeadingChars = 8
    IgnoreElemID_CompareElemID = 9
    LeadingCharMatch_CompareElemID = 10
    TrailingCharMatch_CompareElemID = 11
End Enum
