' Checks the task editor's rules as the project applies them to the current task's selected
' actions: cut, copy and paste, moving up and down, the close-workbook caption, and renaming and
' deleting tasks. In each test an action is made current with MoveTo and marked Selected before
' the project-level command runs on that selection. Every task ends with an end-task action that
' the assertions include.
Imports FTScriptProject
Imports GalvoTra
Imports Xunit

''' <summary>The task editor's rules as the project applies them to the current task's selection.</summary>
Public Class EditorTests

    <Fact>
    Public Sub CutAndPaste_MovesAnActionBelowAnother()
        Dim objProject As CScriptProject = ProjectWithMain(NewAction(genmAction.actSetVariable, "VARNAME", "A"),
                                                           NewAction(genmAction.actNote),
                                                           NewAction(genmAction.actWaitForFile))
        Dim objTask As CTask = objProject.CurrentTask
        objTask.MoveTo(1, False)
        objTask.Action(1).Selected = True

        ' Only action 1, the SetVariable, is selected, so the cut removes it and leaves Note,
        ' WaitForFile and EndTask.
        objProject.DoCut_MultiSelect(False, True, True, True, False, True, False, False, False)
        Assert.Equal({genmAction.actNote, genmAction.actWaitForFile, genmAction.actEndTask}, Types(objTask))

        objTask.MoveTo(1, False)
        ' Pasting with action 1 current puts the cut action below it at position 2.
        objProject.DoPaste_MultiSelect(False, False, False, True)
        Assert.Equal({genmAction.actNote, genmAction.actSetVariable, genmAction.actWaitForFile, genmAction.actEndTask}, Types(objTask))
        ' The pasted action keeps its own properties, such as VARNAME "A".
        Assert.Equal("A", CStr(objTask.Action(2).ExtProp.Value("VARNAME")))
    End Sub

    <Fact>
    Public Sub MoveOfAPartOfAnIfBlockPastItsEdgeIsRefused()
        Dim objProject As CScriptProject = ProjectWithMain(NewAction(genmAction.actIf, "IFGUID", "IF1"),
                                                           NewAction(genmAction.actElse, "IFGUID", "IF1"),
                                                           NewAction(genmAction.actEndIf, "IFGUID", "IF1"),
                                                           NewAction(genmAction.actNote),
                                                           NewAction(genmAction.actWaitForFile))
        Dim objTask As CTask = objProject.CurrentTask

        objTask.MoveTo(2, False)
        objTask.Action(2).Selected = True
        ' The Else sits between its If and EndIf, so moving it up or down would leave its block;
        ' both moves are reported as not allowed.
        Assert.False(objProject.IsMoveUpAllowed())
        Assert.False(objProject.IsMoveDownAllowed())
        objProject.DoMoveUp_MultiSelect()
        ' The refused move runs anyway and leaves the Else at position 2.
        Assert.Equal(genmAction.actElse, objTask.Action(2).ActionType)

        objTask.Action(2).Selected = False
        objTask.MoveTo(5, False)
        objTask.Action(5).Selected = True
        Assert.True(objProject.IsMoveUpAllowed())
        objProject.DoMoveUp_MultiSelect()
        ' WaitForFile at 5 swaps with Note at 4, and the If block above is not affected.
        Assert.Equal({genmAction.actIf, genmAction.actElse, genmAction.actEndIf, genmAction.actWaitForFile, genmAction.actNote, genmAction.actEndTask}, Types(objTask))
    End Sub

    <Fact>
    Public Sub CloseWorkbookLine_NamesTheSaveAsFileOnlyWhenSavingAs()
        Dim objAction As CAction = NewAction(genmAction.actCloseWorkbook, "SAVECHANGES", True, "SAVEAS", True, "NEWFILEPATH", "Q1.xlsx")
        ' The save-as caption ends with the file name, placed after two spaces.
        Assert.Equal("Close the target workbook and save the changes as:  Q1.xlsx", objAction.GetDetailLineCaption(1))
        objAction.ExtProp.SetValue("SAVEAS", False)
        Assert.Equal("Close the target workbook and save the changes.", objAction.GetDetailLineCaption(1))
    End Sub

    <Fact>
    Public Sub CopyAndPasteOfAMouseButtonBlock_GivesThePastedPairItsOwnGuid()
        Dim objProject As CScriptProject = ProjectWithMain(NewAction(genmAction.actMouseDown, "MOUSEBUTTONGUID", "MB1"),
                                                           NewAction(genmAction.actMouseUp, "MOUSEBUTTONGUID", "MB1"))
        Dim objTask As CTask = objProject.CurrentTask
        objTask.MoveTo(1, False)
        objTask.Action(1).Selected = True
        objProject.DoCopy_MultiSelect(True, False, True, True, True, False, True)

        objTask.MoveTo(2, False)
        ' Pasting with position 2 current puts the copied pair at positions 3 and 4.
        objProject.DoPaste_MultiSelect(False, False, False, True)
        Assert.Equal({genmAction.actMouseDown, genmAction.actMouseUp, genmAction.actMouseDown, genmAction.actMouseUp, genmAction.actEndTask}, Types(objTask))
        Dim strGuid As String = CStr(objTask.Action(3).ExtProp.Value("MOUSEBUTTONGUID"))
        Assert.NotEqual("MB1", strGuid)
        ' The pasted MouseDown and MouseUp share a new GUID, different from "MB1", so they form a
        ' pair of their own.
        Assert.Equal(strGuid, CStr(objTask.Action(4).ExtProp.Value("MOUSEBUTTONGUID")))
    End Sub

    <Fact>
    Public Sub RenamingOntoAnotherTasksName_KeepsBoth_DeletingTheCurrentTask_MakesTheStartupTaskCurrent()
        Dim objProject As CScriptProject = ProjectWithMain()
        objProject.LiveStack = objProject.Stack
        objProject.AddTask("Second", genmTaskType.Secondary, "", "General", "", False, True)
        Assert.Equal("Second", objProject.CurrentTask.TaskName)
        ' Main is already taken, so after the rename both names still lead to a task.
        objProject.RenameTask("Second", "Main")
        Assert.NotNull(objProject.Task("Main"))
        Assert.NotNull(objProject.Task("Second"))

        Assert.True(objProject.DeleteTask("Second"))
        Assert.False(objProject.TaskExists("Second"))
        ' Deleting the current task makes the startup task, Main, the current one.
        Assert.Equal("Main", objProject.CurrentTask.TaskName)
    End Sub

End Class
