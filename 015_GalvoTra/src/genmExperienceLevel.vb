''' <summary>
''' Values of the experience level setting, as the parts name them.
''' </summary>
Public Enum genmExperienceLevel
    eelDefault = 0
    Advanced = 1
    Beginner = 2
    BeginnerXPLvl = 3
    constEXPERIENCE_AMATEUR = 4
    constEXPERIENCE_EXPERT = 5
    constEXPERIENCE_PROFESSIONAL = 6
    eelExpert = 7
    eelNovice = 8
    enumProfessional = 9
    ExpertXPLvl = 10
    Intermediate = 11
    ' Other names the parts use for the members above; each reads back as that member.
    enumBeginner = Beginner
    ELExpert = eelExpert
    enumExpert = eelExpert
    genmExperienceLevel_Novice = eelNovice
    eelIntermediate = Intermediate
End Enum
