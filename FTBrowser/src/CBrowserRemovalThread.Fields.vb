' The trace object of a removal thread (set through its Diagnostics property).
Partial Public Class CBrowserRemovalThread

    Private mobjDiagnostics As EvlaRo.CDiag

End Class
