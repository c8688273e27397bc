Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Text
Imports GalvoTra
Imports JalriRel
Imports FTScriptProject

''' <summary>
''' The reports of the Reports menu: the project's tasks with their actions, its variables, and
''' its credentials.
''' </summary>
Partial Public Class CTarget

#Region "Reports"

    ''' <summary>
    ''' Builds the report of the type and shows it in a window, or with a file path writes it to
    ''' that file. False when there is nothing to report on (no project, or an unknown report type)
    ''' or the output fails. The menu never asks for print (blnPrintReport False).
    ''' </summary>
    Public Function DisplayReport(ByVal venmReportType As genmReportType, ByVal blnPrintReport As Boolean, ByVal strFilePath As String) As Boolean
        Dim strTitle As String = ""
        Dim strReport As String

        Try
            strReport = BuildReport(venmReportType, strTitle)
            If strReport = "" Then Return False

            If strFilePath <> "" Then
                File.WriteAllText(strFilePath, strReport)
            Else
                ShowReport(strTitle, strReport)
            End If
            Return True

        Catch objException As Exception
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Error: " & objException.Message, 0, 0, True)
            End If
            Return False
        End Try
    End Function

    Private Function BuildReport(ByVal venmReportType As genmReportType, ByRef strTitle As String) As String
        Dim sbReport As New StringBuilder
        Dim intLine As Integer

        If mobjScriptProject Is Nothing Then Return ""

        Select Case venmReportType
            Case genmReportType.ScriptReport
                strTitle = "Task Report"
                sbReport.AppendLine(strTitle & ": " & mobjScriptProject.ScriptProjectName)
                For Each objTaskGroup As CTaskGroup In mobjScriptProject.TaskGroups
                    sbReport.AppendLine()
                    sbReport.AppendLine("Task group: " & objTaskGroup.TaskGroupName)
                    For Each objTask As CTask In objTaskGroup.Tasks
                        sbReport.AppendLine("  Task: " & objTask.TaskName)
                        intLine = 0
                        For Each objAction As CAction In objTask
                            intLine += 1
                            sbReport.AppendLine("    " & intLine & ". " & ActionText(objAction))
                        Next
                    Next
                Next

            Case genmReportType.VariablesReport
                strTitle = "Variable Report"
                sbReport.AppendLine(strTitle & ": " & mobjScriptProject.ScriptProjectName)
                sbReport.AppendLine()
                If mobjScriptProject.Variables IsNot Nothing Then
                    For Each objVariable As CVariable In mobjScriptProject.Variables
                        sbReport.AppendLine(objVariable.Name & " = " & CStr(objVariable.Value & ""))
                    Next
                End If

            Case genmReportType.constREPORT_DATA
                ' The Reports menu's Credentials: the botflow's stored credentials (the main
                ' window's project keeps them, FOXProject.CProject.Credentials), never their secrets.
                strTitle = "Credential Report"
                sbReport.AppendLine(strTitle & ": " & mobjScriptProject.ScriptProjectName)
                sbReport.AppendLine()
                For Each objCredential As Object In CObj(mobjScriptProject).Credentials
                    sbReport.AppendLine(objCredential.Name & " (" & If(objCredential.Unlocked, "unlocked", "locked") & ")")
                Next

            Case Else
                Return ""
        End Select

        Return sbReport.ToString()
    End Function

    ''' <summary>The action's name and its first detail line, as the task editor lists it.</summary>
    Private Function ActionText(ByVal objAction As CAction) As String
        Dim strName As String = objAction.ActionTypeAsString
        Dim strDetail As String = objAction.GetDetailLineCaption(1)

        If mobjActionDefs IsNot Nothing Then strName = mobjActionDefs.RetrieveActionNameFromActionType(objAction.ActionType)
        If strDetail <> "" Then Return strName & " - " & strDetail
        Return strName
    End Function

    Private Shared Sub ShowReport(ByVal strTitle As String, ByVal strReport As String)
        Using frmReport As New Form
            Dim txtReport As New TextBox With {
                .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .WordWrap = False,
                .Dock = DockStyle.Fill, .Font = New Font(FontFamily.GenericMonospace, 9.0F), .Text = strReport}
            frmReport.Text = strTitle
            frmReport.Size = New Size(640, 480)
            frmReport.StartPosition = FormStartPosition.CenterScreen
            frmReport.Controls.Add(txtReport)
            AddHandler frmReport.Shown, Sub() txtReport.Select(0, 0)
            frmReport.ShowDialog()
        End Using
    End Sub

#End Region

End Class
