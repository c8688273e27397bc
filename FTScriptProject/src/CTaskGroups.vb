' Keeps a keyed, ordered collection of task groups and tracks, by name only, which one is current
' and which one is the system group. Add and lookup paths trim names before using them as keys.
' The current and system groups are looked up from their stored names on each read, so clearing or
' rebuilding the collection leaves those names in place and the properties then return Nothing
' until a matching group is added again. Most methods raise optional Before/After events around
' each change. Runtime errors are written to the trace when tracing is on, and the method then
' carries on with the next statement.
Option Strict On
Option Explicit On

Imports System.Reflection
''' <summary>
''' The ComClass attribute exposes the public members and events of this class to COM clients.
''' </summary>
<ComClass()>
Public Class CTaskGroups
	Inherits FTCollection.CGeneric_Collection
	' CTaskGroups.cls - Contains the routines and members for handling TaskGroups at the methodgroup level. Any Task that calls
	'               a methodgroup, will either execute under the CurrentTaskGroup or the SystemTaskGroup. The CurrentTaskGroup is
	'               the current active TaskGroup. The SystemTaskGroup contains the system Methods for the application. If a Methodgroup
	'               is not found in the CurrentTaskGroup, then the SystemTaskGroup will be searched.

	'******************************************************************************************************************************

	Private mobjDirty As JalriRel.CDirty
	''' <summary>
	''' Trace sink used by every error handler; when it is Nothing or tracing is off, errors are
	''' dropped without any record.
	''' </summary>
	Private mobjDiagnostics As EvlaRo.CDiag
	''' <summary>
	''' Key of the system group; it is compared exactly in SetSystemTaskGroup and stored trimmed.
	''' </summary>
	Private mstrSystemTaskGroupName As String
	''' <summary>
	''' Key of the current group; it is never reset by InitializeTaskGroups, so it can outlive the
	''' group it names.
	''' </summary>
	Private mstrCurTaskGroupName As String

	' Raise the following events when properties used across multiple projects raises an error.
	Public Event FTError(strMsg As String, strMsgTitle As String, intErrNum As Integer, intFlags As Integer)
	Public Event BeforeAddTaskGroup(strTaskGroupName As String, bSystemGroup As Boolean)
	Public Event AfterAddTaskGroup(objTaskGroup As CTaskGroup)
	Public Event BeforeClearCurrentTaskGroup(objTaskGroup As CTaskGroup)
	Public Event AfterClearCurrentTaskGroup()
	Public Event BeforeClearSystemTaskGroup(objTaskGroup As CTaskGroup)
	Public Event AfterClearSystemTaskGroup()
	Public Event BeforeSetCurrentTaskGroup(objTaskGroup As CTaskGroup)
	Public Event AfterSetCurrentTaskGroup(objTaskGroup As CTaskGroup)
	Public Event BeforeSetSystemTaskGroup(objTaskGroup As CTaskGroup)
	Public Event AfterSetSystemTaskGroup(objTaskGroup As CTaskGroup)

	'******************************************************************************************************************************
	'*  PROPERTIES:
	'******************************************************************************************************************************

	Public Overrides ReadOnly Property Count() As Integer
		Get
			Count = MyBase.Count
		End Get
	End Property

	''' <summary>
	''' Resolves the stored name on each read, so it returns Nothing after ClearCurrentTaskGroup or
	''' after the named group has gone from the collection.
	''' </summary>
	Public ReadOnly Property CurrentTaskGroup() As CTaskGroup
		Get
			If ItemExists(mstrCurTaskGroupName) Then
				CurrentTaskGroup = CType(Me.ItemByKey(mstrCurTaskGroupName), FTScriptProject.CTaskGroup)
			Else
				CurrentTaskGroup = Nothing
			End If
		End Get
	End Property

	''' <summary>
	''' Setting this pushes the object onto every group present at that moment; groups added later
	''' are not updated by this setter.
	''' </summary>
	Public Property Diagnostics() As EvlaRo.CDiag
		Get
			Diagnostics = mobjDiagnostics
		End Get
		Set(ByVal strData As EvlaRo.CDiag)
			Dim objTaskGroup As CTaskGroup

			mobjDiagnostics = strData
			For Each objTaskGroup In Me
				objTaskGroup.Diagnostics = strData
			Next objTaskGroup
		End Set
	End Property

	''' <summary>
	''' Shared with every existing group here, and AddTaskGroup also hands it to each group it
	''' creates.
	''' </summary>
	Public Property Dirty() As JalriRel.CDirty
		Get
			Dirty = mobjDirty
		End Get
		Set(ByVal objData As JalriRel.CDirty)
			Dim objTaskGroup As CTaskGroup

			mobjDirty = objData
			For Each objTaskGroup In Me
				objTaskGroup.Dirty = objData
			Next objTaskGroup
		End Set
	End Property

	''' <summary>
	''' Same lookup as TaskGroup(Integer): an out-of-range position yields Nothing, not an error.
	''' </summary>
	Default Public Overloads ReadOnly Property Item(ByVal intPositionIndex As Integer) As CTaskGroup
		Get
			If ItemExists(intPositionIndex) Then
				Item = CType(Me.ItemByIndex(intPositionIndex), FTScriptProject.CTaskGroup)
			Else
				Item = Nothing
			End If
		End Get
	End Property

	Public ReadOnly Property TaskGroup(ByVal intPositionIndex As Integer) As CTaskGroup
		Get
			If ItemExists(intPositionIndex) Then
				TaskGroup = CType(Me.ItemByIndex(intPositionIndex), FTScriptProject.CTaskGroup)
			Else
				TaskGroup = Nothing
			End If
		End Get
	End Property

	''' <summary>
	''' The name is trimmed to match the stored key, so "  Main " finds the group added as "Main".
	''' </summary>
	Public ReadOnly Property TaskGroup(ByVal strTaskGroupName As String) As CTaskGroup
		Get
			If ItemExists(Trim(strTaskGroupName)) Then
				TaskGroup = CType(Me.ItemByKey(Trim(strTaskGroupName)), FTScriptProject.CTaskGroup)
			Else
				TaskGroup = Nothing
			End If
		End Get
	End Property

	Public ReadOnly Property SystemTaskGroup() As CTaskGroup
		Get
			If ItemExists(mstrSystemTaskGroupName) Then
				SystemTaskGroup = CType(Me.ItemByKey(mstrSystemTaskGroupName), FTScriptProject.CTaskGroup)
			Else
				SystemTaskGroup = Nothing
			End If
		End Get
	End Property

	'******************************************************************************************************************************
	'*  METHODS:
	'******************************************************************************************************************************

	Public Sub New()
		' Initialize variables.

		Try

			' Any exception from initialisation is swallowed, so construction always succeeds.
			Call InitializeTaskGroups()

		Catch excError As Exception

		End Try

	End Sub

	''' <summary>
	''' Builds a new group from a name and adds it. Returns True only after the add is reached.
	''' Rejections raise FTError instead of throwing. Unlike AddTaskGroupObj, a group flagged as
	''' system is not made the system group here.
	''' </summary>
	Public Function AddTaskGroup(ByVal strTaskGroupName As String, ByVal bSystemGroup As Boolean, Optional ByVal strInsertAfterTaskGroupName As String = "", Optional ByVal bRaiseEvents As Boolean = False) As Boolean

		On Error GoTo ErrorHandler

		Dim objTaskGroup As CTaskGroup

		AddTaskGroup = False

		' Raise the BeforeAddTaskGroup event, if the necessary properties are valid.
		If bRaiseEvents Then
			' This event fires before validation, so listeners see it even when the add is then
			' rejected.
			RaiseEvent BeforeAddTaskGroup(strTaskGroupName, bSystemGroup)
		End If

		' The empty check runs on the untrimmed name, while the key used below is trimmed.
		If strTaskGroupName = "" Then
			RaiseEvent FTError("Cannot add a TaskGroup without a TaskGroup Name.", "Add TaskGroup", 0, 0)
			Exit Function
		End If

		' If the TaskGroup already exists then exit.
		If TaskGroupExists(strTaskGroupName) Then
			RaiseEvent FTError("A TaskGroup with the specified TaskGroup Name, '" & strTaskGroupName & "', already exists. Please specify a unique name for the TaskGroup Name and try again.", "Add TaskGroup", 0, 0)
			Exit Function
		End If

		objTaskGroup = New CTaskGroup
		With objTaskGroup
			.TaskGroupName = strTaskGroupName
			.SystemGroup = bSystemGroup
			.Dirty = mobjDirty

		End With

		' The new group is placed after the named group when that group exists; otherwise it goes
		' at the end.
		If TaskGroupExists(strInsertAfterTaskGroupName) Then
			Me.Add(objTaskGroup, Trim(strTaskGroupName), Trim(strInsertAfterTaskGroupName))
		Else
			Me.Add(objTaskGroup, Trim(strTaskGroupName))
		End If

			AddTaskGroup = True

			If bRaiseEvents Then
				RaiseEvent AfterAddTaskGroup(objTaskGroup)
			End If

		' From here, errors are ignored silently rather than traced, because the handler below
		' would resume back into the function.
		On Error Resume Next

		If objTaskGroup IsNot Nothing Then
			objTaskGroup = Nothing
		End If

		Exit Function

ErrorHandler:

		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'")
			End If
		End If

		' Execution continues at the statement after the failing one, so the function can still
		' finish normally after an error.
		Resume Next
	End Function

	''' <summary>
	''' Adds a group built by the caller. It fails quietly (False, no FTError) when the object is
	''' Nothing, has no name, or has a name already in use. A group whose SystemGroup flag is set
	''' becomes the system group right after it is added.
	''' </summary>
	Public Function AddTaskGroupObj(ByRef objTaskGroup As CTaskGroup, Optional ByVal strInsertAfterTaskGroupName As String = "", Optional ByVal bRaiseEvents As Boolean = False) As Boolean

		On Error GoTo ErrorHandler

		AddTaskGroupObj = False

		If objTaskGroup Is Nothing Then
			Exit Function
		End If

		If objTaskGroup.TaskGroupName = "" Then
			Exit Function
		End If

		' If the TaskGroup already exists then exit.
		If TaskGroupExists(objTaskGroup.TaskGroupName) Then
			Exit Function
		End If

		If TaskGroupExists(strInsertAfterTaskGroupName) Then
			Me.Add(objTaskGroup, Trim(objTaskGroup.TaskGroupName), Trim(strInsertAfterTaskGroupName))
		Else
			Me.Add(objTaskGroup, Trim(objTaskGroup.TaskGroupName))
		End If

		AddTaskGroupObj = True

		If bRaiseEvents Then
			RaiseEvent AfterAddTaskGroup(objTaskGroup)
		End If

		If objTaskGroup.SystemGroup Then
			' With bRaiseEvents set, this adds the Before/After system-group events after
			' AfterAddTaskGroup.
			Call SetSystemTaskGroup(objTaskGroup.TaskGroupName, bRaiseEvents)
		End If

		Exit Function

ErrorHandler:

		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'")
			End If
		End If

		Resume Next
	End Function

	Public Overloads Overrides Sub Clear()

		Try

			' Any failure while clearing is swallowed without tracing, unlike in ClearTaskGroups.
			MyBase.Clear()

		Catch excError As Exception

		End Try

	End Sub

	''' <summary>
	''' Only forgets which group is current; the group stays in the collection.
	''' </summary>
	Public Sub ClearCurrentTaskGroup(Optional ByVal bRaiseEvents As Boolean = False)

		On Error GoTo ErrorHandler

		' Raise the BeforeClearCurrentTaskGroup event, if the necessary properties are valid.
		If bRaiseEvents Then
			' The group passed here can be Nothing if the stored name no longer matches a group.
			RaiseEvent BeforeClearCurrentTaskGroup(TaskGroup(mstrCurTaskGroupName))
		End If

		mstrCurTaskGroupName = ""

		' Raise the AfterClearCurrentTaskGroup event, if the necessary properties are valid.
		If bRaiseEvents Then
			RaiseEvent AfterClearCurrentTaskGroup()
		End If

		Exit Sub

ErrorHandler:

		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'")
			End If
		End If

		Resume Next
	End Sub

	''' <summary>
	''' Only forgets the system group's name; the group itself is not removed.
	''' </summary>
	Public Sub ClearSystemTaskGroup(Optional ByVal bRaiseEvents As Boolean = False)

		On Error GoTo ErrorHandler

		' Raise the BeforeClearSystemTaskGroup event, if the necessary properties are valid.
		If bRaiseEvents Then
			RaiseEvent BeforeClearSystemTaskGroup(TaskGroup(mstrSystemTaskGroupName))
		End If

		mstrSystemTaskGroupName = ""

		' Raise the AfterClearSystemTaskGroup event, if the necessary properties are valid.
		If bRaiseEvents Then
			RaiseEvent AfterClearSystemTaskGroup()
		End If

		Exit Sub

ErrorHandler:

		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'")
			End If
		End If

		Resume Next
	End Sub

	''' <summary>
	''' Resets the system name and empties the collection; the current name is left as it was.
	''' </summary>
	Public Sub InitializeTaskGroups()

		On Error GoTo ErrorHandler

		mstrSystemTaskGroupName = ""
		Call ClearTaskGroups()
		Exit Sub

ErrorHandler:

		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'")
			End If
		End If

		Resume Next
	End Sub

	''' <summary>
	''' Switching is case-insensitive and ignores surrounding spaces: with "Main" current, a call
	''' with " main " exits at once and raises no events. An unknown name is ignored without any
	''' error.
	''' </summary>
	Public Sub SetCurrentTaskGroup(ByVal strTaskGroupName As String, Optional ByVal bRaiseEvents As Boolean = False)

		On Error GoTo ErrorHandler

		' If the Group is already selected, then don't do anything.
		If Trim(UCase(strTaskGroupName)) = Trim(UCase(mstrCurTaskGroupName)) Then
			Exit Sub
		End If

		If TaskGroupExists(strTaskGroupName) Then
			If bRaiseEvents Then
				' Receives the outgoing group, which is Nothing when none was current.
				RaiseEvent BeforeSetCurrentTaskGroup(TaskGroup(mstrCurTaskGroupName))
			End If

			mstrCurTaskGroupName = Trim(strTaskGroupName)

			If bRaiseEvents Then
				RaiseEvent AfterSetCurrentTaskGroup(TaskGroup(mstrCurTaskGroupName))
			End If

		End If

		Exit Sub

ErrorHandler:

		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'")
			End If
		End If

		Resume Next
	End Sub

	''' <summary>
	''' The name is compared exactly here, so "Sys " against a stored "Sys" counts as a change and
	''' raises the events again, and the name is then stored trimmed.
	''' </summary>
	Public Sub SetSystemTaskGroup(ByVal strTaskGroupName As String, Optional ByVal bRaiseEvents As Boolean = False)

		On Error GoTo ErrorHandler

		' If the Group is already selected, then don't do anything.
		If strTaskGroupName = mstrSystemTaskGroupName Then
			Exit Sub
		End If

		If TaskGroupExists(strTaskGroupName) Then
			If bRaiseEvents Then
				' Receives the previous system group, or Nothing if none was set.
				RaiseEvent BeforeSetSystemTaskGroup(TaskGroup(mstrSystemTaskGroupName))
			End If

			mstrSystemTaskGroupName = Trim(strTaskGroupName)

			If bRaiseEvents Then
				RaiseEvent AfterSetSystemTaskGroup(TaskGroup(mstrSystemTaskGroupName))
			End If
		End If

		Exit Sub

ErrorHandler:

		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'")
			End If
		End If

		Resume Next
	End Sub

	Public Function TaskGroupExists(ByVal strTaskGroupName As String) As Boolean
		' Every existence check in this class goes through here, so names are always compared as
		' trimmed keys.
		TaskGroupExists = ItemExists(Trim(strTaskGroupName))
	End Function

	''' <summary>
	''' Empties the collection but keeps the current and system names, so both properties return
	''' Nothing until groups with those names are added again.
	''' </summary>
	Public Sub ClearTaskGroups()

		On Error GoTo ErrorHandler

		' Clear the TaskGroups collection.
		Call MyBase.Clear()

		' This switch only affects the single Exit Sub that follows it.
		On Error Resume Next

		Exit Sub

ErrorHandler:

		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'")
			End If
		End If

		Resume Next
	End Sub

End Class
