Option Explicit On
Option Strict Off

Imports System.IO
Imports GalvoTra
Imports Xunit

''' <summary>
''' The bot as the hub starts it: mono Foxtrot.exe /BOT /SERVER:hub /PORT:n in a folder of its own,
''' with the hub and the local bot service stand-ins on this computer (settings FOXTROT_HUB_PORT,
''' FOXTROT_BOT_SERVICE_HOST/PORT). The licence stand-in refuses: the bot answers its manager that
''' it stopped and takes no project.
''' </summary>
Public Class BotStartTests

    <Fact>
    Public Sub BotOnItsPort_ReportsItStopped_AndTakesNoProjectWithoutLicence()
        Dim strBin As String = Path.GetDirectoryName(GetType(Foxtrot.frmMain).Assembly.Location)
        Dim strFolder As String = Path.Combine(Path.GetTempPath(), "FoxtrotBot_" & Guid.NewGuid().ToString("N"))
        My.Computer.FileSystem.CopyDirectory(strBin, strFolder)
        Dim intPort As Integer = BotRunTests.FreePort()
        Using objService As New Hub.CBotService(), objHub As New Hub.CHub()
            Dim objInfo As New ProcessStartInfo("mono", "Foxtrot.exe /BOT /SERVER:127.0.0.1 /PORT:" & intPort) With {.WorkingDirectory = strFolder, .UseShellExecute = False}
            objInfo.EnvironmentVariables("MONO_IOMAP") = "all"
            objInfo.EnvironmentVariables("FOXTROT_HUB_PORT") = objHub.Port.ToString()
            objInfo.EnvironmentVariables("FOXTROT_BOT_SERVICE_HOST") = "127.0.0.1"
            objInfo.EnvironmentVariables("FOXTROT_BOT_SERVICE_PORT") = objService.Port.ToString()
            Using objBot As Process = Process.Start(objInfo)
                Try
                    ' Started by a hub (/SERVER), the bot tells its local service.
                    Assert.True(objService.WaitForRequest("EVENT", 120000), "The bot did not tell the service it started.")
                    Assert.Equal(genmServiceTransactionEventType.TEVENT_GP_BOT_STARTED.ToString(), objService.Requests(0)(2))

                    Using objManager As New Hub.CBotManager("127.0.0.1", intPort)
                        ' The licence is refused: the bot's state turns to stopped.
                        Dim astrState As String() = Nothing
                        Dim datEnd As Date = Now.AddSeconds(120)
                        Do
                            astrState = objManager.GetState()
                            If astrState(1) = genmBotRunState.STOPPED.ToString() Then Exit Do
                            Threading.Thread.Sleep(500)
                        Loop While Now < datEnd
                        Assert.Equal({"OK", genmBotRunState.STOPPED.ToString(), genmBotRunState_Detail.BREAK_Terminating.ToString()}, astrState.Take(3).ToArray())

                        ' No session behind the refused licence: the project is refused.
                        Dim astrAnswer As String() = objManager.SendProject("1", "Flow", GetType(BotStartTests).Assembly.Location)
                        Assert.Equal("ERR", astrAnswer(0))
                        Assert.Equal("The bot has no session to take the project in.", astrAnswer(2))
                    End Using
                Finally
                    If Not objBot.HasExited Then objBot.Kill()
                    objBot.WaitForExit(5000)
                End Try
            End Using
        End Using
        Try
            Directory.Delete(strFolder, True)
        Catch
        End Try
    End Sub

End Class
