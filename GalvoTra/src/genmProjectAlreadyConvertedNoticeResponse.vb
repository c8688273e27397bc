''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmProjectAlreadyConvertedNoticeResponse
    CancelOperation = 1
    ConvertAgain = 2
    ViewReadme = 3
End Enum
