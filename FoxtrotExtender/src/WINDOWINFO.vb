''' <summary>
''' Win32 WINDOWINFO for GetWindowInfo; cbSize must hold the structure size before the call.
''' </summary>
Public Structure WINDOWINFO
    Public cbSize As Integer
    Public rcWindow As RECT
    Public rcClient As RECT
    Public dwStyle As Integer
    Public dwExStyle As Integer
    Public dwWindowStatus As Integer
    Public cxWindowBorders As Integer
    Public cyWindowBorders As Integer
    Public atomWindowType As Short
    Public wCreatorVersion As Short
End Structure
