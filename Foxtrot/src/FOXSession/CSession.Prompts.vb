Option Explicit On

Namespace Global.FOXSession

    Partial Public Class CSession

        ''' <summary>Asks the task editor to open the action editor of a task's action (the editor handles it).</summary>
        Public Event EditActionRequested(ByVal strTaskName As String, ByVal intActionIndex As Integer)

        Private WithEvents mobjCommand As FOXControls.CCommand

        ''' <summary>Makes the task current and asks the task editor to edit its action at intActionIndex.</summary>
        Public Sub RequestEditAction(ByVal strTaskName As String, ByVal intActionIndex As Integer)
            If mobjProject Is Nothing OrElse Not mobjProject.TaskExists(strTaskName) Then Exit Sub
            mobjProject.SetCurrentTask(strTaskName, True)
            RaiseEvent EditActionRequested(strTaskName, intActionIndex)
        End Sub

        ''' <summary>Follows the project's undo/redo object (called when the project is set up).</summary>
        Friend Sub WireProjectCommand()
            mobjCommand = If(mobjProject Is Nothing, Nothing, mobjProject.Command)
        End Sub

        Private Sub mobjCommand_StacksChanged(ByVal blnCanUndo As Boolean, ByVal blnCanRedo As Boolean) Handles mobjCommand.StacksChanged
            RaiseEvent EnableUndoButton(blnCanUndo)
            RaiseEvent EnableRedoButton(blnCanRedo)
        End Sub

        ''' <summary>The run asks the main form to show a prompt action's question (frmMain handles ShowPrompt).</summary>
        Public Function RequestPrompt(ByRef objAction As FTScriptProject.CAction, ByRef strValue As String, ByRef venmResponse As FOXEnum.genmMsgBoxResult) As Boolean
            Dim blnSuccess As Boolean = False
            RaiseEvent ShowPrompt(objAction, strValue, venmResponse, blnSuccess)
            Return blnSuccess
        End Function

        ''' <summary>The run asks the main form for a file or folder (frmMain handles ShowFileFolderPromptDialog).</summary>
        Public Function RequestFileFolderPrompt(ByRef objAction As FTScriptProject.CAction, ByRef strSelection As String) As Boolean
            Dim blnSuccess As Boolean = False
            RaiseEvent ShowFileFolderPromptDialog(objAction, strSelection, blnSuccess)
            Return blnSuccess
        End Function

        ''' <summary>The run asks the main form to switch its items view (frmMain handles RequestViewChangeEvent).</summary>
        Public Sub RequestViewChange(ByVal venmView As FOXEnum.genmViewCenterView)
            RaiseEvent RequestViewChangeEvent(venmView)
        End Sub

        ''' <summary>The run asks the main form to show again what its items view shows (frmMain handles RefreshView).</summary>
        Public Sub RequestRefreshView()
            RaiseEvent RefreshView()
        End Sub

        ''' <summary>The action editor asks the main form for the expression builder (frmMain handles ShowExpressionBuilderEvent). True after OK.</summary>
        Public Function RequestExpressionBuilder(ByRef objArgs As FOXControls.CExpBldrArgs) As Boolean
            Dim blnResult As Boolean = False
            RaiseEvent ShowExpressionBuilderEvent(objArgs, blnResult)
            Return blnResult
        End Function

        ''' <summary>The run asks the main form to close, saving the botflow as asked (frmMain handles SessionTerminate).</summary>
        Public Sub RequestTerminate(ByVal blnPromptForDirtySave As Boolean, ByVal blnAutoSave As Boolean)
            RaiseEvent SessionTerminate(blnPromptForDirtySave, blnAutoSave)
        End Sub

    End Class

End Namespace
