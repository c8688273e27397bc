''' <summary>
''' Helpers over the modWin32API declarations: the callback type for EnumChildWindows and window
''' text and style checks used by the panels and the diagnostics.
''' </summary>
Module modWin32API_Helper

    Private Const WM_GETTEXT As Integer = &HD

    ''' <summary>
    ''' Callback of EnumChildWindows: called once per child window; return False to stop the
    ''' enumeration.
    ''' </summary>
    Public Delegate Function EnumChildWinProc(ByVal hwnd As Integer, ByVal lParam As Integer) As Boolean

    ''' <summary>
    ''' The window's text (its caption for a top-level window); "" when it has none or the handle is
    ''' not a window.
    ''' </summary>
    Public Function Get_WindowText(ByVal hwnd As IntPtr) As String
        Dim intLength As Integer = GetWindowTextLength(hwnd.ToInt32())
        If intLength <= 0 Then Return String.Empty
        Dim sbText As New System.Text.StringBuilder(intLength + 1)
        SendMessage(hwnd, WM_GETTEXT, intLength + 1, sbText)
        Return sbText.ToString()
    End Function

    Public Function Get_WindowText(ByVal hwnd As Integer) As String
        Return Get_WindowText(New IntPtr(hwnd))
    End Function

    ''' <summary>
    ''' True when the window's style has a system menu (WS_SYSMENU), which comes with a caption bar.
    ''' </summary>
    Public Function Has_SysMenu(ByVal hwnd As Integer) As Boolean
        Return (GetWindowLong(hwnd, GWL_STYLE) And WS_SYSMENU) <> 0
    End Function

End Module
