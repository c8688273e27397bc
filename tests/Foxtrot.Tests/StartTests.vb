Option Explicit On
Option Strict Off

Imports System.IO
Imports Xunit

''' <summary>
''' The program as it starts: Foxtrot.exe under Mono, in a folder of its own. The licence file
''' and server stand-ins refuse, so the start ends on the refusal the code shows.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub StartShowsTheLicenceRefusal()
        Dim strBin As String = Path.GetDirectoryName(GetType(Foxtrot.frmMain).Assembly.Location)
        Dim strFolder As String = Path.Combine(Path.GetTempPath(), "FoxtrotStart_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(strFolder)
        Try
            For Each strFile As String In Directory.GetFiles(strBin)
                File.Copy(strFile, Path.Combine(strFolder, Path.GetFileName(strFile)))
            Next
            Directory.CreateDirectory(Path.Combine(strFolder, "Languages"))
            For Each strFile As String In Directory.GetFiles(Path.Combine(strBin, "Languages"))
                File.Copy(strFile, Path.Combine(strFolder, "Languages", Path.GetFileName(strFile)))
            Next

            ' /STARTLOG writes the start's trace next to the program; /SILENT keeps the window
            ' and the log's notice from waiting for a user.
            Dim objInfo As New ProcessStartInfo("mono", "Foxtrot.exe /SILENT /STARTLOG") With {
                .WorkingDirectory = strFolder, .UseShellExecute = False, .RedirectStandardError = True, .RedirectStandardOutput = True}
            objInfo.EnvironmentVariables("MONO_IOMAP") = "all"
            Using objProcess As Process = Process.Start(objInfo)
                objProcess.BeginOutputReadLine()
                objProcess.BeginErrorReadLine()
                Dim strLog As String = String.Empty
                Dim datEnd As Date = Now.AddSeconds(90)
                Do While Now < datEnd AndAlso Not strLog.Contains("BotRunState_Detail = Shutting_Down_ExpiredLicense")
                    Threading.Thread.Sleep(500)
                    Dim strLogFile As String = Directory.GetFiles(strFolder, "StartLog_*.txt").FirstOrDefault()
                    If strLogFile IsNot Nothing Then
                        Try
                            strLog = File.ReadAllText(strLogFile)
                        Catch ex As IOException
                        End Try
                    End If
                    If objProcess.HasExited Then Exit Do
                Loop
                If Not objProcess.HasExited Then objProcess.Kill()
                objProcess.WaitForExit(5000)

                Assert.Contains("Licence refused: No valid licence was found in", strLog)
                Assert.Contains("BotRunState = STOPPED", strLog)
                Assert.Contains("BotRunState_Detail = Shutting_Down_ExpiredLicense", strLog)
                ' The start never got as far as a session of its own.
                Assert.DoesNotContain("StartSession Returned True", strLog)
            End Using
        Finally
            Try
                Directory.Delete(strFolder, True)
            Catch
            End Try
        End Try
    End Sub

End Class
