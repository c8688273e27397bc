' Checks that renaming an FTP connection to a blank letter is refused. The connection stays under
' letter A, and the Dirty flag, cleared after the add, stays False.
Imports Xunit
Imports ZenviZa

''' <summary>
''' The FTP connections of a project, kept under their letters.
''' </summary>
Public Class CFtpConnectionsTests

    <Fact>
    Public Sub RenameToAnEmptyLetterIsNotTakenAndTheConnectionStaysUnderItsLetter()
        Dim objDirty As New JalriRel.CDirty
        Dim objConnections As New CFtpConnections With {.Core = New JalriRel.CCore, .Dirty = objDirty}
        Assert.True(objConnections.AddFtpConnection("A", "127.0.0.1", "21", GalvoTra.genmFtpLoginType.UsernameAndPassword, "ann", "pw", ""))
        ' Cleared after the add, so the final assertion tells whether the refused update marked
        ' anything changed.
        objDirty.Dirty = False

        objConnections.UpdateFtpConnection("A", " ", "127.0.0.1", "21", GalvoTra.genmFtpLoginType.UsernameAndPassword, "ann", "pw", "")

        Assert.Equal("A", objConnections.GetConnectionFromLetter("A").Letter)
        Assert.False(objDirty.Dirty)
    End Sub

End Class
