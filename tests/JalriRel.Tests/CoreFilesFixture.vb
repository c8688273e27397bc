Imports System.IO

''' <summary>
''' A temp folder with the core files prepared by CCorePrep (configuration database with its
''' default profiles, globals, system database with history), shared by the tests of one class.
''' </summary>
Public Class CoreFilesFixture
    Implements IDisposable

    Public ReadOnly Folder As String
    Public ReadOnly ConfigPath As String
    Public ReadOnly GlobalsPath As String
    Public ReadOnly SystemPath As String
    Public ReadOnly Core As JalriRel.CCore
    Public ReadOnly PrepResult As Boolean
    Public ReadOnly RecoveredDefaultUser As Boolean
    Public ReadOnly RecoveredAdmin As Boolean

    Public Sub New()
        Folder = Path.Combine(Path.GetTempPath(), "JalriRelTests_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Folder)
        ConfigPath = Path.Combine(Folder, "FTConfiguration.mdb")
        GlobalsPath = Path.Combine(Folder, "FTGlobals.mdb")
        SystemPath = Path.Combine(Folder, "FTSystem.mdb")

        Core = New JalriRel.CCore
        Core.AppFolderPath = Folder
        Core.AppSecurity.DatabasePath = ConfigPath

        Dim objPrep As New JalriRel.CCorePrep
        objPrep.Core = Core
        PrepResult = objPrep.PrepAllCoreFiles(ConfigPath, GlobalsPath, SystemPath, RecoveredDefaultUser, RecoveredAdmin)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Directory.Delete(Folder, True)
        Catch
        End Try
    End Sub
End Class
