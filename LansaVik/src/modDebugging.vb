' Builds a title string that joins a component name with its procedure name in square brackets.
Option Strict On
Option Explicit On
Imports System.Reflection

Public Module modDebugging

    ''' <summary>
    ''' Because &amp; treats Nothing as an empty string, a missing name still yields the brackets,
    ''' e.g. MakeTitle(Nothing, "X") returns " [X]".
    ''' </summary>
    Public Function MakeTitle(ByVal strComponent As String, _
            ByVal strPROCEDURE As String) As String

        ' For example, MakeTitle("Session", "Connect") returns "Session [Connect]".
        MakeTitle = strComponent & " [" & strPROCEDURE & "]"

    End Function

    Public Sub PrintDebugMessage(ByVal objCurrentMethod As MethodBase, ByVal lngErrNo As Long, _
                                 ByVal strErrDescription As String)


    End Sub

End Module
