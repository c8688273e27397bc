''' <summary>
''' Eight anchor positions numbered 1 to 8, starting at TopCenter; 0 names none.
''' </summary>
Public Enum genmAnchor
    TopCenter = 1
    TopRight = 2
    MiddleLeft = 3
    MiddleCenter = 4
    MiddleRight = 5
    BottomLeft = 6
    BottomCenter = 7
    BottomRight = 8
End Enum
