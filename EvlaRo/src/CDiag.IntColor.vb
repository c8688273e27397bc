Option Strict Off
Option Explicit On

Imports GalvoTra

''' <summary>
''' AddTraceEnter/AddTraceExit called with the line color as a plain number, e.g.
''' AddTraceEnter(objMethodBase, 0, 6): without these, that call fits both the color overload and the
''' detail-text overload only by narrowing and is ambiguous.
''' </summary>
Partial Public Class CDiag

    Public Sub AddTraceEnter(ByVal objMethodBase As System.Reflection.MethodBase, ByVal intIndentLev As Int32, ByVal intColor As Int32)
        Call AddTraceEnter(objMethodBase, intIndentLev, CType(intColor, genmTraceLineColor))
    End Sub

    Public Sub AddTraceExit(ByVal objMethodBase As System.Reflection.MethodBase, ByVal intIndentLev As Int32, ByVal intColor As Int32)
        Call AddTraceExit(objMethodBase, intIndentLev, CType(intColor, genmTraceLineColor))
    End Sub

End Class
