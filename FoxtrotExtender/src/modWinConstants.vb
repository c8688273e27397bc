''' <summary>
''' Win32 app-bar edges, notifications and state flags for SHAppBarMessage, plus a low-level mouse
''' hook record and FormatMessage flags.
''' </summary>
Public Enum ENUM_APPBARDATAEDGE
    ABE_LEFT = 0
    ABE_TOP = 1
    ABE_RIGHT = 2
    ABE_BOTTOM = 3
End Enum

Public Enum ENUM_APPBARDATANOTIFY
    ABN_STATECHANGE = &H0
    ABN_POSCHANGED = &H1
    ABN_FULLSCREENAPP = &H2
    ABN_WINDOWARRANGE = &H3
End Enum

''' <summary>
''' The state values are bit flags, so ABS_AUTOHIDE Or ABS_ALWAYSONTOP gives 3.
''' </summary>
Public Enum ENUM_APPBARDATASTATE
    ABS_NONE = 0
    ABS_AUTOHIDE = &H1
    ABS_ALWAYSONTOP = &H2
End Enum

Public Structure MSLLHOOKSTRUCT
    Public pt As Point
    Public mouseData As Integer
    Public flags As Integer
    Public time As Integer
    Public extra As IntPtr
End Structure

''' <summary>
''' Each flag is a power of two and they combine with Or: ALLOCATE_BUFFER Or FROM_SYSTEM gives 256 +
''' 4096 = 4352.
''' </summary>
Public Enum Format_Message_Flags As Integer
    FORMAT_MESSAGE_ALLOCATE_BUFFER = 256
    FORMAT_MESSAGE_IGNORE_INSERTS = 512
    FORMAT_MESSAGE_FROM_STRING = 1024
    FORMAT_MESSAGE_FROM_HMODULE = 2048
    FORMAT_MESSAGE_FROM_SYSTEM = 4096
    FORMAT_MESSAGE_ARGUMENT_ARRAY = 8192
End Enum
