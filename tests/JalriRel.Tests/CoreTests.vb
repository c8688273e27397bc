' Tests core files, users and login, preferences and the history log against the databases that
' CoreFilesFixture prepares. xUnit shares one fixture across every test in this class, so users,
' prefs and history rows added by one test stay in the files that later tests use. HistoryRows
' reads the system database directly to check what was logged. Login feeds frmLogin through
' DialogDriver: the first callback fills in the form and presses OK, and the second presses
' Cancel.
Imports System.IO
Imports GalvoTra
Imports JalriRel
Imports Xunit

''' <summary>
''' Core files, users and login, preferences and the history log, through the part's own classes
''' on files in a temp folder.
''' </summary>
Public Class CoreTests
    Implements IClassFixture(Of CoreFilesFixture)

    ''' <summary>
    ''' This fixture is shared by every test in this class, so its files build up across tests.
    ''' </summary>
    Private ReadOnly mobjFx As CoreFilesFixture

    Public Sub New(objFx As CoreFilesFixture)
        mobjFx = objFx
    End Sub

    ''' <summary>
    ''' The tests treat a profile ID above 0 as "the profile exists".
    ''' </summary>
    Private Function ProfileID(strUsername As String) As Integer
        Return mobjFx.Core.AppSecurity.GetProfileIDFromUsername(mobjFx.ConfigPath, strUsername)
    End Function

    ''' <summary>
    ''' Rows are filtered in code by exact equality on EventDetail1 and come back in HistoryID
    ''' order.
    ''' </summary>
    Private Function HistoryRows(strWhereDetail1 As String) As List(Of Tuple(Of Integer, String, String))
        Dim lstRows As New List(Of Tuple(Of Integer, String, String))
        ' The system database is opened with the path alone, while the globals database below is
        ' opened with the core password.
        Dim objDb As DAO.Database = New CGeneric_AccessDatabase().OpenAccessDatabase(mobjFx.SystemPath)
        Dim objRs As DAO.Recordset = objDb.OpenRecordset("SELECT EventID, EventDescription, EventDetail1 FROM History ORDER BY HistoryID")
        Do Until objRs.EOF
            If CStr(objRs.Fields("EventDetail1").Value) = strWhereDetail1 Then
                lstRows.Add(Tuple.Create(CInt(objRs.Fields("EventID").Value), CStr(objRs.Fields("EventDescription").Value), CStr(objRs.Fields("EventDetail1").Value)))
            End If
            objRs.MoveNext()
        Loop
        objRs.Close()
        objDb.Close()
        Return lstRows
    End Function

    <Fact>
    Public Sub CorePrep_CreatesConfigurationWithDefaultProfiles_AndGlobals()
        Assert.True(mobjFx.PrepResult)
        ' The fixture's first prep started from empty files, so it had to recover both default
        ' profiles.
        Assert.True(mobjFx.RecoveredDefaultUser)
        Assert.True(mobjFx.RecoveredAdmin)
        Assert.True(ProfileID("default user") > 0)
        Assert.True(ProfileID("admin") > 0)
        Assert.True(mobjFx.Core.AppSecurity.IsSystemAccount(mobjFx.ConfigPath, ProfileID("admin")))

        ' The globals row carries the default paths below the program folder.
        Dim objDb As DAO.Database = New CGeneric_AccessDatabase().OpenAccessDatabase(mobjFx.GlobalsPath, False, True, gstrCORE_DB_PASSWORD)
        Dim objRs As DAO.Recordset = objDb.OpenRecordset("SELECT EventLogPath, DaysMessages FROM Globals")
        Assert.False(objRs.EOF)
        ' The default log path is the program folder followed by "\EventLog.txt", joined with a
        ' backslash.
        Assert.Equal(mobjFx.Folder & "\EventLog.txt", CStr(objRs.Fields("EventLogPath").Value))
        Assert.Equal(4, CInt(objRs.Fields("DaysMessages").Value))
        objRs.Close()
        objDb.Close()

        ' A second run finds both profiles and recovers nothing.
        Dim blnDefault As Boolean, blnAdmin As Boolean
        ' A second prep on the same files, sharing the fixture's core, must succeed and leave both
        ' flags False.
        Dim objPrep As New CCorePrep With {.Core = mobjFx.Core}
        Assert.True(objPrep.PrepAllCoreFiles(mobjFx.ConfigPath, mobjFx.GlobalsPath, mobjFx.SystemPath, blnDefault, blnAdmin))
        Assert.False(blnDefault)
        Assert.False(blnAdmin)
    End Sub

    <Fact>
    Public Sub AddUser_ThenLogin_PassesWithRightPassword_FailsWithWrongOrEmpty()
        Dim objSecurity As CAppSecurity = mobjFx.Core.AppSecurity
        Assert.True(objSecurity.AddUser(genmProfileType.ptUser, "Bob", "s3cret", genmUserAccessLevel.User, False, False, False, False, False))

        ' A second add of the same name is refused.
        Dim blnExists As Boolean
        ' "bob" differs from "Bob" only in case and is still refused, with blnExists set, so the
        ' name check ignores case.
        Assert.False(objSecurity.AddUser(genmProfileType.ptUser, "bob", "other", genmUserAccessLevel.User, False, False, False, False, False, blnExists))
        Assert.True(blnExists)

        Assert.False(Login("bob", "wrong", Nothing))
        ' A failed login leaves a row with EventID 4005 whose detail is "Username: bob".
        Assert.Contains(HistoryRows("Username: bob"), Function(r) r.Item1 = 4005)

        Dim lstCaptions As New List(Of String)
        ' An empty password fails, and a message box captioned Warning is shown and recorded by
        ' the driver.
        Assert.False(Login("bob", "", lstCaptions))
        Assert.Contains("Warning", lstCaptions)

        Dim intProfileID As Integer
        Assert.True(Login("bob", "s3cret", Nothing, intProfileID))
        Assert.Equal(ProfileID("bob"), intProfileID)
        ' The successful login adds a row with EventID 4001 to the same user's history.
        Assert.Contains(HistoryRows("Username: bob"), Function(r) r.Item1 = 4001)
    End Sub

    <Fact>
    Public Sub DirectoryLogin_ThatTheDirectoryDoesNotConfirm_IsRefused()
        ' The user is added with the App_User_AD profile type, and the domain given below is
        ' 127.0.0.1.
        Assert.True(mobjFx.Core.AppSecurity.AddUser(genmProfileType.App_User_AD, "dave", "unused", genmUserAccessLevel.User, False, False, False, False, False))

        Dim blnResult As Boolean
        Using objDriver As New DialogDriver(Of frmLogin)(
                Sub(f)
                    DialogDriver(Of frmLogin).SetText(f, "txtDomain", "127.0.0.1")
                    DialogDriver(Of frmLogin).SetText(f, "txtUsername", "dave")
                    DialogDriver(Of frmLogin).SetText(f, "txtPassword", "guess")
                    DialogDriver(Of frmLogin).Click(f, "btnOK")
                End Sub,
                Sub(f) DialogDriver(Of frmLogin).Click(f, "btnCancel"))
            blnResult = mobjFx.Core.AppSecurity.ShowLoginForm(mobjFx.ConfigPath, 0, Nothing, True)
        End Using
        Assert.False(blnResult)
    End Sub

    ''' <summary>
    ''' intProfileID is ByRef, so the caller receives the ID of the profile that logged in.
    ''' </summary>
    Private Function Login(strUser As String, strPassword As String, lstCaptions As List(Of String), Optional ByRef intProfileID As Integer = 0) As Boolean
        Dim blnResult As Boolean
        Using objDriver As New DialogDriver(Of frmLogin)(
                Sub(f)
                    DialogDriver(Of frmLogin).SetText(f, "txtUsername", strUser)
                    DialogDriver(Of frmLogin).SetText(f, "txtPassword", strPassword)
                    DialogDriver(Of frmLogin).Click(f, "btnOK")
                End Sub,
                Sub(f) DialogDriver(Of frmLogin).Click(f, "btnCancel"))
            blnResult = mobjFx.Core.AppSecurity.ShowLoginForm(mobjFx.ConfigPath, 0, Nothing, False, "", intProfileID)
            ' The captions are copied before the driver is disposed at End Using.
            If lstCaptions IsNot Nothing Then lstCaptions.AddRange(objDriver.MessageCaptions)
        End Using
        Return blnResult
    End Function

    <Fact>
    Public Sub Prefs_WrittenForAProfile_ReadBackByANewUserObject()
        Dim intProfileID As Integer = ProfileID("default user")
        Dim strFolder As String = Path.Combine(mobjFx.Folder, "images")

        Dim objUser As New CUser
        objUser.FTConfigFile_FullPath = mobjFx.ConfigPath
        objUser.InitializePrefs(genmProduct.FTO)
        objUser.ProfileID = intProfileID
        ' The folder is set for the default user's profile and then written to the configuration
        ' database.
        objUser.FTOPref(genmFTO.fdcfgImageFilesPath).SetValue(strFolder, True)
        Assert.True(objUser.FTOPrefs.WriteAllPrefs(True))

        Dim objOther As New CUser
        objOther.FTConfigFile_FullPath = mobjFx.ConfigPath
        objOther.InitializePrefs(genmProduct.FTO)
        objOther.ProfileID = intProfileID
        ' A separate CUser with the same ProfileID reads the value back from the file, not from
        ' the first object.
        Assert.True(objOther.ReadAllPrefs() > 0)
        Assert.Equal(strFolder, CStr(objOther.FTOPrefVal(genmFTO.fdcfgImageFilesPath)))

        ' Another profile does not see it.
        Dim objAdmin As New CUser
        objAdmin.FTConfigFile_FullPath = mobjFx.ConfigPath
        objAdmin.InitializePrefs(genmProduct.FTO)
        ' The admin profile reads the same file but must not get the default user's folder.
        objAdmin.ProfileID = ProfileID("admin")
        objAdmin.ReadAllPrefs()
        Assert.NotEqual(strFolder, CStr(objAdmin.FTOPrefVal(genmFTO.fdcfgImageFilesPath)))
    End Sub

    <Fact>
    Public Sub History_EventLoggedInASession_IsReadBack()
        Dim objLogger As New CHistoryLogger
        Dim intSession As Integer = objLogger.StartSessionHistoryRecord(mobjFx.SystemPath, "JalriRel.Tests", "1.0.0", "S-1", genmLicenseType.NoLicense, "Carol")
        Assert.True(intSession > 0)

        ' The last argument is stored with the detail "Project: c:\projects\demo.fsp", which is
        ' the text HistoryRows filters on.
        objLogger.LogHistory(CType(6001, genmHistoryEventID), "", "", "", "c:\projects\demo.fsp")
        Dim lstRows = HistoryRows("Project: c:\projects\demo.fsp")
        Assert.Single(lstRows)
        Assert.Equal("Project opened", lstRows(0).Item2)

        ' Logging switched off writes nothing.
        objLogger.IsHistoryLoggingOn = False
        objLogger.LogHistory(CType(6001, genmHistoryEventID), "", "", "", "c:\projects\demo.fsp")
        Assert.Single(HistoryRows("Project: c:\projects\demo.fsp"))
        objLogger.StopSessionHistoryRecord()
    End Sub

    <Fact>
    Public Sub History_PurgeByAge_UnderADayFirstCulture_DeletesOnlyOlderEvents()
        ' A cutoff on the 20th, which a day-first culture cannot read as a month.
        Dim datCutoff As Date = New Date(Today.Year, Today.Month, 20).AddMonths(-2)
        Dim strPath As String = Path.Combine(mobjFx.Folder, "purge.mdb")
        ' The purge works on a copy, so the shared system database keeps its rows.
        File.Copy(mobjFx.SystemPath, strPath, True)
        Dim objDb As DAO.Database = New CGeneric_AccessDatabase().OpenAccessDatabase(strPath)
        Dim objRs As DAO.Recordset = objDb.OpenRecordset("History", DAO.RecordsetTypeEnum.dbOpenTable)
        For Each objRow In {Tuple.Create("older", -5), Tuple.Create("newer", 5)}
            objRs.AddNew()
            objRs.Fields("SessionHistoryID").Value = 0
            ' One row is 5 days before the cutoff and one is 5 days after it.
            objRs.Fields("Timestamp").Value = datCutoff.AddDays(objRow.Item2)
            objRs.Fields("EventDescription").Value = objRow.Item1
            objRs.Update()
        Next
        objRs.Close()
        objDb.Close()

        Dim objLogger As New CHistoryLogger With {.HistoryLogPath = strPath}
        Dim objCulture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Try
            ' The current culture is set to French for the purge only and restored in Finally, so
            ' other code on this thread keeps its culture.
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("fr-FR")
            ' The day count equals the distance from today back to the cutoff, so only the row 5
            ' days past the cutoff is old enough to go.
            Assert.True(objLogger.PurgeHistory((Today - datCutoff).Days, False, False))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = objCulture
        End Try

        objDb = New CGeneric_AccessDatabase().OpenAccessDatabase(strPath)
        ' The IN clause limits the check to the two inserted rows, so the other history rows do
        ' not matter.
        objRs = objDb.OpenRecordset("SELECT EventDescription FROM History WHERE EventDescription IN ('older', 'newer')")
        Assert.Equal("newer", CStr(objRs.Fields("EventDescription").Value))
        objRs.MoveNext()
        Assert.True(objRs.EOF)
        objRs.Close()
        objDb.Close()
    End Sub

    <Fact>
    Public Sub ComputerUpTime_PastTheHalfOfASecond_CountsOnlyWholeUnits()
        ' Wait for a moment between .6 and .9 of a second, where rounding would add a second.
        Dim lngTicks As Long
        Do
            Threading.Thread.Sleep(10)
            ' Masking with &HFFFFFFFFL makes a wrapped, negative TickCount a value from 0 to
            ' 2^32-1.
            lngTicks = Environment.TickCount And &HFFFFFFFFL
        Loop Until lngTicks Mod 1000 >= 600 AndAlso lngTicks Mod 1000 < 900
        Dim strUpTime As String = New CGeneric_Environment().GetComputerUpTime()

        ' Each field uses integer division. 90061700 gives 1 day, 25 mod 24 = 1 hour, 1501 mod 60
        ' = 1 minute and 90061 mod 60 = 1 second, so the expected string is "1:1:1:1".
        Assert.Equal(String.Join(":", lngTicks \ 86400000, (lngTicks \ 3600000) Mod 24, (lngTicks \ 60000) Mod 60, (lngTicks \ 1000) Mod 60), strUpTime)
    End Sub

End Class
