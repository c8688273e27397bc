Option Explicit On

Imports FTScriptProject

Namespace Global.FOXControls

    ''' <summary>
    ''' Undo and redo of the task editor's changes (Project.Command). Before each change the editor
    ''' keeps the state of the task it changes (SaveState); Undo puts the last kept state back and
    ''' keeps the undone state for Execute (redo). Up to 25 steps each way, as CRestorePoints holds.
    ''' </summary>
    Public Class CCommand

        ''' <summary>Raised whenever what can be undone or redone changes (the main window's Undo and Redo buttons follow it).</summary>
        Public Event StacksChanged(ByVal blnCanUndo As Boolean, ByVal blnCanRedo As Boolean)
        ''' <summary>Raised after Undo or Execute put a task back, with the task's name.</summary>
        Public Event TaskRestored(ByVal strTaskName As String)

        Private Const mintMAX_STEPS As Integer = 25

        ''' <summary>One kept state of a task: a copy of its actions and where its pointer stood.</summary>
        Private Class CTaskState
            Public TaskName As String
            Public Description As String
            Public Snapshot As CTask
            Public ActionPointer As Integer
        End Class

        Private mobjProject As CScriptProject
        Private ReadOnly mlstUndo As New List(Of CTaskState)
        Private ReadOnly mlstRedo As New List(Of CTaskState)

        Public Sub New(ByVal objProject As CScriptProject)
            mobjProject = objProject
        End Sub

        Public ReadOnly Property CanUndo As Boolean
            Get
                Return mlstUndo.Count > 0
            End Get
        End Property

        Public ReadOnly Property CanRedo As Boolean
            Get
                Return mlstRedo.Count > 0
            End Get
        End Property

        ''' <summary>What the next Undo undoes ("" when nothing).</summary>
        Public ReadOnly Property UndoDescription As String
            Get
                Return If(mlstUndo.Count > 0, mlstUndo(mlstUndo.Count - 1).Description, String.Empty)
            End Get
        End Property

        ''' <summary>Keeps the state of a task before a change to it; a new change drops what could be redone.</summary>
        Public Sub SaveState(ByVal strTaskName As String, ByVal strDescription As String)
            Dim objState As CTaskState = TakeState(strTaskName, strDescription)
            If objState Is Nothing Then Exit Sub
            Call Push(mlstUndo, objState)
            mlstRedo.Clear()
            RaiseEvent StacksChanged(CanUndo, CanRedo)
        End Sub

        ''' <summary>Puts the last kept state back (the state it replaces can be redone).</summary>
        Public Sub Undo()
            Call Swap(mlstUndo, mlstRedo)
        End Sub

        ''' <summary>Redoes the last undone change.</summary>
        Public Sub Execute()
            Call Swap(mlstRedo, mlstUndo)
        End Sub

        ''' <summary>Forgets every kept state (a project was opened or made).</summary>
        Public Sub ClearStacks()
            mlstUndo.Clear()
            mlstRedo.Clear()
            RaiseEvent StacksChanged(False, False)
        End Sub

        Private Sub Swap(ByVal lstFrom As List(Of CTaskState), ByVal lstTo As List(Of CTaskState))
            If lstFrom.Count = 0 OrElse mobjProject Is Nothing Then Exit Sub
            Dim objState As CTaskState = lstFrom(lstFrom.Count - 1)
            lstFrom.RemoveAt(lstFrom.Count - 1)
            Dim objCurrent As CTaskState = TakeState(objState.TaskName, objState.Description)
            If objCurrent IsNot Nothing Then Call Push(lstTo, objCurrent)
            Call RestoreState(objState)
            RaiseEvent StacksChanged(CanUndo, CanRedo)
            RaiseEvent TaskRestored(objState.TaskName)
        End Sub

        Private Shared Sub Push(ByVal lstStack As List(Of CTaskState), ByVal objState As CTaskState)
            lstStack.Add(objState)
            If lstStack.Count > mintMAX_STEPS Then lstStack.RemoveAt(0)
        End Sub

        Private Function TakeState(ByVal strTaskName As String, ByVal strDescription As String) As CTaskState
            If mobjProject Is Nothing OrElse Not mobjProject.TaskExists(strTaskName) Then Return Nothing
            Dim objTask As CTask = mobjProject.Task(strTaskName)
            Dim objCopy As New CTask
            objCopy.Dirty = New JalriRel.CDirty
            objCopy.CopyFromTask(objTask, True, True)
            Return New CTaskState With {.TaskName = objTask.TaskName, .Description = strDescription,
                                        .Snapshot = objCopy, .ActionPointer = objTask.ActionPointer}
        End Function

        Private Sub RestoreState(ByVal objState As CTaskState)
            If Not mobjProject.TaskExists(objState.TaskName) Then Exit Sub
            Dim objTask As CTask = mobjProject.Task(objState.TaskName)
            objTask.CopyFromTask(objState.Snapshot, False, False)
            If objTask.ActionCount > 0 Then objTask.MoveTo(Math.Max(1, Math.Min(objState.ActionPointer, objTask.ActionCount)), False)
            If mobjProject.Dirty IsNot Nothing Then mobjProject.Dirty.Dirty = True
        End Sub

    End Class

End Namespace
