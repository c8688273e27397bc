Option Strict Off
Option Explicit On

Imports GalvoTra

Partial Public Class CEngine_Database

#Region "Record Pointer Helpers"

	''' <summary>
	''' Counts the records of the open recordset without moving the current record. With
	''' blnFiltered the count is the filtered count; otherwise it is the table's count (and the
	''' filtered count too while no filter is set). No open recordset counts 0.
	''' </summary>
	Private Function GetRecordCount(Optional ByVal blnFiltered As Boolean = False) As Integer
		Dim intCount As Integer = 0
		Dim intPosition As Integer

		If Not (mobjRecordset Is Nothing Or Not mblnIsDatabaseOpen) AndAlso Not IsEmpty() Then
			intPosition = mobjRecordset.AbsolutePosition
			mobjRecordset.MoveLast()
			intCount = mobjRecordset.RecordCount
			mobjRecordset.MoveFirst()
			If intPosition > 0 Then mobjRecordset.Move(intPosition)
		End If

		If blnFiltered Then
			mintFilteredRecCount = intCount
		Else
			mintRecCount = intCount
			If mstrFilter = "" Then mintFilteredRecCount = intCount
		End If

		Return intCount
	End Function

	''' <summary>True when there is no recordset or it holds no record.</summary>
	Private Function IsEmpty() As Boolean
		If mobjRecordset Is Nothing Then Return True
		Return mobjRecordset.BOF And mobjRecordset.EOF
	End Function

	''' <summary>
	''' Makes record number intIndex (1-based, the RECORDNMBR order) the current record. Numbers
	''' below 1 go to the first record and numbers past the end to the last.
	''' </summary>
	Private Sub MoveTo(ByVal intIndex As Integer, Optional ByVal blnRaiseEvents As Boolean = False)
		If mobjRecordset Is Nothing Or Not mblnIsDatabaseOpen Then Exit Sub
		If IsEmpty() Then
			mblnBOF = True
			mblnEOF = True
			Exit Sub
		End If

		If blnRaiseEvents Then RaiseEvent RecPtrWillChange(CurRecPtr)

		mobjRecordset.MoveFirst()
		If intIndex > 1 Then
			mobjRecordset.Move(intIndex - 1)
			If mobjRecordset.EOF Then mobjRecordset.MoveLast()
		End If
		mblnBOF = False
		mblnEOF = False

		If blnRaiseEvents Then RaiseEvent RecPtrChangeCompleted(CurRecPtr)
	End Sub

	''' <summary>
	''' Makes the first record whose field reads as strValue the current one, by walking the
	''' records (for sources where FindFirst cannot search). Without a match the current record
	''' stays where it was and the result is False.
	''' </summary>
	Private Function FindFirstFieldVal(ByVal strFieldName As String, ByVal strValue As String, Optional ByVal blnRaiseEvents As Boolean = False) As Boolean
		If mobjRecordset Is Nothing Or Not mblnIsDatabaseOpen Then Return False
		If IsEmpty() Then Return False

		Dim intOriginalPtr As Integer = CurRecPtr

		If blnRaiseEvents Then RaiseEvent RecPtrWillChange(intOriginalPtr)

		mobjRecordset.MoveFirst()
		Do Until mobjRecordset.EOF
			If Not IsDBNull(mobjRecordset.Fields(strFieldName).Value) AndAlso Trim(CStr(mobjRecordset.Fields(strFieldName).Value)) = strValue Then
				mblnBOF = False
				mblnEOF = False
				If blnRaiseEvents Then RaiseEvent RecPtrChangeCompleted(CurRecPtr)
				Return True
			End If
			mobjRecordset.MoveNext()
		Loop

		MoveTo(intOriginalPtr, False)
		Return False
	End Function

	''' <summary>
	''' Shows an error to the user the way this class does: through FTError, which the host
	''' displays (title = the method, flags = OK with a warning icon). It is always traced;
	''' blnShowMsg False only traces it.
	''' </summary>
	Private Sub DisplayMsg(ByVal lngErrNumber As Integer, ByVal strErrDescription As String, ByVal objMethod As System.Reflection.MethodBase, Optional ByVal blnShowMsg As Boolean = True)
		If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
			mobjDiagnostics.AddTraceErr(objMethod, lngErrNumber, strErrDescription)
		End If
		If blnShowMsg Then RaiseEvent FTError("Error " & lngErrNumber & ": " & strErrDescription, objMethod.ToString, lngErrNumber, vbExclamation)
	End Sub

#End Region

End Class
