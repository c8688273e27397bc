' Carries out the run's actions that need no outside target: message boxes, the on-screen box,
' email and text messages, speech and sound, VBScript, calculations and formulas, the error task,
' main-window commands and diagnostics. DispatchFeedbackAction switches on the action kind. It
' returns True, or False with strError set, when it handled the kind, and Nothing when the kind
' belongs elsewhere. Most handlers translate their properties first, then check
' Error_Action.ErrorOccurred and turn a recorded error into failure text through Failed before any
' side effect. The script control's FTError handler records script errors in that same place.
' KeepErrorPosition must have saved the call stack before ResumeScript can rebuild it.
Option Explicit On

Imports System.Reflection

Namespace Global.FOXSession

    Partial Public Class CRun

        ''' <summary>The session's script control: formulas, calculations and Run VBScript; its script errors fail the action.</summary>
        Private WithEvents mobjEngine_ScriptControl As JalriRel.CEngine_ScriptControl
        ''' <summary>Where the action that started the error task stood (task, line; the bottom level first).</summary>
        Private mobjErrorPosition As New List(Of Tuple(Of String, Integer))

        ''' <summary>Runs the feedback, email, programming, error, Foxtrot and diagnostics actions. Nothing when the kind is not one of them.</summary>
        Private Function DispatchFeedbackAction(ByVal objAction As FTScriptProject.CAction, ByVal objTask As FTScriptProject.CTask, ByVal intLine As Integer,
                                              ByRef intJumpTo As Integer, ByRef blnStackChanged As Boolean, ByRef strError As String) As Boolean?
            ' Kept in a local because the error-task, save and close branches use the project
            ' several times.
            Dim objProject As FTScriptProject.CProject = mobjSession.Project

            ' A kind that matches no Case falls out to Nothing, which tells the caller that
            ' another dispatcher must take the action.
            Select Case objAction.ActionType
                ' ---- Display and feedback ----
                Case FOXEnum.genmAction.actShowMessage
                    ' Both texts are translated before ErrorOccurred is checked, so an error
                    ' raised while translating either one fails the action before any box is
                    ' shown.
                    Dim strMessage As String = Translate(PropText(objAction, "MESSAGE"))
                    Dim strTitle As String = Translate(PropText(objAction, "TITLE"))
                    If mobjRunSettings.Error_Action.ErrorOccurred Then Return Failed(strError)
                    ' ICON is read with Val, so an empty or non-numeric value becomes style 0;
                    ' MsgBox is modal and returns only when the user closes the box.
                    MsgBox(strMessage, CType(CInt(Val(PropText(objAction, "ICON"))), MsgBoxStyle), strTitle)
                    Return True

                Case FOXEnum.genmAction.actBox
                    With mobjSession.Target.Target_Box
                        ' Each box setting is an enum value stored as text; Val turns empty or
                        ' non-numeric text into 0 before the cast.
                        .BoxColor = CType(CInt(Val(PropText(objAction, "BOXCOLOR"))), FOXEnum.genmBoxColor)
                        .BoxThickness = CType(CInt(Val(PropText(objAction, "BOXTHICKNESS"))), FOXEnum.genmBoxThickness)
                        .BoxTransparency = CType(CInt(Val(PropText(objAction, "BOXTRANSPARENCY"))), FOXEnum.genmBoxTransparency)
                        .BoxDisplayTimeType = CType(CInt(Val(PropText(objAction, "BOXDISPLAYTIMETYPE"))), FOXEnum.genmBoxDisplayTimeType)
                        ' Only the display time is translated, so it alone may come from a
                        ' variable; the other box settings are taken literally.
                        .DisplayTime = Val(Translate(PropText(objAction, "BOXDISPLAYTIME")))
                        ' The settings are written onto the session's shared Target_Box before
                        ' drawing, so they stay set on it for later box actions until overwritten.
                        Return .DisplayBoxOnAllScreens(strError)
                    End With

                Case FOXEnum.genmAction.actEmail
                    Return SendEmail(objAction, strError)

                Case FOXEnum.genmAction.actTextMessage
                    Return SendTextMessage(objAction, strError)

                Case FOXEnum.genmAction.actSpeak
                    Dim strText As String = Translate(PropText(objAction, "TEXTTOSPEAK"))
                    If mobjRunSettings.Error_Action.ErrorOccurred Then Return Failed(strError)
                    SoundDevice.CSoundDevice.Speak(strText)
                    Return True

                Case FOXEnum.genmAction.actPlaySound
                    ' The device is unmuted only when AUTOUNMUTE is set and it is actually muted;
                    ' it stays unmuted after the sound ends.
                    If PropFlag(objAction, "AUTOUNMUTE") AndAlso SoundDevice.CSoundDevice.Muted Then SoundDevice.CSoundDevice.SetMute(False)
                    ' The sound the action's SOUND holds (its number or its name), played by its name.
                    Dim venmSound As FOXEnum.genmSounds = CType([Enum].Parse(GetType(FOXEnum.genmSounds), PropText(objAction, "SOUND"), True), FOXEnum.genmSounds)
                    ' Enum.Parse accepts the value's number or its name, ignoring case. The first
                    ' enum name without an underscore whose value matches is then played, so a
                    ' name containing an underscore that shares its value with a plain name is
                    ' never sent.
                    SoundDevice.CSoundDevice.PlaySound([Enum].GetNames(GetType(FOXEnum.genmSounds)).First(Function(strName) Not strName.Contains("_") AndAlso [Enum].Parse(GetType(FOXEnum.genmSounds), strName).Equals(venmSound)))
                    Return True

                Case FOXEnum.genmAction.actMuteUnmute
                    ' Mute and Unmute set the state outright; every other TYPE value toggles the
                    ' current state.
                    Select Case CType(CInt(Val(PropText(objAction, "TYPE"))), FOXEnum.genmMuteUnmuteType)
                        Case FOXEnum.genmMuteUnmuteType.Mute
                            SoundDevice.CSoundDevice.SetMute(True)
                        Case FOXEnum.genmMuteUnmuteType.Unmute
                            SoundDevice.CSoundDevice.SetMute(False)
                        Case Else
                            SoundDevice.CSoundDevice.SetMute(Not SoundDevice.CSoundDevice.Muted)
                    End Select
                    Return True

                ' ---- Programming ----
                Case FOXEnum.genmAction.actRunVBScript
                    Dim blnRan As Boolean
                    ' An external file is run by its translated path and checked only afterwards.
                    ' Inline code is translated first, so a translation error stops it before
                    ' Execute.
                    If PropFlag(objAction, "USEEXTERNALFILE") Then
                        blnRan = mobjEngine_ScriptControl.RunVBScriptFile(Translate(PropText(objAction, "EXTERNALFILEPATH")))
                    Else
                        Dim strCode As String = Translate(PropText(objAction, "CODE"))
                        If mobjRunSettings.Error_Action.ErrorOccurred Then Return Failed(strError)
                        blnRan = mobjEngine_ScriptControl.Execute(strCode)
                    End If
                    ' Success needs both the engine's True and no error recorded through the
                    ' FTError handler while the script ran.
                    If blnRan AndAlso Not mobjRunSettings.Error_Action.ErrorOccurred Then Return True
                    ' When the engine reports failure without recording an error, the generic text
                    ' is used; otherwise Failed supplies the recorded script error.
                    If Not mobjRunSettings.Error_Action.ErrorOccurred Then strError = "The VBScript did not run." Else Call Failed(strError)
                    Return False

                Case FOXEnum.genmAction.actDdeCommand
                    ' A DDE conversation needs a Windows application answering on the channel; none does here.
                    strError = "No application answers the DDE channel " & Translate(PropText(objAction, "CHANNEL")) & ": the command " &
                               Translate(PropText(objAction, "COMMAND")) & " was not sent."
                    ' The kind always fails, whatever its properties; the channel and command are
                    ' translated only to name them in the message.
                    Return False

                ' ---- Data: calculations and formulas ----
                Case FOXEnum.genmAction.actCalculation
                    Dim strEquation As String = Translate(PropText(objAction, "EQUATION"))
                    Dim objResult As Object = Nothing
                    If mobjRunSettings.Error_Action.ErrorOccurred Then Return Failed(strError)
                    ' Evaluate reports script errors through the FTError handler rather than a
                    ' return value. ErrorOccurred is therefore checked both after translating and
                    ' after evaluating.
                    mobjEngine_ScriptControl.Evaluate(strEquation, objResult)
                    If mobjRunSettings.Error_Action.ErrorOccurred Then Return Failed(strError)
                    ' Evaluate fills objResult by reference, and the result is stored as text; for
                    ' example, an equation giving 7 stores "7".
                    Call StoreIn(PropText(objAction, "DESTINATION"), CStr(objResult))
                    Return True

                Case FOXEnum.genmAction.actFormula
                    Dim strFormula As String = PropText(objAction, "FORMULA").Trim
                    ' The trimmed FORMULA is wrapped before translating: "A+B" becomes "[?A+B]",
                    ' while text already starting with "[?" is left as is. The translated text is
                    ' what gets stored.
                    If Not strFormula.StartsWith("[?") Then strFormula = "[?" & strFormula & "]"
                    strFormula = Translate(strFormula)
                    If mobjRunSettings.Error_Action.ErrorOccurred Then Return Failed(strError)
                    Call StoreIn(PropText(objAction, "SENDRESULTSTO"), strFormula)
                    Return True

                ' ---- Errors: the botflow's error task ----
                Case FOXEnum.genmAction.actSetErrorTask
                    ' The name may come from a variable, so it is translated before the existence
                    ' check.
                    Dim strTaskName As String = Translate(PropText(objAction, "TASKNAME"))
                    If Not objProject.TaskExists(strTaskName) Then
                        strError = "There is no task named " & strTaskName
                        Return False
                    End If
                    ' The task's own TaskName is passed rather than the translated text, so the
                    ' stored name keeps the task's spelling; SetErrorTask's result is the action's
                    ' result.
                    Return objProject.SetErrorTask(objProject.Task(strTaskName).TaskName, True, False, True)

                Case FOXEnum.genmAction.actClearErrorTask
                    objProject.ClearErrorTask(False)
                    Return True

                Case FOXEnum.genmAction.actResumeScript
                    ' ResumeScript always sets blnStackChanged through this ByRef, whichever
                    ' resume type it takes.
                    Return ResumeScript(objAction, blnStackChanged, strError)

                ' ---- Foxtrot: the main window's own commands ----
                Case FOXEnum.genmAction.actSaveProject
                    ' With ONLYWHENRUNNING set, stepping through the botflow skips the save and
                    ' counts as success.
                    If PropFlag(objAction, "ONLYWHENRUNNING") AndAlso RunState = FOXEnum.genmRunState.genmRunStateStep Then Return True
                    ' Only a No from SaveProject counts as failure; success is judged by strError
                    ' being empty, so this relies on strError arriving empty.
                    If objProject.SaveProject(False, True, True, True) = MsgBoxResult.No Then strError = "The botflow could not be saved to " & objProject.FullPath
                    Return strError = ""

                Case FOXEnum.genmAction.actSwitchView
                    ' The view change is only requested of the session, so the action succeeds
                    ' without waiting for it.
                    mobjSession.RequestViewChange(CType(CInt(Val(PropText(objAction, "SWITCHVIEW"))), FOXEnum.genmViewCenterView))
                    Return True

                Case FOXEnum.genmAction.actPrintReport
                    ' A False from DisplayReport means there is no report of that kind; the raw,
                    ' untranslated REPORTTOPRINT value is named in the error.
                    If mobjSession.Target.DisplayReport(CType(CInt(Val(PropText(objAction, "REPORTTOPRINT"))), FOXEnum.genmReportType), True, "") Then Return True
                    strError = "There is no report of this kind to print: " & PropText(objAction, "REPORTTOPRINT")
                    Return False

                Case FOXEnum.genmAction.actCloseApp
                    ' The same step-mode skip as Save Project: stepping with ONLYWHENRUNNING set
                    ' leaves the application open.
                    If PropFlag(objAction, "ONLYWHENRUNNING") AndAlso RunState = FOXEnum.genmRunState.genmRunStateStep Then Return True
                    ' The current record is marked before termination is requested, and only when
                    ' the data engine has a file open.
                    If PropFlag(objAction, "MARKRECORDBEFORECLOSING") AndAlso mobjSession.DataEng.IsOpen Then mobjSession.DataEng.MarkRecords(mobjSession.DataEng.CurRecPtr)
                    ' Discard and Prompt are matched explicitly; any other SAVEOPTION value takes
                    ' the third RequestTerminate form.
                    Select Case CType(CInt(Val(PropText(objAction, "SAVEOPTION"))), FOXEnum.genmCloseAppSaveOptions)
                        Case FOXEnum.genmCloseAppSaveOptions.Discard
                            mobjSession.RequestTerminate(False, False)
                        Case FOXEnum.genmCloseAppSaveOptions.Prompt
                            mobjSession.RequestTerminate(True, False)
                        Case Else
                            mobjSession.RequestTerminate(False, True)
                    End Select
                    ' Termination is requested, not awaited, so the action reports success at
                    ' once.
                    Return True

                ' ---- Diagnostics ----
                Case FOXEnum.genmAction.actDiagnosticLine
                    Dim strText As String = Translate(PropText(objAction, "DIAGNOSTICLINETEXT"))
                    If mobjRunSettings.Error_Action.ErrorOccurred Then Return Failed(strError)
                    ' Color and indent are read with Val, so empty values pass 0;
                    ' Execute_DiagnosticLine decides the result and may set strError.
                    Return mobjSession.Diag.Execute_DiagnosticLine(strText, CType(CInt(Val(PropText(objAction, "DIAGNOSTICLINECOLOR"))), FOXEnum.genmTraceLineColor),
                                                                  CInt(Val(PropText(objAction, "DIAGNOSTICLINEINDENT"))), strError)

                Case FOXEnum.genmAction.actCollectGarbage
                    ' The result is whatever the diagnostics object returns; no properties are
                    ' read.
                    Return mobjSession.Diag.Execute_CollectGarbage()

                ' ---- Contentverse: a document server the program does not hold ----
                Case FOXEnum.genmAction.actCVAppendPage, FOXEnum.genmAction.actCVCreateDocument, FOXEnum.genmAction.actCVLocateNode,
                     FOXEnum.genmAction.actCVOpenDocument, FOXEnum.genmAction.actCVSearch, FOXEnum.genmAction.actCVSetupDocument
                    ' These six document-server kinds always fail, and ActionName names the action
                    ' in the message.
                    strError = ActionName(objAction) & " needs the Contentverse document server, which is not available here."
                    Return False
            End Select
            Return Nothing
        End Function

        ''' <summary>The action's error (a token or script error) as the text reported; always False.</summary>
        Private Function Failed(ByRef strError As String) As Boolean
            ' ActionErrorText supplies the text of the error already recorded on the run.
            ' Returning False lets handlers write Return Failed(strError) as a single line.
            strError = ActionErrorText()
            Return False
        End Function

        ''' <summary>A flag property as the action editor writes it ("True", "-1", "1"); empty is False.</summary>
        Private Shared Function PropFlag(ByVal objAction As FTScriptProject.CAction, ByVal strName As String) As Boolean
            ' The value is trimmed, then "True" in any case or any non-zero number counts as set.
            ' So "true" and "-1" give True, while "0", "" and "yes" give False, because Val reads
            ' no number from them.
            Dim strValue As String = PropText(objAction, strName).Trim
            Return String.Equals(strValue, "True", StringComparison.OrdinalIgnoreCase) OrElse Val(strValue) <> 0
        End Function

#Region "Email"
        ''' <summary>The botflow's email server settings (project properties EMAIL*, from the user's preferences).</summary>
        Private Function EmailSetting(ByVal strName As String) As String
            ' A missing property list or property gives an empty string rather than an error, so
            ' callers turn an absent port or SSL flag into 0 through Val.
            Dim objProperties As JalriRel.CProperties = mobjSession.Project.ProjectProperties
            If objProperties Is Nothing OrElse Not objProperties.PropertyExists(strName) Then Return String.Empty
            Return CStr(objProperties.Value(strName))
        End Function

        ''' <summary>An email through JalriRel's CEmailMessage, with the attachments the action lists ("|" between paths).</summary>
        Private Function SendEmail(ByVal objAction As FTScriptProject.CAction, ByRef strError As String) As Boolean
            Dim objMessage As New JalriRel.CEmailMessage With {.Diagnostics = mobjSession.Diag}
            ' All nine texts are translated in order into aryValues, whose indexes 0 to 8 follow
            ' this list (0 sender, 3 To, 6 subject, 8 attachments). ErrorOccurred is checked once,
            ' after all of them.
            Dim aryValues() As String = Array.ConvertAll({"FROM", "DISPLAYNAME", "REPLYTO", "TO", "CC", "BCC", "SUBJECT", "MESSAGE", "ATTACHMENTS"},
                                                         Function(strName) Translate(PropText(objAction, strName)))
            If mobjRunSettings.Error_Action.ErrorOccurred Then Return Failed(strError)
            ' A PRIORITY below 1, or an empty one for which Val gives 0, is raised to 1 before the
            ' cast.
            Dim venmPriority As FOXEnum.genmEmailActionPriority = CType(Math.Max(1, CInt(Val(PropText(objAction, "PRIORITY")))), FOXEnum.genmEmailActionPriority)
            ' Only the HTML value selects HTML; anything else, empty included, sends plain text.
            Dim venmFormat As FOXEnum.genmEmailActionFormat = If(CInt(Val(PropText(objAction, "FORMAT"))) = FOXEnum.genmEmailActionFormat.HTML,
                                                                 FOXEnum.genmEmailActionFormat.HTML, FOXEnum.genmEmailActionFormat.Text)

            ' The email account whose sender the action names sends it; else the botflow's server does.
            Dim objAccount As FOXTechEmail.CEmailAccount = mobjSession.EmailAccounts.ItemByLetter("", aryValues(0))
            ' Without an account, the five EMAIL* project properties supply server, user,
            ' password, port and SSL, in the order InitializeEmail takes them. With an account,
            ' the SSL text is the fixed "0", so SSL is off.
            Dim arySmtp() As String = If(objAccount Is Nothing, Array.ConvertAll({"EMAILSMTPSERVERNAME", "EMAILUSERNAME", "EMAILPASSWORD", "EMAILPORT", "EMAILENABLESSL"}, AddressOf EmailSetting),
                                         {objAccount.SmtpServer, objAccount.UserName, objAccount.Password, CStr(objAccount.SmtpPort), "0"})
            ' Port and SSL arrive as text: Val turns the port into a number and any non-zero SSL
            ' text into True. A failed initialization returns its own strError before anything is
            ' attached.
            If Not objMessage.InitializeEmail(arySmtp(0), arySmtp(1), arySmtp(2), CInt(Val(arySmtp(3))), Val(arySmtp(4)) <> 0,
                                              aryValues(0), aryValues(1), aryValues(2), aryValues(3), aryValues(4), aryValues(5),
                                              venmPriority, aryValues(6), aryValues(7), venmFormat, strError) Then Return False
            ' Paths are split on "|" and blanks are skipped, so "a.txt| |b.txt" attaches a.txt and
            ' b.txt; the first file that fails to attach ends the action unsent.
            For Each strPath As String In aryValues(8).Split("|"c)
                If strPath.Trim <> "" AndAlso Not objMessage.AttachFile(strPath.Trim, strError) Then Return False
            Next
            Return objMessage.SendEmail(strError)
        End Function

        ''' <summary>A text message: an email to the address the phone carrier gives the number (CPhoneCarrierDefs).</summary>
        Private Function SendTextMessage(ByVal objAction As FTScriptProject.CAction, ByRef strError As String) As Boolean
            ' PHONECARRIER goes through Val and CInt, so "3.0" and " 3" both look up the key "3".
            ' The carrier is looked up before ErrorOccurred is checked but reported only after.
            Dim objCarrier As JalriRel.CPhoneCarrierDef = New JalriRel.CPhoneCarrierDefs().ItemByStrKey(CStr(CInt(Val(PropText(objAction, "PHONECARRIER")))))
            Dim strNumber As String = Translate(PropText(objAction, "PHONENUMBER"))
            Dim strMessage As String = Translate(PropText(objAction, "MESSAGE"))
            If mobjRunSettings.Error_Action.ErrorOccurred Then Return Failed(strError)
            If objCarrier Is Nothing Then
                strError = "Unknown phone carrier: " & PropText(objAction, "PHONECARRIER")
                Return False
            End If
            ' Sent with the botflow's EMAIL* settings only, never an email account, and from the
            ' server user name. The recipient is the carrier's Format with PHONE_NUMBER_TOKEN
            ' replaced by the translated number.
            Return New JalriRel.CEmail With {.Diagnostics = mobjSession.Diag}.SendEmail(
                EmailSetting("EMAILSMTPSERVERNAME"), EmailSetting("EMAILUSERNAME"), EmailSetting("EMAILPASSWORD"),
                CInt(Val(EmailSetting("EMAILPORT"))), Val(EmailSetting("EMAILENABLESSL")) <> 0,
                EmailSetting("EMAILUSERNAME"), EmailSetting("EMAILDISPLAYNAME"), "",
                objCarrier.Format.Replace(New JalriRel.CPhoneCarrierDefs().PHONE_NUMBER_TOKEN, strNumber), "", "",
                FOXEnum.genmEmailActionPriority.Normal, "", strMessage, FOXEnum.genmEmailActionFormat.Text, strError)
        End Function
#End Region

#Region "Error task"
        ''' <summary>Keeps where the failed action stood, for Resume Script in the error task.</summary>
        Private Sub KeepErrorPosition()
            ' Cleared first so that only the latest failure's position is kept; levels are read
            ' from 1 up to StackCount, so the list's first entry is the bottom level.
            mobjErrorPosition.Clear()
            For intLevel As Integer = 1 To mobjStack.StackItems.StackCount
                With mobjStack.StackItems.StackItem(intLevel)
                    mobjErrorPosition.Add(Tuple.Create(.TaskName, .ActionPointer))
                End With
            Next
        End Sub

        ''' <summary>The error task goes back to the botflow as RESUMETYPE says (genmScriptErrorResumeType).</summary>
        Private Function ResumeScript(ByVal objAction As FTScriptProject.CAction, ByRef blnStackChanged As Boolean, ByRef strError As String) As Boolean
            ' RESUMETYPE is read with Val, so empty text gives 0 cast to the resume type.
            Dim venmResume As FOXEnum.genmScriptErrorResumeType = CType(CInt(Val(PropText(objAction, "RESUMETYPE"))), FOXEnum.genmScriptErrorResumeType)
            ' Set before any branch, so the caller treats the stack as changed even when the
            ' resume then fails.
            blnStackChanged = True
            Select Case venmResume
                ' Stop, SkipToEnd and GoToStart need no saved position, so they return before the
                ' position is checked.
                Case FOXEnum.genmScriptErrorResumeType.Stop
                    RunState = FOXEnum.genmRunState.genmRunStateStopped
                    Return True
                Case FOXEnum.genmScriptErrorResumeType.SkipToEnd
                    mobjStack.ClearStack()
                    Return True
                Case FOXEnum.genmScriptErrorResumeType.GoToStart
                    mobjStack.ResetToTopOfStartupTask()
                    Return True
            End Select

            ' The remaining resume types rebuild the stack from the position KeepErrorPosition
            ' saved, so they fail without one.
            If mobjErrorPosition.Count = 0 Then
                strError = "There is no action to resume: the error task did not start on an error."
                Return False
            End If
            ' The stack is rebuilt level by level, bottom first, so the last level pushed, the
            ' failed action's own task and line, ends on top.
            mobjStack.ClearStack()
            For Each objLevel As Tuple(Of String, Integer) In mobjErrorPosition
                mobjStack.AddTopStackItem(objLevel.Item1, objLevel.Item2, False)
            Next

            ' A resume type not listed below leaves the rebuilt stack at the failed action, as it
            ' stood when the action failed.
            Select Case venmResume
                Case FOXEnum.genmScriptErrorResumeType.ReturnToActionAndStop
                    ' Setting BreakButtonClicked along with the pause state halts the run at the
                    ' restored failed action.
                    mobjRunSettings.BreakButtonClicked = True
                    RunState = FOXEnum.genmRunState.genmRunState_Pause
                Case FOXEnum.genmScriptErrorResumeType.SkipTheAction
                    ' Moves past the failed action on the rebuilt top level.
                    mobjStack.SetNextActionToExecute()
                Case FOXEnum.genmScriptErrorResumeType.GoToLabel, FOXEnum.genmScriptErrorResumeType.JumpToLabel
                    ' The label is looked up in the failed action's task, unless RESTRICTJUMP is
                    ' set and RESUMETASKNAME names another task; that name is used untranslated.
                    Dim strTaskName As String = mobjStack.GetTopStackItem().TaskName
                    If PropFlag(objAction, "RESTRICTJUMP") AndAlso PropText(objAction, "RESUMETASKNAME") <> "" Then strTaskName = PropText(objAction, "RESUMETASKNAME")
                    Dim intLabel As Integer = LabelLine(strTaskName, PropText(objAction, "RESUMELABELNAME"))
                    ' LabelLine gives 0 for a missing task as well as for a missing label, so both
                    ' cases end here.
                    If intLabel = 0 Then
                        strError = "There is no label named " & PropText(objAction, "RESUMELABELNAME") & " in the task " & strTaskName
                        Return False
                    End If
                    ' A label in a different task, compared without case, is pushed as a new level
                    ' above the failed action's. In either case, the top level's pointer is then
                    ' set to the label's line.
                    If Not String.Equals(strTaskName, mobjStack.GetTopStackItem().TaskName, StringComparison.OrdinalIgnoreCase) Then mobjStack.AddTopStackItem(strTaskName, intLabel, False)
                    mobjStack.GetTopStackItem().ActionPointer = intLabel
            End Select
            Return True
        End Function

        ''' <summary>The line of a task's label (LABELNAME); 0 when the task has none of that name.</summary>
        Private Function LabelLine(ByVal strTaskName As String, ByVal strLabel As String) As Integer
            If Not mobjSession.Project.TaskExists(strTaskName) Then Return 0
            Dim objTask As FTScriptProject.CTask = mobjSession.Project.Task(strTaskName)
            ' Action indexes start at 1, which is why 0 can mean not found. The first label of
            ' that name, compared without case, wins; labels named Retry at 4 and 9 give 4.
            For intIndex As Integer = 1 To objTask.ActionCount
                If objTask.Action(intIndex).ActionType = FOXEnum.genmAction.genmActionLabel AndAlso
                   String.Equals(PropText(objTask.Action(intIndex), "LABELNAME"), strLabel, StringComparison.OrdinalIgnoreCase) Then Return intIndex
            Next
            Return 0
        End Function
#End Region

        ''' <summary>A script error (a formula, a calculation or Run VBScript) fails the action with the script control's message.</summary>
        Private Sub mobjEngine_ScriptControl_FTError(ByVal strMsg As String, ByVal strMsgTitle As String, ByVal intErrNum As Integer, ByVal intFlags As Integer) Handles mobjEngine_ScriptControl.FTError
            ' The ErrorOccurred checks after Evaluate and Execute read this record; the current
            ' method is passed along as the error's origin.
            mobjRunSettings.Error_Action.SetUnexpectedError(intErrNum, strMsg, MethodBase.GetCurrentMethod())
        End Sub

    End Class

End Namespace
