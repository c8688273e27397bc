' Saves projects to .fsp files and reads them back into fresh projects, checking tasks, actions,
' connections, variables, lookup lists and integration packages. It also covers how the package
' button list handles additions. Every test shares a temporary folder created for the test class
' instance and deleted in Dispose.
Imports System.IO
Imports FTScriptProject
Imports GalvoTra
Imports JalriRel
Imports Xunit

''' <summary>A project written to its .fsp file (whose tables the project creates) and read back.</summary>
Public Class ProjectFileTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit creates a new class instance for each test and calls Dispose afterwards, so each test
    ''' writes into its own folder, and that folder is deleted recursively.
    ''' </summary>
    Private ReadOnly mstrFolder As String = TempFolder()

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(mstrFolder, True)
    End Sub

    <Fact>
    Public Sub NewProjectSavedToFsp_ReadsBackTasksActionsConnectionsAndValues()
        Dim strPath As String = Path.Combine(mstrFolder, "Billing.fsp")
        Dim objProject As CScriptProject = NewProject()

        ' The group "General" is added first, because both tasks name it as their group.
        Assert.True(objProject.AddTaskGroup("General", True, "", False, True))
        Assert.True(objProject.AddTask("Main", genmTaskType.Startup, "first task", "General", "", False, True))
        ' Second gets no actions, so after reading back it has only its end-task action, which
        ' gives the count of 1.
        Assert.True(objProject.AddTask("Second", genmTaskType.Secondary, "", "General"))
        Dim objTask As CTask = objProject.Task("Main")
        Append(objTask, NewAction(genmAction.actIf, "IFGUID", "IF1"))
        Append(objTask, NewAction(genmAction.actSetVariable, "VARNAME", "Total"))
        Append(objTask, NewAction(genmAction.actElse, "IFGUID", "IF1"))
        Append(objTask, NewAction(genmAction.actEndIf, "IFGUID", "IF1"))
        Append(objTask, NewAction(genmAction.actLoop, "LOOPGUID", "L1"))
        Append(objTask, NewAction(genmAction.actFtpLogOn, "FTP_LETTER", "A"))
        Append(objTask, NewAction(genmAction.actEndLoop, "LOOPGUID", "L1"))
        ' Action 2 is the SetVariable inside the If, which shows that notes are kept on nested
        ' actions.
        objTask.Action(2).Notes = "set it"

        ' The connection letter "A" matches the FTP_LETTER of the log-on action inside the loop.
        Assert.True(objProject.FtpConnections.AddFtpConnection("A", "127.0.0.1", "2121", genmFtpLoginType.UsernameAndPassword, "ann", "pw", "ftp note"))
        Assert.True(objProject.ExcelConnections.AddExcelConnection("B", "Book1.xlsx", "xl note"))
        Assert.True(objProject.Variables.AddVariableByName("Total", genmVariableDataType.Lng, 42))
        Assert.True(objProject.LookupLists.AddLookupListByName("Cities", "", genmListType.Custom))
        With objProject.LookupLists.LookupList("Cities")
            Dim objCol As New CLookupListCol With {.ColumnName = "City", .ColumnOrder = 1}
            .Columns.AddLookupListColByObject(objCol)
            .InitializeRecordset(1, 2)
            ' Values are stored by row, then column, so row 2, column 1 holds "Berlin" and is read
            ' back below.
            .StoreValue(1, 1, "Paris")
            .StoreValue(2, 1, "Berlin")
        End With

        objProject.FullPath = strPath
        Assert.True(objProject.WriteScriptProject(False))

        Dim objRead As CScriptProject = NewProject()
        Assert.True(objRead.ReadScriptProject(strPath, False))

        ' The project name comes from the file name "Billing.fsp", without its extension.
        Assert.Equal("Billing", objRead.ScriptProjectName)
        Assert.Equal("Main", objRead.StartupTask.TaskName)
        Assert.Equal("first task", objRead.Task("Main").TaskDescription)
        Assert.Equal(1, objRead.Task("Second").ActionCount)
        Dim objTaskRead As CTask = objRead.Task("Main")
        Assert.Equal({genmAction.actIf, genmAction.actSetVariable, genmAction.actElse, genmAction.actEndIf,
                      genmAction.actLoop, genmAction.actFtpLogOn, genmAction.actEndLoop, genmAction.actEndTask},
                     Enumerable.Range(1, objTaskRead.ActionCount).Select(Function(i) objTaskRead.Action(i).ActionType).ToArray())
        Assert.Equal("set it", objTaskRead.Action(2).Notes)
        Dim intIf, intElse, intEndIf As Integer
        ' Given the Else's position 3, the If block is located at positions 1, 3 and 4.
        Assert.True(objTaskRead.GetIfActionPositionIndices(3, intIf, intElse, intEndIf))
        Assert.Equal({1, 3, 4}, {intIf, intElse, intEndIf})
        ' The loop with GUID "L1" ends at position 7, after the FTP log-on it encloses.
        Assert.Equal(7, objTaskRead.GetLoopActionsMatchingEndLoopPosition("L1"))
        Assert.Equal("A", CStr(objTaskRead.Action(6).ExtProp.Value("FTP_LETTER")))

        With objRead.FtpConnections.GetConnectionFromLetter("A")
            Assert.Equal("127.0.0.1", .Host)
            Assert.Equal("2121", .Port)
            Assert.Equal("ann", .Username)
        End With
        Assert.Equal("Book1.xlsx", objRead.ExcelConnections.GetConnectionFromLetter("B").WorkbookName)
        Dim blnFound As Boolean
        Assert.Equal(42, CInt(objRead.Variables.RetrieveVariableValue("Total", blnFound)))
        Dim strCity As String = ""
        Assert.True(objRead.LookupLists.LookupList("Cities").GetLookupValueRowColumn(2, 1, strCity))
        Assert.Equal("Berlin", strCity)
    End Sub

    <Fact>
    Public Sub IntegrationPackageWithAButtonAndAMenu_ReadsBack()
        Dim strPath As String = Path.Combine(mstrFolder, "Deploy.fsp")
        Dim objProject As CScriptProject = ProjectWithMain()
        Dim objPackage As CPackage_IntegrationPackage = objProject.IntegrationPackage
        objPackage.AboutBoxTitle = "About Deploy"
        objPackage.DeploymentVersion = 7

        Dim objButton As New CPackage_Button With {.ButtonName = "btnRun", .ButtonText = "Run it", .ButtonType = genmPackageButtonType.MenuButton}
        objButton.TargetAppInfo.Caption = "Invoices"
        Dim objMenuItem As New CPackage_MenuItem With {.ItemText = "Open", .MenuItemType = genmPackageMenuItemType.Action}
        Assert.True(objButton.MenuItems.AddMenuItem(objMenuItem, True))
        objPackage.PackageButtons.AddButton(objButton)

        objProject.FullPath = strPath
        Assert.True(objProject.WriteScriptProject(False))
        Dim objRead As CScriptProject = NewProject()
        Assert.True(objRead.ReadScriptProject(strPath, False))

        With objRead.IntegrationPackage
            ' The package GUID survives the round trip, as do the button and menu item GUIDs
            ' checked below.
            Assert.Equal(objPackage.GUID, .GUID)
            Assert.Equal("About Deploy", .AboutBoxTitle)
            Assert.Equal(7, .DeploymentVersion)
            Assert.Equal(1, .PackageButtons.ItemCount)
            With .PackageButtons.ItemByGUID(objButton.GUID)
                Assert.Equal("Run it", .ButtonText)
                Assert.Equal(genmPackageButtonType.MenuButton, .ButtonType)
                Assert.Equal("Invoices", .TargetAppInfo.Caption)
                Assert.Equal(1, .MenuItems.ItemCount)
                Assert.Equal("Open", .MenuItems(1).ItemText)
                Assert.Equal(objMenuItem.GUID, .MenuItems(1).GUID)
            End With
        End With
    End Sub

    <Fact>
    Public Sub ButtonAddedAfterAnEarlierOneWasDeleted_IsKept()
        Dim objButtons As New CPackage_Buttons
        For Each strText As String In {"One", "Two"}
            objButtons.AddButton(New CPackage_Button With {.ButtonText = strText})
        Next
        objButtons.DeleteItemByIndex(1)
        objButtons.AddButton(New CPackage_Button With {.ButtonText = "Three"})
        ' Deleting "One" and then adding "Three" keeps both remaining buttons in order: Two,
        ' Three.
        Assert.Equal({"Two", "Three"}, objButtons.Cast(Of CPackage_Button)().Select(Function(b) b.ButtonText))
    End Sub

    <Fact>
    Public Sub ButtonThatCannotBeAdded_GetsNoKey()
        Dim objButtons As New CPackage_Buttons
        ' A Nothing button is refused. AddButton returns an empty key, and the count stays 0.
        Assert.Equal("", objButtons.AddButton(Nothing))
        Assert.Equal(0, objButtons.Count)
    End Sub

End Class
