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
                Assert.Equal(Enumerable.Range(1, objTips.Count).Select(Function(i) objTips(i).TipText), lstShown)
            End With
        End Using
    End Sub

End Class
