' Joins a component name and a procedure name into one bracketed title string for debug output.
Option Explicit On
Option Strict On
Public Module modDebugging


    Public Function MakeTitle(strComponent As String, strPROCEDURE As String) As String

        ' Example: "CTips" and "AddTip" give "CTips [AddTip]".
        MakeTitle = strComponent & " [" & strPROCEDURE & "]"

    End Function

    Public Sub PrintDebugMessage(objCurrentMethod As System.Reflection.MethodBase, lngErrNo As Long, strErrDescription As String)

    End Sub


End Module
