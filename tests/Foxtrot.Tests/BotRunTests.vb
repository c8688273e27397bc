Option Explicit On
Option Strict Off

Imports System.Threading.Tasks
Imports GalvoTra
Imports Xunit

''' <summary>
''' The bot behind the licence check: its listener on a free port as the start makes it for
''' /BOT /PORT:n (frmMain's Init_App_DuringSplashScreen_InstantiateObjects_VerifyLicense), the
''' manager stand-in hands it a botflow and runs it, and the hub stand-in pauses and resumes the run.
''' </summary>
Public Class BotRunTests

    Public Shared Function FreePort() As Integer
        Dim objProbe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        objProbe.Start()
        Dim intPort As Integer = CType(objProbe.LocalEndpoint, Net.IPEndPoint).Port
        objProbe.Stop()
        Return intPort
    End Function

    ''' <summary>Waits for a request sent from another thread while this (the window's) thread carries it out.</summary>
    Private Shared Function Await(Of T)(ByVal objTask As Task(Of T)) As T
        Dim datEnd As Date = Now.AddSeconds(60)
        Do Until objTask.IsCompleted OrElse Now > datEnd
            FoxtrotHarness.Pump(20)
        Loop
        Return objTask.Result
    End Function

    ''' <summary>A botflow saved in strFolder: its startup task waits intSeconds, then sets a variable.</summary>
    Private Shared Function SaveBotflow(ByVal objHarness As FoxtrotHarness, ByVal intSeconds As Integer) As String
        Dim objProject As FOXProject.CProject = objHarness.Session.Project
        Assert.True(objProject.StartNewProject(False, False))
        Assert.True(objProject.Variables.AddVariableByName("Done", genmVariableDataType.Str, "no"))
        Dim objDelay As New FTScriptProject.CAction With {.ActionType = genmAction.genmActionDelay}
        objDelay.ExtProp.CreateProperty("SECONDS", genmPropertyDataType.genmStrType, genmPropertyType.genmPropTypeExternal)
        objDelay.ExtProp.SetValue("SECONDS", CStr(intSeconds))
        Dim objSet As New FTScriptProject.CAction With {.ActionType = genmAction.actSetVariable}
        For Each astrProp As String() In {New String() {"VARIABLE", "Done"}, New String() {"VALUE", "yes"}}
            objSet.ExtProp.CreateProperty(astrProp(0), genmPropertyDataType.genmStrType, genmPropertyType.genmPropTypeExternal)
            objSet.ExtProp.SetValue(astrProp(0), astrProp(1))
        Next
        With objProject.StartupTask
            For Each objAction As FTScriptProject.CAction In {objDelay, objSet}
                .MoveTo(.ActionCount, False)
                .AddAction(objAction, False, True)
            Next
        End With
        objProject.FullPath = IO.Path.Combine(objHarness.Folder, "Bot.fsp")
        Assert.True(objProject.WriteScriptProject(False))
        Assert.True(objProject.StartNewProject(False, False))
        Return IO.Path.Combine(objHarness.Folder, "Bot.fsp")
    End Function

    <Fact>
    Public Sub ManagerHandsProjectToBot_HubPausesAndResumesTheRun()
        Using objHarness As New FoxtrotHarness(), objHub As New Hub.CHub()
            objHarness.AddUser("bot", "Bot#1")
            objHarness.StartSessionBehindLicence("bot")
            Dim strBotflow As String = SaveBotflow(objHarness, 3)
            Dim intPort As Integer = FreePort()
            objHarness.SetField("mobjBotListener", New FOXTechRPABot.CBotListener(intPort, objHarness.Field(Of EvlaRo.CDiag)("mobjDiag")))
            objHub.RegisterBot(Environment.MachineName, "127.0.0.1", intPort)

            Using objManager As New Hub.CBotManager("127.0.0.1", intPort)
                ' The manager hands the botflow over.
                Assert.Equal({"OK", "P7"}, Await(Task.Run(Function() objManager.SendProject("P7", "Bot", strBotflow))))
                Assert.Equal("P7", objHarness.Session.Project.RemoteProjectID)
                Assert.Equal(2, objHarness.Session.Project.StartupTask.ActionCount - 1)

                ' The manager runs it; during its delay the hub pauses it: the run answers paused.
                Dim objRunEngine As FOXSession.CRun = objHarness.Session.Run
                Dim objPause As Task(Of String()) = Task.Run(Function()
                                                                 Dim datEnd As Date = Now.AddSeconds(30)
                                                                 Do Until objRunEngine.IsRunning OrElse Now > datEnd
                                                                     Threading.Thread.Sleep(20)
                                                                 Loop
                                                                 Return objHub.PauseBot(Environment.MachineName)
                                                             End Function)
                Assert.Equal({"OK", genmRunState.Pause.ToString()}, Await(Task.Run(Function() objManager.RunProject())))
                Assert.Equal({"OK", genmRunState.Pause.ToString()}, Await(objPause))
                Assert.Equal("no", objHarness.Session.Project.Variables.RetrieveVariableValue("Done"))

                ' The bot reports its state; the hub resumes the run, which goes to its end.
                Dim astrState As String() = Await(Task.Run(Function() objManager.GetState()))
                Assert.Equal(genmRunState.Pause.ToString(), astrState(3))
                Dim astrResumed As String() = Await(Task.Run(Function() objHub.ResumeBot(Environment.MachineName)))
                Assert.Equal({"OK", genmRunState.genRunStateFinished.ToString()}, astrResumed)
                Assert.Equal("yes", objHarness.Session.Project.Variables.RetrieveVariableValue("Done"))
                Assert.Equal(1, objHarness.Session.Run.PassesCompleted)
            End Using
        End Using
    End Sub

End Class
