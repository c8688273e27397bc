' Checks the 1-based keyed list used under the parts' collections: adding with and without keys,
' looking up by key or position, removing by key or position, and inserting relative to a position
' or a key. Each test builds its own collection. The assertions trace how positions shift after
' each removal or insertion while keys stay bound to their items.
Option Strict Off
Option Explicit On

Imports FTCollection
Imports Xunit

''' <summary>
''' The base of the parts' collections: 1-based, keyed, renumbered on removal.
''' </summary>
Public Class CGeneric_CollectionTests

   <Fact>
   Public Sub AddsFindsRemovesRenumbersAndEnumerates()
      Dim objCol As New CGeneric_Collection

      Assert.True(objCol.IsEmpty())
      Assert.True(objCol.Add("alpha", "A"))
      Assert.True(objCol.Add("beta", "B"))
      Assert.True(objCol.Add("gamma", "C"))

      Assert.Equal(3, objCol.Count)
      Assert.Equal("beta", objCol.ItemByKey("B"))
      ' The lowercase "b" finds the item added under "B", so keys are matched without regard to
      ' case.
      Assert.Equal("beta", objCol.ItemByKey("b"))
      Assert.Equal("alpha", objCol.ItemByIndex(1))
      Assert.Equal("gamma", objCol(3))

      Assert.True(objCol.Remove("A"))
      Assert.Equal(2, objCol.Count)
      ' Removing "A" at position 1 moves "beta" from 2 to 1 and "gamma" from 3 to 2, so positions
      ' are always recomputed and never left with gaps.
      Assert.Equal("beta", objCol.ItemByIndex(1))
      Assert.Equal("gamma", objCol.ItemByIndex(2))

      objCol.RemoveAt(1)
      Assert.Equal("gamma", objCol.ItemByIndex(1))
      ' The key "C" still finds "gamma" after two renumberings, so keys are independent of
      ' position.
      Assert.Equal("gamma", objCol.ItemByKey("C"))

      ' An item added without a key can still be reached by position and by enumeration.
      objCol.Add("delta")
      Dim lstSeen As New List(Of Object)
      For Each objItem As Object In objCol
         lstSeen.Add(objItem)
      Next
      Assert.Equal(New Object() {"gamma", "delta"}, lstSeen.ToArray())
   End Sub

   <Fact>
   Public Sub RefusesMissingKeysAndPositionsAndDuplicateKeys()
      Dim objCol As New CGeneric_Collection
      objCol.Add("alpha", "A")

      ' Callers ask ItemExists first; a lookup that skips it raises.
      Assert.False(objCol.ItemExists("Z"))
      Assert.False(objCol.ItemExists(2))
      Assert.Throws(Of ArgumentException)(Function() objCol.ItemByKey("Z"))
      Assert.Throws(Of ArgumentException)(Function() objCol.ItemByIndex(2))
      Assert.False(objCol.Remove("Z"))

      ' Key "a" clashes with the existing "A" regardless of case, so Add returns False and the
      ' count stays at 1.
      Assert.False(objCol.Add("other", "a"))
      Assert.Equal(1, objCol.Count)
      Assert.Equal("alpha", objCol.ItemByKey("A"))
   End Sub

   <Fact>
   Public Sub InsertsAfterAndBeforePositionsAndKeys()
      Dim objCol As New CGeneric_Collection
      objCol.Add("b", "B")
      objCol.Add("d", "D")

      ' An integer second argument is read as a position to insert after. Position 0 therefore
      ' puts "a" first, giving a, b, d.
      objCol.Add("a", 0)                 ' after 0 = first
      ' The third argument names the key to insert after, giving a, b, c, d.
      objCol.Add("c", "C", "B")          ' after key B
      objCol.AddBefore("e", 99)          ' past the end = last
      ' No item has key "A2", so nothing is added. The order stays abcde.
      objCol.AddBefore("x", "X", "A2")   ' unknown before-key: refused

      Dim strOrder As String = String.Join("", objCol.Cast(Of String)())
      Assert.Equal("abcde", strOrder)
      ' IndexOf is 0-based, so adding 1 gives the 1-based position 3 that the collection uses.
      Assert.Equal(3, Array.IndexOf(objCol.Cast(Of String)().ToArray(), "c") + 1)
      Assert.Equal("c", objCol.ItemByKey("C"))
   End Sub

End Class
