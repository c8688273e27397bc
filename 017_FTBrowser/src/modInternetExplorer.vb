' Win32 declarations the browser window searches use (CBrowsers.4-9).
Friend Module modInternetExplorer

    ''' <summary>
    ''' Next child window of hwndParent after hwndChildAfter (desktop windows for IntPtr.Zero)
    ''' whose class and, when given, title match.
    ''' </summary>
    Friend Declare Auto Function FindWindowEx Lib "user32" (ByVal hwndParent As IntPtr, ByVal hwndChildAfter As IntPtr, ByVal lpszClass As String, ByVal lpszWindow As String) As IntPtr

End Module
