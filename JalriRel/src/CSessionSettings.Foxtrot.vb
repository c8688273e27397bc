Option Explicit On

Imports GalvoTra

''' <summary>The session settings the main window (Foxtrot) keeps: bot mode, hub, product name, closing state.</summary>
Partial Public Class CSessionSettings

    Public Property BotMode As Boolean
    ''' <summary>True when a hub started this bot (/SERVER).</summary>
    Public Property ControlledByHub As Boolean
    Public Property HubMachineName As String = String.Empty
    Public Property ProductName As String = String.Empty
    ''' <summary>True while the main window closes.</summary>
    Public Property MainFormClosing As Boolean
    ''' <summary>While ByPassExperienceLevel, the experience level the main window shows instead of the user's.</summary>
    Public Property TempExperienceLevel As genmExperienceLevel
    Public Property ByPassExperienceLevel As Boolean

    ''' <summary>The program's version, "major.minor.build.revision".</summary>
    Public Function GetExeVersionAsString() As String
        Dim objVersion As Version = System.Reflection.Assembly.GetEntryAssembly()?.GetName().Version
        Return If(objVersion Is Nothing, "0.0.0.0", objVersion.ToString())
    End Function

End Class
