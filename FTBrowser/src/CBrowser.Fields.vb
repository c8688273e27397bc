' Class-level objects CBrowser's members use: the trace, the session settings, the DOM helper
' and the browser event handler object (created in New, handed to mobjHTMLDocs).
Partial Public Class CBrowser

    Private mobjDiagnostics As EvlaRo.CDiag
    Private mobjSessionSettings As JalriRel.CSessionSettings
    Private mobjTargetBrowserHelper As CyleNo.CTargetBrowserHelper
    Private mobjWebBrowserEventHandler As QuataTia.CWebBrowserEventHandler

End Class
