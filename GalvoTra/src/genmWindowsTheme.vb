''' <summary>
''' Numbers eight themes from 1 to 8 with no 0 member, so an unset value matches no theme.
''' </summary>
Public Enum genmWindowsTheme
    WindowsClassic = 1
    XPBlue = 2
    XPGreen = 3
    XPSilver = 4
    NoColor = 5
    WinVistaHomeSteadGreen = 6
    WinVistaMetallicSilver = 7
    WinVistaStandardBlue = 8
End Enum
