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
            objHarness.Invoke("DoCmd_NewProject")
            FoxtrotHarness.Pump(100)
            With objHarness.Session.Project
                .FullPath = IO.Path.Combine(objHarness.Folder, "Flow.fsp")
                Assert.Equal(MsgBoxResult.Yes, .SaveProject())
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
                objHarness.Invoke("UcUnpublishedBar1_ClickedPublishLink")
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
