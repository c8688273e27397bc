''' <summary>
''' The experience level a user chooses for the editor; Default (0) is the level of a user who has
''' not chosen.
''' </summary>
Public Enum genmExperienceLevel
    [Default] = 0
    Novice = 1
    Intermediate = 2
    Expert = 3
    ' Aliases of the members above.
    eelDefault = [Default]
    constEXPERIENCE_EXPERT = Expert
    eelExpert = Expert
    ELExpert = Expert
    enumExpert = Expert
    ExpertXPLvl = Expert
    Advanced = Expert
    constEXPERIENCE_PROFESSIONAL = Intermediate
    eelIntermediate = Intermediate
    enumProfessional = Intermediate
    ' The level of a user who has not chosen yet: the start shows the welcome page for it.
    BeginnerXPLvl = [Default]
    Beginner = Novice
    constEXPERIENCE_AMATEUR = Novice
    eelNovice = Novice
    enumBeginner = Novice
    genmExperienceLevel_Novice = Novice
End Enum
