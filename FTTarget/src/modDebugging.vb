' Builds readable debugging titles by joining a component name with a procedure name in square
' brackets.
Option Strict On
Option Explicit On 

Imports EvlaRo.CDiag


Public Module modDebugging

    ''' <summary>
    ''' A Nothing argument joins as an empty string, so ("frmX", Nothing) returns "frmX []".
    ''' </summary>
    Public Function MakeTitle(ByVal strComponent As String, ByVal strPROCEDURE As String) As String

        ' For ("frmX", "Load") this returns "frmX [Load]".
        MakeTitle = strComponent & " [" & strPROCEDURE & "]"

    End Function

    Public Sub PrintDebugMessage(ByVal objCurrentMethod As System.Reflection.MethodBase, ByVal lngErrNo As Long, ByVal strErrDescription As String)

    End Sub


End Module
