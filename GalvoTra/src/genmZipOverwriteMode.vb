''' <summary>
''' Three values, Unknown 0, Add 1 and Overwrite 2, with no aliases.
''' </summary>
Public Enum genmZipOverwriteMode
    Unknown = 0
    Add = 1
    Overwrite = 2
End Enum
