' Declares the events that CScriptProject exposes for changes to its tasks and task groups:
' adding, clearing, deleting, renaming and choosing the current, startup and error task. Most
' operations have a Before and After pair, while adding a single task and the set operations have
' only an After event.
Imports MiraRex
Imports JalriRel
Imports JalriRel.CStringEx
Imports GalvoTra

Partial Public Class CScriptProject

#Region " Events "

    ''' <summary>
    ''' Adding a task has only this After event, whereas adding a task group below has both a Before
    ''' and an After event.
    ''' </summary>
    Public Event AfterAddTask As AfterAddTaskEventHandler
    Public Event BeforeAddTaskGroup As BeforeAddTaskGroupEventHandler
    Public Event AfterAddTaskGroup As AfterAddTaskGroupEventHandler
    Public Event BeforeClearCurrentTask As BeforeClearCurrentTaskEventHandler
    Public Event AfterClearCurrentTask As AfterClearCurrentTaskEventHandler
    Public Event BeforeClearCurrentTaskGroup As BeforeClearCurrentTaskGroupEventHandler
    Public Event AfterClearCurrentTaskGroup As AfterClearCurrentTaskGroupEventHandler
    Public Event BeforeClearSystemTaskGroup As BeforeClearSystemTaskGroupEventHandler
    Public Event AfterClearSystemTaskGroup As AfterClearSystemTaskGroupEventHandler
    Public Event BeforeClearStartupTask As BeforeClearStartupTaskEventHandler
    Public Event AfterClearStartupTask As AfterClearStartupTaskEventHandler
    Public Event BeforeClearErrorTask As BeforeClearErrorTaskEventHandler
    Public Event AfterClearErrorTask As AfterClearErrorTaskEventHandler
    Public Event BeforeDeleteTask As BeforeDeleteTaskEventHandler
    Public Event AfterDeleteTask As AfterDeleteTaskEventHandler
    Public Event BeforeRenameTask As BeforeRenameTaskEventHandler
    Public Event AfterRenameTask As AfterRenameTaskEventHandler
    ''' <summary>
    ''' The three set operations (current, startup, error task) each declare only an After event.
    ''' </summary>
    Public Event AfterSetCurrentTask As AfterSetCurrentTaskEventHandler
    Public Event AfterSetStartupTask As AfterSetStartupTaskEventHandler
    Public Event AfterSetErrorTask As AfterSetErrorTaskEventHandler
    ''' <summary>
    ''' Switching the error task off has its own event, separate from AfterSetErrorTask.
    ''' </summary>
    Public Event AfterSetErrorTaskOff As AfterSetErrorTaskOffEventHandler

#End Region

End Class
