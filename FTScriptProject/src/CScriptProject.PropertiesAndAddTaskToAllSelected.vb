' Exposes the script project's state as properties and provides the calls that add tasks and task
' groups and that test the selected actions of the current task. Most properties wrap a private
' field. Several setters also push shared objects into their children: Diagnostics goes into each
' helper, and each connection or list collection gets the project's one CDirty object when it is
' assigned. The current, startup and error tasks are found by scanning the task groups in order
' and taking the first group that reports one. The Add methods check the name, type and
' uniqueness, raise optional before and after events, insert the item, and then call the Set
' methods for startup, error, system or current status in that order.
Imports JalriRel
Imports EvlaRo
Imports GalvoTra
Imports ZenviZa
Imports ZallaVel
Imports ZenveRel
Imports LansaVik
Imports FTWin32


Partial Public Class CScriptProject

#Region "TaskEvents"
    Public Event AfterSetCurrentTaskGroup As AfterSetCurrentTaskGroupEventHandler
    Public Event AfterSetSystemTaskGroup As AfterSetSystemTaskGroupEventHandler
#End Region
#Region "Member Variables"
#End Region
#Region "Properties"

    Public Property EditionInfo() As JalriRel.CEditionInfo
        Get
            EditionInfo = mobjEditionInfo
        End Get
        Set(ByVal Value As JalriRel.CEditionInfo)
            mobjEditionInfo = Value
        End Set
    End Property
    ''' <summary>
    ''' Scans the task groups in collection order and returns the first group's CurrentTask that is
    ''' not Nothing. With no groups, or no group holding a current task, the result is Nothing.
    ''' </summary>
    Public ReadOnly Property CurrentTask() As CTask
        Get
            Dim objTaskGroup As CTaskGroup
            Dim objTask As CTask

            objTask = Nothing
            For Each objTaskGroup In mobjTaskGroups
                If Not objTaskGroup.Tasks.CurrentTask Is Nothing Then
                    objTask = objTaskGroup.Tasks.CurrentTask
                    Exit For
                End If
            Next
            CurrentTask = objTask
        End Get
    End Property
    Public ReadOnly Property CurrentTaskGroup() As CTaskGroup
        Get
            ' Delegates to the task group collection, so the project keeps no separate
            ' current-group field.
            CurrentTaskGroup = mobjTaskGroups.CurrentTaskGroup
        End Get
    End Property
    Public Property CurrentUser() As JalriRel.CUser
        Get
            CurrentUser = mobjCurrentUser
        End Get
        Set(ByVal Value As JalriRel.CUser)
            mobjCurrentUser = Value
        End Set
    End Property
    ''' <summary>
    ''' The setter hands the same diagnostics object to the Win32 helper, database helper, project
    ''' properties, integration package and task groups, so later tracing from any of them goes to
    ''' one place. These helpers must already exist when it is assigned.
    ''' </summary>
    Public Property Diagnostics() As EvlaRo.CDiag
        Get
            Diagnostics = mobjDiagnostics
        End Get
        Set(ByVal Value As EvlaRo.CDiag)
            mobjDiagnostics = Value
            mobjFTWin32.Diagnostics = Value
            mobjAccessDatabaseHelper.Diagnostics = Value
            mobjProjectProperties.Diagnostics = Value
            mobjIntegrationPkg.Diagnostics = Value
            mobjTaskGroups.Diagnostics = Value
        End Set
    End Property
    ''' <summary>
    ''' Holds the shared change tracker that the collection setters below and the constructor hand
    ''' to their children.
    ''' </summary>
    Public Property Dirty() As JalriRel.CDirty
        Get
            Dirty = mobjDirty
        End Get
        Set(ByVal Value As JalriRel.CDirty)
            mobjDirty = Value
        End Set
    End Property
    Public Property EmulatorConnections() As LansaVik.CEmulatorConnections
        Get
            EmulatorConnections = mobjEmulatorConnections
        End Get
        Set(ByVal Value As LansaVik.CEmulatorConnections)
            mobjEmulatorConnections = Value
            ' The Dirty link is made only at assignment, so the collection keeps whichever CDirty
            ' object the project held at that moment. Assigning Nothing stores Nothing and skips
            ' the link.
            If Not mobjEmulatorConnections Is Nothing Then
                mobjEmulatorConnections.Dirty = mobjDirty
            End If
        End Set
    End Property
    Public Property Engine_Database() As JalriRel.CEngine_Database
        Get
            Engine_Database = mobjEngine_Database
        End Get
        Set(ByVal Value As JalriRel.CEngine_Database)
            mobjEngine_Database = Value
        End Set
    End Property
    ''' <summary>
    ''' Same first-match scan as CurrentTask: it stops at the first group whose Tasks.ErrorTask is
    ''' not Nothing, and otherwise returns Nothing.
    ''' </summary>
    Public ReadOnly Property ErrorTask() As CTask
        Get
            Dim objTaskGroup As CTaskGroup
            Dim objTask As CTask

            objTask = Nothing
            For Each objTaskGroup In mobjTaskGroups
                objTask = objTaskGroup.Tasks.ErrorTask
                If Not objTask Is Nothing Then
                    Exit For
                End If
            Next
            ErrorTask = objTask
        End Get
    End Property
    Public Property ExcelConnections() As ZenveRel.CExcelConnections
        Get
            ExcelConnections = mobjExcelConnections
        End Get
        Set(ByVal Value As ZenveRel.CExcelConnections)
            mobjExcelConnections = Value
            ' Same Dirty wiring as EmulatorConnections; FileTemplates, FtpConnections,
            ' LookupLists, PdfConnections and Variables follow the same pattern.
            If Not mobjExcelConnections Is Nothing Then
                mobjExcelConnections.Dirty = mobjDirty
            End If
        End Set
    End Property
    Public Property FileTemplates() As JalriRel.CFileTemplates
        Get
            FileTemplates = mobjFileTemplates
        End Get
        Set(ByVal Value As JalriRel.CFileTemplates)
            mobjFileTemplates = Value
            If Not mobjFileTemplates Is Nothing Then
                mobjFileTemplates.Dirty = mobjDirty
            End If
        End Set
    End Property
    Public Property FtpConnections() As ZenviZa.CFtpConnections
        Get
            FtpConnections = mobjFtpConnections
        End Get
        Set(ByVal Value As ZenviZa.CFtpConnections)
            mobjFtpConnections = Value
            If Not mobjFtpConnections Is Nothing Then
                mobjFtpConnections.Dirty = mobjDirty
            End If
        End Set
    End Property
    Public Property FullPath() As String
        Get
            FullPath = mstrFullScriptProjectPath
        End Get
        Set(ByVal Value As String)
            mstrFullScriptProjectPath = Value
        End Set
    End Property
    ''' <summary>
    ''' The constructor fills this with a new GUID in upper case, so each new project starts with
    ''' its own identifier unless this setter replaces it.
    ''' </summary>
    Public Property GUID() As String
        Get
            GUID = mstrGUID
        End Get
        Set(ByVal Value As String)
            mstrGUID = Value
        End Set
    End Property
    ''' <summary>
    ''' Setting this flag also creates or drops the two clipboard projects, so ProjectClipboard is
    ''' only non-Nothing after it has been set to True.
    ''' </summary>
    Public Property HasClipboard() As Boolean
        Get
            HasClipboard = mblnHasClipboard
        End Get
        Set(ByVal Value As Boolean)
            mblnHasClipboard = Value
            If Value Then
                ' Each True assignment builds fresh clipboard projects and drops any earlier ones
                ' along with their contents. Both have their own flag turned off.
                mobjClipboard = New CScriptProject
                mobjClipboard.HasClipboard = False

                mobjClipboard_MoveActions = New CScriptProject
                mobjClipboard_MoveActions.HasClipboard = False
            Else
                ' On False, both clipboard project references are released.
                If Not mobjClipboard Is Nothing Then
                    mobjClipboard = Nothing
                End If
                If Not mobjClipboard_MoveActions Is Nothing Then
                    mobjClipboard_MoveActions = Nothing
                End If
            End If
        End Set
    End Property
    Public Property IntegrationPackage() As CPackage_IntegrationPackage
        Get
            IntegrationPackage = mobjIntegrationPkg
        End Get
        Set(ByVal Value As CPackage_IntegrationPackage)
            mobjIntegrationPkg = Value
        End Set
    End Property
    Public Property LiveStack() As CStack
        Get
            LiveStack = mobjLiveStack
        End Get
        Set(ByVal Value As CStack)
            mobjLiveStack = Value
        End Set
    End Property
    Public Property LookupLists() As JalriRel.CLookupLists
        Get
            LookupLists = mobjLookupLists
        End Get
        Set(ByVal Value As JalriRel.CLookupLists)
            mobjLookupLists = Value
            If Not mobjLookupLists Is Nothing Then
                mobjLookupLists.Dirty = mobjDirty
            End If
        End Set
    End Property

    Public Property LoopTrackers() As CLoopTrackers
        Get
            LoopTrackers = mobjLoopTrackers
        End Get
        Set(ByVal Value As CLoopTrackers)
            mobjLoopTrackers = Value
        End Set
    End Property
    Public Property MouseSequenceParentStepNumber() As Integer
        Get
            MouseSequenceParentStepNumber = mintMouseSequenceParentStepNumber
        End Get
        Set(ByVal Value As Integer)
            mintMouseSequenceParentStepNumber = Value
        End Set
    End Property
    Public Property MouseSequenceParentTaskName() As String
        Get
            MouseSequenceParentTaskName = mstrMouseSequenceParentTaskName
        End Get
        Set(ByVal Value As String)
            mstrMouseSequenceParentTaskName = Value
        End Set
    End Property
    Public Property PdfConnections() As ZallaVel.CPdfConnections
        Get
            PdfConnections = mobjPdfConnections
        End Get
        Set(ByVal Value As ZallaVel.CPdfConnections)
            mobjPdfConnections = Value
            If Not mobjPdfConnections Is Nothing Then
                mobjPdfConnections.Dirty = mobjDirty
            End If
        End Set
    End Property
    ''' <summary>
    ''' Returns Nothing until HasClipboard has been set to True. The move-actions clipboard has no
    ''' property in this code.
    ''' </summary>
    Public ReadOnly Property ProjectClipboard() As CScriptProject
        Get
            ProjectClipboard = mobjClipboard
        End Get
    End Property

    Public ReadOnly Property ProjectProperties() As JalriRel.CProperties
        Get
            ProjectProperties = mobjProjectProperties
        End Get
    End Property
    Public Property Ready() As Boolean
        Get
            Ready = mblnReady
        End Get
        Set(ByVal Value As Boolean)
            ' ReadyChange is raised only when the value actually changes, so assigning the same
            ' value twice raises it once at most.
            If mblnReady <> Value Then
                mblnReady = Value
                RaiseEvent ReadyChange()
            End If
        End Set
    End Property
    Public Property RequireLicense() As Boolean
        Get
            RequireLicense = mblnScriptProjectRequireLicense
        End Get
        Set(ByVal Value As Boolean)
            mblnScriptProjectRequireLicense = Value
        End Set
    End Property
    Public Property RunSettings() As JalriRel.CRunSettings
        Get
            RunSettings = mobjRunSettings
        End Get
        Set(ByVal Value As JalriRel.CRunSettings)
            mobjRunSettings = Value
        End Set
    End Property
    Public Property ScriptProjectName() As String
        Get
            ScriptProjectName = mstrScriptProjectName
        End Get
        Set(ByVal Value As String)
            mstrScriptProjectName = Value
        End Set
    End Property
    Public Property SessionSettings() As JalriRel.CSessionSettings
        Get
            SessionSettings = mobjSessionSettings
        End Get
        Set(ByVal Value As JalriRel.CSessionSettings)
            mobjSessionSettings = Value
        End Set
    End Property
    Public Property Stack() As CStack
        Get
            Stack = mobjStack
        End Get
        Set(ByVal Value As CStack)
            mobjStack = Value
        End Set
    End Property
    ''' <summary>
    ''' First-match scan over the task groups for a startup task. It returns Nothing when no group
    ''' has one.
    ''' </summary>
    Public ReadOnly Property StartupTask() As CTask
        Get
            Dim objTaskGroup As CTaskGroup
            Dim objTask As CTask

            objTask = Nothing
            For Each objTaskGroup In mobjTaskGroups
                If Not objTaskGroup.Tasks.StartupTask Is Nothing Then
                    objTask = objTaskGroup.Tasks.StartupTask
                    Exit For
                End If
            Next
            StartupTask = objTask
        End Get
    End Property
    Public ReadOnly Property SystemTaskGroup() As CTaskGroup
        Get
            ' Delegates to the task group collection, as CurrentTaskGroup does.
            SystemTaskGroup = mobjTaskGroups.SystemTaskGroup
        End Get
    End Property

    Public ReadOnly Property TaskGroup(ByVal strTaskGroupName As String) As CTaskGroup
        Get
            ' The lookup by name is left entirely to CTaskGroups.TaskGroup, including what happens
            ' for an unknown name.
            TaskGroup = mobjTaskGroups.TaskGroup(strTaskGroupName)
        End Get
    End Property

    Public Property TargetHllapi() As LansaVik.CTarget_Hllapi
        Get
            TargetHllapi = mobjTargetHllapi
        End Get
        Set(ByVal Value As LansaVik.CTarget_Hllapi)
            mobjTargetHllapi = Value
            ' Assigning Nothing leaves the existing EmulatorConnections as they were.
            If Not mobjTargetHllapi Is Nothing Then
                ' Assigned through the EmulatorConnections setter so the Dirty wiring runs for
                ' this collection.
                EmulatorConnections = mobjTargetHllapi.EmulatorConnections
            End If
        End Set
    End Property
    ''' <summary>
    ''' Read-only: callers can change the collection's contents but cannot replace the collection
    ''' itself.
    ''' </summary>
    Public ReadOnly Property TaskGroups() As CTaskGroups
        Get
            TaskGroups = mobjTaskGroups
        End Get
    End Property
    Public Property TestStack() As CStack
        Get
            TestStack = mobjTestStack
        End Get
        Set(ByVal Value As CStack)
            mobjTestStack = Value
        End Set
    End Property
    Public Property Variables() As JalriRel.CVariables
        Get
            Variables = mobjVariables
        End Get
        Set(ByVal Value As JalriRel.CVariables)
            mobjVariables = Value
            If Not mobjVariables Is Nothing Then
                mobjVariables.Dirty = mobjDirty
            End If
        End Set
    End Property
    ''' <summary>
    ''' Read-only here; the constructor starts it at False.
    ''' </summary>
    Public ReadOnly Property WritingScriptProject() As Boolean
        Get
            WritingScriptProject = mblnWritingScriptProject
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Diagnostics starts as Nothing, so the error handlers in this class skip tracing until a
    ''' Diagnostics object is assigned.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        mobjDiagnostics = Nothing
        Try
            mobjFTWin32 = New FTWin32.CWin32Helper
            ' The CDirty object is created before the task groups so that it can be handed to them
            ' two lines below.
            mobjDirty = New JalriRel.CDirty
            mobjAccessDatabaseHelper = New JalriRel.CGeneric_AccessDatabase
            mobjProjectProperties = New JalriRel.CProperties
            mobjTaskGroups = New CTaskGroups
            mobjTaskGroups.Dirty = mobjDirty
            ' NewGuid.ToString gives the hyphenated 36-character form, for example 8 hex digits, a
            ' hyphen, 4 digits and so on. The next line makes every letter upper case.
            mstrGUID = System.Guid.NewGuid.ToString
            mstrGUID = mstrGUID.ToUpper
            mblnHasClipboard = False
            mblnWritingScriptProject = False

            ' Runs after the helpers, Dirty link and GUID are in place, and before the
            ' startup-task and mouse-sequence fields are reset.
            Call InitializeProject(True)

            mblnTempStartupTask = False
            mstrOrigStartupTaskName = ""
            mstrMouseSequenceParentTaskName = ""
            ' Mouse-sequence step numbering starts at 1, not 0.
            mintMouseSequenceParentStepNumber = 1
        Catch excep As Exception

        End Try
    End Sub

#Region "Methods"
    ''' <summary>
    ''' Adds a new task by name and type to the named group, or to the system group when the group
    ''' name is empty, and returns True once the group's collection has taken it. Failed checks
    ''' return False. An empty name or a duplicate name also raises FTError, while an unknown group
    ''' or an out-of-range type returns False without an event.
    ''' </summary>
    Public Function AddTask(ByVal strTaskName As String, ByVal venmTaskType As GalvoTra.genmTaskType, ByVal strTaskDescription As String, Optional ByVal strTaskGroupName As String = "", Optional ByVal strInsertAfterTaskName As String = "",
                            Optional ByVal bRaiseEvents As Boolean = False, Optional ByVal bSetAsCurrentTask As Boolean = False, Optional ByVal blnIsErrorTask As Boolean = False) As Boolean
        On Error GoTo ErrorHandler
        Dim objTaskGroup As CTaskGroup
        Dim enmErrorLineColor As GalvoTra.genmTraceLineColor = GalvoTra.genmTraceLineColor.genmTraceLineColor_Error
        Dim lngErrorNumber As Integer
        Dim strErrorDescription As String

        AddTask = False

        ' An empty group name means the system task group. A non-empty name that does not exist
        ' ends the call with False.
        If strTaskGroupName = "" Then
            objTaskGroup = mobjTaskGroups.SystemTaskGroup
        Else
            If mobjTaskGroups.TaskGroupExists(strTaskGroupName) = False Then
                Exit Function
            End If
            objTaskGroup = mobjTaskGroups.TaskGroup(strTaskGroupName)
        End If

        ' Also covers the case where no system task group has been set yet.
        If objTaskGroup Is Nothing Then
            Exit Function
        End If

        If strTaskName = "" Then
            RaiseEvent FTError("Cannot add a Task without a Task Name.", "Add Task", 0, 0)
            Exit Function
        End If

        ' The range check relies on Process and Function being the lowest and highest accepted
        ' enum values. Any numeric value between them passes.
        If venmTaskType < genmTaskType.genmTaskType_Process Or venmTaskType > genmTaskType.genmTaskType_Function Then
            Exit Function
        End If

        ' A name is rejected if it is already in the target group or if the project-level Task
        ' lookup finds it, so a name used in any other group also blocks the add.
        If objTaskGroup.Tasks.TaskExists(strTaskName) Or Not (Task(strTaskName, Nothing)) Is Nothing Then
            RaiseEvent FTError("A Task with the specified Task Name, '" & strTaskName & "', already exists. Please specify a unique name for the Task Name and try again.", "Add Task", 0, 0)
            Exit Function
        End If

        ' BeforeAddTask is raised only after every check has passed, so listeners never see it for
        ' a rejected task.
        If bRaiseEvents Then
            RaiseEvent BeforeAddTask(strTaskName, venmTaskType)
        End If

        ' The insert-after name is used only if the project knows that task. Otherwise an empty
        ' name is passed, so an unknown insert-after name does not stop the add.
        If TaskExists(strInsertAfterTaskName) Then
            Call objTaskGroup.Tasks.AddTask(strTaskName, venmTaskType, strTaskDescription, strInsertAfterTaskName, bRaiseEvents, mobjDirty)
        Else
            Call objTaskGroup.Tasks.AddTask(strTaskName, venmTaskType, strTaskDescription, "", bRaiseEvents, mobjDirty)
        End If

        ' The result is set before the follow-up Set calls, so True is returned once the task is
        ' in the collection, whatever those calls do.
        AddTask = True

        If bRaiseEvents Then
            RaiseEvent AfterAddTask(objTaskGroup.Tasks.Task(strTaskName))
        End If

        ' If Task Type is types.Process, and there is no
        ' StartupTask specified, then mark it as the
        ' StartupTask
        If venmTaskType = genmTaskType.genmTaskType_Process Then
            Call SetStartupTask(strTaskName, bRaiseEvents, False, False, False)
        End If
        ' If the task was added asrrors, set it as such
        If blnIsErrorTask Then
            ' Runs after the startup-task call, so a new process task flagged as the error task
            ' goes through both in that order.
            Call SetErrorTask(strTaskName, True, bRaiseEvents, False)
        End If
        ' If this is now the CurrentTask, indicate it as such
        If bSetAsCurrentTask Then
            ' Current status is applied last, after the startup and error status.
            Call SetCurrentTask(strTaskName, bRaiseEvents)
        End If
        ' Execution reaches this point only on the normal path. Errors raised during the final
        ' cleanup are ignored.
        On Error Resume Next
        objTaskGroup = Nothing
        Exit Function
' Records the error number and text first, because the tracing call below could change Err.
' Tracing happens only when Diagnostics is set and its trace is on.
ErrorHandler:
        lngErrorNumber = Err.Number
        strErrorDescription = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrorNumber, strErrorDescription, 0, enmErrorLineColor)
            End If
        End If
        ' Resume Next continues at the statement after the one that failed, so the method carries
        ' on rather than stopping at the error.
        Resume Next
    End Function

    ''' <summary>
    ''' Adds a named task group, optionally as a system group and optionally after an existing
    ''' group, and returns True once the collection has taken it. An empty or duplicate name raises
    ''' FTError and returns False.
    ''' </summary>
    Public Function AddTaskGroup(ByVal strTaskGroupName As String, ByVal blnSystemGroup As Boolean, Optional ByVal strInsertAfterTaskGroupName As String = "", Optional ByVal blnRaiseEvents As Boolean = False, Optional ByVal blnSetAsCurrentTaskGroup As Boolean = False) As Boolean
        On Error GoTo ErrorHandler
        Dim enmErrorLineColor As GalvoTra.genmTraceLineColor = GalvoTra.genmTraceLineColor.genmTraceLineColor_Error
        Dim lngErrorNumber As Integer
        Dim strErrorDescription As String

        AddTaskGroup = False

        If strTaskGroupName = "" Then
            RaiseEvent FTError("Cannot add a TaskGroup without a TaskGroup Name.", "Add TaskGroup", 0, 0)
            Exit Function
        End If

        ' Group names must be unique across the project's collection.
        If mobjTaskGroups.TaskGroupExists(strTaskGroupName) Then
            RaiseEvent FTError("A TaskGroup with the specified TaskGroup Name, '" & strTaskGroupName & "', already exists. Please specify a unique name for the TaskGroup Name and try again.", "Add TaskGroup", 0, 0)
            Exit Function
        End If

        If blnRaiseEvents Then
            RaiseEvent BeforeAddTaskGroup(strTaskGroupName, blnSystemGroup)
        End If

        ' An insert-after name that does not exist, including the default empty string, is
        ' replaced by an empty string.
        If mobjTaskGroups.TaskGroupExists(strInsertAfterTaskGroupName) Then
            Call mobjTaskGroups.AddTaskGroup(strTaskGroupName, blnSystemGroup, strInsertAfterTaskGroupName, blnRaiseEvents)
        Else
            Call mobjTaskGroups.AddTaskGroup(strTaskGroupName, blnSystemGroup, "", blnRaiseEvents)
        End If

        ' As in AddTask, True is set before the system and current group calls that follow.
        AddTaskGroup = True

        If blnRaiseEvents Then
            RaiseEvent AfterAddTaskGroup(mobjTaskGroups.TaskGroup(strTaskGroupName))
        End If

        ' Raise the AfterSetSystemTaskGroupEvent If the Group is a System Group
        If blnSystemGroup Then
            Call SetSystemTaskGroup(strTaskGroupName, blnRaiseEvents)
        End If
        ' If this is now the CurrentTaskGroup, indicate it as such
        If blnSetAsCurrentTaskGroup Then
            ' Runs after any system-group call, so a group added as both system and current gets
            ' both settings in that order.
            Call SetCurrentTaskGroup(strTaskGroupName, blnRaiseEvents)
        End If
        On Error Resume Next
        Exit Function
ErrorHandler:
        lngErrorNumber = Err.Number
        strErrorDescription = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrorNumber, strErrorDescription, 0, enmErrorLineColor)
            End If
        End If
        Resume Next
    End Function

    ''' <summary>
    ''' Adds an already-built CTask instead of creating one. Its name and type come from the object
    ''' itself, and its IsErrorTask flag decides the error-task step. A Nothing task, an unknown
    ''' group or an out-of-range type returns False without an event.
    ''' </summary>
    Public Function AddTaskObj(ByRef objTask As CTask, Optional ByVal strInsertAfterTaskName As String = "", Optional ByVal blnRaiseEvents As Boolean = False, Optional ByVal strTaskGroupName As String = "", Optional ByVal blnSetAsCurrentTask As Boolean = False) As Boolean
        On Error GoTo ErrorHandler
        Dim objTaskGroup As CTaskGroup
        Dim enmErrorLineColor As GalvoTra.genmTraceLineColor = GalvoTra.genmTraceLineColor.genmTraceLineColor_Error
        Dim lngErrorNumber As Integer
        Dim strErrorDescription As String

        AddTaskObj = False

        If objTask Is Nothing Then
            Exit Function
        End If

        If strTaskGroupName = "" Then
            objTaskGroup = mobjTaskGroups.SystemTaskGroup
        Else
            If mobjTaskGroups.TaskGroupExists(strTaskGroupName) = False Then
                Exit Function
            End If
            objTaskGroup = mobjTaskGroups.TaskGroup(strTaskGroupName)
        End If

        If objTaskGroup Is Nothing Then
            Exit Function
        End If

        ' The name is read from the task object, so an unnamed task object is rejected here with
        ' FTError.
        If objTask.TaskName = "" Then
            RaiseEvent FTError("Cannot add a Task without a Task Name.", "Add Task", 0, 0)
            Exit Function
        End If

        If objTask.TaskType < genmTaskType.genmTaskType_Process Or objTask.TaskType > genmTaskType.genmTaskType_Function Then
            Exit Function
        End If

        ' Same two-level duplicate check as AddTask: the target group and the project-wide Task
        ' lookup.
        If objTaskGroup.Tasks.TaskExists(objTask.TaskName) Or Not (Task(objTask.TaskName, Nothing)) Is Nothing Then
            RaiseEvent FTError("A Task with the specified Task Name, '" & objTask.TaskName & "', already exists. Please specify a unique name for the Task Name and try again.", "Add Task", 0, 0)
            Exit Function
        End If

        ' Add the task
        If blnRaiseEvents Then
            RaiseEvent BeforeAddTask(objTask.TaskName, objTask.TaskType)
        End If
        ' Unlike AddTask, the insert-after name is passed on without the TaskExists check, and no
        ' CDirty object is passed here.
        Call objTaskGroup.Tasks.AddTaskObj(objTask, strInsertAfterTaskName, blnRaiseEvents)
        AddTaskObj = True
        If blnRaiseEvents Then
            RaiseEvent AfterAddTask(objTaskGroup.Tasks.Task(objTask.TaskName))
        End If

        ' If Task Type is types.Process, and there is no
        ' StartupTask specified, then mark it as the
        ' StartupTask
        If objTask.TaskType = genmTaskType.genmTaskType_Process Then
            Call SetStartupTask(objTask.TaskName, blnRaiseEvents, False, False, False)
        End If

        ' Set to True if the task being imported is the ErrorTask
        If objTask.IsErrorTask Then
            ' The error-task flag comes from the object, so a task imported as the error task
            ' keeps that role.
            Call SetErrorTask(objTask.TaskName, True, blnRaiseEvents, False)
        End If
        ' If this is now the CurrentTask, indicate it as such
        If blnSetAsCurrentTask Then
            Call SetCurrentTask(objTask.TaskName, blnRaiseEvents)
        End If

        On Error Resume Next
        objTaskGroup = Nothing
        Exit Function
ErrorHandler:
        lngErrorNumber = Err.Number
        strErrorDescription = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrorNumber, strErrorDescription, 0, enmErrorLineColor)
            End If
        End If
        Resume Next
    End Function

    ''' <summary>
    ''' Returns True only when at least one action of the current task is selected and every
    ''' selected action is locked. It passes True for override so that locked actions are not
    ''' filtered out before the Locked test.
    ''' </summary>
    Public Function AllSelectedActionsAreLocked() As Boolean
        On Error GoTo ErrorHandler
        Dim enmErrorLineColor As GalvoTra.genmTraceLineColor = GalvoTra.genmTraceLineColor.genmTraceLineColor_Error
        Dim lngErrorNumber As Integer
        Dim strErrorDescription As String

        AllSelectedActionsAreLocked = AllSelectedActionsHaveSamePropertyValues(genmMultiSelectAction.genmMultiSelectAction_Locked, True, True)
        On Error Resume Next
        Exit Function
ErrorHandler:
        lngErrorNumber = Err.Number
        strErrorDescription = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrorNumber, strErrorDescription, 0, enmErrorLineColor)
            End If
        End If
        Resume Next
    End Function

    ''' <summary>
    ''' Returns True only when the current task has selected actions and none of them is locked. For
    ''' example, three selected actions with one locked gives False.
    ''' </summary>
    Public Function AllSelectedActionsAreUnLocked() As Boolean
        On Error GoTo ErrorHandler
        Dim enmErrorLineColor As GalvoTra.genmTraceLineColor = GalvoTra.genmTraceLineColor.genmTraceLineColor_Error
        Dim lngErrorNumber As Integer
        Dim strErrorDescription As String

        AllSelectedActionsAreUnLocked = AllSelectedActionsHaveSamePropertyValues(genmMultiSelectAction.genmMultiSelectAction_Locked, False, True)
        On Error Resume Next
        Exit Function
ErrorHandler:
        lngErrorNumber = Err.Number
        strErrorDescription = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrorNumber, strErrorDescription, 0, enmErrorLineColor)
            End If
        End If
        Resume Next
    End Function

    ''' <summary>
    ''' Checks one property, chosen by venmMultiSelectAction, across the selected actions of the
    ''' current task. It returns True only if every selected action matches varValueToMatch. It
    ''' returns False when nothing is selected, on the first mismatch, or for a selector other than
    ''' Color, Locked, Disabled or Breakpoint.
    ''' </summary>
    Public Function AllSelectedActionsHaveSamePropertyValues(ByVal venmMultiSelectAction As GalvoTra.genmMultiSelectAction, ByVal varValueToMatch As Object, ByVal blnOverrideActionLock As Boolean) As Boolean
        On Error GoTo ErrorHandler
        Dim objAction As CAction
        Dim enmErrorLineColor As GalvoTra.genmTraceLineColor = GalvoTra.genmTraceLineColor.genmTraceLineColor_Error
        Dim lngErrorNumber As Integer
        Dim strErrorDescription As String

        ' Every early Exit Function below therefore returns False.
        AllSelectedActionsHaveSamePropertyValues = False

        ' With no selected actions, the answer is False rather than a vacuous True. The override
        ' flag is passed on so that the count uses the same rule as the loop below.
        If CurrentTask.GetTotalSelectedActionCount(blnOverrideActionLock) = 0 Then
            Exit Function
        End If

        For Each objAction In CurrentTask
            ' And binds tighter than Or, so an action is tested when it is selected and override
            ' is True, or when it is selected and unlocked and override is False. For example,
            ' with override False, a selected but locked action is skipped.
            If Not (blnOverrideActionLock = True And (objAction.Selected = True) _
            Or (blnOverrideActionLock = False And (objAction.Selected = True _
            And objAction.Locked = False))) Then
                GoTo NextObjAction
            End If

            Select Case venmMultiSelectAction
                Case genmMultiSelectAction.genmMultiSelectAction_Color
                    ' The match value is cast to the action color enum for Color and converted
                    ' with CBool for the three Boolean properties.
                    If Not objAction.Color = DirectCast(varValueToMatch, GalvoTra.genmActionColors) Then
                        Exit Function
                    End If
                Case genmMultiSelectAction.genmMultiSelectAction_Locked
                    If Not objAction.Locked = CBool(varValueToMatch) Then
                        Exit Function
                    End If
                Case genmMultiSelectAction.genmMultiSelectAction_Disabled
                    If Not objAction.Disabled = CBool(varValueToMatch) Then
                        Exit Function
                    End If
                Case genmMultiSelectAction.genmMultiSelectAction_Breakpoint
                    If Not objAction.Breakpoint = CBool(varValueToMatch) Then
                        Exit Function
                    End If
                ' Any other selector value ends the call with False, even if actions are selected.
                Case Else
                    Exit Function
            End Select
NextObjAction:
        Next

        ' Reached only after the loop finished without a mismatch among the tested actions.
        AllSelectedActionsHaveSamePropertyValues = True
        On Error Resume Next
        Exit Function
ErrorHandler:
        lngErrorNumber = Err.Number
        strErrorDescription = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrorNumber, strErrorDescription, 0, enmErrorLineColor)
            End If
        End If
        Resume Next
    End Function

#End Region
End Class
