Imports EvlaRo
Imports GalvoTra
Imports FTWin32
Imports mshtml
Imports System.Reflection
Imports System.Runtime.InteropServices

Partial Public Class CTargetBrowserHelper

    ' Declare Class Objects
    ' ---------------------

    ' #############################################################################################################
    ' FUNCTION IsTableElem - Checks the HTML Element if it is of type Table
    '
    ' Parameters: 
    ' objHtmlElem                                   : In: HTML Element to Check from the DOM
    '
    ' #############################################################################################################
    Public Function IsTableElem(ByVal objHTMLElem As IHTMLElement) As Boolean
        On Error GoTo MyTestExit

        IsTableElem = False

        ' Nothing counts as not a table, without reading tagName.
        If objHTMLElem Is Nothing Then

        ElseIf UCase(objHTMLElem.tagName) = "TABLE" Then
            IsTableElem = True
        End If

        On Error Resume Next

        Exit Function

MyTestExit:

        ' Err is copied first so the diagnostics calls cannot overwrite the number and
        ' description before they are logged.
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Not mobjDiagnostics Is Nothing Then

            If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.cstrTraceLineColorBlack)

        End If

        ' Execution leaves the function here, so a failed tagName read leaves the
        ' result False and the function still returns normally.
        Exit Function

    End Function


End Class
