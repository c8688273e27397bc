' Low-word values of a WM_ACTIVATE wParam; the attribute silences the underscore naming rule.
Imports System.Diagnostics.CodeAnalysis

<SuppressMessage("Microsoft.Naming",
                 "CA1727:Do not use underscore in type name or member")>
Public Enum enmWM_ACTIVATE_Params
    WA_ACTIVE = &H1
    WA_CLICKACTIVE = &H2
    WA_INACTIVE = &H0
End Enum
