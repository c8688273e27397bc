Option Strict Off
Option Explicit On

Imports System.IO
Imports Xunit

''' <summary>
''' The listener form of Foxtrot Extender with no prefs yet: it opens Options by itself, and
''' Options' OK writes the chosen script project path into the prefs file.
''' </summary>
Public Class OptionsTests

    <Fact>
    Public Sub OptionsOkSavesScriptProjectPathInPrefsFile()
        Dim strProject As String = Path.Combine(Path.GetTempPath(), "Billing.fsp")

        Using objPrefs As New SavedPrefs(""), frmListener As New FoxtrotExtender.frmMain, tmrUser As New Timer With {.Interval = 200}
            'What the user does in Options once it is shown: type the path and press OK
            AddHandler tmrUser.Tick,
                Sub()
                    Dim frmOpt As FoxtrotExtender.frmOptions = Application.OpenForms.OfType(Of FoxtrotExtender.frmOptions)().FirstOrDefault()
                    If frmOpt Is Nothing OrElse Not frmOpt.Visible Then Return
                    tmrUser.Stop()
                    frmOpt.Controls.Find("txtScriptProjectPath", True)(0).Text = strProject
                    DirectCast(frmOpt.Controls.Find("btnOK", True)(0), Button).PerformClick()
                End Sub
            tmrUser.Start()

            frmListener.Show()
            Try
                Assert.True(WaitFor(Function() File.ReadAllText(PrefsFilePath()) <> "", 20000), "Options did not save")
                Assert.Contains("ScriptProjectPath: " & strProject & vbCrLf, File.ReadAllText(PrefsFilePath()))
            Finally
                frmListener.Close()
            End Try
        End Using
    End Sub

End Class
