Option Explicit On

Imports GalvoTra
Imports Xunit

''' <summary>
''' The Tip of the Day view of the items view, reached as a botflow reaches it: a Switch View action
''' run from the run bar's Play.
''' </summary>
Public Class TipOfTheDayTests

    <Fact>
    Public Sub SwitchViewToTipOfTheDayListsTheTips()
        Using objFixture As New BuilderFixture
            With objFixture
                .Insert(1, BuilderFixture.NewActions(genmAction.actSwitchView, "SWITCHVIEW", CStr(CInt(genmViewCenterView.TipOfTheDay))))
                .Play()

                Assert.Equal("", .Session.Run.LastError)
                Assert.Equal(genmViewCenterView.TipOfTheDay, .ItemsView.CurrentView)
                Dim objTips As New FTHelp.CTips
                Dim lstShown As List(Of String) = .ItemsView.Grid.Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).Select(Function(r) CStr(r.Cells(0).Value)).ToList()
                Assert.True(objTips.Count > 50)
                Assert.Equal(objTips.Count, lstShown.Count)
                ' The tips read as text: their bold and italic tags are not shown.
                Assert.DoesNotContain(lstShown, Function(t) t.Contains("<b>") OrElse t.Contains("<i>") OrElse t.Contains("</"))
                Assert.Contains("You can easily re-order the Actions in a Task by using the Move Up and Move Down buttons on the toolbar or Edit menu.", lstShown)
            End With
        End Using
    End Sub

End Class
