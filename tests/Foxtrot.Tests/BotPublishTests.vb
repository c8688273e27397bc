Option Explicit On
Option Strict Off

Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Publishing under the botflow licence model, behind the licence check: the licence server
''' stand-in refuses the declaration, the declare form shows the refusal and the botflow stays
''' unpublished.
''' </summary>
Public Class BotPublishTests

    <Fact>
    Public Sub PublishNewBotflow_DeclarationRefused_ShownInDeclareForm()
        Using objHarness As New FoxtrotHarness()
            objHarness.AddUser("pub", "Pub#1")
            objHarness.StartSessionBehindLicence("pub")
            objHarness.SetField("mblnBotFlowLicenseModel", True)
            Assert.Empty(objHarness.Click("mnuProjectNewProject"))
            With objHarness.Session.Project
                .FullPath = IO.Path.Combine(objHarness.Folder, "Flow.fsp")
                Assert.Empty(objHarness.Click("mnuProjectSave"))
                Assert.True(IO.File.Exists(.FullPath))
                Assert.True(.Publish.RequiresPublishing)
            End With

            ' The unpublished bar's Publish link: the botflow is declared first; the user
            ' presses Declare and reads the answer.
            Dim strShown As String = Nothing
            Using objTimer As Timer = FoxtrotHarness.WhenShown(Of FOXControls.frmDeclare)(
                    Sub(objForm)
                        CType(objForm.Controls("btnDeclare"), Button).PerformClick()
                        strShown = objForm.Controls("lblMessage").Text
                    End Sub)
                Dim objLink As LinkLabel = objHarness.Field(Of Control)("UcUnpublishedBar1").Controls.OfType(Of LinkLabel)().Single()
                Assert.True(objLink.Visible)
                GetType(LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(objLink, New Object() {New LinkLabelLinkClickedEventArgs(objLink.Links(0))})
            End Using

            Assert.Contains("'Flow' could not be declared.", strShown)
            Assert.Contains(Licensing.CLicenseServer.REFUSED_TEXT, strShown)
            With objHarness.Session.Project.Publish
                Assert.Equal(0, .CurrentBotflowID)
                Assert.False(.Published)
                Assert.True(.RequiresPublishing)
            End With
        End Using
    End Sub

End Class
