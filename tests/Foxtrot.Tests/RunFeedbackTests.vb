Option Explicit On

Imports System.IO
Imports System.Windows.Forms
Imports FTScriptProject
Imports GalvoTra
Imports Xunit

''' <summary>
''' Botflows made as the builder bar makes them and run through the run bar's Play: formulas and
''' calculations, display and feedback (message, prompt, email, text message, sound), Run VBScript,
''' the error task, the Foxtrot and diagnostics actions, Contentverse; the results where the user
''' looks (variables, the mail server's mailbox, the sound device, the trace, the saved file).
''' </summary>
Public Class RunFeedbackTests

    ''' <summary>Play, and the run ends on an error whose message holds strMessage.</summary>
    Private Shared Sub PlayFails(ByVal objFixture As BuilderFixture, ByVal strMessage As String)
        objFixture.Play()
        Assert.Equal(genmRunState.GenError, objFixture.Session.Run.RunState)
        Assert.Contains(strMessage, objFixture.Session.Run.LastError)
    End Sub

    Private Shared Sub Add(ByVal objFixture As BuilderFixture, ByVal venmType As genmAction, ByVal ParamArray aryProperties() As Object)
        objFixture.Insert(Math.Max(1, objFixture.MainTask.ActionCount - 1), BuilderFixture.NewActions(venmType, aryProperties))
    End Sub

    <Fact>
    Public Sub FormulasAndCalculations_SetVariables_BadFormulaEndsTheRun()
        Using objFixture As New BuilderFixture
            With objFixture
                .AddVariable("N", "4")
                .AddVariable("Sum")
                .AddVariable("Text")
                Add(objFixture, genmAction.actFormula, "FORMULA", "ADD([%N],1)", "SENDRESULTSTO", "Sum")
                Add(objFixture, genmAction.actCalculation, "EQUATION", "[%Sum] * 2 + 1", "DESTINATION", "Calc")
                Add(objFixture, genmAction.actSetVariable, "VARIABLE", "Text", "VALUE", "n+1=[?ADD([%N],1)]")
                objFixture.Play()

                Assert.Equal("", .Session.Run.LastError)
                Assert.Equal("5", .VariableValue("Sum"))
                Assert.Equal("11", .VariableValue("Calc"))
                Assert.Equal("n+1=5", .VariableValue("Text"))

                ' A formula of no known function stops the run with the token engine's error.
                Add(objFixture, genmAction.actFormula, "FORMULA", "NOSUCHFUNCTION([%N])", "SENDRESULTSTO", "Sum")
                PlayFails(objFixture, "NOSUCHFUNCTION")
            End With
        End Using
    End Sub

    <Fact>
    Public Sub ShowMessageAndPrompt_ShowTheirTexts()
        Dim strFile As String = Path.Combine(BuilderFixture.TempFolder(), "picked.txt")
        File.WriteAllText(strFile, "")
        Using objFixture As New BuilderFixture
            With objFixture
                .AddVariable("Name", "Ada")
                ' A variable the botflow does not hold ends the message with the token engine's message (the title is translated after it).
                .AddAction(genmAction.actShowMessage, "Greet", "TITLE", "Hello [%Name]", "MESSAGE", "before [%NoSuchVar] after")
                Using New DialogDriver(Of FOXControls.frmPrompt)()
                    PlayFails(objFixture, "NoSuchVar")
                End Using
                .MainTask.Action(1).ExtProp.SetValue("MESSAGE", "Done")
                Add(objFixture, genmAction.actShowPrompt, "PROMPTTITLE", "Who, [%Name]?", "PROMPTMESSAGE", "Your name", "PROMPTSENDINPUTTO", "Answer")
                .AddAction(genmAction.actQuestion, "Ask", "QUESTION", "{\rtf1 Which city?}", "ANSWERS", "Oslo, Paris", "DEFAULTANSWER", "Oslo", "CANCELANSWER", "Oslo", "SAVEANSWERTO", "City")
                .AddAction(genmAction.actFilePrompt, "Pick", "FILEFOLDERPROMPT_SAVEPATHTO", "Picked")
                Dim strPromptTitle As String = ""
                Dim strErrors As String
                Using objDriver As New DialogDriver(Of FOXControls.frmPrompt)(
                        Sub(f)
                            strPromptTitle = f.Text
                            DialogDriver(Of FOXControls.frmPrompt).SetText(f, "txtInput", "Grace")
                            DialogDriver(Of FOXControls.frmPrompt).Click(f, "btnOK")
                        End Sub),
                      tmrQuestion As Timer = FoxtrotHarness.WhenShown(Of FTTarget.frmPrompt_QuestionAction)(Sub(f) f.Controls.OfType(Of Button)().First(Function(b) b.Text = "Paris").PerformClick()),
                      tmrFilePrompt As Timer = FoxtrotHarness.WhenShown(Of FOXControls.frmFileFolderPromptDialog)(
                        Sub(f)
                            DialogDriver(Of FOXControls.frmFileFolderPromptDialog).SetText(f, "txtPath", strFile)
                            DialogDriver(Of FOXControls.frmFileFolderPromptDialog).Click(f, "btnOK")
                        End Sub)
                    strErrors = WindowTests.ErrorLines(AddressOf objFixture.Play)
                    Assert.Equal({"Hello Ada"}, objDriver.MessageCaptions)
                End Using
                Assert.Equal("", .Session.Run.LastError)
                Assert.Equal("Who, Ada?", strPromptTitle)
                Assert.Equal("Grace", .VariableValue("Answer"))
                Assert.Equal("Paris", .VariableValue("City"))
                Assert.True(.Harness.Form.Enabled, "An answer gives the main window back.")
                Assert.Equal(strFile, .VariableValue("Picked"))
                Assert.DoesNotContain("Error", strErrors)
            End With
        End Using
    End Sub

    <Fact>
    Public Sub Feedback_EmailAndTextMessageReachTheServer_SoundsReachTheDevice_EmptyRecipientFails()
        Dim strFolder As String = BuilderFixture.TempFolder()
        Dim strAttachment As String = Path.Combine(strFolder, "report.txt")
        File.WriteAllText(strAttachment, "quarterly numbers")
        Using objServer As New SmtpServer(strFolder), objFixture As New BuilderFixture
            With objFixture
                ' The botflow's email settings, as the user's preferences give a new botflow.
                .Session.Project.ProjectProperties.SetValue("EMAILSMTPSERVERNAME", objServer.Host)
                .Session.Project.ProjectProperties.SetValue("EMAILPORT", CStr(objServer.Port))
                .Session.Project.ProjectProperties.SetValue("EMAILUSERNAME", "bot@example.test")
                .AddVariable("Total", "42")
                Add(objFixture, genmAction.actEmail, "FROM", "bot@example.test", "TO", "ops@example.test, boss@example.test",
                    "SUBJECT", "Total [%Total]", "MESSAGE", "See attached.", "ATTACHMENTS", strAttachment)
                Add(objFixture, genmAction.actTextMessage, "PHONECARRIER", CStr(CInt(genmPhoneCarrier.Other)), "PHONENUMBER", "pager@example.test", "MESSAGE", "Total [%Total]")
                Add(objFixture, genmAction.actMuteUnmute, "TYPE", CStr(CInt(genmMuteUnmuteType.Mute)))
                .AddAction(genmAction.actPlaySound, "Ring", "SOUND", "Success", "AUTOUNMUTE", "True")
                Add(objFixture, genmAction.actSpeak, "TEXTTOSPEAK", "Total is [%Total]")
                Add(objFixture, genmAction.actBox, "BOXCOLOR", CStr(CInt(genmBoxColor.genmBoxColor_GREEN)), "BOXDISPLAYTIME", "200",
                    "BOXDISPLAYTIMETYPE", CStr(CInt(genmBoxDisplayTimeType.BOXDISPLAYTIMETYPE_MILLISECONDS)))
                SoundDevice.CSoundDevice.Requests.Clear()
                objFixture.Play()

                Assert.Equal("", .Session.Run.LastError)
                Dim strMails() As String = objServer.Mails()
                Assert.Equal(2, strMails.Length)
                Dim strEmail As String = strMails.Single(Function(m) m.Contains("Subject: Total 42"))
                Assert.Contains("ops@example.test", strEmail)
                Assert.Contains("boss@example.test", strEmail)
                Assert.Contains("report.txt", strEmail)
                Assert.Contains(strMails, Function(m) m.Contains("pager@example.test") AndAlso m.Contains("Total 42"))
                Assert.Equal({"Mute", "Unmute", "Play: Success", "Speak: Total is 42"}, SoundDevice.CSoundDevice.Requests)

                ' An email to nobody ends with the mail message's own error.
                .MainTask.Action(1).ExtProp.SetValue("TO", "")
                PlayFails(objFixture, "addresses")
            End With
        End Using
    End Sub

    <Fact>
    Public Sub RunVBScript_RunsAStatementWithAnExpression_AScriptErrorEndsTheRun()
        Using objFixture As New BuilderFixture
            With objFixture
                .AddVariable("N", "6")
                .AddVariable("Result")
                Add(objFixture, genmAction.actRunVBScript, "CODE", "x = [%N] * 7" & vbCrLf & "FTO.SetVariableValue ""Result"", ""got "" & x")
                objFixture.Play()
                Assert.Equal("", .Session.Run.LastError)
                Assert.Equal("got 42", .VariableValue("Result"))

                Add(objFixture, genmAction.actRunVBScript, "CODE", "FTO.NoSuchMember 1")
                PlayFails(objFixture, "occurred on the following line of code")
            End With
        End Using
    End Sub

    ''' <summary>Set Error Task; a failing action runs it; it resumes after the failed action; Clear Error Task.</summary>
    <Fact>
    Public Sub ErrorTask_RunsOnAnError_ResumeSkipsTheFailedAction_ClearTurnsItOff()
        Using objFixture As New BuilderFixture
            With objFixture
                .AddVariable("Seen")
                Dim strMainTask As String = .MainTask.TaskName
                Using objDriver As New DialogDriver(Of FOXControls.frmAskText)(
                        Sub(f)
                            DialogDriver(Of FOXControls.frmAskText).SetText(f, "txtValue", "Recover")
                            DialogDriver(Of FOXControls.frmAskText).Click(f, "btnOK")
                        End Sub)
                    .ItemsView.DoCmd_AddTask()
                End Using
                Add(objFixture, genmAction.actSetVariable, "VARIABLE", "Seen", "VALUE", "[%Seen]recovered,")
                Add(objFixture, genmAction.actResumeScript, "RESUMETYPE", CStr(CInt(genmScriptErrorResumeType.SkipTheAction)))
                .Session.Project.SetCurrentTask(strMainTask, True)

                Add(objFixture, genmAction.actSetErrorTask, "TASKNAME", "Recover")
                Add(objFixture, genmAction.actSetVariable, "VARIABLE", "NoSuchVariable", "VALUE", "x")
                Add(objFixture, genmAction.actSetVariable, "VARIABLE", "Seen", "VALUE", "[%Seen]after,")
                Add(objFixture, genmAction.actClearErrorTask)
                objFixture.Play()

                Assert.Equal(genmRunState.genRunStateFinished, .Session.Run.RunState)
                Assert.Equal("recovered,after,", .VariableValue("Seen"))
                Assert.Null(.Session.Project.ErrorTask)
            End With
        End Using
    End Sub

    <Fact>
    Public Sub FoxtrotAndDiagnostics_TraceLineSwitchViewSaveProject_ContentverseIsMissing()
        Dim strPath As String = Path.Combine(BuilderFixture.TempFolder(), "Saved.fsp")
        Using objFixture As New BuilderFixture
            With objFixture
                .Harness.ClickDiag("mnuLogStart")
                .Session.Project.FullPath = strPath
                Add(objFixture, genmAction.actDiagnosticLine, "DIAGNOSTICLINETEXT", "checkpoint [*Date]")
                Add(objFixture, genmAction.actCollectGarbage)
                Add(objFixture, genmAction.actSwitchView, "SWITCHVIEW", CStr(CInt(genmViewCenterView.Variables)))
                Add(objFixture, genmAction.actSaveProject)
                objFixture.Play()

                Assert.Equal("", .Session.Run.LastError)
                Assert.Contains(.Session.Diag.TraceItems.Cast(Of Object)(), Function(i) CStr(CallByName(i, "Detail", CallType.Get)).Contains("checkpoint " & CStr(Today)))
                Assert.Equal(genmViewCenterView.Variables, .ItemsView.CurrentView)
                Assert.True(File.Exists(strPath))

                Add(objFixture, genmAction.actCVSearch, "ROOM", "Main")
                PlayFails(objFixture, "Contentverse document server")

                ' Close App closes the main window, the botflow's changes discarded as asked.
                .MainTask.Action(.MainTask.ActionCount - 1).ActionType = genmAction.actCloseApp
                .MainTask.Action(.MainTask.ActionCount - 1).ExtProp.CreateProperty("SAVEOPTION", genmPropertyDataType.genmStrType, genmPropertyType.genmPropTypeExternal)
                .MainTask.Action(.MainTask.ActionCount - 1).ExtProp.SetValue("SAVEOPTION", CStr(CInt(genmCloseAppSaveOptions.Discard)))
                objFixture.Play()
                Assert.False(.Harness.Form.Visible)
            End With
        End Using
    End Sub

    <Fact>
    Public Sub AFailedRunShowsItsTime_AGoodRunAfterItHasNoError_AndCountsItsRun()
        Using objFixture As New BuilderFixture
            With objFixture
                Dim objPanel As FOXCommonControls.ccInfoPanel = .Member(Of FOXCommonControls.ccInfoPanel)("ccInfoPanel1")
                Add(objFixture, genmAction.genmActionDelay, "SECONDS", "1.2")
                Add(objFixture, genmAction.actSetVariable, "VARIABLE", "Missing", "VALUE", "x")
                PlayFails(objFixture, "Missing")
                Assert.Equal("0", objPanel.RunsCompleted)
                Assert.NotEqual("00:00:00", objPanel.TimeElapsed)

                .AddVariable("Missing")
                objFixture.Play()
                Assert.Equal(genmRunState.genRunStateFinished, .Session.Run.RunState)
                Assert.Equal("", .Session.Run.LastError)
                Assert.Equal("1", objPanel.RunsCompleted)
                Assert.NotEqual("00:00:00", objPanel.TimeElapsed)
            End With
        End Using
    End Sub

End Class
