Option Strict On
Option Explicit On
Imports System.Reflection

''' <summary>
''' The part's own debug output for errors its error handlers absorb: one line on the debug
''' listeners with the class, the procedure, the error number and its description.
''' </summary>
Public Module modDebugging

    Public Function MakeTitle(ByVal strComponent As String, ByVal strPROCEDURE As String) As String
        ' For example, MakeTitle("CUser", "Copy") returns "CUser [Copy]".
        MakeTitle = strComponent & " [" & strPROCEDURE & "]"
    End Function

    Public Sub PrintDebugMessage(ByVal objCurrentMethod As MethodBase, ByVal lngErrNo As Long, ByVal strErrDescription As String)
        Dim strComponent As String = ""
        Dim strProcedure As String = ""

        If objCurrentMethod IsNot Nothing Then
            strProcedure = objCurrentMethod.Name
            If objCurrentMethod.DeclaringType IsNot Nothing Then strComponent = objCurrentMethod.DeclaringType.Name
        End If

        System.Diagnostics.Debug.WriteLine(":.PrintDebugMessage.>" & MakeTitle(strComponent, strProcedure) & " ErrNo: " & lngErrNo & " ErrMsg: " & strErrDescription)
    End Sub

End Module
