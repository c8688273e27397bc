' Clears the highlighted current cell of the table that a script action points to, and returns
' True only when the clear runs with no recorded error. RetryGetTable finds the table using a new
' CMatchObject. SetSLI and SwitchToTargetIEServerTab must both succeed before ClearCurCell is
' called. Run-time errors go to a handler that stores the error number and resumes at the next
' statement. The exit label disposes the match object and writes the trace exit.
Option Strict Off
Option Explicit On

Imports GalvoTra

Partial Public Class CTarget_Browser
    Implements IDisposable
    '=========================================================================================================================================
    ' CLASS CTarget_Browser
    '
    ' DESCRIPTION OF CLASS: TARGET
    ' This class us used to create target objects that manage the relationship between Microsoft IE and the target dlls.
    '
    '' USAGE
    'This class is used by the FTComMan and is not used as a stand alone or directly by the developer.
    '
    '=========================================================================================================================================

#Region "Declarations"
#End Region
    'TARGET FUNCTION: Execute_ClearHighlight()
    Public Function Execute_ClearHighlight(ByRef objAction As FTScriptProject.CAction) As Boolean
        Dim objHTMLTable As FTScriptProject.CHTMLTable
        Dim objMO As JalriRel.CMatchObject
        Dim ColorCode As GalvoTra.genmTraceLineColor
        Dim lngErrNumber As Integer
        Dim strErrDescription As String

        On Error GoTo ErrorTag

        ColorCode = genmTraceLineColor.gecNone
        ' This is the default result, so every early jump to ExitTag returns False.
        Execute_ClearHighlight = False

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                Call mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 3, ColorCode)
            End If
        End If

        If objAction Is Nothing Then GoTo ExitTag

        'handle Table
        objMO = New JalriRel.CMatchObject
        ' The match object gets the same trace sink so the table lookup can log as well.
        objMO.Diagnostics = mobjDiagnostics

        objHTMLTable = RetryGetTable(objAction, True, objMO)
        If objHTMLTable Is Nothing Then
            ' When no table is found, SetSLI is still called with Nothing, but this branch never
            ' sets the result to True.
            If SetSLI(Nothing) = False Then
                GoTo ExitTag
            End If
        Else
            If SetSLI(objHTMLTable.Table) = False Then
                GoTo ExitTag
            End If

            If SwitchToTargetIEServerTab(objHTMLTable.Table) = False Then
                GoTo ExitTag
            End If

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "BEFORE CLEARING the HIGHLIGHT.", 3, venmColor:=ColorCode)
                End If
            End If

            objHTMLTable.ClearCurCell()
            ' If ClearCurCell raised an error, ErrorTag set lngErrNumber and resumed here, so a
            ' failed clear leaves the result False.
            If lngErrNumber = 0 Then Execute_ClearHighlight = True

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "AFTER CLEARING the HIGHLIGHT.", 3, venmColor:=ColorCode)
                End If
            End If
        End If

ExitTag:
        ' Errors during cleanup are ignored so they cannot send control back into ErrorTag once
        ' the result is settled.
        On Error Resume Next

        objHTMLTable = Nothing
        If Not objMO Is Nothing Then
            ' Early exits and resumed errors both reach ExitTag, so the match object is disposed
            ' on those paths.
            objMO.Dispose()
            objMO = Nothing
        End If

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                Call mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 0)
            End If
        End If

        Exit Function

ErrorTag:
        lngErrNumber = Err.Number
        strErrDescription = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDescription, 0, genmTraceLineColor.gecRed)
            End If
        End If
        ' Execution carries on with the statement after the one that failed instead of leaving the
        ' function.
        Resume Next
    End Function

End Class
