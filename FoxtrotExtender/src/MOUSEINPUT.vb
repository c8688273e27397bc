''' <summary>
''' Lays out the Win32 INPUT record for SendInput, with the mouse member's fields placed directly
''' after dwType.
''' </summary>
Public Structure MOUSEINPUT
    Public dwType As Integer
    Public Mousedx As Integer
    Public Mousedy As Integer
    Public MousemouseData As Integer
    Public MousedwFlags As Integer

    Public Mousetime As Integer
    Public MousedwExtraInfo As IntPtr
End Structure
