' Class-level objects CBrowsers' members use besides those declared in CBrowsers.vb
' (mobjDiagnostics comes from CGeneric_Collection).
Partial Public Class CBrowsers

    Private mobjSessionSettings As JalriRel.CSessionSettings
    Private mobjTargetBrowserHelper As CyleNo.CTargetBrowserHelper
    Private mobjShellWindowsEventHandler As QuataTia.CShellWindowsEventHandler

End Class
