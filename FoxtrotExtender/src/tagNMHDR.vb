''' <summary>
''' Mirrors the Win32 NMHDR header: sending window handle, control identifier, notification code.
''' </summary>
Public Structure tagNMHDR
    Public hwndFrom As Integer
    Public idFrom As IntPtr
    Public code As Integer
End Structure
