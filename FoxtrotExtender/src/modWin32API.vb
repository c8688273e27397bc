''' <summary>
''' Declares unmanaged functions from user32, kernel32, shell32 and a separate hook library, so the
''' rest of the program can call them as ordinary members of the module. Window handles are Integer
''' in many declarations and IntPtr in others, so each caller must convert to the type of the
''' declaration it uses. Some functions are declared more than once with different parameter types,
''' and the compiler picks one from the argument types at each call. Structures are passed ByRef so
''' the native function can read or fill them in place. Declarations without Auto marshal strings as
''' ANSI, which is why they name the A-suffixed entry points.
''' </summary>
Module modWin32API

#Region "User32 Declares"

    Public Declare Function AttachThreadInput Lib "user32" (idAttach As Integer, idAttachTo As Integer, fAttach As Integer) As Integer
    Public Declare Function BringWindowToTop Lib "user32" (hwnd As Integer) As Integer
    ''' <summary>
    ''' The previous procedure arrives as an Integer, the form SetWindowLong returns, so a
    ''' subclassed window can pass on the messages it does not handle.
    ''' </summary>
    Public Declare Function CallWindowProc Lib "user32" Alias "CallWindowProcA" (lpPrevWndFunc As Integer, hwnd As Integer, msg As Integer, wParam As Integer, lParam As Integer) As Integer
    Public Declare Function DeregisterShellHookWindow Lib "user32" (hWnd As IntPtr) As Integer
    Public Declare Function EnumChildWindows Lib "user32" (hWndParent As Integer, lpEnumFunc As Integer, lParam As Integer) As Integer
    ''' <summary>
    ''' With this overload the marshaller builds the callback pointer from the delegate. The
    ''' enumeration calls back before it returns, so the delegate only has to stay alive for the
    ''' length of the call.
    ''' </summary>
    Public Declare Function EnumChildWindows Lib "user32" Alias "EnumChildWindows" (hWndParent As Integer, lpEnumFunc As modWin32API_Helper.EnumChildWinProc, lParam As Integer) As Integer

    ''' <summary>
    ''' The entry point is bound on the first call, so this library must be on the DLL search path
    ''' by then or the call throws.
    ''' </summary>
    Public Declare Function FTStartMsgHook Lib "FTStartHk.dll" (iStart As Short, hwndListener As IntPtr) As Short

    Public Declare Function FindWindow Lib "user32.dll" Alias "FindWindowA" (lpClassName As String, lpWindowName As String) As Integer
    Public Declare Function FindWindowEx Lib "user32" Alias "FindWindowExA" (hWnd1 As Integer, hWnd2 As Integer, lpsz1 As String, lpsz2 As String) As Integer
    ''' <summary>
    ''' Passing 0 as the class gives the native function a null class name, so the match is made on
    ''' the window title alone.
    ''' </summary>
    Public Declare Function FindWindowNullClassName Lib "user32.dll" Alias "FindWindowA" (lpClassName As Integer, lpWindowName As String) As Integer
    ''' <summary>
    ''' The message text is written into the StringBuilder. nSize must not exceed its capacity. A
    ''' return of 0 means no text was produced.
    ''' </summary>
    Public Declare Function FormatMessage Lib "kernel32.dll" Alias "FormatMessageA" (dwFlags As Format_Message_Flags, lpSource As Integer, dwMessageId As Integer, dwLanguageId As Integer, lpBuffer As System.Text.StringBuilder, nSize As Integer, Arguments As Integer) As Integer

    Public Declare Function GetActiveWindow Lib "user32.dll" () As Integer
    Public Declare Function GetAncestor Lib "user32.dll" (hWnd As Integer, gaFlags As Integer) As Integer
    ''' <summary>
    ''' Like FormatMessage, this writes into the StringBuilder and relies on nMaxCount to stay
    ''' within its capacity; the return is the count of characters copied.
    ''' </summary>
    Public Declare Function GetClassName Lib "user32" Alias "GetClassNameA" (hWnd As IntPtr, lpClassName As System.Text.StringBuilder, nMaxCount As Integer) As Integer
    Public Declare Function GetClientRect Lib "user32" (hwnd As Integer, ByRef lpRect As RECT) As Integer
    Public Declare Function GetDesktopWindow Lib "user32" () As Integer
    Public Declare Function GetForegroundWindow Lib "user32" () As Integer
    Public Declare Function GetLastError Lib "kernel32" () As Integer
    Public Declare Function GetParent Lib "user32" (hwnd As Integer) As Integer
    Public Declare Function GetScrollBarInfo Lib "user32" (hwnd As IntPtr, idObject As Integer, ByRef psbi As SCROLLBARINFO) As Integer
    Public Declare Function GetScrollInfo Lib "user32" (hWnd As IntPtr, n As Integer, ByRef lpScrollInfo As SCROLLINFO) As Integer
    Public Declare Function GetSysColor Lib "user32" (Int32 As Integer) As Integer
    Public Declare Function GetSysColorBrush Lib "user32" (nIndex As Integer) As Integer
    Public Declare Function GetSystemMetrics Lib "user32" (nIndex As Integer) As Integer
    Public Declare Function GetWindow Lib "user32" (hwnd As Integer, wCmd As Integer) As Integer
    Public Declare Function GetWindowInfo Lib "user32" (hwnd As IntPtr, ByRef pwi As WINDOWINFO) As Boolean
    Public Declare Function GetWindowLong Lib "user32" Alias "GetWindowLongA" (hwnd As Integer, nIndex As Integer) As Integer
    Public Declare Function GetWindowPlacement Lib "user32" (hwnd As Integer, ByRef lpwndpl As WINDOWPLACEMENT) As Integer
    Public Declare Function GetWindowRect Lib "user32" (hwnd As Integer, ByRef lpRect As RECT) As Integer
    Public Declare Function GetWindowTextLength Lib "user32.dll" Alias "GetWindowTextLengthA" (hwnd As Integer) As Integer
    Public Declare Function GetWindowThreadProcessId Lib "user32" (hwnd As Integer, lpdwProcessId As Integer) As Integer

    Public Declare Function IsIconic Lib "user32" (hwnd As Integer) As Integer
    Public Declare Function IsWindow Lib "user32" (hwnd As Integer) As Integer
    Public Declare Function IsWindowVisible Lib "user32" (hwnd As Integer) As Integer

    Public Declare Function PostMessage Lib "user32.dll" Alias "PostMessageA" (hwnd As Integer, wMsg As Integer, wParam As Integer, lParam As Integer) As Integer
    ''' <summary>
    ''' This overload matches IntPtr arguments and returns a Boolean, unlike the Integer overload
    ''' above it.
    ''' </summary>
    Public Declare Function PostMessage Lib "user32.dll" Alias "PostMessageA" (hwnd As IntPtr, wMsg As UInt32, wParam As IntPtr, lParam As IntPtr) As Boolean

    Public Declare Function RegisterHotKey Lib "user32" (hWnd As Integer, id As Integer, fsModifiers As Integer, vk As Integer) As Boolean
    Public Declare Function RegisterShellHookWindow Lib "user32" (hWnd As IntPtr) As Integer
    Public Declare Function RegisterWindowMessage Lib "user32.dll" Alias "RegisterWindowMessageA" (lpString As String) As Integer

    ''' <summary>
    ''' Auto lets the runtime choose the A or W entry point at run time. ByRef lParam passes the
    ''' address of an IntPtr, so the receiving window can write a value back into it.
    ''' </summary>
    Public Declare Auto Function SendMessage Lib "user32.dll" Alias "SendMessage" (hWnd As IntPtr, Msg As Integer, wParam As IntPtr, ByRef lParam As IntPtr) As IntPtr
    Public Declare Auto Function SendMessage Lib "user32.dll" Alias "SendMessage" (hWnd As IntPtr, Msg As Integer, wParam As Integer, ByRef lParam As IntPtr) As Integer
    ''' <summary>
    ''' Used for messages that copy text into the caller's buffer. The StringBuilder's capacity must
    ''' cover the length the message is told to write.
    ''' </summary>
    Public Declare Auto Function SendMessage Lib "user32.dll" Alias "SendMessage" (hwnd As IntPtr, wMsg As Integer, wparam As Integer, lparam As System.Text.StringBuilder) As IntPtr

    Public Declare Function SetActiveWindow Lib "user32.dll" (hwnd As Integer) As Integer
    Public Declare Function SetCapture Lib "user32" (hwnd As Integer) As Integer
    Public Declare Function SetCursorPos Lib "user32" (X As Integer, Y As Integer) As Integer
    Public Declare Function SetFocus Lib "user32" (hwnd As Integer) As Integer

    ''' <summary>
    ''' ByRef passes the address of the structure. cInputs tells the function how many consecutive
    ''' structures to read from that address, and cbSize gives the size of each.
    ''' </summary>
    Public Declare Function SendInput Lib "user32.dll" (cInputs As Integer, ByRef pInputs As MOUSEINPUT, cbSize As Integer) As Integer
    Public Declare Function SetParent Lib "user32" (hWndChild As Integer, hWndNewParent As Integer) As Integer
    Public Declare Function SetForegroundWindow Lib "user32" (hwnd As Integer) As Integer
    ''' <summary>
    ''' Returns the previous value, which callers keep so it can be restored or handed to
    ''' CallWindowProc.
    ''' </summary>
    Public Declare Function SetWindowLong Lib "user32" Alias "SetWindowLongA" (hwnd As Integer, nIndex As Integer, dwNewLong As Integer) As Integer
    Public Declare Function SetWindowPlacement Lib "user32" (hwnd As IntPtr, ByRef lpwndpl As WINDOWPLACEMENT) As IntPtr
    Public Declare Function SetWindowPos Lib "user32" (hwnd As Integer, hWndInsertAfter As Integer, x As Integer, y As Integer, cx As Integer, cy As Integer, wFlags As Integer) As Integer

    ''' <summary>
    ''' Results come back through the same ByRef structure that carried the request.
    ''' </summary>
    Public Declare Function SHAppBarMessage Lib "shell32.dll" (dwMessage As Integer, ByRef pData As APPBARDATA) As Integer
    Public Declare Function ShowWindow Lib "user32" (hwnd As Integer, nCmdShow As Integer) As Integer
    ''' <summary>
    ''' Because pvParam is typed as RECT, this declaration only suits actions whose parameter is a
    ''' rectangle.
    ''' </summary>
    Public Declare Function SystemParametersInfo Lib "user32" Alias "SystemParametersInfoA" (uiAction As Integer, uiParam As Integer, ByRef pvParam As RECT, fWinIni As Integer) As Integer

    ''' <summary>
    ''' The id and window must be the same pair that was given to RegisterHotKey.
    ''' </summary>
    Public Declare Function UnregisterHotKey Lib "user32" (hWnd As Integer, id As Integer) As Boolean


#End Region

End Module
