''' <summary>
''' Values of the class name match type setting, as the parts name them.
''' </summary>
Public Enum genmClassNameMatchType
    genmClassMatchTypeExact = 1
    genmClassNameMatchType_Begins = 2
    genmClassNameMatchType_Exact = 3
    Matches = 4
    StartsWith = 5
End Enum
