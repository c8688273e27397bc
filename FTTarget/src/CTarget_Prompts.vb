Option Explicit On
Option Strict On

Imports JalriRel
Imports GalvoTra
Imports FTScriptProject
Imports FTWin32

<ComClass()> _
Partial Public Class CTarget_Prompts

#Region "Class-level variables"

    ''' <summary>
    ''' Created in the constructor. If that creation throws, the exception is swallowed and this
    ''' stays Nothing, yet the Diagnostics setter and HandleErrorCondition both dereference it.
    ''' </summary>
    Private mobjFTWin32 As CWin32Helper
    Private mobjRunSettings As CRunSettings
    Private mobjStack As CStack
    Private mobjActionDefs As CActionDefs
    Private mobjDiagnostics As EvlaRo.CDiag

#End Region

#Region "Events"

    ''' <summary>
    ''' Raised by HandleErrorCondition with True and code 999 only when the action's error handling
    ''' is Stop and the run state is not STOP.
    ''' </summary>
    Public Event FTAbortProject(ByVal blnAbortScript As Boolean, ByVal intErrCode As Integer)
    ''' <summary>
    ''' Raised after FTAbortProject with error number 0 and flags 48, and only when the message text
    ''' is not empty.
    ''' </summary>
    Public Event FTError(ByVal strMsg As String, ByVal strMsgTitle As String, ByVal intErrNum As Integer, ByVal intFlags As Integer)

#End Region

#Region "Properties"

    Public Property ActionDefs() As CActionDefs
        Get
            ActionDefs = mobjActionDefs
        End Get
        Set(ByVal objActionDefs As CActionDefs)
            mobjActionDefs = objActionDefs
        End Set
    End Property

    Public Property Diagnostics() As EvlaRo.CDiag
        Get
            Diagnostics = mobjDiagnostics
        End Get
        Set(ByVal value As EvlaRo.CDiag)
            mobjDiagnostics = value

            ' Hands the same diagnostics object to the Win32 helper so both trace to one place.
            mobjFTWin32.Diagnostics = value
        End Set
    End Property

    Public Property RunSettings() As CRunSettings
        Get
            RunSettings = mobjRunSettings
        End Get
        Set(ByVal value As CRunSettings)
            mobjRunSettings = value
        End Set
    End Property

    Public Property Stack() As CStack
        Get
            Stack = mobjStack
        End Get
        Set(ByVal value As CStack)
            mobjStack = value
        End Set
    End Property

#End Region

#Region "Constructors & destructors"

    Public Sub New()
        MyBase.New()

        'Initialize class-level variables.
        mobjDiagnostics = Nothing

        ' Any failure creating the helper is ignored, so construction always succeeds but the
        ' helper may then be Nothing.
        Try
            mobjFTWin32 = New CWin32Helper
        Catch exException As Exception
        End Try

    End Sub

#End Region

#Region "Execute Actions Region"

    '--------------------------------------------------------------
    'Purpose:   This function shows a FoxTrot "question action" to
    '           the end-user.
    'Accepts:   A FoxTrot CAction object from the 'Action Queue'
    '           collection, blank string variables for the 'answer',
    '           and the returned 'error message' if this function fails.
    'Returns:   Boolean FALSE if the function does not execute, or if
    '           the end-user selects the 'cancel' button on the dialog.
    '           Returns TRUE on success.
    '--------------------------------------------------------------
    Public Function Execute_Question _
    (ByRef objAction As CAction, _
    ByRef strAnswer As String, _
    ByRef strErrMsg As String) As Boolean

        'Variables in Execute_Question method.
        Dim blnReturnCode As Boolean = False
        ' Error handling starts after these declarations. A Nothing objAction therefore fails on
        ' the ActionType check, goes to ErrorHandler and returns False with strErrMsg set.
        Dim objConstants As MiraRex.CConstants = Nothing
        Dim strQuestion As String = String.Empty
        Dim strQuestionPlainText As String = String.Empty
        Dim strAnswers As String = String.Empty
        Dim strDefaultAnswer As String = String.Empty
        Dim strCancelAnswer As String = String.Empty
        ' Stays Nothing when the action type check fails or an error comes before the form is
        ' created; the cleanup at ResumeNormal tolerates that.
        Dim objQuestionAction As frmPrompt_QuestionAction = Nothing

        'To prevent runtime errors.
        On Error GoTo ErrorHandler

        'Raise DiagMsgs at start.
        If Not mobjDiagnostics Is Nothing Then
            If (mobjDiagnostics.IsTraceOn) Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod())
            End If
        End If

        'Validate that this function is executing the correct action type.
        If objAction.ActionType <> genmAction.Question Then

            'Raise DiagMsgs.
            If Not mobjDiagnostics Is Nothing Then
                If (mobjDiagnostics.IsTraceOn) Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                                 "ABORTING ->  Action is NOT of type genmAction.Question!")
                End If
            End If

        Else

            '------------------------------------------------------------------
            'Reference the FoxTrot constants module for easier access to our
            'constants below.
            '------------------------------------------------------------------
            objConstants = New MiraRex.CConstants

            '------------------------------------------------------------------
            'Set all the question action's ExtProp values into local variables.
            '------------------------------------------------------------------
            With objAction.ExtProp
                ' Keys come from CConstants. If a lookup yields Nothing, the ToString call raises
                ' and control passes to ErrorHandler.
                strQuestionPlainText = .Value(objConstants.GetConst(MiraRex.CConstants.genm.strQUESTIONPLAINTEXT).ToString).ToString
                strQuestion = .Value(objConstants.GetConst(MiraRex.CConstants.genm.strQUESTION).ToString).ToString
                strAnswers = .Value(objConstants.GetConst(MiraRex.CConstants.genm.strANSWERS).ToString).ToString
                strDefaultAnswer = .Value(objConstants.GetConst(MiraRex.CConstants.genm.strDEFAULTANSWER).ToString).ToString
                strCancelAnswer = .Value(objConstants.GetConst(MiraRex.CConstants.genm.strCANCELANSWER).ToString).ToString
            End With

            'Raise DiagMsgs.
            If Not mobjDiagnostics Is Nothing Then
                If (mobjDiagnostics.IsTraceOn) Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                                 "VALUES BEFORE TRANSLATING TOKENS:")
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                                 "strQuestionPlainText -> '" & strQuestionPlainText & "'")
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                                 "strQuestion -> '" & strQuestion & "'")
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                                 "strAnswers -> '" & strAnswers & "'")
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                                 "strDefaultAnswer -> '" & strDefaultAnswer & "'")
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                                 "strCancelAnswer -> '" & strCancelAnswer & "'")
                End If
            End If

            '------------------------------------------------------------------
            'Translate tokens in the answers properties.
            '------------------------------------------------------------------
            With mobjRunSettings.Core
                ' Tokens are replaced only in the three answer strings; the question text reaches
                ' InitializePrompt as read. This has to run before InitializePrompt so the prompt
                ' receives the final values.
                strAnswers = .TranslateEntireString(strAnswers)
                strDefaultAnswer = .TranslateEntireString(strDefaultAnswer)
                strCancelAnswer = .TranslateEntireString(strCancelAnswer)
            End With

            'Raise DiagMsgs.
            If Not mobjDiagnostics Is Nothing Then
                If (mobjDiagnostics.IsTraceOn) Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                             "VALUES AFTER TRANSLATING TOKENS:")
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                                 "strAnswers -> '" & strAnswers & "'")
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                                 "strDefaultAnswer -> '" & strDefaultAnswer & "'")
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                                 "strCancelAnswer -> '" & strCancelAnswer & "'")
                End If
            End If

            '------------------------------------------------------------------
            'If everything is OK thus far, then the question action should
            'still execute.
            '------------------------------------------------------------------

            'Create a new instance of the frmPrompt_Question action prompt.
            objQuestionAction = New frmPrompt_QuestionAction

            With objQuestionAction

                'Set local properties of the object.
                .RunSettings = mobjRunSettings

                'Call the populate method to allow the user to pick an answer.
                .InitializePrompt(strQuestion, strAnswers, strDefaultAnswer, strCancelAnswer)
                ' InitializePrompt can set the error flag in RunSettings. Jumping out here skips
                ' the dialog, leaves the return value False and the answer empty, and lets
                ' HandleErrorCondition run at ResumeNormal.
                If mobjRunSettings.Error_Action.ErrorOccurred = True Then GoTo ResumeNormal

                'Display the prompt to the user.
                .ShowDialog()

                'Set the final answer.
                strAnswer = .FinalAnswer

            End With

            'Set the 'return code' value to TRUE to respond to the script engine.
            blnReturnCode = True

        End If

' Shared exit for success, a wrong action type, a prompt setup error and ErrorHandler. Resume Next
' keeps a failure during cleanup from re-entering the handler.
ResumeNormal:

        'Resume normal error handling.
        On Error Resume Next

        'Refresh RunSettings values.
        mobjRunSettings.UpdateExecutionStatus("")

        'Destroy the objQuestionAction Form instance.
        If Not objQuestionAction Is Nothing Then objQuestionAction.Dispose()
        objQuestionAction = Nothing

        'Destroy objects instantiated above.
        objConstants = Nothing

        'Raise DiagMsgs.
        If Not mobjDiagnostics Is Nothing Then
            If (mobjDiagnostics.IsTraceOn) Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Returning " & blnReturnCode.ToString & ".")
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod())
            End If
        End If

        'Return *any* answer as a zero-length string if the function does *not* successfully execute.
        If blnReturnCode = False Then strAnswer = String.Empty

        'Check whether an error occurred, and warrants program execution to stop immediately.
        If mobjRunSettings.Error_Action.ErrorOccurred = True Then
            ' Runs whenever the RunSettings error flag is set, even after a prompt that returned
            ' an answer. ErrorHandler itself never sets that flag.
            HandleErrorCondition("The question action failed to execute.")
        End If

        'Return the output value of 'blnReturnCode'.
        Execute_Question = blnReturnCode
        ' Keeps the normal path from falling into ErrorHandler.
        Exit Function

ErrorHandler:

        'Save Err object information.
        Dim lngOrigErrNum As Integer = Err.Number
        ' Err is copied before any other call, since those calls can reset it.
        Dim strOrigErrDescrip As String = Err.Description

        'Raise DiagMsgs.
        If Not mobjDiagnostics Is Nothing Then
            If (mobjDiagnostics.IsTraceOn) Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngOrigErrNum, strOrigErrDescrip)
            End If
        End If

        'Return error information to the user.
        strErrMsg = "An unexpected error occurred."

        'SHOW ERROR MESSAGE - DEBUG MODE ONLY!
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), lngOrigErrNum, strOrigErrDescrip)
        ' Returns through ResumeNormal, so cleanup and exit tracing always run and the result is
        ' False with an empty answer.
        GoTo ResumeNormal

    End Function

    '------------------------------------------------------------------
    'This procedure will stop script execution if it has been determined
    'that the script needs to stop because of a fatal error, depending
    'upon the value of the 'Global Error Handling Option' selected by
    'the author.
    '------------------------------------------------------------------
    Public Sub HandleErrorCondition(ByRef strCustomErrMsg As String)

        'Variables in HandleErrorCondition method.
        Dim strErrMsg As String

        'To prevent runtime errors within this function.
        On Error GoTo ErrorHandler

        'If 'stop running script' is set, then notify the 'driver' to
        'stop the script.
        Select Case DirectCast(mobjStack.GetCurrentActionToExecute.ExtProp.Value("ERRORHANDLING"), genmActionErrorHandlingOptions)

            'If the script must stop when this error occurs, then build
            'an error message to include the action name, line number, and
            'task name.
            Case genmActionErrorHandlingOptions.Stop
                'Only send an error message if the user presses the [STOP]
                'button.  Otherwise, this error message will appear on screen
                'right after the message that the user clicks on.
                If mobjRunSettings.RunState <> genmRunState.STOP Then

                    'Properly abort the script.
                    RaiseEvent FTAbortProject(True, 999)

                    'Build a default error message format.
                    strErrMsg = "The script has been stopped.  "
                    ' The abort event is raised before this message is built, so listeners learn
                    ' of the abort first. When the run state is already STOP, the message is only
                    ' the custom text, and an empty custom text raises no FTError.
                    strErrMsg &= strCustomErrMsg
                    With mobjStack
                        'If an erroring action is from a task, then add this
                        'information to the custom error message.
                        If .GetCurrentTaskTypeToExecute = genmTaskType.Task Then
                            strErrMsg = strErrMsg & vbCrLf & vbCrLf & "The problem occurred on step " & _
                                .GetTopStackItem.ActionPointer & " of the " & _
                                mobjActionDefs.RetrieveActionNameFromActionType(genmAction.RunTask) & " on line " & _
                                (.StackItems(.StackItems.StackCount - 1).ActionPointer - 1) & " in the task named " & _
                                mobjFTWin32.QuoteWrap(.StackItems(.StackItems.StackCount - 1).TaskName, True) & "."
                        Else
                            'Otherwise, the action was 'nested', and the line
                            'number is everything displayed in the task.
                            strErrMsg = strErrMsg & vbCrLf & vbCrLf & "The problem occurred on line " & _
                            .GetTopStackItem.ActionPointer & " in the task named " & _
                            mobjFTWin32.QuoteWrap(.GetTopStackItem.TaskName, True) & "."
                        End If
                    End With

                Else

                    'End-user clicked [STOP] button, so just notify the user
                    'that the script is ending prematurely.
                    strErrMsg = strCustomErrMsg

                End If

                'Send an error message (if any).
                If strErrMsg <> "" Then RaiseEvent FTError(strErrMsg, "Foxtrot", 0, 48)

            ' Continue, and any value with no matching Case, leaves the error unreported.
            Case genmActionErrorHandlingOptions.Continue

                'Do nothing.

        End Select

ResumeNormal:

        'Resume normal error handling.
        On Error Resume Next

        ' Keeps the normal path out of ErrorHandler.
        Exit Sub

ErrorHandler:

        'Save Err object information.
        Dim lngOrigErrNum As Integer = Err.Number
        Dim strOrigErrDescrip As String = Err.Description

        'Raise DiagMsgs.
        If Not mobjDiagnostics Is Nothing Then
            If (mobjDiagnostics.IsTraceOn) Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngOrigErrNum, strOrigErrDescrip)
            End If
        End If

        ' Continues after the failing statement, so errors in this method are traced but not
        ' passed to the caller.
        Resume Next

    End Sub

#End Region

End Class
