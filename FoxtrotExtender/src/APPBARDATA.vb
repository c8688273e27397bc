''' <summary>
''' Mirrors the Win32 APPBARDATA record used with SHAppBarMessage, and adds an enum of insert-after
''' handle values for SetWindowPos.
''' </summary>
Public Structure APPBARDATA
    Public cbSize As Integer
    Public hWnd As IntPtr
    Public uCallbackMessage As Integer
    Public uEdge As ENUM_APPBARDATAEDGE
    Public rc As RECT
    Public lParam As IntPtr
End Structure

Public Enum ENUM_INSERTAFTER
    HWND_TOP = 0
    HWND_BOTTOM = 1
    HWND_TOPMOST = -1
    HWND_NOTOPMOST = -2
End Enum
