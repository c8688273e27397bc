' Checks that renaming a PDF connection to a blank letter is refused. The connection stays under
' letter A, and the Dirty flag, cleared after the add, stays False.
Imports Xunit
Imports ZallaVel

''' <summary>
''' The PDF connections of a project, kept under their letters.
''' </summary>
Public Class CPdfConnectionsTests

    <Fact>
    Public Sub RenameToAnEmptyLetterIsNotTakenAndTheConnectionStaysUnderItsLetter()
        Dim objDirty As New JalriRel.CDirty
        Dim objPdfConnections As New CPdfConnections With {.Core = New JalriRel.CCore, .Dirty = objDirty, .PdfDocs = New CPdfDocs}
        Assert.True(objPdfConnections.AddPdfConnection("A", "report", ""))
        ' Cleared so that the assertion at the end sees only what the update did.
        objDirty.Dirty = False

        objPdfConnections.UpdatePDFConnection("A", " ", "report", "")

        Assert.Equal("A", objPdfConnections.GetConnectionFromLetter("A").Letter)
        Assert.False(objDirty.Dirty)
    End Sub

End Class
