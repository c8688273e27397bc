''' <summary>
''' The three answers numbered 1 to 3: cancel, convert again or view readme.
''' </summary>
Public Enum genmProjectAlreadyConvertedNoticeResponse
    CancelOperation = 1
    ConvertAgain = 2
    ViewReadme = 3
End Enum
