' Declares the delegate signatures behind CScriptProject's events, a routine that stores a named
' string variable as rows of a table in the script project's Access database through DAO, and two
' handlers that pass events from member objects on to this class's listeners. WriteVariableString
' opens the database with mobjAccessDatabaseHelper on every call, then finds the row by VAR_NAME
' and edits it, or adds it if none exists. It writes at most 255 characters per row. Any remainder
' is passed to a recursive call that writes a row named with a "-2", "-3" suffix, and so on.
' Errors in the routine go to its own handler, which either resumes, abandons the write, or raises
' FTError. The handlers share mobjDiagnostics for tracing.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

Partial Public Class CScriptProject
	
    '=== Event Declarations ==============================================
	
    '=== Delegate Declarations ===========================================
	Public Delegate Sub AfterAddTaskEventHandler(objTask As CTask)
	Public Delegate Sub AfterAddTaskGroupEventHandler(objTaskGroup As CTaskGroup)
	Public Delegate Sub AfterClearCurrentTaskEventHandler()
	Public Delegate Sub AfterClearCurrentTaskGroupEventHandler()
	Public Delegate Sub AfterClearErrorTaskEventHandler(strTaskName As String)
	Public Delegate Sub AfterClearStartupTaskEventHandler(strTaskName As String)
	Public Delegate Sub AfterClearSystemTaskGroupEventHandler()
	Public Delegate Sub AfterCloseProjectEventHandler()
	Public Delegate Sub AfterDeleteTaskEventHandler(strTaskName As String)
	Public Delegate Sub AfterOpenScriptProjectEventHandler(strScriptProjectName As String)
	Public Delegate Sub AfterRenameTaskEventHandler(strOrigTaskName As String, strNewTaskName As String)
	Public Delegate Sub AfterSetCurrentTaskEventHandler(objTask As CTask)
	Public Delegate Sub AfterSetCurrentTaskGroupEventHandler(objTaskGroup As CTaskGroup)
	''' <summary>
	''' Because the parameter is ByRef, a handler can assign a different task to it, and a raiser
	''' that passes a variable sees the new reference after RaiseEvent returns.
	''' </summary>
	Public Delegate Sub AfterSetErrorTaskEventHandler(ByRef objTask As CTask)
	Public Delegate Sub AfterSetErrorTaskOffEventHandler(ByRef objTask As CTask)
	Public Delegate Sub AfterSetStartupTaskEventHandler(objTask As CTask)
	Public Delegate Sub AfterSetSystemTaskGroupEventHandler(objTaskGroup As CTaskGroup)
	Public Delegate Sub BeforeAddTaskEventHandler(strTaskName As String, venmTaskType As GalvoTra.genmTaskType)
	Public Delegate Sub BeforeAddTaskGroupEventHandler(strTaskGroupName As String, bSystemGroup As Boolean)
	Public Delegate Sub BeforeClearCurrentTaskEventHandler(objTaskGroup As CTaskGroup, objTask As CTask)
	Public Delegate Sub BeforeClearCurrentTaskGroupEventHandler(objTaskGroup As CTaskGroup)
	Public Delegate Sub BeforeClearErrorTaskEventHandler(ByRef objTaskGroup As CTaskGroup, ByRef objTask As CTask)
	Public Delegate Sub BeforeClearStartupTaskEventHandler(objTaskGroup As CTaskGroup, objTask As CTask)
	Public Delegate Sub BeforeClearSystemTaskGroupEventHandler(objTaskGroup As CTaskGroup)
	Public Delegate Sub BeforeCloseProjectEventHandler(strProjectName As String)
	Public Delegate Sub BeforeDeleteTaskEventHandler(strTaskName As String)
	Public Delegate Sub BeforeOpenScriptProjectEventHandler(strScriptProjectName As String)
	Public Delegate Sub BeforeRenameTaskEventHandler(strOrigTaskName As String, strNewTaskName As String)
	Public Delegate Sub BreakpointChangedEventHandler(intActionPointer As Integer, blnBreakpointOn As Boolean)
	Public Delegate Sub ClearAllBreakpointsEventEventHandler()
	Public Delegate Sub ClearAllColorsEventEventHandler()
	Public Delegate Sub ClipboardAvailableEventHandler()
	Public Delegate Sub ClipboardUnavailableEventHandler()
	Public Delegate Sub ColorChangedEventHandler(intActionPointer As Integer, udtColor As GalvoTra.genmActionColors)
	Public Delegate Sub CurrentOrStartupTaskChangedEventHandler()
	Public Delegate Sub CurrentTaskChangedEventHandler()
	Public Delegate Sub DirtyChangedEventHandler(blnDirty As Boolean)
	Public Delegate Sub EditSequenceEventEventHandler(objMouseSeqActionToEdit As CAction, intMouseSeqLineToHighlight As Integer)
	Public Delegate Sub EnableAllActionsEventEventHandler()
	Public Delegate Sub FTErrorEventHandler(strMsg As String, strMsgTitle As String, intErrNum As Integer, intFlags As Integer)
	Public Delegate Sub HighlightDeploymentButtonEventHandler(strButtonGUID As String, strButtonText As String)
	Public Delegate Sub LockAllActionsEventEventHandler(blnLockOn As Boolean)
	Public Delegate Sub LockChangedEventHandler(intActionPointer As Integer, blnLockOn As Boolean)
	Public Delegate Sub LogHistoryEventHandler(venmHistoryEventID As GalvoTra.genmHistoryEventID, strDescriptionParam1 As String, strDescriptionParam2 As String, strDescriptionParam3 As String, strDetail1Param1 As String, strDetail1Param2 As String, strDetail1Param3 As String, strDetail2Param1 As String, strDetail2Param2 As String, strDetail2Param3 As String, blnVerifyFile As Boolean, strAlternatePath As String)
	Public Delegate Sub ReadProjectFailedEventHandler()
	Public Delegate Sub ReadProjectWillChangeEventHandler(strOldProjectName As String)
	Public Delegate Sub ReadyChangeEventHandler()
	Public Delegate Sub ReassignEmulatorConnectionEventEventHandler()
	Public Delegate Sub ReassignFtpConnectionEventEventHandler()
	Public Delegate Sub ReassignPdfConnectionEventEventHandler()
	Public Delegate Sub ReassignWorkbookConnectionEventEventHandler()
	Public Delegate Sub SetActionSelectionEventEventHandler(blnClearAllSelectedActions As Boolean, blnApplyRangeSelection As Boolean, intRangeSelection_StartActionIndex As Integer, intRangeSelection_EndActionIndex As Integer, intMoveToActionPtr As Integer, blnDeselectPrevCurrentAction As Boolean, venmActionSelection As GalvoTra.genmActionSelection, blnMultiSelectIfActionComponents As Boolean, blnMultiSelectLoopActionComponents As Boolean)
	Public Delegate Sub SkipChangedEventHandler(intActionPointer As Integer, blnActionDisabled As Boolean)
	Public Delegate Sub StartTaskEditorRedrawEventEventHandler()
	''' <summary>
	''' Because the Boolean is ByRef, each handler can set it, and the raiser can read the result
	''' after the event returns.
	''' </summary>
	Public Delegate Sub StopTaskEditorRedrawEventEventHandler(ByRef blnStoppedTaskEditorRedraw As Boolean)
	
    '=== Variable Declaration ============================================
	
    '=== Methods =========================================================	
	Private Function WriteVariableString(ByVal strTableName As String, ByVal strVariableValue As String, ByVal strVariableName As String, ByVal strVariableDescritpion As String, ByVal strVariableNote As String, Optional ByVal intIndex As Integer = 1) As Boolean
		
        ' Errors below jump to ErrHandler. The function returns False unless execution reaches the
        ' assignment of True near the end, which can still happen after an error that the handler
        ' resumes past.
        On Error GoTo ErrHandler

        Dim objScriptProjectDB As DAO.Database = Nothing
        Dim lngLen As Integer
		Dim strNewVarName As String
        Dim strADODBRecordSource As String
        Dim objRecordSet As DAO.Recordset = Nothing
		Dim blnExceedRestrictedLength As Boolean
		
        blnExceedRestrictedLength = False
		
        ' False is the default result for every early exit through CleanUp.
        WriteVariableString = False
        ' The database is opened anew on each call, including each recursive call for a later
        ' chunk. It is closed either in CleanUp or just before recursing.
        objScriptProjectDB = mobjAccessDatabaseHelper.OpenAccessDatabase(mstrFullScriptProjectPath, False, False, "", True)
		If objScriptProjectDB Is Nothing Then
			If mobjDiagnostics IsNot Nothing Then
				If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objScriptProjectDB Is Nothing -> Exit Function")
			End If
			
			' A database that could not be opened leaves the result False and writes nothing.
			GoTo CleanUp
		End If
		
		strNewVarName = strVariableName
		' The first chunk keeps the plain name, and later chunks get a suffix. For example, a
		' 600-character value under "Path" becomes "Path" (255 characters), "Path-2" (255) and
		' "Path-3" (90).
		If intIndex > 1 Then strNewVarName = strNewVarName & "-" & CStr(intIndex)
		
		' Single quotes in the name are doubled so they do not end the SQL literal. The table name
		' is inserted unquoted, so callers must pass a real table name.
		strADODBRecordSource = "SELECT * FROM " & strTableName & " WHERE VAR_NAME = '" & Replace(strNewVarName, "'", "''") & "'"
		' A dynaset is opened because the rows must be editable or appendable through Edit and
		' AddNew.
		objRecordSet = objScriptProjectDB.OpenRecordset(strADODBRecordSource, DAO.RecordsetTypeEnum.dbOpenDynaset)
		If objRecordSet Is Nothing Then
			If mobjDiagnostics IsNot Nothing Then
				If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objRecordSet Is Nothing -> Exit Function")
			End If
			
			GoTo CleanUp
		End If
		
		With objRecordSet
			
			' An existing row of the same name is overwritten, so writing a variable again
			' replaces it instead of adding a duplicate. If several rows match, the current record
			' after opening is the one edited.
			If Not (mobjAccessDatabaseHelper.IsEmptyRecordset(objRecordSet)) Then
				.Edit()
			Else
				.AddNew()
				
            End If
			
			.Fields("VAR_NAME").Value = strNewVarName
			.Fields("VAR_DESC").Value = strVariableDescritpion
			.Fields("VAR_NOTE").Value = strVariableNote
			
			' Len gives 0 for both an empty string and Nothing, so both take the Null branch.
			lngLen = Len(strVariableValue)
            ' An empty value sets VALUE to Null.
            If lngLen > 0 Then
                ' Each row holds at most 255 characters. For example, with 300 characters, the
                ' first 255 are stored here, the flag is set, and the remaining 45 go to the next
                ' suffixed row.
                If lngLen <= 255 Then
                    blnExceedRestrictedLength = False
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The variable " & strNewVarName & " has [" & lngLen & "] characters, blnExceedRestrictedLength is (" & blnExceedRestrictedLength & ").")
                    End If

                    .Fields("VALUE").Value = strVariableValue
                Else
                    blnExceedRestrictedLength = True
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The variable " & strNewVarName & " has [" & lngLen & "] characters, blnExceedRestrictedLength is (" & blnExceedRestrictedLength & ").")
                    End If

                    .Fields("VALUE").Value = Left$(strVariableValue, 255)
                End If
            Else
                .Fields("VALUE").Value = System.DBNull.Value
            End If
			
            ' Every write clears VAR_LOCK, whether the row was edited or newly added.
            .Fields("VAR_LOCK").Value = False
			
            ' This commits the Edit or AddNew. The record is not saved until this call.
            .Update(1)
			.Close()
		End With
		
		' The recordset and database are released before recursing, so the nested call opens its
		' own connection while this one is no longer held.
		If blnExceedRestrictedLength = True Then
            If objRecordSet IsNot Nothing Then
                objRecordSet.Close()
                'UPGRADE_NOTE: Object objRecordSet may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
                objRecordSet = Nothing
            End If
            If objScriptProjectDB IsNot Nothing Then
                objScriptProjectDB.Close()
                'UPGRADE_NOTE: Object objScriptProjectDB may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
                objScriptProjectDB = Nothing
            End If

            ' Mid from position 256 yields everything after the chunk just stored. The recursion
            ' repeats until a piece fits in 255 characters. The nested call's result is not
            ' checked, so True from this call reflects only its own row.
            WriteVariableString(strTableName, Mid(strVariableValue, 256), strVariableName, strVariableDescritpion, strVariableNote, intIndex + 1)
		End If
		' Falls through into CleanUp, so success also releases the objects.
		WriteVariableString = True
		
CleanUp: 
        ' Errors during cleanup are ignored so that closing an object that is already closed
        ' cannot re-enter ErrHandler. Objects set to Nothing earlier are skipped.
        On Error Resume Next

        If objRecordSet IsNot Nothing Then
            objRecordSet.Close()
            'UPGRADE_NOTE: Object objRecordSet may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            objRecordSet = Nothing
        End If
        If objScriptProjectDB IsNot Nothing Then
            objScriptProjectDB.Close()
            'UPGRADE_NOTE: Object objScriptProjectDB may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            objScriptProjectDB = Nothing
        End If
		
		Exit Function
		
ErrHandler: 
        Dim intErrNum As Integer
        Dim strErrDescription As String
        intErrNum = Err.Number
        strErrDescription = Err.Description

        ' The first three codes resume at the statement after the failing one and keep the write
        ' going. The next three abandon the write and return False without raising FTError.
        Select Case intErrNum
            Case 3021
                Resume Next
            Case 3420
                Resume Next
			Case 94
				'Err Object is corrupt or invalid, just resume and we will ignore this error that partially fixes the problem where getLongText(strAppName) returns Error.
				Resume Next
            Case 3044
                'Database is read only
                GoTo CleanUp
            Case 3024
                GoTo CleanUp
            Case 3078
                GoTo CleanUp 'Attempted to open table that doesn't exist
            Case Else
        End Select

        ' All other errors are traced when tracing is on, before being reported.
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrNum, strErrDescription)
        End If

        ' The error is reported to listeners with the method name as the title. The routine then
        ' goes to CleanUp and returns False.
        RaiseEvent FTError(Err.Description, System.Reflection.MethodBase.GetCurrentMethod.ToString, intErrNum, 48)
		
        GoTo CleanUp
		
    End Function
    ''' <summary>
    ''' Incoming values are forwarded unchanged to this class's DirtyChanged listeners.
    ''' </summary>
    Private Sub mobjDirty_DirtyChanged(ByVal blnDirty As Boolean) Handles mobjDirty.DirtyChanged
        '==========================================================================================
        'Name:           mobjDirty_DirtyChanged
        'Inputs:         blnDirty - Indicates if the Dirty object is set (true) or cleared (false).
        'Outputs:        n/a
        'Calls:          n/a
        'Called By:      The Dirty Object (mobjDirty)
        'Description:    This event is fired when the Dirty Object is changed (either true or
        '                false).  This object (CScriptProject) re-fires this event so that the
        '                toolbar can enable/disable the Save button as necessary.
        '==========================================================================================
        On Error GoTo ErrorHandler

        RaiseEvent DirtyChanged(blnDirty)

        Exit Sub

' A failure in a listener is traced and then resumed past, landing on Exit Sub, so it never
' propagates back to the Dirty object.
ErrorHandler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'")
        End If

        Resume Next
    End Sub

    ''' <summary>
    ''' The integration package's button GUID and text are passed through unchanged to this class's
    ''' HighlightDeploymentButton listeners.
    ''' </summary>
    Private Sub mobjIntegrationPkg_HighlightDeploymentButton(ByVal strButtonGUID As String, ByVal strButtonText As String) Handles mobjIntegrationPkg.HighlightDeploymentButton
        On Error GoTo ErrorHandler

        RaiseEvent HighlightDeploymentButton(strButtonGUID, strButtonText)

        Exit Sub
' This follows the same pattern as the dirty handler: the error is traced when tracing is on, then
' Resume Next skips to Exit Sub, so the integration package never sees a listener's error.
ErrorHandler:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'")
        End If

        Resume Next
    End Sub

End Class
