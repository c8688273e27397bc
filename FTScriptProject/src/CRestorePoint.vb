' Describes one change to a script project. It holds two project snapshots, for before and after
' the change. Three enums say what kind of change was made, its broad class and an optional
' modifier, and index arrays give the positions of the affected items before and after. The task
' name and its parent's name are kept as plain strings. The constructor creates both snapshots
' with a "DEFAULT" task group so callers can fill them straight away. The AsString properties turn
' the enums into fixed labels for display or tracing. Copy and its error handler send output to
' the Diagnostics object, but only when it is set and tracing is on.
Option Strict Off
Option Explicit On

Imports EvlaRo.CDiag
Imports GalvoTra
Imports JalriRel.GlobalFunctions

<ComClass()>
Public Class CRestorePoint
#Region "Internal Variables"
    ''' <summary>
    ''' Optional tracing sink. Every trace call below first checks that it is set and that tracing
    ''' is on, so leaving it Nothing turns tracing off without errors.
    ''' </summary>
    Private mobjDiagnostics As EvlaRo.CDiag
    ''' <summary>
    ''' Snapshot of the project before the change. The constructor creates it with a "DEFAULT" task
    ''' group.
    ''' </summary>
    Private mobjOldScriptProject As CScriptProject
    ''' <summary>
    ''' Snapshot of the project after the change, created the same way as the old one.
    ''' </summary>
    Private mobjNewScriptProject As CScriptProject
    Private mstrTaskName As String
    Private mstrTaskParentName As String
    ''' <summary>
    ''' What was done, for example an action cut or a variable add. ChangeTypeAsString renders it as
    ''' text.
    ''' </summary>
    Private menmChangeType As genmRestorePointType
    ''' <summary>
    ''' Extra qualifier for the change (If, Loop, mouse button or mouse sequence), rendered by
    ''' ChangeModifierAsString.
    ''' </summary>
    Private menmChangeModifier As genmRestorePointModifier
    ''' <summary>
    ''' Positions of the affected items before the change. It stays Nothing until a property setter
    ''' or SetOldIndex assigns it.
    ''' </summary>
    Private marrOldIndex() As Integer
    ''' <summary>
    ''' Positions of the affected items after the change. It follows the same rules as the old index
    ''' array.
    ''' </summary>
    Private marrNewIndex() As Integer
    ''' <summary>
    ''' Broad category of the change, such as action, variable, one of the connection kinds, project
    ''' properties or task.
    ''' </summary>
    Private menmChangeClass As genmRestorePointClass
#End Region

#Region "Properties"
    Public Property Diagnostics() As EvlaRo.CDiag
        Get
            Diagnostics = mobjDiagnostics
        End Get
        Set(ByVal value As EvlaRo.CDiag)
            mobjDiagnostics = value
        End Set
    End Property

    Public Property OldScriptProject() As CScriptProject
        Get
            OldScriptProject = mobjOldScriptProject
        End Get
        Set(ByVal value As CScriptProject)
            mobjOldScriptProject = value
        End Set
    End Property

    Public Property NewScriptProject() As CScriptProject
        Get
            NewScriptProject = mobjNewScriptProject
        End Get
        Set(ByVal value As CScriptProject)
            mobjNewScriptProject = value
        End Set
    End Property

    Public Property ChangeClass() As genmRestorePointClass
        Get
            ChangeClass = menmChangeClass
        End Get
        Set(ByVal value As genmRestorePointClass)
            menmChangeClass = value
        End Set
    End Property

    ''' <summary>
    ''' Maps the class enum to a fixed label through a chain of comparisons. Any value not listed
    ''' yields "Unknown", so a new enum member needs its own branch here or it will be reported as
    ''' unknown.
    ''' </summary>
    Public ReadOnly Property ChangeClassAsString() As String
        Get
            If menmChangeClass = genmRestorePointClass.geRestorePointType_ActionClass Then
                ChangeClassAsString = "Action"
            ElseIf menmChangeClass = genmRestorePointClass.geRestorePointType_VariableClass Then
                ChangeClassAsString = "Variable"
            ElseIf menmChangeClass = genmRestorePointClass.geRestorePointType_DeploymentClass Then
                ChangeClassAsString = "Deployment"
            ElseIf menmChangeClass = genmRestorePointClass.geRestorePointType_ListClass Then
                ChangeClassAsString = "List"
            ElseIf menmChangeClass = genmRestorePointClass.geRestorePointType_FileTemplateClass Then
                ChangeClassAsString = "FileTemplate"
            ElseIf menmChangeClass = genmRestorePointClass.geRestorePointType_ExcelConnectionClass Then
                ChangeClassAsString = "ExcelConnection"
            ElseIf menmChangeClass = genmRestorePointClass.geRestorePointType_EmulatorConnectionClass Then
                ChangeClassAsString = "EmulatorConnection"
            ElseIf menmChangeClass = genmRestorePointClass.geRestorePointType_FTPConnectionClass Then
                ChangeClassAsString = "FTPConnection"
            ElseIf menmChangeClass = genmRestorePointClass.geRestorePointType_PDFConnectionClass Then
                ChangeClassAsString = "PDFConnection"
            ElseIf menmChangeClass = genmRestorePointClass.geRestorePointType_ProjectPropertiesClass Then
                ChangeClassAsString = "ProjectProperties"
            ElseIf menmChangeClass = genmRestorePointClass.geRestorePointType_TaskClass Then
                ChangeClassAsString = "Task"
            Else
                ChangeClassAsString = "Unknown"
            End If
        End Get
    End Property

    Public Property ChangeType() As genmRestorePointType
        Get
            ChangeType = menmChangeType
        End Get
        Set(ByVal value As genmRestorePointType)
            menmChangeType = value
        End Set
    End Property

    ''' <summary>
    ''' Labels follow the pattern Category_Verb, so geRestorePointType_VariableAdd becomes
    ''' "Variable_Add". Any value not matched by a branch, which may include the 0 set by the
    ''' constructor, gives "Unknown".
    ''' </summary>
    Public ReadOnly Property ChangeTypeAsString() As String
        Get
            If menmChangeType = genmRestorePointType.geRestorePointType_ActionColor Then
                ChangeTypeAsString = "Action_Color"
            ElseIf menmChangeType = genmRestorePointType.geRestorePointType_ActionConnection Then
                ChangeTypeAsString = "Action_Connection"
            ElseIf menmChangeType = genmRestorePointType.geRestorePointType_ActionCreate Then
                ChangeTypeAsString = "Action_Create"
            ElseIf menmChangeType = genmRestorePointType.geRestorePointType_ActionCut Then
                ChangeTypeAsString = "Action_Cut"
            ElseIf menmChangeType = genmRestorePointType.geRestorePointType_ActionDelete Then
                ChangeTypeAsString = "Action_Delete"
            ElseIf menmChangeType = genmRestorePointType.geRestorePointType_ActionEdit Then
                ChangeTypeAsString = "Action_Edit"
            ElseIf menmChangeType = genmRestorePointType.geRestorePointType_ActionMoveDown Then
                ChangeTypeAsString = "Action_MoveDown"
            ElseIf menmChangeType = genmRestorePointType.geRestorePointType_ActionMoveUp Then
                ChangeTypeAsString = "Action_MoveUp"
            ElseIf menmChangeType = genmRestorePointType.geRestorePointType_ActionPaste Then
                ChangeTypeAsString = "Action_Paste"
            ElseIf menmChangeType = genmRestorePointType.geRestorePointType_ActionToggleBreakpoint Then
                ChangeTypeAsString = "Action_ToggleBreakpoint"
            ElseIf menmChangeType = genmRestorePointType.geRestorePointType_ActionToggleEnabled Then
                ChangeTypeAsString = "Action_ToggleEnabled"
            ElseIf menmChangeType = genmRestorePointType.geRestorePointType_ActionToggleLock Then
                ChangeTypeAsString = "Action_ToggleLock"
            ElseIf menmChangeType = genmRestorePointType.geRestorePointType_VariableAdd Then
                ChangeTypeAsString = "Variable_Add"
            ElseIf menmChangeType = genmRestorePointType.geRestorePointType_VariableDelete Then
                ChangeTypeAsString = "Variable_Delete"
            ElseIf menmChangeType = genmRestorePointType.geRestorePointType_VariableDuplicate Then
                ChangeTypeAsString = "Variable_Duplicate"
            ElseIf menmChangeType = genmRestorePointType.geRestorePointType_VariableEdit Then
                ChangeTypeAsString = "Variable_Edit"
            ElseIf menmChangeType = genmRestorePointType.geRestorePointType_DeploymentAdd Then
                ChangeTypeAsString = "Deployment_Add"
            ElseIf menmChangeType = genmRestorePointType.geRestorePointType_DeploymentDelete Then
                ChangeTypeAsString = "Deployment_Delete"
            ElseIf menmChangeType = genmRestorePointType.geRestorePointType_DeploymentEdit Then
                ChangeTypeAsString = "Deployment_Edit"
            ElseIf menmChangeType = genmRestorePointType.geRestorePointType_ListAdd Then
                ChangeTypeAsString = "List_Add"
            ElseIf menmChangeType = genmRestorePointType.geRestorePointType_ListEdit Then
                ChangeTypeAsString = "List_Edit"
            ElseIf menmChangeType = genmRestorePointType.geRestorePointType_ListDelete Then
                ChangeTypeAsString = "List_Delete"
            ElseIf menmChangeType = genmRestorePointType.geRestorePointType_FileTemplateAdd Then
                ChangeTypeAsString = "FileTemplate_Add"
            ElseIf menmChangeType = genmRestorePointType.geRestorePointType_FileTemplateDelete Then
                ChangeTypeAsString = "FileTemplate_Delete"
            ElseIf menmChangeType = genmRestorePointType.geRestorePointType_FileTemplateEdit Then
                ChangeTypeAsString = "FileTemplate_Edit"
            ElseIf menmChangeType = genmRestorePointType.geRestorePointType_ExcelConnectionAdd Then
                ChangeTypeAsString = "ExcelConnection_Add"
            ElseIf menmChangeType = genmRestorePointType.geRestorePointType_ExcelConnectionDelete Then
                ChangeTypeAsString = "ExcelConnection_Delete"
            ElseIf menmChangeType = genmRestorePointType.geRestorePointType_ExcelConnectionEdit Then
                ChangeTypeAsString = "ExcelConnection_Edit"
            ElseIf menmChangeType = genmRestorePointType.geRestorePointType_EmulatorConnectionAdd Then
                ChangeTypeAsString = "EmulatorConnection_Add"
            ElseIf menmChangeType = genmRestorePointType.geRestorePointType_EmulatorConnectionDelete Then
                ChangeTypeAsString = "EmulatorConnection_Delete"
            ElseIf menmChangeType = genmRestorePointType.geRestorePointType_EmulatorConnectionEdit Then
                ChangeTypeAsString = "EmulatorConnection_Edit"
            ElseIf menmChangeType = genmRestorePointType.geRestorePointType_FTPConnectionAdd Then
                ChangeTypeAsString = "FTPConnection_Add"
            ElseIf menmChangeType = genmRestorePointType.geRestorePointType_FTPConnectionDelete Then
                ChangeTypeAsString = "FTPConnection_Delete"
            ElseIf menmChangeType = genmRestorePointType.geRestorePointType_FTPConnectionEdit Then
                ChangeTypeAsString = "FTPConnection_Edit"
            ElseIf menmChangeType = genmRestorePointType.geRestorePointType_PDFConnectionAdd Then
                ChangeTypeAsString = "PDFConnection_Add"
            ElseIf menmChangeType = genmRestorePointType.geRestorePointType_PDFConnectionDelete Then
                ChangeTypeAsString = "PDFConnection_Delete"
            ElseIf menmChangeType = genmRestorePointType.geRestorePointType_PDFConnectionEdit Then
                ChangeTypeAsString = "PDFConnection_Edit"
            ElseIf menmChangeType = genmRestorePointType.geRestorePointType_ProjectPropertiesChange Then
                ChangeTypeAsString = "ProjectProperties_Change"
            ElseIf menmChangeType = genmRestorePointType.geRestorePointType_TaskAdd Then
                ChangeTypeAsString = "Task_Add"
            ElseIf menmChangeType = genmRestorePointType.geRestorePointType_TaskDelete Then
                ChangeTypeAsString = "Task_Delete"
            ElseIf menmChangeType = genmRestorePointType.geRestorePointType_TaskEdit Then
                ChangeTypeAsString = "Task_Edit"
            Else
                ChangeTypeAsString = "Unknown"
            End If
        End Get
    End Property

    Public Property ChangeModifier() As genmRestorePointModifier
        Get
            ChangeModifier = menmChangeModifier
        End Get
        Set(ByVal value As genmRestorePointModifier)
            menmChangeModifier = value
        End Set
    End Property

    ''' <summary>
    ''' Each recognised modifier gets a label with the "Action_" prefix, for example
    ''' geRestorePointModifier_Loop becomes "Action_Loop". Anything else returns "Unknown".
    ''' </summary>
    Public ReadOnly Property ChangeModifierAsString() As String
        Get
            If menmChangeModifier = genmRestorePointModifier.geRestorePointModifier_If Then
                ChangeModifierAsString = "Action_If"
            ElseIf menmChangeModifier = genmRestorePointModifier.geRestorePointModifier_Loop Then
                ChangeModifierAsString = "Action_Loop"
            ElseIf menmChangeModifier = genmRestorePointModifier.geRestorePointModifier_MouseButton Then
                ChangeModifierAsString = "Action_MouseButton"
            ElseIf menmChangeModifier = genmRestorePointModifier.geRestorePointModifier_MouseSequence Then
                ChangeModifierAsString = "Action_MouseSequence"
            Else
                ChangeModifierAsString = "Unknown"
            End If
        End Get
    End Property

    ''' <summary>
    ''' Reads one element directly, with no bounds or Nothing check. An index past UBound raises
    ''' IndexOutOfRangeException, and an unset array raises NullReferenceException.
    ''' </summary>
    Public ReadOnly Property OldIndex(ByVal intIndex As Integer) As Integer
        Get
            OldIndex = marrOldIndex(intIndex)
        End Get
    End Property

    ''' <summary>
    ''' Whole-array access. The array reference itself is stored and returned, so changes made
    ''' through either side are seen by both.
    ''' </summary>
    Public Property OldIndex() As Integer()
        Get
            OldIndex = marrOldIndex
        End Get
        Set(ByVal value() As Integer)
            marrOldIndex = value
        End Set
    End Property

    ''' <summary>
    ''' Returns UBound, the highest index, not the element count. An array indexed 0 to 2 gives 2, a
    ''' zero-length array gives -1, and an unset array gives 0. Callers looping up to this value
    ''' must treat it as the last index.
    ''' </summary>
    Public ReadOnly Property OldIndexCount() As Integer
        Get
            If marrOldIndex Is Nothing = False Then
                OldIndexCount = UBound(marrOldIndex)
            Else
                OldIndexCount = 0
            End If
        End Get
    End Property

    ''' <summary>
    ''' Same direct element read as OldIndex(intIndex), with the same exceptions for a bad index or
    ''' an unset array.
    ''' </summary>
    Public ReadOnly Property NewIndex(ByVal intIndex As Integer) As Integer
        Get
            NewIndex = marrNewIndex(intIndex)
        End Get
    End Property

    Public Property NewIndex() As Integer()
        Get
            NewIndex = marrNewIndex
        End Get
        Set(ByVal value() As Integer)
            marrNewIndex = value
        End Set
    End Property

    ''' <summary>
    ''' Same UBound-based result as OldIndexCount: the highest index, -1 for an empty array, or 0
    ''' when the array is unset.
    ''' </summary>
    Public ReadOnly Property NewIndexCount() As Integer
        Get
            If marrNewIndex Is Nothing = False Then
                NewIndexCount = UBound(marrNewIndex)
            Else
                NewIndexCount = 0
            End If
        End Get
    End Property

    ''' <summary>
    ''' Name of the task the change applies to, while TaskParent holds the name of its parent.
    ''' Neither is validated.
    ''' </summary>
    Public Property Task() As String
        Get
            Task = mstrTaskName
        End Get
        Set(ByVal value As String)
            mstrTaskName = value
        End Set
    End Property

    Public Property TaskParent() As String
        Get
            TaskParent = mstrTaskParentName
        End Get
        Set(ByVal value As String)
            mstrTaskParentName = value
        End Set
    End Property
#End Region

#Region "Methods"
    ''' <summary>
    ''' Builds two empty project snapshots and resets ChangeType to 0. The index arrays, names,
    ''' class and modifier keep their default values.
    ''' </summary>
    Public Sub New()
        Try
            Me.OldScriptProject = New CScriptProject
            Me.NewScriptProject = New CScriptProject

            ' Both snapshots get the same "DEFAULT" group with the same arguments, so old and new
            ' start out identical.
            OldScriptProject.AddTaskGroup("DEFAULT", False, "", False, False)
            NewScriptProject.AddTaskGroup("DEFAULT", False, "", False, False)

            ChangeType = 0
        Catch ex As Exception
            Dim x As Exception = ex
            'NOP
        End Try
    End Sub

    ''' <summary>
    ''' Adopts the source's Diagnostics object so this instance traces to the same sink. A Nothing
    ''' source only writes a trace line, when tracing is available, and leaves this instance
    ''' unchanged.
    ''' </summary>
    Public Sub Copy(ByRef objSource As CRestorePoint)
        Dim lngErrNum As Integer
        Dim strErrDesc As String

        ' Any runtime error jumps to ErrorHandler, which traces it and resumes at the statement
        ' after the one that failed.
        On Error GoTo ErrorHandler

        If objSource Is Nothing Then
            If Diagnostics Is Nothing = False Then
                If Diagnostics.IsTraceOn = True Then
                    Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Incoming objSource (CRestorePoint) is NOTHING -> Exit Funct", 0, 0, False, genmTraceLineColor.geTraceLineColor_Black, True, False)
                End If
            End If
        Else
            Diagnostics = objSource.Diagnostics
        End If

        ' Switches off the GoTo handler before leaving, so nothing after this point can re-enter
        ' ErrorHandler.
        On Error Resume Next
        Exit Sub

ErrorHandler:
        ' Err is read into locals before any trace call, so the number and description reported
        ' are those of the original error.
        lngErrNum = Err.Number
        strErrDesc = Err.Description
        If Me.Diagnostics Is Nothing = False Then
            If Me.Diagnostics.IsTraceOn = True Then
                Me.Diagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, genmTraceLineColor.geTraceLineColor_Red)
            End If
        End If
        ' Resume Next continues after the failing statement, so errors never reach the caller.
        Resume Next
    End Sub

    ''' <summary>
    ''' Hands out the stored array reference through the ByRef parameter. The Set methods below
    ''' store the caller's reference the same way, just like the OldIndex and NewIndex properties.
    ''' </summary>
    Public Sub GetOldIndex(ByRef value() As Integer)
        value = marrOldIndex
    End Sub

    Public Sub SetOldIndex(ByRef value() As Integer)
        marrOldIndex = value
    End Sub

    Public Sub GetNewIndex(ByRef value() As Integer)
        value = marrNewIndex
    End Sub

    Public Sub SetNewIndex(ByRef value() As Integer)
        marrNewIndex = value
    End Sub
#End Region

End Class
