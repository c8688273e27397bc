''' <summary>
''' Values of the project already converted notice response setting, as the parts name them.
''' </summary>
Public Enum genmProjectAlreadyConvertedNoticeResponse
    CancelOperation = 1
    ConvertAgain = 2
    ViewReadme = 3
End Enum
