Option Strict Off
Option Explicit On

Imports JalriRel

Partial Public Class CEngine_Tokens

    ' Trace indent of the special-item functions that don't declare their own.
    Private Const cintTraceDepth As Integer = 0

    ''' <summary>
    ''' Fills the optional parameters of And, Or and None that the formula left out with the value
    ''' that leaves the result unchanged (True for And, False for Or and None), so that the
    ''' evaluation finds a value in every parameter.
    ''' </summary>
    Private Sub UpdateDefaultParameters(ByRef aryFunctionParams() As String, ByRef objFunctionDef As CFunctionDef)
        Dim strDefault As String
        Dim intIndex As Integer

        On Error GoTo ErrorHandler

        If UCase(objFunctionDef.FunctionName) = "AND" Then
            strDefault = CStr(True)
        Else
            strDefault = CStr(False)
        End If

        ' The array is 0-based, the definition's parameters are 1-based.
        For intIndex = 0 To UBound(aryFunctionParams)
            If intIndex + 1 <= objFunctionDef.ParamCount Then
                If objFunctionDef.ParamOptional(intIndex + 1) And Trim(aryFunctionParams(intIndex) & "") = "" Then
                    aryFunctionParams(intIndex) = strDefault
                End If
            End If
        Next
        Exit Sub

ErrorHandler:
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        End If
    End Sub

End Class
