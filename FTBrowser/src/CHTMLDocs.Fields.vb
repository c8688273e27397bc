' Class-level objects CHTMLDocs' members use besides those declared in CHTMLDocs.vb
' (mobjDiagnostics comes from CGeneric_Collection).
Partial Public Class CHTMLDocs

    Private mobjSessionSettings As JalriRel.CSessionSettings
    Private mobjTargetBrowserHelper As CyleNo.CTargetBrowserHelper
    Private mobjWebBrowserEventHandler As QuataTia.CWebBrowserEventHandler

End Class
