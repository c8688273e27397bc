''' <summary>
''' The project already converted notice response values the parts use. Names that mean the same
''' thing are aliases of one number, so a value set under one part's name reads back under
''' another's.
''' </summary>
Public Enum genmProjectAlreadyConvertedNoticeResponse
    CancelOperation = 1
    ConvertAgain = 2
    ViewReadme = 3
End Enum
