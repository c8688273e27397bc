''' <summary>
''' Win32 window-style and system-parameter numbers used with GetWindowLong and
''' SystemParametersInfo.
''' </summary>
Module modWinConstants_Styles
    Public Const GWL_STYLE As Integer = -16
    Public Const WS_HSCROLL As Integer = &H100000
    Public Const WS_VSCROLL As Integer = &H200000
    Public Const WS_SYSMENU As Integer = &H80000
    Public Const SPI_GETWORKAREA As Integer = &H30
End Module
