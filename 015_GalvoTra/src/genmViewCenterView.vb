''' <summary>
''' None is zero, so an unset view reads as None.
''' </summary>
Public Enum genmViewCenterView
    None = 0
    TipOfTheDay = 1
    Data = 2
    Variables = 3
    LookupLists = 4
    FileTemplates = 5
    Deployment = 6
    Excel = 7
    Emulators = 8
    FTP = 9
    PDF = 10
End Enum
