Imports FTHelp
Imports GalvoTra
Imports Xunit

''' <summary>The tips of the day as CTips builds them.</summary>
Public Class CTipsTests

    <Fact>
    Public Sub TipIsFoundByIndexAndNotByAnUnknownKey()
        Dim objTips As New CTips

        Assert.True(objTips.Count > 60)
        Dim objTip As CTip = objTips.Tip(1)
        Assert.Equal(genmTipType.enm_General, objTip.TipType)
        Assert.StartsWith("To cancel after you begin dragging the Selector", objTip.TipText)
        Assert.Same(objTip, objTips(1))
        ' The product name and the action names are filled in from the constants and action definitions.
        Assert.DoesNotContain("<b></b>", String.Concat(Enumerable.Range(1, objTips.Count).Select(Function(i) objTips.Tip(i).TipText)))
        Assert.Equal(genmTipType.enm_GeneraImportant2, objTips.Tip(objTips.Count).TipType)

        ' Tips are added without a key, so a lookup by key finds none.
        Assert.Null(objTips.Tip("1"))
        Assert.False(objTips.ItemExistsByKey("1"))
        Assert.Null(objTips.Tip(objTips.Count + 1))
    End Sub

End Class
