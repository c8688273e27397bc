Option Strict Off
Option Explicit On

''' <summary>
''' Constants of the project model that the classes of this part use bare
''' (CScriptProject.EditAndProjectEvents.vb imports this module by name).
''' </summary>
Public Module modScriptProject

    ''' <summary>
    ''' The type of the task a project starts with: reading a project makes the first task of this
    ''' type the Startup Task.
    ''' </summary>
    Public Const TASK_TYPE_MAIN As GalvoTra.genmTaskType = GalvoTra.genmTaskType.Startup

End Module
