Option Explicit On

''' <summary>
''' A project as it travels between programs (a bot's manager hands one to the bot): its name and
''' its stored project file (.fsp). CScriptProject.CopyFromProjectCore takes it in.
''' </summary>
Public Interface IProjectCore
    ReadOnly Property ProjectName As String
    ReadOnly Property ProjectFile As Byte()
End Interface
