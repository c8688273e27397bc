Imports System.Reflection
Imports FOXTechRPABot

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Bot listener "
    ' The bot listener (mobjBotListener, made in Init_App_DuringSplashScreen_InstantiateObjects_VerifyLicense)
    ' raises the manager's and the hub's requests on its connection's thread. Each is carried out on
    ' this form's thread through frmMain's private delegates (RunSoloJobDelegate ...), and the
    ' listener answers with the result.

    Private Sub mobjBotListener_ReceiveProject(ByRef objRemotableProjectCore As CRemotableProjectCore, ByVal strProjectID As String, ByRef intErrorCode As Integer, ByRef strErrorDescription As String, ByVal strProjectName As String, ByRef blnResult As Boolean) Handles mobjBotListener.ReceiveProject
        ' Without a session (the licence was refused) there is nothing to take the project in.
        ' ReceiveProjectFromMgr resumes after each error, so it would report success.
        If mobjSession Is Nothing OrElse mobjSession.Project Is Nothing Then
            intErrorCode = 91
            strErrorDescription = "The bot has no session to take the project in."
            blnResult = False
            Exit Sub
        End If
        ' Invoke writes the ByRef results back into the argument array.
        Dim objArgs As Object() = {objRemotableProjectCore, strProjectID, intErrorCode, strErrorDescription, strProjectName}
        blnResult = CBool(Me.Invoke(New ReceiveProjectFromMgrDelegate(AddressOf ReceiveProjectFromMgr), objArgs))
        intErrorCode = CInt(objArgs(2))
        strErrorDescription = CStr(objArgs(3))
    End Sub

    Private Sub mobjBotListener_RunSoloJob(ByVal intThreadID As Integer, ByRef objResult As Object()) Handles mobjBotListener.RunSoloJob
        objResult = CType(Me.Invoke(New RunSoloJobDelegate(AddressOf RunSoloJob), intThreadID), Object())
    End Sub

    Private Sub mobjBotListener_PauseRunningBot(ByVal intThreadID As Integer, ByRef objResult As Object()) Handles mobjBotListener.PauseRunningBot
        objResult = CType(Me.Invoke(New PauseRunningBotDelegate(AddressOf PauseRunningBot), intThreadID), Object())
    End Sub

    Private Sub mobjBotListener_ResumeRunningBot(ByVal intThreadID As Integer, ByRef objResult As Object()) Handles mobjBotListener.ResumeRunningBot
        objResult = CType(Me.Invoke(New ResumeRunningBotDelegate(AddressOf ResumeRunningBot), intThreadID), Object())
    End Sub

    ''' <summary>
    ''' Answers the bot's run state, its detail and the run's state. Read on the listener's thread:
    ''' this form's thread may be busy in a run.
    ''' </summary>
    Private Sub mobjBotListener_ReportBotRunState(ByVal intThreadID As Integer, ByRef objResult As Object()) Handles mobjBotListener.ReportBotRunState
        Dim venmRunState As genmRunState = genmRunState.Uninitialized
        If mobjSession IsNot Nothing AndAlso mobjSession.Run IsNot Nothing Then venmRunState = mobjSession.Run.RunState
        objResult = New Object() {mobjBotRunState.BotRunState, mobjBotRunState.BotRunState_Detail, venmRunState}
    End Sub

    ''' <summary>
    ''' Runs the project received from the manager from the top of its startup task (as
    ''' RunTestCode does) and returns the run's state when the run has ended or paused. Nothing
    ''' when no project is open (the listener then answers that it cannot).
    ''' </summary>
    Private Function RunSoloJob(ByVal intThreadID As Integer) As Object()
        On Error GoTo PROC_ERR

        If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceEnter(MethodBase.GetCurrentMethod(), , , intThreadID)
        If mobjSession Is Nothing OrElse mobjSession.Project Is Nothing OrElse mobjSession.Run Is Nothing OrElse Not mobjSession.Project.IsProjectOpen Then Return Nothing

        mobjSession.Run.ResetToTopOfStartupTask()
        mobjSession.Run.RunState = genmRunState.RunEverything
        mobjSession.Run.RunScriptProject(False, False)

        ' Ready for the next job (a paused run goes on with RESUME).
        mobjBotRunState.BotRunState = genmBotRunState.Idle
        mobjBotRunState.BotRunState_Detail = genmBotRunState_Detail.Idle_Default
        Return New Object() {mobjSession.Run.RunState}

PROC_ERR:
        If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        MyPrintErr(MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Return Nothing
    End Function

    ''' <summary>
    ''' Pauses the running botflow after its current action (the run of RunSoloJob or
    ''' ResumeRunningBot then returns); returns the run's state.
    ''' </summary>
    Private Function PauseRunningBot(ByVal intThreadID As Integer) As Object()
        If mobjSession Is Nothing OrElse mobjSession.Run Is Nothing Then Return Nothing
        mobjSession.Run.PauseRun()
        Return New Object() {mobjSession.Run.RunState}
    End Function

    ''' <summary>
    ''' Resumes a paused botflow at its next action; returns the run's state when the run has
    ''' ended or paused again.
    ''' </summary>
    Private Function ResumeRunningBot(ByVal intThreadID As Integer) As Object()
        If mobjSession Is Nothing OrElse mobjSession.Run Is Nothing Then Return Nothing
        If mobjSession.Run.RunState = genmRunState.Pause Then mobjSession.Run.RunScriptProject(False, False)
        Return New Object() {mobjSession.Run.RunState}
    End Function
#End Region

    ''' <summary>
    ''' After a publish change: the unpublished bar follows the project's publish state
    ''' (DoResize_Project lays it out from mblnBotFlowRequiresPublishing).
    ''' </summary>
    Private Sub UpdateControls_ProjectPublishedChange()
        On Error GoTo PROC_ERR
        If mobjSession IsNot Nothing AndAlso mobjSession.Project IsNot Nothing AndAlso mobjSession.Project.Publish IsNot Nothing Then
            mblnBotFlowRequiresPublishing = mobjSession.Project.Publish.RequiresPublishing
        End If
        DoResize_Project()
        Exit Sub
PROC_ERR:
        MyPrintErr(MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next
    End Sub

End Class
