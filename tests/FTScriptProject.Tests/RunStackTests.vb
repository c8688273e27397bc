Imports FTScriptProject
Imports GalvoTra
Imports Xunit

''' <summary>The run stack walking the startup task, and the loop trackers following it into and out of a loop.</summary>
Public Class RunStackTests

    <Fact>
    Public Sub StackAndLoopTrackersFollowALoop()
        Dim objLoop As CAction = NewAction(genmAction.actLoop, "LOOPGUID", "L1", "LOOPLISTNAME", "", "LOOPINCREMENT", 1,
                                           "LOOPENDVALUE", "3", "LOOPSTARTVALUE", "1")
        For Each strProp In {"LOOPTYPE", "LOOPSTARTTYPE", "LOOPENDTYPE"}
            objLoop.ExtProp.CreateProperty(strProp, genmPropertyDataType.genmEnmType, genmPropertyType.genmPropTypeExternal)
        Next
        objLoop.ExtProp.SetValue("LOOPTYPE", genmLoopType.genmLoopTypeCounter)
        Dim objProject As CScriptProject = ProjectWithMain(NewAction(genmAction.actNote), objLoop,
                                                           NewAction(genmAction.actSetVariable, "VARNAME", "X"),
                                                           NewAction(genmAction.actEndLoop, "LOOPGUID", "L1"))
        Dim objStack As CStack = objProject.Stack
        Dim objTrackers As CLoopTrackers = objProject.LoopTrackers

        objStack.ResetToTopOfStartupTask()
        Assert.Equal(1, objStack.StackItems.StackCount)
        Assert.Equal("Main", objStack.GetTopStackItem.TaskName)
        Assert.True(objStack.SetNextActionToExecute())
        Assert.Equal(genmAction.actLoop, objStack.GetCurrentActionToExecute.ActionType)

        ' The execution pointer jumps from the loop's start into its body: a tracker for the loop appears.
        objTrackers.HandleLoopJump(2, 3)
        Dim objTracker As CLoopTracker = objTrackers.ItemByGUIDStackLevel("L1", 1)
        Assert.NotNull(objTracker)
        Assert.Equal(3, objTracker.TotalIterations)
        Assert.Equal(1, objTracker.Iteration)
        Assert.True(objProject.CurrentlyInLoop("", genmLoopType.Unknown, "", 3))

        ' Jumping past the End Loop leaves the loop and its tracker goes.
        objTrackers.HandleLoopJump(3, 5)
        Assert.False(objTrackers.ItemExistsByGUIDStackLevel("L1", 1))
        Assert.Equal(0, objTrackers.Count)

        ' The stack runs off the end of the task and empties.
        objStack.GetTopStackItem.ActionPointer = 5
        Assert.False(objStack.SetNextActionToExecute())
        Assert.True(objStack.IsEmpty)
    End Sub

End Class
