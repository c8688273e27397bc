''' <summary>
''' Only menmInvalid at 1; CBuildDefs falls back to it for an unknown type.
''' </summary>
Public Enum genmFoxtrotBuildType
    menmInvalid = 1
End Enum
