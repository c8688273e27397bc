''' <summary>
''' Values of the anchor setting, as the parts name them.
''' </summary>
Public Enum genmAnchor
    BottomCenter = 1
    BottomLeft = 2
    BottomRight = 3
    MiddleCenter = 4
    MiddleLeft = 5
    MiddleRight = 6
    TopCenter = 7
    TopRight = 8
End Enum
