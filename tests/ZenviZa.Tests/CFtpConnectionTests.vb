' Runs one CFtpConnection against a local FTP server that the class fixture starts once and shares
' across this class's tests. The constructor runs for each test: it makes a fresh local folder,
' adds connection "a" to a new CFtpConnections, gets it back by "A" and logs on. Dispose logs off
' and deletes the local folder. Tests check the server's root folder directly to confirm what each
' call did.
Imports System.IO
Imports Xunit
Imports ZenviZa

''' <summary>
''' An FTP connection of a project, as the FTP target uses it: found by its letter in
''' CFtpConnections, logged on, then working on a real local FTP server.
''' </summary>
Public Class CFtpConnectionTests
    Implements IClassFixture(Of FtpServerFixture), IDisposable

    Private ReadOnly mobjServer As FtpServerFixture
    Private ReadOnly mstrLocal As String
    Private ReadOnly mobjConnection As CFtpConnection

    ''' <summary>
    ''' xUnit passes the shared fixture here. All other state is built again for every test.
    ''' </summary>
    Public Sub New(objServer As FtpServerFixture)
        mobjServer = objServer
        mstrLocal = Path.Combine(Path.GetTempPath(), "ZenviZaLocal_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(mstrLocal)

        Dim objRunSettings As New JalriRel.CRunSettings
        objRunSettings.Core = New JalriRel.CCore
        Dim objConnections As New CFtpConnections With {
            .Core = objRunSettings.Core,
            .Dirty = New JalriRel.CDirty,
            .RunSettings = objRunSettings
        }
        ' The port is passed as a string, and the constructor fails at once if the connection
        ' cannot be added.
        Assert.True(objConnections.AddFtpConnection("a", "127.0.0.1", CStr(mobjServer.Port), GalvoTra.genmFtpLoginType.UsernameAndPassword,
                                                    FtpServerFixture.USER, FtpServerFixture.PASSWORD, ""))
        ' The connection was added as "a" but is found by "A", so the letter is kept in upper
        ' case.
        mobjConnection = objConnections.GetConnectionFromLetter("A")
        Assert.True(mobjConnection.LogOn(0))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Logs off before the local folder is removed.
        mobjConnection.LogOff()
        Directory.Delete(mstrLocal, True)
    End Sub

    <Fact>
    Public Sub CreatesFolderGoesToItAndUploadsDownloadsRenamesAndDeletesAFile()
        Dim strErr As String = ""
        ' 5000 bytes of the values 0 to 250 repeating, so a lost, doubled or shifted block changes
        ' the bytes compared later.
        Dim bytData As Byte() = Enumerable.Range(0, 5000).Select(Function(i) CByte(i Mod 251)).ToArray()
        Dim strSource As String = Path.Combine(mstrLocal, "source.bin")
        File.WriteAllBytes(strSource, bytData)

        Assert.True(mobjConnection.CreateFolder("inbox", strErr), strErr)
        Assert.True(Directory.Exists(Path.Combine(mobjServer.Root, "inbox")))
        Assert.True(mobjConnection.GoToFolder("inbox", strErr), strErr)
        ' The current folder is reported with a leading and a trailing slash.
        Assert.Equal("/inbox/", mobjConnection.CurrentFolder)

        ' Bare names work in the current folder.
        Assert.True(mobjConnection.UploadFile(strSource, "data.bin", False, strErr), strErr)
        Assert.Equal(bytData, File.ReadAllBytes(Path.Combine(mobjServer.Root, "inbox", "data.bin")))
        ' With overwrite False, a second upload of the same name must fail with the fixed message
        ' checked next.
        Assert.False(mobjConnection.UploadFile(strSource, "data.bin", False, strErr))
        Assert.Equal("Unable to upload the file because the file already exists on the FTP host.", strErr)

        ' Cleared so the download's assertion message shows only its own reason.
        strErr = ""
        ' The "down" folder does not exist yet, so the download has to create it.
        Dim strTarget As String = Path.Combine(mstrLocal, "down", "copy.bin")
        Assert.True(mobjConnection.DownloadFile("data.bin", strTarget, False, strErr), strErr)
        Assert.Equal(bytData, File.ReadAllBytes(strTarget))

        Assert.True(mobjConnection.RenameFile("data.bin", "renamed.bin", strErr), strErr)
        Assert.True(File.Exists(Path.Combine(mobjServer.Root, "inbox", "renamed.bin")))
        Assert.False(File.Exists(Path.Combine(mobjServer.Root, "inbox", "data.bin")))

        Assert.True(mobjConnection.DeleteFile("renamed.bin", strErr), strErr)
        Assert.Empty(Directory.GetFiles(Path.Combine(mobjServer.Root, "inbox")))
    End Sub

    <Fact>
    Public Sub DownloadOfAMissingFileFailsAndLeavesNoLocalFileOrFolder()
        Dim strErr As String = ""
        Dim strFolder As String = Path.Combine(mstrLocal, "new")

        ' Overwrite is True, but with no remote file there is nothing to write.
        Assert.False(mobjConnection.DownloadFile("/nothere.bin", Path.Combine(strFolder, "x.bin"), True, strErr))
        Assert.Equal("Unable to download the file. Make sure the file exists and is accessible.", strErr)
        ' The folder the download created for the file is removed again.
        Assert.False(Directory.Exists(strFolder))
    End Sub

    <Fact>
    Public Sub OverwritingDownloadOfAMissingFileKeepsTheLocalFile()
        Dim strErr As String = ""
        Dim strTarget As String = Path.Combine(mstrLocal, "keep.txt")
        File.WriteAllText(strTarget, "old data")

        Assert.False(mobjConnection.DownloadFile("/nothere.bin", strTarget, True, strErr))
        ' The failed download must not have emptied or replaced the existing file.
        Assert.Equal("old data", File.ReadAllText(strTarget))
    End Sub

    <Fact>
    Public Sub UploadIntoAMissingFolderFails()
        Dim strErr As String = ""
        Dim strSource As String = Path.Combine(mstrLocal, "source.txt")
        File.WriteAllText(strSource, "data")

        ' The remote folder was never created, so the upload fails with the general message.
        Assert.False(mobjConnection.UploadFile(strSource, "/nofolder/data.txt", True, strErr))
        Assert.Equal("Unable to upload the file.", strErr)
    End Sub

End Class
