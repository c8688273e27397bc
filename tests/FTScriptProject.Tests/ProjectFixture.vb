Imports System.IO
Imports FTScriptProject
Imports GalvoTra
Imports JalriRel

''' <summary>
''' Builds a script project the way the host program wires one (session settings, variables, lists,
''' connections, stack and loop trackers) and gives each test a temp folder for its .fsp files.
''' </summary>
Public Module ProjectFixture

    Public Function NewProject() As CScriptProject
        Dim objRunSettings As New CRunSettings
        objRunSettings.Core = New CCore
        Dim objProject As New CScriptProject
        With objProject
            .SessionSettings = New CSessionSettings
            .CurrentUser = New CUser
            .RunSettings = objRunSettings
            .Variables = New CVariables
            .LookupLists = New CLookupLists
            .FileTemplates = New CFileTemplates
            .FtpConnections = New ZenviZa.CFtpConnections With {.RunSettings = objRunSettings, .Core = objRunSettings.Core}
            .ExcelConnections = New ZenveRel.CExcelConnections
            .PdfConnections = New ZallaVel.CPdfConnections
            .EmulatorConnections = New LansaVik.CEmulatorConnections
            .Stack = New CStack
            .LoopTrackers = New CLoopTrackers
            .HasClipboard = True
            .Stack.ScriptProject = objProject
            .Stack.SessionSettings = .SessionSettings
            .Stack.LoopTrackers = .LoopTrackers
            .LoopTrackers.Stack = .Stack
            .LoopTrackers.ScriptProject = objProject
            .LoopTrackers.RunSettings = objRunSettings
            .LoopTrackers.LookupLists = .LookupLists
        End With
        Return objProject
    End Function

    ''' <summary>A project with one group and the startup task "Main" (current) holding the given actions.</summary>
    Public Function ProjectWithMain(ParamArray aryActions() As CAction) As CScriptProject
        Dim objProject As CScriptProject = NewProject()
        objProject.AddTaskGroup("General", True, "", False, True)
        objProject.AddTask("Main", genmTaskType.Startup, "", "General", "", False, True)
        For Each objAction As CAction In aryActions
            Append(objProject.Task("Main"), objAction)
        Next
        Return objProject
    End Function

    Public Function Types(objTask As CTask) As genmAction()
        Return Enumerable.Range(1, objTask.ActionCount).Select(Function(i) objTask.Action(i).ActionType).ToArray()
    End Function

    Public Function TempFolder() As String
        Dim strFolder As String = Path.Combine(Path.GetTempPath(), "FTScriptProjectTests_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(strFolder)
        Return strFolder
    End Function

    ''' <summary>A new action of the type, with the extended properties given as name/value pairs.</summary>
    Public Function NewAction(venmType As genmAction, ParamArray aryProps() As Object) As CAction
        Dim objAction As New CAction
        objAction.ActionType = venmType
        For intIndex As Integer = 0 To UBound(aryProps) Step 2
            objAction.ExtProp.CreateProperty(CStr(aryProps(intIndex)), genmPropertyDataType.genmStrType, genmPropertyType.genmPropTypeExternal)
            objAction.ExtProp.SetValue(CStr(aryProps(intIndex)), aryProps(intIndex + 1))
        Next
        Return objAction
    End Function

    ''' <summary>Appends the action in front of the task's End Task action, as the task editor does.</summary>
    Public Sub Append(objTask As CTask, objAction As CAction)
        objTask.MoveTo(objTask.ActionCount, False)
        objTask.AddAction(objAction, False, True)
    End Sub

End Module
