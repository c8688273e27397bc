''' <summary>
''' Values of the elem name validation setting, as the parts name them.
''' </summary>
Public Enum genmElemNameValidation
    eenmElemNameVal_ElemName_DoNOTUse = 1
    enmElemNameValidation_BestMatch = 2
    enmElemNameValidation_CompleteMatch = 3
    enmElemNameValidation_Ignore = 4
    enmElemNameValidation_LeadingCharMatch = 5
    enmElemNameValidation_TrailingCharMatch = 6
    genmElemNameValidationTagNameOrID = 7
End Enum
