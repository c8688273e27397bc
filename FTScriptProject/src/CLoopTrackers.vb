Option Strict Off
Option Explicit On

''' <summary>
''' Collection of loop trackers for a running script, keyed in practice by loop GUID plus stack
''' level. Stack, RunSettings, LookupLists and ScriptProject must be set before loop settings or
''' jumps are processed.
''' </summary>
<ComClass()> Public Class CLoopTrackers
	Inherits FTCollection.CGeneric_Collection

	Private mobjStack As CStack
	Private mobjAbort As JalriRel.CAbort
    Private mobjRunSettings As JalriRel.CRunSettings
    Private mobjDiagnostics As EvlaRo.CDiag
    Private mobjScriptProject As CScriptProject
    Private mobjLookupLists As JalriRel.CLookupLists
    Public Event AddEvent(objLoopTracker As CLoopTracker)
    Public Event RemoveEvent(strLoopGuid As String)
    Public Event ChangeEvent(objLoopTracker As CLoopTracker)

    Public Property Abort As JalriRel.CAbort
        Get
            Abort = mobjAbort
        End Get
        Set(Value As JalriRel.CAbort)
            mobjAbort = Value
        End Set
    End Property
	
	Public Overrides ReadOnly Property Count() As Integer
		Get
			Count = MyBase.Count
		End Get
	End Property
	
	
    Public Property Diagnostics() As EvlaRo.CDiag
		Get
			Diagnostics = mobjDiagnostics
		End Get
		Set(Value As EvlaRo.CDiag)
			Dim objLoopTracker As CLoopTracker
			
			mobjDiagnostics = Value
			' Only trackers present at assignment receive it, because AddLoopTracker does not set
			' Diagnostics on new trackers.
			For	Each objLoopTracker In Me
				objLoopTracker.Diagnostics = Value
			Next 
		End Set
	End Property
	
    ''' <summary>
    ''' Positions are 1-based, as the 1 To Count loops in this class use them; an out-of-range
    ''' position gives Nothing.
    ''' </summary>
    Default Public ReadOnly Property Item(intPositionIndex As Integer) As CLoopTracker
		Get
			If MyBase.ItemExists(intPositionIndex) Then
                Item = MyBase.ItemByIndex(intPositionIndex)
			Else
				Item = Nothing
			End If
		End Get
	End Property
	
    ''' <summary>
    ''' Returns the first tracker with this GUID and stack level, or Nothing.
    ''' </summary>
    Public ReadOnly Property ItemByGUIDStackLevel(strGUID As String, intStackLevel As Integer) As CLoopTracker
        Get
            On Error GoTo PROC_ERR

            For Each objLoopTracker As CLoopTracker In Me
                If objLoopTracker.GUID = UCase$(strGUID) And
                   objLoopTracker.StackLevel = intStackLevel Then
                    ItemByGUIDStackLevel = objLoopTracker
                    Exit For
                End If
            Next

            ' An error while scanning jumps to the end and yields Nothing, or a match already
            ' assigned.
            On Error Resume Next
PROC_ERR:
        End Get
    End Property

    Public Property LookupLists() As JalriRel.CLookupLists
 
		Get
			
			LookupLists = mobjLookupLists
			
		End Get
		
		Set(Value As JalriRel.CLookupLists)
			
			mobjLookupLists = Value
			
		End Set
		
	End Property
	
    Public ReadOnly Property LoopTracker(intPositionIndex As Integer) As CLoopTracker
		Get
			If MyBase.ItemExists(intPositionIndex) Then
                LoopTracker = MyBase.ItemByIndex(intPositionIndex)
			Else
                LoopTracker = Nothing
			End If
		End Get
	End Property
	
	Public ReadOnly Property LoopTracker(strKey As String) As CLoopTracker
		Get
			If MyBase.ItemExists(strKey) Then
                LoopTracker = MyBase.ItemByKey(strKey)
			Else
                LoopTracker = Nothing
			End If
		End Get
	End Property
	
    Public Property RunSettings() As JalriRel.CRunSettings
		Get
			RunSettings = mobjRunSettings
		End Get
        Set(Value As JalriRel.CRunSettings)
            mobjRunSettings = Value
        End Set
	End Property
    Public Property ScriptProject As CScriptProject
        Get
            ScriptProject = mobjScriptProject
        End Get
        Set(value As CScriptProject)
            mobjScriptProject = value
        End Set
    End Property
	
    Public Property Stack() As CStack
		Get
			Stack = mobjStack
		End Get
		Set(Value As CStack)
			mobjStack = Value
		End Set
	End Property
	
	''' <summary>
	''' Adds the tracker, announces it, then relays its change events as ChangeEvent. Any exception
	''' is swallowed, and if the base add fails, neither the event nor the handler follows.
	''' </summary>
	Public Overloads Sub Add(ByRef objLoopTracker As CLoopTracker)

        Try

            ' Without the Object cast this call would resolve to this same overload and recurse.
            Call Me.Add(CObj(objLoopTracker))

            RaiseEvent AddEvent(objLoopTracker)

            ' The handler is attached after AddEvent, so listeners to AddEvent see the tracker
            ' before its changes are relayed.
            AddHandler objLoopTracker.ChangeLoopTracker, AddressOf Me.ChangeLoopTrackerEvent

        Catch ex As Exception
        End Try

    End Sub
	
	''' <summary>
	''' Builds a tracker from a LoopStart action's LOOP* extended properties and returns it, or
	''' returns Nothing when the settings are rejected and creation is not forced. An
	''' intStackLevelOverride of -1 means the current stack count. blnCreateButDoNotAdd returns the
	''' tracker without adding it to the collection.
	''' </summary>
	Public Function AddLoopTracker(ByRef objAction As CAction, ByVal blnForceCreateLoopTracker As Boolean, Optional ByVal intStackLevelOverride As Integer = -1, Optional ByVal blnCreateButDoNotAdd As Boolean = False) As CLoopTracker
		Dim blnIsInfinite As Boolean
		Dim intStart, intTotalIterations As Integer
		Dim objLoopTracker As CLoopTracker = Nothing
		Dim objIL As JalriRel.CLookupList = Nothing
		Dim intStackLevel, intIncrement, intRowCount As Integer
		Dim intLoopType As GalvoTra.genmLoopType
		Dim intStartAtType As GalvoTra.genmLoopStartAt
		Dim intEndAtType As GalvoTra.genmLoopEndAt
		Dim strLoopGUID As String = String.Empty
		Dim strListName As String = String.Empty
		Dim strLoopStartValue As String = String.Empty
		Dim strLoopEndValue As String = String.Empty
		
		On Error GoTo PROC_ERR

        Dim strErrMsg As String
        Dim strErrNum As Integer
        Dim blnIsLoopTrackerCreatedAdded As Boolean

        If Not mobjDiagnostics Is Nothing Then
			If mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 1, GalvoTra.genmTraceLineColor.genmTraceLineColor_red)
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Inbound params -> (objAction.ActionType=" & objAction.ActionType.ToString & ")(blnForceCreateLoopTracker=" & blnForceCreateLoopTracker.ToString & ")(intStackLevelOverride=" & intStackLevelOverride.ToString & ")(blnCreateButDoNotAdd=" & blnCreateButDoNotAdd.ToString & ")", 1, , False, GalvoTra.genmTraceLineColor.genmTraceLineColor_red)
            End If
		End If

        AddLoopTracker = Nothing

        ' Creation is assumed valid here; each loop type below clears this flag on bad input.
        blnIsLoopTrackerCreatedAdded = True
		'Retrieve the relevant Action extended property values
        With objAction
            ' The GUID is stored upper-cased, and lookups in this class compare GUIDs with =.
            strLoopGUID = UCase$(CStr(.ExtProp.Value("LOOPGUID")))
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "strLoopGUID='" & strLoopGUID & "'", 1, , False, GalvoTra.genmTraceLineColor.genmTraceLineColor_red)
                End If
            End If
            strListName = CStr(.ExtProp.Value("LOOPLISTNAME"))
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "strListName='" & strListName & "'", 1, , False, GalvoTra.genmTraceLineColor.genmTraceLineColor_red)
                End If
            End If
            intLoopType = DirectCast(.ExtProp.Value("LOOPTYPE"), GalvoTra.genmLoopType)
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "venmLoopType=" & intLoopType.ToString, 1, , False, GalvoTra.genmTraceLineColor.genmTraceLineColor_red)
                End If
            End If

            intIncrement = CType(.ExtProp.Value("LOOPINCREMENT"), Integer)
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "intIncrement=" & intIncrement.ToString, 1, , False, GalvoTra.genmTraceLineColor.genmTraceLineColor_red)
                End If
            End If

            intEndAtType = DirectCast(.ExtProp.Value("LOOPENDTYPE"), GalvoTra.genmLoopEndAt)
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "venmEndAtType=" & intEndAtType.ToString, 1, , False, GalvoTra.genmTraceLineColor.genmTraceLineColor_red)
                End If
            End If

            strLoopEndValue = CStr(.ExtProp.Value("LOOPENDVALUE"))
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "strLoopEndValue='" & strLoopEndValue & "'", 1, , False, GalvoTra.genmTraceLineColor.genmTraceLineColor_red)
                End If
            End If

            intStartAtType = DirectCast(.ExtProp.Value("LOOPSTARTTYPE"), GalvoTra.genmLoopStartAt)
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "venmStartAtType=" & intStartAtType.ToString, 1, , False, GalvoTra.genmTraceLineColor.genmTraceLineColor_red)
                End If
            End If

            strLoopStartValue = CStr(.ExtProp.Value("LOOPSTARTVALUE"))
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "strLoopStartValue='" & strLoopStartValue & "'", 1, , False, GalvoTra.genmTraceLineColor.genmTraceLineColor_red)
                End If
            End If

            'Identify the stack level - stack pointer will not have been incremented when the action was added
            If intStackLevelOverride = -1 Then
                'Standard
                intStackLevel = mobjStack.StackItems.StackCount
            Else
                'Loop edit has changed the task name
                intStackLevel = intStackLevelOverride
            End If
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "intStackLevel=" & intStackLevel.ToString & vbNullString, 1, , False, GalvoTra.genmTraceLineColor.genmTraceLineColor_red)
                End If
            End If

            'GetLookupList object for List iterations
            'Process Loop settings and translate to Loop Tracker settings
            Select Case intLoopType
                ' Always loops are never rejected: one fixed iteration with step 0, and IsInfinite
                ' decides when it ends.
                Case GalvoTra.genmLoopType.genmLoopTypeAlways
                    intStart = 1
                    intTotalIterations = 1
                    intIncrement = 0
                    blnIsInfinite = True

                Case GalvoTra.genmLoopType.genmLoopTypeCounter
                    intStart = 1
                    strLoopEndValue = mobjRunSettings.Core.TranslateEntireString(strLoopEndValue)
                    ' For example, an end value of "5" gives Start 1 and TotalIterations 5, while
                    ' "0" or a non-numeric value is rejected. CInt rounds, so "2.5" gives 2.
                    If Not IsNumeric(strLoopEndValue) Then
                        blnIsLoopTrackerCreatedAdded = False
                    Else
                        intTotalIterations = CInt(strLoopEndValue)
                        If intTotalIterations < intStart Then
                            blnIsLoopTrackerCreatedAdded = False
                        End If
                    End If

                Case GalvoTra.genmLoopType.genmLoopTypeList, GalvoTra.genmLoopType.lptRecords
                    ' Needs LookupLists to be set. If it is missing, the error handler resumes at
                    ' the Nothing test, which rejects the loop. A records loop goes through the
                    ' open data file's records as a list loop goes through the list's rows.
                    If intLoopType = GalvoTra.genmLoopType.lptRecords Then
                        intRowCount = If(mobjScriptProject.Engine_Database.IsOpen, mobjScriptProject.Engine_Database.RecordCount, -1)
                    Else
                        objIL = mobjLookupLists.LookupList(strListName)
                        intRowCount = If(objIL Is Nothing, -1, objIL.RowCount)
                    End If
                    If intRowCount < 0 Then
                        'List (or open data file) not found
                        blnIsLoopTrackerCreatedAdded = False
                    Else
                        'List found
                        If intStartAtType = GalvoTra.genmLoopStartAt.genmLoopStartAtValue Then
                            '..start point is value
                            strLoopStartValue = mobjRunSettings.Core.TranslateEntireString(strLoopStartValue)
                            If Not IsNumeric(strLoopStartValue) Then
                                'Start value not numeric
                                blnIsLoopTrackerCreatedAdded = False
                                Exit Select
                            Else
                                intStart = CInt(strLoopStartValue)
                            End If
                        Else
                            '..start point is First
                            If intRowCount = 0 Then
                                'No records ; start in the loop and end at once
                                intStart = 0
                            Else
                                ' An empty list leaves intStart at 0, which the check below
                                ' rejects unless creation is forced.
                                intStart = 1
                            End If
                        End If
                        ' Also rejects a numeric start value of 0 or less.
                        If intStart < 1 Then
                            'No records
                            blnIsLoopTrackerCreatedAdded = False
                        ElseIf intEndAtType = GalvoTra.genmLoopEndAt.genmLoopEndAtValue Then
                            '...Last item selected as value
                            strLoopEndValue = mobjRunSettings.Core.TranslateEntireString(strLoopEndValue)
                            If Not IsNumeric(strLoopEndValue) Then
                                'End value not numeric
                                blnIsLoopTrackerCreatedAdded = False
                                Exit Select
                            Else
                                intTotalIterations = CInt(strLoopEndValue)
                            End If
                        Else
                            '...Last item selected as Last
                            intTotalIterations = intRowCount
                        End If
                    End If
            End Select

            'Build the LoopTracker
            If Not blnIsLoopTrackerCreatedAdded And blnForceCreateLoopTracker Then
                ' Forcing zeroes the start and total, while IsInfinite and Increment keep the
                ' values worked out above.
                strLoopStartValue = CType(0, String)
                intStart = 0
                intTotalIterations = 0
                blnIsLoopTrackerCreatedAdded = True
            End If
            If blnIsLoopTrackerCreatedAdded Then
                'Create and add tracker
                objLoopTracker = New CLoopTracker
                With objLoopTracker
                    .IsInfinite = blnIsInfinite
                    .LoopHitCount = 0
                    .Increment = intIncrement
                    ' A new tracker's Iteration begins at Start, with a hit count of 0.
                    .Iteration = intStart
                    .StackLevel = intStackLevel
                    .Start = intStart
                    .TotalIterations = intTotalIterations
                    .GUID = strLoopGUID
                End With

                ' A tracker that is not added raises no AddEvent and gets no change handler.
                If Not blnCreateButDoNotAdd Then
                    Call Me.Add(objLoopTracker)
                    ' Each pass of a records loop is on the record of its number.
                    If intLoopType = GalvoTra.genmLoopType.lptRecords Then
                        AddHandler objLoopTracker.ChangeLoopTracker, AddressOf Me.GoToLoopRecord
                        Call GoToLoopRecord(objLoopTracker)
                    End If
                End If
            End If

        End With

		' Nothing when the tracker was neither valid nor forced.
		AddLoopTracker = objLoopTracker
		
PROC_EXIT: 
        On Error Resume Next
		'Cleanup
		objLoopTracker = Nothing
		If mobjDiagnostics Is Nothing Then
			
		Else
			If mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 1, GalvoTra.genmTraceLineColor.genmTraceLineColor_red)
			End If
		End If
		Exit Function
' Every error is traced and then resumed at the next statement, so the method carries on with
' whatever values were set. For example, an end value of 3000000000 passes IsNumeric but CInt
' overflows. intTotalIterations then stays 0, and the check that follows rejects the loop.
PROC_ERR: 
        strErrNum = Err.Number
        strErrMsg = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, strErrNum, strErrMsg, 1, GalvoTra.genmTraceLineColor.genmTraceLineColor_red)
            End If
        End If
        Resume Next
End Function
	
    ''' <summary>
    ''' Only LoopStart actions are acted on; any other action type exits at once.
    ''' </summary>
    Public Sub AdjustLoopTrackerAfterLoopEdit(ByRef objAction As CAction)
		'objAction must be a Loop Action - no other action type is tolerated
		
		Dim strGUID As String = String.Empty
		Dim intIndex As Integer
		
		Dim objLoopTrackerAsTracked As CLoopTracker = Nothing
		Dim objLoopTrackerAsCreated As CLoopTracker = Nothing
		
		On Error GoTo PROC_ERR
        Dim strErrMsg As String
        Dim strErrNum As Integer

		Select Case objAction.ActionType
			Case GalvoTra.genmAction.genmActionLoopStart
			Case Else
				'Do nothing - straight exit
				GoTo PROC_EXIT
		End Select
		
		'Obtain the new LoopTracker settings from the edited Action
		objLoopTrackerAsCreated = New CLoopTracker
        ' Forced and not added, so this returns a template tracker even for invalid settings, and
        ' the collection is left untouched.
        objLoopTrackerAsCreated = AddLoopTracker(objAction, True, , True)
		
		'Adjust the fields in any and all already tracked LoopTrackers - blnInfinite,1ncrement, TotalIterations
        strGUID = CStr(objAction.ExtProp.Value("LOOPGUID"))

        ' Checks every stack level from 1 up, but only the first tracker matching the GUID at each
        ' level is updated.
        For intIndex = 1 To Me.Stack.StackItems.StackCount
            If ItemExistsByGUIDStackLevel(strGUID, intIndex) Then
                objLoopTrackerAsTracked = Me.ItemByGUIDStackLevel(strGUID, intIndex)
                If objLoopTrackerAsTracked Is Nothing Then
                    Exit For
                Else
                    With objLoopTrackerAsTracked
                        ' Only IsInfinite, Increment and TotalIterations are copied. Start,
                        ' LoopHitCount and Iteration are kept, apart from the clamp below. For
                        ' example, Iteration 7 with a new total of 5 becomes 5.
                        .IsInfinite = objLoopTrackerAsCreated.IsInfinite
                        .Increment = objLoopTrackerAsCreated.Increment
                        .TotalIterations = objLoopTrackerAsCreated.TotalIterations
                        'Tracking doesn't marry with what's conceivable...so consider '
                        'this is a forced reset in that scenario
                        If .Iteration > .TotalIterations Then .Iteration = .TotalIterations
                    End With
                End If
            Else
            End If
        Next
		
PROC_EXIT: 
        On Error Resume Next
		
		'Cleanup
		objLoopTrackerAsTracked = Nothing
		objLoopTrackerAsCreated = Nothing
		
		Exit Sub
PROC_ERR: 
        strErrNum = Err.Number
        strErrMsg = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error " & CStr(strErrNum) & ": '" & strErrMsg, , , , GalvoTra.genmTraceLineColor.genmTraceLineColor_black)
            End If
        End If
        Resume Next
    End Sub

    ''' <summary>Goes to the open data file's record of a records loop's pass.</summary>
    Private Sub GoToLoopRecord(objLoopTracker As CLoopTracker)
        mobjScriptProject.Engine_Database.MoveTo(objLoopTracker.Iteration, True, False)
    End Sub

    Public Sub ChangeLoopTrackerEvent(objLoopTracker As CLoopTracker)
        'This merely exposes the ChangeLoopTrackerEvent in objLoopTracker
        RaiseEvent ChangeEvent(objLoopTracker)
    End Sub

    ''' <summary>
    ''' Unhooks every tracker and raises one RemoveEvent per GUID before the items go. After the
    ''' base clear it raises a final RemoveEvent with an empty GUID.
    ''' </summary>
    Public Overrides Sub Clear()
		Dim objLoopTracker As CLoopTracker
        Dim strLoopGUID As String
		
		Try
			
			strLoopGUID = String.Empty
			
			For	Each objLoopTracker In Me
				'Drop the event link to the loop tracker object
                strLoopGUID = objLoopTracker.GUID
                RemoveHandler objLoopTracker.ChangeLoopTracker, AddressOf Me.ChangeLoopTrackerEvent

                RaiseEvent RemoveEvent(strLoopGUID)
			Next 
			' Reached only if every unhook and event above succeeded, because an exception skips
			' the rest and is swallowed.
			MyBase.Clear()

            RaiseEvent RemoveEvent(String.Empty)

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Each removal raises RemoveEvent twice: once inside Remove and once here.
    ''' </summary>
    Public Sub DeleteAllLoopTrackerForLoopGUID(strLoopGUIDToDelete As String)
		Dim objLoopTracker As CLoopTracker = Nothing
        Dim intIndex As Integer = 0
		
		On Error GoTo PROC_ERR
		
        Dim strErrMsg As String
        Dim strErrNum As Integer

        intIndex = Me.Count
		
		' Walks backwards so a removal does not shift positions not yet visited.
		For intIndex = intIndex To 1 Step - 1
			objLoopTracker = Me.Item(intIndex)
			If objLoopTracker.GUID = UCase$(strLoopGUIDToDelete) Then
				Me.Remove(objLoopTracker)
                RaiseEvent RemoveEvent(strLoopGUIDToDelete)
			End If
		Next 
		
PROC_EXIT: 
        On Error Resume Next
        objLoopTracker = Nothing
        Exit Sub
PROC_ERR:
        strErrNum = Err.Number
        strErrMsg = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error " & CStr(strErrNum) & ": '" & strErrMsg, , , , GalvoTra.genmTraceLineColor.genmTraceLineColor_black)
            End If
        End If
        Resume Next
    End Sub

    Public Sub DeleteAllLoopTrackers()
		
		On Error GoTo PROC_ERR
		 
        Dim strErrMsg As String
        Dim strErrNum As Integer

        Me.Clear()
		
PROC_EXIT: 
        On Error Resume Next
		
		Exit Sub
PROC_ERR: 
        strErrNum = Err.Number
        strErrMsg = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error " & CStr(strErrNum) & ": '" & strErrMsg, , , , GalvoTra.genmTraceLineColor.genmTraceLineColor_black)
            End If
        End If
        Resume Next
    End Sub

    ''' <summary>
    ''' Same as DeleteAllLoopTrackerForLoopGUID, but with a single RemoveEvent per removal, raised
    ''' by Remove.
    ''' </summary>
    Public Sub DeleteAllLoopTrackersForLoopGUID(strLoopGUID As String)
		Dim objLoopTracker As CLoopTracker = Nothing
		
		On Error GoTo PROC_ERR
		
		Dim intIndex As Integer
        Dim strErrMsg As String
        Dim strErrNum As Integer

        ' Backwards for the same reason: removal shifts later positions down.
        For intIndex = Me.Count To 1 Step - 1
            objLoopTracker = Me.LoopTracker(intIndex)
            If objLoopTracker.GUID = UCase$(strLoopGUID) Then
                Me.Remove(objLoopTracker)
            End If
        Next
		
PROC_EXIT: 
        On Error Resume Next
		objLoopTracker = Nothing
		Exit Sub
PROC_ERR: 
        strErrNum = Err.Number
        strErrMsg = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error " & CStr(strErrNum) & ": '" & strErrMsg, , , , GalvoTra.genmTraceLineColor.genmTraceLineColor_black)
            End If
        End If
        Resume Next
    End Sub

    Public Sub DeleteAllLoopTrackersForStackLevel(intStackLevel As Integer)
		Dim objLoopTracker As CLoopTracker = Nothing
		Dim intIndex As Integer
		
		On Error GoTo PROC_ERR
		
        Dim strErrMsg As String
        Dim strErrNum As Integer

        ' Backwards for the same reason; positions with no tracker are skipped.
        For intIndex = Me.Count To 1 Step -1
            objLoopTracker = Me.LoopTracker(intIndex)
            If objLoopTracker Is Nothing Then
            ElseIf objLoopTracker.StackLevel = intStackLevel Then
                Me.Remove(objLoopTracker)
            End If
        Next

PROC_EXIT: 
        On Error Resume Next
        objLoopTracker = Nothing
        Exit Sub
PROC_ERR:
        strErrNum = Err.Number
        strErrMsg = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error " & CStr(strErrNum) & ": '" & strErrMsg, , , , GalvoTra.genmTraceLineColor.genmTraceLineColor_black)
            End If
        End If
        Resume Next
    End Sub

    ''' <summary>
    ''' Brings this level's trackers in line with a jump, looking only at enabled LoopStart and
    ''' LoopStop actions between intJumpFrom and intJumpTo inclusive. Passing -1 for either end uses
    ''' the current ActionPointer at that level, so leaving both at -1 changes nothing.
    ''' </summary>
    Public Sub HandleLoopJump(Optional intJumpFrom As Integer = -1, Optional intJumpTo As Integer = -1, Optional intStackLevelOverride As Integer = -1)

        Dim intIndex1, intIndex2 As Integer
        Dim venmActionType As GalvoTra.genmAction
        Dim venmTestActionType As GalvoTra.genmAction
        Dim strLoopGUIDPrime As String = String.Empty
        Dim blnExecuteLoopAlwaysMet, blnStopLoopAlwaysMet As Boolean
        Dim objLoopTracker As CLoopTracker = Nothing
        Dim objAction As CAction = Nothing

        On Error GoTo PROC_ERR

        Dim intStackLevel As Integer
        Dim strErrMsg As String
        Dim strErrNum As Integer

        'Identify StackLevelAction
        'The stack point hasn't been incremented yet so if intStackLevelOverride the
        If intStackLevelOverride = -1 Then
            'Standard behaviour
            intStackLevel = mobjStack.StackItems.StackCount
        Else
            'Loop edit that changes the task name (infrequent)
            intStackLevel = intStackLevelOverride
        End If

        'Test to see whether intJumpFrom and intJumpTo have been overridden
        If intJumpFrom = -1 Then
            ' The current ActionPointer of the stack item at this level.
            intJumpFrom = mobjStack.StackItems.Item(intStackLevel).ActionPointer
        End If
        If intJumpTo = -1 Then
            intJumpTo = mobjStack.StackItems.Item(intStackLevel).ActionPointer
        End If

        ' A forward jump scans upward and a backward jump scans downward. Equal ends fall through
        ' to the Else branch with no change.
        If intJumpFrom < intJumpTo Then
            'This is a jump and start option
            '...try and start loops
            blnExecuteLoopAlwaysMet = False
            For intIndex1 = intJumpFrom To intJumpTo
                ' Action indexes are the same positions as ActionPointer.
                venmActionType = mobjScriptProject.CurrentTask.Action(intIndex1).ActionType
                If venmActionType = GalvoTra.genmAction.genmActionLoopStart Or
                        venmActionType = GalvoTra.genmAction.genmActionLoopStop Then
                    strLoopGUIDPrime = CStr(mobjScriptProject.CurrentTask.Action(intIndex1).ExtProp.Value("LOOPGUID"))
                    Select Case venmActionType
                        ' Forward jump over an enabled LoopStart that is not the target: a tracker
                        ' is created at this level if none exists. The exception is when the
                        ' loop's own LoopStop lies strictly inside the range, which means the
                        ' whole loop was skipped.
                        Case GalvoTra.genmAction.genmActionLoopStart
                            If Not mobjScriptProject.CurrentTask.Action(intIndex1).Disabled Then
                                'Jump should begin the loop at Action(intIndex1)
                                If intIndex1 = intJumpTo Then
                                    'Cannot start the loop and immediately terminate because of a jump to Action intJumpTo
                                Else
                                    'Attempt at start the jump at Action(intIndex1)
                                    blnExecuteLoopAlwaysMet = True
                                    '...at this point Action(intindex1) represents the LoopStart for LoopGUID described by strLoopGUID
                                    '...the only action permited between the start and stop points are LoopBreak ; to ensure Action(intIndex1) is the start of the intended loop will need to be checked (later) to see if it is not prematurely terminated by a LoopStop action for the loop
                                    For intIndex2 = intIndex1 + 1 To intJumpTo
                                        venmTestActionType = mobjScriptProject.CurrentTask.Action(intIndex2).ActionType
                                        If venmTestActionType = GalvoTra.genmAction.genmActionLoopStop Then
                                            '...testing whether this looptracker is prematurely terminated.
                                            If CStr(mobjScriptProject.CurrentTask.Action(intIndex2).ExtProp.Value("LOOPGUID")) = strLoopGUIDPrime Then
                                                '...yes this Looptracker assoc with strLoopGUIFPrime is prematurely terminated
                                                '...it depends entierly on the location of this LoopStope action ; if it is at the very end it may not matter, but if anywhere otherwise it does matter
                                                If intIndex2 = intJumpTo Then
                                                    'Ok it does happen that the end of the jump is also the end of the Loop so there is deliberate early termination of the loop
                                                    If Me.ItemExistsByGUIDStackLevel(strLoopGUIDPrime, intStackLevel) Then
                                                        'Don't change anything stops the jump into or out of the loop
                                                        blnExecuteLoopAlwaysMet = False
                                                        Exit For
                                                    End If
                                                    ' A matching LoopStop exactly at intJumpTo with no
                                                    ' tracker yet leaves the flag True, so the tracker
                                                    ' is still created below.
                                                    Exit For
                                                Else
                                                    'This is also stops the jump into or out of the loop
                                                    blnExecuteLoopAlwaysMet = False
                                                    Exit For
                                                End If
                                            End If
                                        End If
                                    Next
                                    If blnExecuteLoopAlwaysMet Then
                                        'If SLevel loop tracker exists for LoopGUIDPrime then change nothing
                                        If Not Me.ItemExistsByGUIDStackLevel(strLoopGUIDPrime, intStackLevel) Then
                                            'Should create and add a LoopTracker for Action(intIndex1) at Stack Level intStackLevel
                                            '...probably means this looptracker was first created beyond the scope of an abort and then the user jumped into the loop.
                                            objAction = mobjScriptProject.CurrentTask.Action(intIndex1)
                                            ' Forced creation with this level as override, so
                                            ' invalid loop settings still give a zeroed tracker
                                            ' rather than none.
                                            Me.AddLoopTracker(objAction, True, intStackLevel)
                                        End If
                                    End If
                                End If
                            End If

                        ' Forward jump over an enabled LoopStop that is not the target: this
                        ' level's tracker for that loop is removed. It is kept when the loop's
                        ' LoopStart lies between intJumpFrom + 1 and the stop, since that loop was
                        ' skipped whole.
                        Case GalvoTra.genmAction.genmActionLoopStop
                            If Not mobjScriptProject.CurrentTask.Action(intIndex1).Disabled Then
                                'Jump should end the loop at Action(intIndex1)
                                If intIndex1 = intJumpTo Then
                                    'Cannot end the loop and immediately re-start because of a jump to Action intJumpTo
                                Else
                                    'Attempt to consider a stop at Action(intIndex1)
                                    blnStopLoopAlwaysMet = True
                                    'Check whether looptracker exists at this point ; if it exists from a previously broken loop situation (maybe for the item at a lower StackLevel) keep it and allow it to be reasoned with later ; if not remove the looptracker for the LoopGUID at this stack level
                                    For intIndex2 = intIndex1 - 1 To intJumpFrom + 1 Step - 1
                                        'Danger is adjacent Loops splitting around the stopping point
                                        venmTestActionType = mobjScriptProject.CurrentTask.Action(intIndex2).ActionType
                                        If venmTestActionType = GalvoTra.genmAction.genmActionLoopStart Then
                                            '...testing whether start for same LoopGUID is within same loop area somewhere
                                            If CStr(mobjScriptProject.CurrentTask.Action(intIndex2).ExtProp.Value("LOOPGUID")) = strLoopGUIDPrime Then
                                                blnStopLoopAlwaysMet = False
                                                Exit For
                                            End If
                                        End If
                                    Next
                                    If blnStopLoopAlwaysMet Then
                                        'Remove the loop tracker for the LoopGUID at this stack level
                                        objLoopTracker = Me.ItemByGUIDStackLevel(strLoopGUIDPrime, intStackLevel)
                                        If Not objLoopTracker Is Nothing Then
                                            Me.Remove(objLoopTracker)
                                        End If
                                    End If
                                End If
                            End If
                    End Select
                End If
            Next
        ElseIf intJumpFrom > intJumpTo Then
            'This is a jump and delete
            '...try and start loops
            blnExecuteLoopAlwaysMet = False
            For intIndex1 = intJumpFrom To intJumpTo Step - 1
                venmActionType = mobjScriptProject.CurrentTask.Action(intIndex1).ActionType
                If venmActionType = GalvoTra.genmAction.genmActionLoopStop Or venmActionType = GalvoTra.genmAction.genmActionLoopStart Then
                    strLoopGUIDPrime = CStr(mobjScriptProject.CurrentTask.Action(intIndex1).ExtProp.Value("LOOPGUID"))
                    Select Case venmActionType
                        ' Backward jump over an enabled LoopStop that is not intJumpFrom re-enters
                        ' the loop. A tracker is created unless the loop's LoopStart lies between
                        ' the stop and intJumpTo, target included.
                        Case GalvoTra.genmAction.genmActionLoopStop
                            If Not mobjScriptProject.CurrentTask.Action(intIndex1).Disabled Then
                                'Jump should begin the loop at Action(intIndex1)
                                If intIndex1 = intJumpFrom Then
                                    'Cannot start the loop and immediately terminate because from and to are the same
                                Else
                                    'Attempt at start the jump at Action(intIndex1)
                                    blnExecuteLoopAlwaysMet = True
                                    '...at this point Action(intindex1) represents the LoopStart for LoopGUID described by strLoopGUID
                                    '...the only action permited between the start and stop points are LoopBreak ; to ensure Action(intIndex1) is the start of the intended loop will need to be checked (later) to see if it is not prematurely terminated by a LoopStop action for the loop
                                    For intIndex2 = intIndex1 - 1 To intJumpTo Step - 1
                                        venmTestActionType = mobjScriptProject.CurrentTask.Action(intIndex2).ActionType
                                        If venmTestActionType = GalvoTra.genmAction.genmActionLoopStart Then
                                            '...testing whether this looptracker is prematurely terminated.
                                            If CStr(mobjScriptProject.CurrentTask.Action(intIndex2).ExtProp.Value("LOOPGUID")) = strLoopGUIDPrime Then
                                                '...yes this Looptracker assoc with strLoopGUIFPrime is prematurely terminated
                                                blnExecuteLoopAlwaysMet = False
                                                Exit For
                                            End If
                                        End If
                                    Next
                                    If blnExecuteLoopAlwaysMet Then
                                        'If SLevel loop tracker exists for LoopGUIDPrime then change nothing
                                        If Not Me.ItemExistsByGUIDStackLevel(strLoopGUIDPrime, intStackLevel) Then
                                            'Should create and add a LoopTracker for this action and looptracker at Stack Level intStackLevel
                                            '...feeling is this LoopTracker was created within an Abort at a lower StackLevel and the StackLevel and looptrackers were retained.
                                            'Need to find the first origin LoopStart for strLoopGUIDPrime
                                            For intIndex2 = intIndex2 To 1 Step - 1
                                                ' This search starts where the scan above left
                                                ' intIndex2. That scan only reaches this point after
                                                ' running to its end, so intIndex2 holds intJumpTo -
                                                ' 1, for example 4 for a jump to 5.
                                                If mobjScriptProject.CurrentTask.Action(intIndex2).ActionType = GalvoTra.genmAction.genmActionLoopStart Then
                                                    If CStr(mobjScriptProject.CurrentTask.Action(intIndex2).ExtProp.Value("LOOPGUID")) = strLoopGUIDPrime Then
                                                        Exit For
                                                    End If
                                                End If
                                            Next
                                            objAction = mobjScriptProject.CurrentTask.Action(intIndex2)
                                            ' Forced creation at this level from the LoopStart
                                            ' found above, for the same reason as the forward
                                            ' case.
                                            Me.AddLoopTracker(objAction, True, intStackLevel)
                                        End If
                                    End If
                                End If
                            End If

                        ' Backward jump over an enabled LoopStart that is not the target removes
                        ' this level's tracker. It is kept only when the loop's LoopStop lies
                        ' strictly between the start and intJumpFrom. A stop exactly at
                        ' intJumpFrom, or no stop in range, still leads to removal.
                        Case GalvoTra.genmAction.genmActionLoopStart
                            If Not mobjScriptProject.CurrentTask.Action(intIndex1).Disabled Then
                                'Jump should end the loop at Action(intIndex1)
                                If intIndex1 = intJumpTo Then
                                    'Zip
                                Else
                                    'Attempt to consider a stop at Action(intIndex1)
                                    blnStopLoopAlwaysMet = True
                                    'Check whether looptracker exists at this point ; if it exists from a previously broken loop situation (maybe for the item at a lower StackLevel) keep it and allow it to be reasoned with later ; if not remove the looptracker for the LoopGUID at this stack level
                                    For intIndex2 = intIndex1 + 1 To intJumpFrom
                                        'Danger is adjacent Loops splitting around the stopping point
                                        venmTestActionType = mobjScriptProject.CurrentTask.Action(intIndex2).ActionType
                                        If venmTestActionType = GalvoTra.genmAction.genmActionLoopStop Then
                                            '...testing whether there is a different LoopStart in the loop
                                            If CStr(mobjScriptProject.CurrentTask.Action(intIndex2).ExtProp.Value("LOOPGUID")) = strLoopGUIDPrime Then
                                                If intIndex2 = intJumpFrom Then
                                                    Exit For
                                                Else
                                                    blnStopLoopAlwaysMet = False
                                                    Exit For
                                                End If
                                            End If
                                        End If
                                    Next
                                    If blnStopLoopAlwaysMet Then
                                        'Remove the loop tracker for the LoopGUID at this stack level
                                        objLoopTracker = Me.ItemByGUIDStackLevel(strLoopGUIDPrime, intStackLevel)
                                        If Not objLoopTracker Is Nothing Then
                                            Me.Remove(objLoopTracker)
                                        End If
                                    End If
                                End If
                            End If
                    End Select
                End If
            Next
        Else
            'This is a no loop action required at last test script line
        End If

PROC_EXIT:
        On Error Resume Next

        'Cleanup
        objAction = Nothing
        objLoopTracker = Nothing

        Exit Sub
PROC_ERR:
        strErrNum = Err.Number
        strErrMsg = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error " & CStr(strErrNum) & ": '" & strErrMsg, , , , GalvoTra.genmTraceLineColor.genmTraceLineColor_black)
            End If
        End If

        Resume Next
    End Sub

    ''' <summary>
    ''' False when no match is found, and also on any error during the lookup.
    ''' </summary>
    Public Function ItemExistsByGUIDStackLevel(strGUID As String, intStackLevel As Integer) As Boolean

        On Error GoTo PROC_ERR

        ItemExistsByGUIDStackLevel = False

        If Not Me.ItemByGUIDStackLevel(strGUID, intStackLevel) Is Nothing Then
            ItemExistsByGUIDStackLevel = True
        End If

PROC_ERR:
    End Function

    ''' <summary>
    ''' Matches on GUID and StackLevel, not on object identity, and removes only the first match.
    ''' Errors are swallowed, and when nothing matches no event is raised.
    ''' </summary>
    Public Sub Remove(ByRef objLoopTracker As CLoopTracker)

        Dim intIndex As Integer

        Try

            For Each objLoopTrackerItem As CLoopTracker In Me
                ' Positions here are 1-based, which is what RemoveAt is given.
                intIndex = intIndex + 1
                If objLoopTrackerItem.GUID = objLoopTracker.GUID And
                    objLoopTrackerItem.StackLevel = objLoopTracker.StackLevel Then
                    RemoveHandler objLoopTracker.ChangeLoopTracker, AddressOf Me.ChangeLoopTrackerEvent
                    RemoveAt(intIndex)
                    ' The GUID of the argument is reported, which equals the GUID of the item
                    ' removed.
                    RaiseEvent RemoveEvent(objLoopTracker.GUID)
                    ' Leaves the For Each right after RemoveAt so the enumerator never moves over
                    ' the changed collection.
                    Exit For
                End If
            Next

        Catch ex As Exception
        End Try

    End Sub

End Class
