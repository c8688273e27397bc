''' <summary>
''' Values of the experience level OLD setting, as the parts name them.
''' </summary>
Public Enum genmExperienceLevel_OLD
    elIntermediate_OLD = 1
    elNovice_OLD = 2
End Enum
