Option Explicit On

Imports System.IO
Imports Xunit

''' <summary>
''' The start behind the licence check finds the applications already running (the session's
''' DetectRunningAppsForSupportedTechnologies, called by Init_App_AfterSessionStarted).
''' </summary>
Public Class DetectAppsTests

    <Fact>
    Public Sub BrowserRunningBeforeTheStart_IsInTheTargetsBrowsers()
        Dim strPage As String = Path.Combine(BuilderFixture.TempFolder(), "running.html")
        File.WriteAllText(strPage, "<html><head><title>Running page</title></head><body>Open before the start</body></html>")
        Dim objIE As New SHDocVw.InternetExplorer
        Try
            objIE.Visible = True
            objIE.Navigate2(strPage)
            FoxtrotHarness.Pump(300)
            Using objHarness As New FoxtrotHarness
                objHarness.StartBehindLicence()

                Dim lstTitles As New List(Of String)
                For Each objBrowser As FTBrowser.CBrowser In objHarness.Session.Target.Target_Browser.Browsers
                    lstTitles.Add(objBrowser.HTMLDocs.MainHTMLDoc.title)
                Next
                Assert.Equal({"Running page"}, lstTitles.ToArray())
            End Using
        Finally
            objIE.Quit()
        End Try
    End Sub

End Class
