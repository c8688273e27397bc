''' <summary>
''' A pair of 32-bit coordinates that matches the Win32 POINT layout.
''' </summary>
Public Structure POINTAPI
    Public x As Integer
    Public y As Integer
End Structure
