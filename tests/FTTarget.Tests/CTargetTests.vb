' Checks that the target writes its task report and its variable report for the project that
' NewTarget builds. Each test gets a fresh target and its own temp file, and Dispose releases the
' target and deletes the file.
Option Strict Off
Option Explicit On

Imports System.IO
Imports FTScriptProject
Imports GalvoTra
Imports Xunit

''' <summary>The session's target object's own jobs: the reports of the Reports menu.</summary>
Public Class CTargetTests
    Implements IDisposable

    Private ReadOnly mobjTarget As FTTarget.CTarget = NewTarget()
    Private ReadOnly mstrFile As String = Path.Combine(Path.GetTempPath(), "fttarget_report_" & Guid.NewGuid().ToString("N") & ".txt")

    Public Sub Dispose() Implements IDisposable.Dispose
        mobjTarget.Dispose()
        File.Delete(mstrFile)
    End Sub

    <Fact>
    Public Sub TaskAndVariableReportsListTheProjectsTasksActionsAndVariables()
        ' AsCurrentAction adds the FTP log-on action to task Main, so the task report has exactly
        ' one action to list, at position 1.
        AsCurrentAction(mobjTarget, NewAction(genmAction.actFtpLogOn, "FTP_LETTER", "A"))
        mobjTarget.ScriptProject.Variables.AddVariableByName("Total", genmVariableDataType.Lng, 42)

        Assert.True(mobjTarget.DisplayReport(genmReportType.constREPORT_TASK, False, mstrFile))
        Dim strReport As String = File.ReadAllText(mstrFile)
        Assert.Contains("  Task: Main", strReport)
        ' The expected line is built from the action definitions' own name for the type, so the
        ' check follows whatever name they hold.
        Assert.Contains("    1. " & mobjTarget.ActionDefs.RetrieveActionNameFromActionType(genmAction.actFtpLogOn), strReport)

        ' The same file is reused, and each report is read back right after it is written.
        Assert.True(mobjTarget.DisplayReport(genmReportType.constREPORT_VARIABLE, False, mstrFile))
        Assert.Contains("Total = 42", File.ReadAllText(mstrFile))
    End Sub

End Class
