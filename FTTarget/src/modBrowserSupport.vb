Option Strict On
Option Explicit On

''' <summary>
''' What the targeted browser supports (gclsBrowser). IS_BROWSER_SUPPORT_SINGLE_IE_TAB is True for a
''' browser configured with one tab per window: SwitchToTargetIEServerTab then switches no tab.
''' </summary>
Public Class CBrowserSupport
    Public Property IS_BROWSER_SUPPORT_SINGLE_IE_TAB As Boolean = False
End Class

Public Module modBrowserSupport
    Public gclsBrowser As New CBrowserSupport
End Module
