''' <summary>
''' Values of the adjust loop type setting, as the parts name them.
''' </summary>
Public Enum genmAdjustLoopType
    constGOTOLOOP = 1
    constLASTLOOP = 2
    constNEXTLOOP = 3
    constPREVIOUSLOOP = 4
    constRESTARTLOOP = 5
End Enum
