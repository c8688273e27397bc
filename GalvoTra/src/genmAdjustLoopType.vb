''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmAdjustLoopType
    constRESTARTLOOP = 1
    constPREVIOUSLOOP = 2
    constNEXTLOOP = 3
    constLASTLOOP = 4
    constGOTOLOOP = 5
End Enum
