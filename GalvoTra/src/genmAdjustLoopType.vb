''' <summary>
''' Five loop adjustments numbered 1 to 5; no member is 0, the default.
''' </summary>
Public Enum genmAdjustLoopType
    constRESTARTLOOP = 1
    constPREVIOUSLOOP = 2
    constNEXTLOOP = 3
    constLASTLOOP = 4
    constGOTOLOOP = 5
End Enum
