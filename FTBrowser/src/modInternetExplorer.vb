' Win32 declarations the CBrowsers window searches use.
Friend Module modInternetExplorer

    ''' <summary>
    ''' Next child window of hwndParent after hwndChildAfter (desktop windows for IntPtr.Zero)
    ''' whose class and, when given, title match. The texts are passed as pointers (Mono's default
    ''' for a Declare's String fails on Nothing, the "any title" the callers pass).
    ''' </summary>
    Friend Declare Auto Function FindWindowEx Lib "user32" (ByVal hwndParent As IntPtr, ByVal hwndChildAfter As IntPtr, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPTStr)> ByVal lpszClass As String, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPTStr)> ByVal lpszWindow As String) As IntPtr

End Module
