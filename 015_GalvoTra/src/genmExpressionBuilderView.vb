''' <summary>
''' Values of the expression builder view setting, as the parts name them.
''' </summary>
Public Enum genmExpressionBuilderView
    Data = 1
    Misc_Empty = 2
    Variables = 3
End Enum
