' Class-level objects CHTMLDoc's members use: the trace, the session settings, the DOM helper
' and the document's HTML event handler object (created in New).
Partial Public Class CHTMLDoc

    Private mobjDiagnostics As EvlaRo.CDiag
    Private mobjSessionSettings As JalriRel.CSessionSettings
    Private mobjTargetBrowserHelper As CyleNo.CTargetBrowserHelper
    Private mobjHTMLDocEventHandler As QuataTia.CHTMLDocEventHandler

End Class
