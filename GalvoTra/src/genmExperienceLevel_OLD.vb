''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmExperienceLevel_OLD
    Intermediate_OLD = 1
    Novice_OLD = 0
    ' Aliases of the members above.
    elIntermediate_OLD = Intermediate_OLD
    elNovice_OLD = Novice_OLD
End Enum
