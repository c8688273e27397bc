''' <summary>
''' Win32 WINDOWPLACEMENT layout; Length has to hold the structure's size before the API call.
''' </summary>
Public Structure WINDOWPLACEMENT
    Public Length As Integer
    Public flags As Integer
    Public showCmd As Integer
    Public ptMinPosition As POINTAPI
    Public ptMaxPosition As POINTAPI
    Public rcNormalPosition As RECT
End Structure
