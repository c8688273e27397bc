Option Explicit On
Option Strict Off

Imports System.IO
Imports System.Windows.Forms
Imports GalvoTra
Imports Xunit

''' <summary>
''' Behind the licence check: the session started through the main window's own steps, its home
''' screen, and the diagnostics toolbar's log.
''' </summary>
Public Class SessionTests

    <Fact>
    Public Sub SessionStartsAndTheHomeScreenListsRecentBotflows()
        Using h As New FoxtrotHarness
            Dim strOld As String = Path.Combine(h.Folder, "Invoices.fsp")
            File.WriteAllText(strOld, "")
            h.StartBehindLicence(Sub() h.Starter.Users.CurrentUser.FTOPrefs.FTO_AddRecentDoc(strOld, True))

            Assert.NotNull(h.Session)
            Assert.NotNull(h.Session.Project)
            Assert.Same(h.Starter.Users.CurrentUser, h.Session.CurrentUser)
            Assert.True(h.HomeScreen.Visible)
            Assert.Contains(strOld, h.HomeScreen.RecentProjects)
        End Using
    End Sub

    <Fact>
    Public Sub DiagnosticsLogIsStartedLoggedStoppedAndSaved()
        Using h As New FoxtrotHarness
            h.StartBehindLicence()
            Dim strLog As String = Path.Combine(h.Folder, "diag.txt")
            Dim objDiag As EvlaRo.CDiag = h.Field(Of EvlaRo.CDiag)("mobjDiag")

            h.ClickDiag("mnuLogStart")
            Assert.True(objDiag.IsTraceOn)
            objDiag.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "an item of the test")

            ' Stop shows the log viewer; its Save writes the log.
            Dim blnSaved As Boolean
            Using FoxtrotHarness.WhenShown(Of FOXControls.frmDiag_LogViewer)(Sub(f) blnSaved = f.SaveLog(strLog))
                h.ClickDiag("mnuLogStop")
            End Using
            Assert.False(objDiag.IsTraceOn)
            Assert.True(blnSaved)
            Assert.Contains("an item of the test", File.ReadAllText(strLog))
            ' The header's PC Info line holds the counts, not the PC Name line's value.
            Assert.Matches("PC Info \.+ :  \(", File.ReadAllText(strLog))
        End Using
    End Sub

End Class
