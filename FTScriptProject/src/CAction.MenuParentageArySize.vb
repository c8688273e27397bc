' Resizes two parallel menu-parentage arrays to a given depth, keeping their existing entries, and
' logs any error to the diagnostics trace.
Option Strict Off
Option Explicit On

Imports JalriRel.CProperty
Imports EvlaRo.CStackItem
Imports GalvoTra
Imports FTScriptProject.CAction_BrowserTables
Imports FTScriptProject.CAction_PropWindowTable
Imports System.Reflection.MethodBase

Partial Public Class CAction

    Public Delegate Sub ItemChangedEventHandler()

    Private Sub SetMenuParentageArySize(intMenuParentageArySize As Integer)
        On Error GoTo LErrorHandler
        ' We have to preserve a parentage depth of at least 0.
        If intMenuParentageArySize < 0 Then intMenuParentageArySize = 0
        mintMenuParentageDepth = intMenuParentageArySize
        ' The depth is the upper bound, so depth 2 gives three slots (0 to 2) in each array.
        ReDim Preserve maryParentMenuCaption(mintMenuParentageDepth)
        ReDim Preserve maryParentMenuMatchPosition(mintMenuParentageDepth)
        Exit Sub

LErrorHandler:
        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(GetCurrentMethod(), "Error = '" & Err.ToString & "'", 0, 0, False, 0, True, False)
        End If
        ' Resume Next continues after the failing statement, so the remaining resize steps still
        ' run.
        Resume Next
    End Sub

End Class
