Option Explicit On

Namespace Global.FTScriptProject

    ''' <summary>
    ''' FOXProject.CRemotableProjectCore (FOXProject = FTScriptProject): a project as it travels
    ''' from the manager to a bot: its name and its stored project file (.fsp). The bot's listener
    ''' builds it from the request, and the bot's project takes it in through
    ''' CScriptProject.CopyFromProjectCore (IProjectCore).
    ''' </summary>
    <Serializable>
    Public Class CRemotableProjectCore
        Implements IProjectCore

        Private ReadOnly mstrProjectName As String
        Private ReadOnly mbytProjectFile As Byte()

        Public Sub New(ByVal strProjectName As String, ByVal bytProjectFile As Byte())
            mstrProjectName = If(strProjectName, String.Empty)
            mbytProjectFile = If(bytProjectFile, New Byte() {})
        End Sub

        ''' <summary>The project's name (its file name without the extension).</summary>
        Public ReadOnly Property ProjectName As String Implements IProjectCore.ProjectName
            Get
                Return mstrProjectName
            End Get
        End Property

        ''' <summary>The content of the project's stored file.</summary>
        Public ReadOnly Property ProjectFile As Byte() Implements IProjectCore.ProjectFile
            Get
                Return mbytProjectFile
            End Get
        End Property

    End Class

End Namespace
