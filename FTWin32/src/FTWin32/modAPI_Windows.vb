' Holds the window-style constants, the RECT, POINTAPI and process-info layouts, and the Declare
' statements that the FTWin32 helpers call by module name. CWin32Helper uses them, for example
' SaveScreenshot sizing its capture from a RECT and SetWindowText and RestoreDoubleClickSpeed
' calling the user32 functions declared here. The Auto declares marshal strings in the platform's
' native character set, while GetCurrentThemeName is declared Unicode so its three buffers are
' always wide strings. Every StringBuilder parameter is a buffer the native side writes into, so
' its capacity must cover the length passed beside it.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Text

Namespace FTWin32

    ''' <summary>
    ''' The Windows API declarations, structures and constants that FTWin32 calls directly, without
    ''' going through FenreBex. The Declares are the Windows ones; under Mono the DLL names are
    ''' mapped (FTWin32.dll.config) to the native stand-in library.
    ''' </summary>
    Public Module modAPI_Windows

#Region "Constants"

        ''' <summary>
        ''' nIndex values for GetWindowLong: the negative offsets select the style word or the
        ''' extended style word rather than a byte offset into window extra memory.
        ''' </summary>
        Public Const GWL_STYLE As Integer = -16
        Public Const GWL_EXSTYLE As Integer = -20

        ''' <summary>
        ''' Single bits to test with And against a GetWindowLong(GWL_STYLE) result; a style of
        ''' &amp;H30000 And WS_MINIMIZEBOX is nonzero, so the box is present.
        ''' </summary>
        Public Const WS_MAXIMIZEBOX As Integer = &H10000
        Public Const WS_MINIMIZEBOX As Integer = &H20000
        Public Const WS_SYSMENU As Integer = &H80000
        ''' <summary>
        ''' The WS_EX_ bits belong to the GWL_EXSTYLE word, not the GWL_STYLE word.
        ''' </summary>
        Public Const WS_EX_TOOLWINDOW As Integer = &H80
        Public Const WS_EX_CONTEXTHELP As Integer = &H400

        ''' <summary>
        ''' Success code of Windows calls that return an error number, such as WNetGetConnection.
        ''' </summary>
        Public Const NO_ERROR As Integer = 0

#End Region

#Region "Structures"

        ''' <summary>
        ''' A Win32 RECT: Right and Bottom lie one past the last pixel.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)>
        Public Structure RECT
            ''' <summary>
            ''' Sequential layout keeps the four fields in the order Windows expects for a RECT.
            ''' </summary>
            Public Left As Integer
            Public Top As Integer
            ''' <summary>
            ''' Width is Right minus Left with no plus one: Left 10 and Right 110 give 100 pixels.
            ''' </summary>
            Public Right As Integer
            Public Bottom As Integer
        End Structure

        ''' <summary>
        ''' A Win32 POINT in screen pixels.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)>
        Public Structure POINTAPI
            Public X As Integer
            Public Y As Integer
        End Structure

        ''' <summary>
        ''' What GetProcessInfo reports about a process; every field is text.
        ''' </summary>
        Public Structure structProcInfo
            Public ProcessID As String
            Public ExeFileName As String
            Public FileDescription As String
            Public ExeDirectory As String
            Public FileVersion As String
        End Structure

#End Region

#Region "Declares"

        Public Declare Auto Function GetAncestor Lib "user32.dll" (ByVal hwnd As IntPtr, ByVal gaFlags As Integer) As IntPtr
        ''' <summary>
        ''' The sign bit of the result is set while the key is down, so a negative Short means
        ''' pressed now.
        ''' </summary>
        Public Declare Auto Function GetAsyncKeyState Lib "user32.dll" (ByVal vKey As Integer) As Short
        ''' <summary>
        ''' Returns the number of characters copied, or 0 on failure; the buffer's capacity must be
        ''' at least nMaxCount.
        ''' </summary>
        Public Declare Auto Function GetClassName Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal lpClassName As StringBuilder, ByVal nMaxCount As Integer) As Integer
        Public Declare Auto Function GetDesktopWindow Lib "user32.dll" () As IntPtr
        Public Declare Auto Function GetWindowLong Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal nIndex As Integer) As Integer
        Public Declare Auto Function IsWindowVisible Lib "user32.dll" (ByVal hWnd As IntPtr) As Boolean
        ''' <summary>
        ''' The StringBuilder is marshalled as a writable buffer, so its capacity must cover any
        ''' length wParam announces.
        ''' </summary>
        Public Declare Auto Function SendMessage Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal Msg As UInteger, ByVal wParam As Integer, ByVal lParam As StringBuilder) As IntPtr
        ''' <summary>
        ''' Returns zero when the call fails or times out; the window's answer arrives in
        ''' lpdwResult.
        ''' </summary>
        Public Declare Auto Function SendMessageTimeout Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal Msg As UInteger, ByVal wParam As IntPtr, ByVal lParam As IntPtr, ByVal fuFlags As FenreBex.genmSendMessageTimeoutFlags, ByVal uTimeout As UInteger, ByRef lpdwResult As IntPtr) As IntPtr
        Public Declare Auto Function SetDoubleClickTime Lib "user32.dll" (ByVal uInterval As UInteger) As Boolean
        Public Declare Auto Function SetWindowText Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal lpString As String) As Boolean

        Public Declare Auto Function GetDriveType Lib "kernel32.dll" (ByVal lpRootPathName As String) As Integer
        ''' <summary>
        ''' Returns the characters written including the terminating null, or 0 on failure.
        ''' </summary>
        Public Declare Auto Function GetLocaleInfo Lib "kernel32.dll" (ByVal Locale As Integer, ByVal LCType As Integer, ByVal lpLCData As StringBuilder, ByVal cchData As Integer) As Integer
        Public Declare Auto Function GetUserDefaultLCID Lib "kernel32.dll" () As Integer

        ''' <summary>
        ''' lpnLength passes the buffer size in and comes back with the size needed when the buffer
        ''' is too small.
        ''' </summary>
        Public Declare Auto Function WNetGetConnection Lib "mpr.dll" (ByVal lpLocalName As String, ByVal lpRemoteName As StringBuilder, ByRef lpnLength As Integer) As Integer

        Public Declare Unicode Function GetCurrentThemeName Lib "uxtheme.dll" (ByVal pszThemeFileName As StringBuilder, ByVal cchMaxNameChars As Integer, ByVal pszColorBuff As StringBuilder, ByVal cchMaxColorChars As Integer, ByVal pszSizeBuff As StringBuilder, ByVal cchMaxSizeChars As Integer) As Integer

#End Region

    End Module

End Namespace
