Option Strict Off
Option Explicit On

Imports FTScriptProject
Imports GalvoTra
Imports JalriRel

''' <summary>
''' The session's target object built as the main program builds it (New CTarget, then the session's
''' services and the open project), and actions recorded against pages (TestPages of the FTBrowser
''' tests) in browser windows of the Internet Explorer stand-in.
''' </summary>
Friend Module TargetFixture

    Friend Function NewTarget() As FTTarget.CTarget
        Dim objRunSettings As New CRunSettings
        objRunSettings.Core = New CCore
        Dim objProject As New CScriptProject
        With objProject
            .SessionSettings = New CSessionSettings
            .RunSettings = objRunSettings
            .Variables = New CVariables
            .LookupLists = New CLookupLists
            .FtpConnections = New ZenviZa.CFtpConnections With {.RunSettings = objRunSettings, .Core = objRunSettings.Core}
            .ExcelConnections = New ZenveRel.CExcelConnections
            .PdfConnections = New ZallaVel.CPdfConnections
            .EmulatorConnections = New LansaVik.CEmulatorConnections
            .Stack = New CStack
            .LoopTrackers = New CLoopTrackers
        End With

        objProject.AddTaskGroup("General", True, "", False, True)
        objProject.AddTask("Main", genmTaskType.Startup, "", "General", "", False, True)
        objProject.Stack.ScriptProject = objProject

        Dim objTarget As New FTTarget.CTarget
        Dim objDataEng As New CEngine_Database
        Dim objTokens As New MeltaRia.CEngine_Tokens
        With objTokens
            .Core = objRunSettings.Core
            .RunSettings = objRunSettings
            .SessionSettings = objProject.SessionSettings
            .ScriptProject = objProject
            .Variables = objProject.Variables
            .LookupLists = objProject.LookupLists
            .Stack = objProject.Stack
            .Engine_Database = objDataEng
        End With
        With objTarget
            .RunSettings = objRunSettings
            .SessionSettings = objProject.SessionSettings
            .ActionDefs = New CActionDefs
            .DataEng = objDataEng
            .Engine_Tokens = objTokens
            .Abort = New CAbort
            .ScriptProject = objProject
        End With
        Return objTarget
    End Function

    ''' <summary>A new action of the type, with the extended properties given as name/value pairs.</summary>
    Friend Function NewAction(ByVal venmType As genmAction, ByVal ParamArray aryProps() As Object) As CAction
        Dim objAction As New CAction
        objAction.ActionType = venmType
        For intIndex As Integer = 0 To UBound(aryProps) Step 2
            AddProp(objAction, CStr(aryProps(intIndex)), aryProps(intIndex + 1))
        Next
        Return objAction
    End Function

    ''' <summary>
    ''' An action recorded against a page element: what the recorder keeps of the element (tag, id,
    ''' name, caption) and its default validation, timing and error-handling settings.
    ''' </summary>
    Friend Function RecordedAction(ByVal venmType As genmAction, ByVal strTagName As String, ByVal strID As String,
                                   ByVal strCaption As String, ByVal ParamArray aryProps() As Object) As CAction
        Dim objAction As CAction = NewAction(venmType,
            "ELEM_ID_VALIDATION", CInt(genmElemIDValidation.CompleteMatch),
            "ELEM_NAME_VALIDATION", CInt(genmElemNameValidation.CompleteMatch),
            "ELEM_CAPTION_VALIDATION", CInt(genmElemCaptionValidation.CompleteMatch),
            "TIMING", CInt(genmTiming.NoWait),
            "ERRORHANDLING", CInt(genmActionErrorHandlingOptions.Continue))
        For intIndex As Integer = 0 To UBound(aryProps) Step 2
            AddProp(objAction, CStr(aryProps(intIndex)), aryProps(intIndex + 1))
        Next
        With objAction
            .ElemTagName = strTagName
            .ElemID = strID
            .ElemName = strID
            .Caption = strCaption
        End With
        Return objAction
    End Function

    ''' <summary>Adds an extended property typed as its value (a number, a flag or a text).</summary>
    Friend Sub AddProp(ByVal objAction As CAction, ByVal strName As String, ByVal objValue As Object)
        Dim venmType As genmPropertyDataType = genmPropertyDataType.genmStrType
        If TypeOf objValue Is Integer Then venmType = genmPropertyDataType.genmEnmType
        If TypeOf objValue Is Boolean Then venmType = genmPropertyDataType.dtypBool
        objAction.ExtProp.CreateProperty(strName, venmType, genmPropertyType.genmPropTypeExternal)
        objAction.ExtProp.SetValue(strName, objValue)
    End Sub

    ''' <summary>
    ''' Puts the action into the project's task "Main" and makes it the action the run executes now
    ''' (the top of the stack points at it), as the run does before it hands an action to a target.
    ''' </summary>
    Friend Function AsCurrentAction(ByVal objTarget As FTTarget.CTarget, ByVal objAction As CAction) As CAction
        Dim objTask As CTask = objTarget.ScriptProject.Task("Main")
        objTask.MoveTo(objTask.ActionCount, False)
        objTask.AddAction(objAction, False, True)
        Dim intPos As Integer = Enumerable.Range(1, objTask.ActionCount).First(Function(i) objTask.Action(i) Is objAction)
        objTarget.Stack.AddTopStackItem("Main", intPos, False)
        Return objTarget.Stack.GetCurrentActionToExecute()
    End Function

    ''' <summary>What the recorder keeps of the table the action targets (its position, size and column captions).</summary>
    Friend Function RecordedTable(ByVal objTarget As FTTarget.CTarget, ByVal objAction As CAction, ByVal objTable As CHTMLTable) As CAction
        Dim objRecorded As New CAction_BrowserTable
        With objRecorded
            .PositionIndex = objTable.PositionIndex
            .TotalColCount = objTable.GetTotalColumns()
            .TotalRowCount = objTable.GetTotalRows()
            .ColCaptions = objTable.GetColCaptions_IncludeSubTables()
            .ColSpecifier = objTarget.Target_Browser.GetDefaultTableColSpecifierString(.ColCaptions)
            .RequireColMatch = True
            .RequiredColCount = .TotalColCount
            .ParentLevel = 1
        End With
        objAction.ParentTables.AddTable(objRecorded)
        Return objAction
    End Function

End Module
