''' <summary>
''' Three views numbered 1 to 3; zero, the default, matches none.
''' </summary>
Public Enum genmExpressionBuilderView
    Data = 1
    Misc_Empty = 2
    Variables = 3
End Enum
