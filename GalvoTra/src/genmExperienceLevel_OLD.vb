''' <summary>
''' The experience level OLD values the parts use. Names that mean the same thing are aliases of one
''' number, so a value set under one part's name reads back under another's.
''' </summary>
Public Enum genmExperienceLevel_OLD
    Intermediate_OLD = 1
    Novice_OLD = 0
    ' Other names the parts use for the members above; each reads back as that member.
    elIntermediate_OLD = Intermediate_OLD
    elNovice_OLD = Novice_OLD
End Enum
