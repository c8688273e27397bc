''' <summary>
''' Values of the foxtrot build type setting, as the parts name them.
''' </summary>
Public Enum genmFoxtrotBuildType
    menmInvalid = 1
End Enum
