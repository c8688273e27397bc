' Tracks running Excel instances and their workbooks as a keyed collection of CExcelApp objects.
' Each instance is keyed by the decimal text of its main window handle, and each CExcelApp holds
' its own ExcelWorkbooks collection keyed the same way by workbook window handle. AddExcelWorkbook
' is the main entry point: it turns a workbook window handle into live Excel objects through the
' Win32 helper, asks event handlers to bring Excel out of edit mode, registers the owning instance
' through AddExcelApp and then adds the workbook to that instance. Lookups, flagging and removal
' walk every instance and its workbooks by handle. The Diagnostics and ExcelConnections setters
' push their value to every instance already held, and AddExcelApp hands the current values to
' each new instance, so both objects are shared across the whole tree.
Option Explicit On
Imports System.Reflection

Imports EvlaRo
Imports GalvoTra.genmTraceLineColor
Imports GalvoTra.genmDLLHandlerIndentation
Imports GalvoTra.genmAppTitleCaption
Imports GalvoTra.ModWinUserAPI
Imports FTWin32
Imports FTCollection

''' <summary>
''' Exposed to COM; storage, keying and enumeration come from CGeneric_Collection, and this class
''' adds lookups, registration and removal by Excel window handle on top.
''' </summary>
<ComClass()> _
Public Class CExcelApps
	'
	Inherits CGeneric_Collection
	'
	Private mobjDiagnostics As CDiag
	''' <summary>
	''' Shared with every CExcelApp added here; the ExcelConnections property sets it and also
	''' updates instances already in the collection.
	''' </summary>
	Private mobjExcelConnections As CExcelConnections
	''' <summary>
	''' Used by AddExcelWorkbook to get an Excel.Window from a raw workbook handle; the Diagnostics
	''' setter also hands it the trace object.
	''' </summary>
	Private mobjFTWin32 As CWin32Helper
	'
	Public Overrides ReadOnly Property Count() As Integer
		Get
			Return MyBase.Count
		End Get
	End Property
	'
	Default Public ReadOnly Property ExcelApp(ByVal intPositionIndex As Integer) As CExcelApp
		Get
			' These accessors return Nothing rather than throwing when the position or key is
			' absent, so callers must test the result before using it.
			If ItemExists(intPositionIndex) Then
				Return ItemByIndex(intPositionIndex)
			Else
				Return Nothing
			End If
		End Get
	End Property
	''' <summary>
	''' The key must be the decimal text of a main window handle, as written by AddExcelApp; for
	''' handle &amp;H1A2B the key is "6699", not the hex text shown in traces.
	''' </summary>
	Default Public ReadOnly Property ExcelApp(ByVal strKey As String) As CExcelApp
		Get
			If ItemExists(strKey) Then
				Return ItemByKey(strKey)
			Else
				Return Nothing
			End If
		End Get
	End Property
	''' <summary>
	''' Same lookup as the integer default property, offered under a non-default name; ItemByStrKey
	''' below does the same for the string key.
	''' </summary>
	Public ReadOnly Property Item(ByVal intPositionIndex As Integer) As CExcelApp
		Get
			If ItemExists(intPositionIndex) Then
				Return ItemByIndex(intPositionIndex)
			Else
				Return Nothing
			End If
		End Get
	End Property
	Public ReadOnly Property ItemByStrKey(ByVal strKey As String) As CExcelApp
		Get
			If ItemExists(strKey) Then
				Return ItemByKey(strKey)
			Else
				Return Nothing
			End If
		End Get
	End Property
	'
	Public Sub New()
		MyBase.New()
		Try
			' The base collection is built first; if the helper cannot be created, the exception
			' is swallowed and the field stays Nothing.
			mobjFTWin32 = New CWin32Helper()
		Catch pobjException As Exception
			'Do nuffin... This is simply to satisfy some Reg free COM requirements that
			'require all COM DLLs to be re-registered!
		End Try
	End Sub
	'
	Public Function AddExcelApp(ByVal objLiveExcelApp As Excel.Application, _
															ByVal hwndExcelApp As Integer) As Boolean
		' PURPOSE: This Function adds a CExcelApp object to the collection
		'
		' ACCEPTS: objLiveExcelApp - Excel.Application object
		'          hwndExcelApp - Containing Excel Window Handle
		'
		'***************************************************************************************************
		On Error GoTo ERROR_HANDLER
		Dim blnReturn As Boolean = False
		Dim objExcelApp As CExcelApp
		Dim lngErrNum As Integer
		Dim strErrDescript As String
		'
		With mobjDiagnostics
			' Every trace call is guarded both for a missing Diagnostics object and for tracing
			' being off; the With block only shortens the calls and does not need the object to
			' exist.
			If mobjDiagnostics IsNot Nothing Then
				If mobjDiagnostics.IsTraceOn Then
					.AddTraceEnter(MethodBase.GetCurrentMethod, 0, stmBASE_COLOR)
					.AddTraceItem(MethodBase.GetCurrentMethod, "hwndExcelApp = " & Hex(hwndExcelApp))
				End If
			End If
			'
			If Not ItemExistsByKey(CStr(hwndExcelApp)) Then
				' Reached only when no instance is keyed by this handle yet, so repeated calls for
				' the same window keep the first CExcelApp. The new instance gets the shared
				' Diagnostics and ExcelConnections before it is stored.
				objExcelApp = New CExcelApp
				With objExcelApp
					.Diagnostics = mobjDiagnostics
					.Hwnd = hwndExcelApp
					.ExcelConnections = mobjExcelConnections
				End With
				' The key is CStr of the handle, the same text that RemoveExcelApp,
				' RemoveStaleExcelApp and the string indexer use for lookups later.
				MyBase.Add(objExcelApp, CStr(hwndExcelApp))
				If mobjDiagnostics IsNot Nothing Then
					If mobjDiagnostics.IsTraceOn Then
						.AddTraceDivider("-", 0, 100, stmBASE_COLOR)
						.AddTraceItem(MethodBase.GetCurrentMethod, "Add objExcelApp to collection -> 'MyBase.Add(objExcelApp, CStr(hwndExcelApp = " & Hex(hwndExcelApp) & ")'.")
						.AddTraceDivider("-", 0, 100, stmBASE_COLOR)
					End If
				End If
				blnReturn = True
			Else
				If mobjDiagnostics IsNot Nothing Then
					If mobjDiagnostics.IsTraceOn Then
						.AddTraceItem(MethodBase.GetCurrentMethod, "CExcelApp obj already EXISTS in the collection.")
					End If
				End If
				' A duplicate still returns True, so callers treat the instance as present either
				' way and go on to fetch it by key.
				blnReturn = True
			End If
			'
			'***************************************************************************************************
			On Error Resume Next
			objExcelApp = Nothing
			'***************************************************************************************************
			'
			If mobjDiagnostics IsNot Nothing Then
				If mobjDiagnostics.IsTraceOn Then
					.AddTraceExit(MethodBase.GetCurrentMethod, 0, stmBASE_COLOR)
				End If
			End If
		End With
		' The normal path returns here, so the handler below is reached only through On Error.
		Return blnReturn
ERROR_HANDLER:
		lngErrNum = Err.Number
		strErrDescript = Err.Description
		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn Then
				Call mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngErrNum, strErrDescript, 0, stmERR_COLOR)
			End If
		End If
		' After logging, execution continues at the statement after the one that failed. The
		' function can therefore still finish and return whatever blnReturn holds, which is False
		' if the failure came before the add.
		Resume Next
	End Function
	'
	Public Function AddExcelWorkbook(ByVal hwndWorkbook As Integer, _
                                   ByVal hwndMainExcelWindow As Integer) As Boolean
		' PURPOSE: This Function adds a CExcelWorbook object to the collection
		'
		'***************************************************************************************************
		Dim blnReturn As Boolean
		' Each object reference starts as Nothing so that the Nothing checks below and the cleanup
		' after ERROR_HANDLER_EXIT work on any path.
		Dim objLiveExcelWindow As Excel.Window = Nothing
		Dim strCaption As String = String.Empty
		Dim objLocalExcelApp As Excel.Application = Nothing
		Dim objLiveExcelWorkbook As Excel.Workbook = Nothing
		Dim objLocalExcelWorkbook As Excel.Workbook = Nothing
		Dim objExcelApp As CExcelApp = Nothing
		Dim strSafeName As String = String.Empty
		On Error GoTo ERROR_HANDLER
		Dim lngErrNum As Integer
		Dim strErrDescript As String
		Dim blnExcelIsReady As Boolean
		'
		With mobjDiagnostics
			If mobjDiagnostics IsNot Nothing Then
				If mobjDiagnostics.IsTraceOn Then
					.AddTraceEnter(MethodBase.GetCurrentMethod, 0, stmBASE_COLOR)
					.AddTraceItem(MethodBase.GetCurrentMethod, "hwndWorkbook = " & Hex(hwndWorkbook) & " -> hwndMainExcelWindow = " & Hex(hwndMainExcelWindow))
				End If
			End If
			'
			blnReturn = False
			'
			If Not WorkbookExistsFromHwnd(hwndWorkbook) Then
				If mobjDiagnostics IsNot Nothing Then
					If mobjDiagnostics.IsTraceOn Then
						.AddTraceItem(MethodBase.GetCurrentMethod, "The Excel Workbook (hwndWorkbook = " & Hex(hwndWorkbook) & ") does NOT yet exist in our collection. Will now attempt to add it to the collection.")
					End If
				End If
				' The workbook handle is resolved by the Win32 helper to a live Excel.Window. If
				' that fails, the method jumps to TERMINATE and so returns True, unlike the later
				' failures, which jump to ERROR_HANDLER_EXIT and return False.
				objLiveExcelWindow = mobjFTWin32.GetExcelWindowFromHandle(New IntPtr(hwndWorkbook))
				If objLiveExcelWindow Is Nothing Then
					If mobjDiagnostics IsNot Nothing Then
						If mobjDiagnostics.IsTraceOn Then
							.AddTraceItem(MethodBase.GetCurrentMethod, "FAILED to obtain a reference to the Excel Window -> objLiveExcelWindow is NOTHING.")
						End If
					End If
					GoTo TERMINATE
				Else
					If mobjDiagnostics IsNot Nothing Then
						If mobjDiagnostics.IsTraceOn Then
							.AddTraceItem(MethodBase.GetCurrentMethod, "SUCCESSFULLY obtained a reference to the Excel Window -> objLiveExcelWindow is NOT Nothing.")
						End If
					End If
				End If
				objLocalExcelApp = objLiveExcelWindow.Application 'Ensures a Casted reference!

				If objLocalExcelApp Is Nothing Then
					If mobjDiagnostics IsNot Nothing Then
						If mobjDiagnostics.IsTraceOn Then
							.AddTraceItem(MethodBase.GetCurrentMethod, "FAILED to obtain a CASTED reference to the Excel Application -> objLocalExcelApp is NOTHING.")
						End If
					End If
					GoTo ERROR_HANDLER_EXIT
				Else
					If mobjDiagnostics IsNot Nothing Then
						If mobjDiagnostics.IsTraceOn Then
							.AddTraceItem(MethodBase.GetCurrentMethod, "SUCCESSFULLY obtained a CASTED reference to the Excel Application -> objLocalExcelApp is NOT Nothing.")
						End If
					End If
				End If
				'
				' Now we must check to see if the target workbook is in "EDIT Mode", such as a Formula
				' Bar Edit.  If Excel.Application.ActiveWorkbook is not accessible, we know we are in
				' EDIT Mode and we should not invoke any other calls until we've forced Excel out of
				' EDIT Mode.
				' ----------------------------------------------------------------------------------------
				'
				blnExcelIsReady = False
				' Handlers receive the active workbook and the handle, and must set
				' blnExcelIsReady through its ByRef parameter. With no handler attached, the flag
				' stays False and the method stops and returns False.
				RaiseEvent ForceExcelReadyStateEvent(objLocalExcelApp.ActiveWorkbook, hwndWorkbook, blnExcelIsReady)
				If blnExcelIsReady Then
					If mobjDiagnostics IsNot Nothing Then
						If mobjDiagnostics.IsTraceOn Then
							.AddTraceItem(MethodBase.GetCurrentMethod, "Call to ForceExcelReadyStateEvent() returned TRUE -> Excel is in READY State -> Continue")
						End If
					End If
				Else
					If mobjDiagnostics IsNot Nothing Then
						If mobjDiagnostics.IsTraceOn Then
							.AddTraceItem(MethodBase.GetCurrentMethod, "Call to ForceExcelReadyStateEvent() returned FALSE -> Excel could NOT be released from EDIT Mode! -> Return False")
						End If
					End If
					GoTo ERROR_HANDLER_EXIT
				End If
				'
				' NOW CONTINUE
				' ----------------------------------------------------------------------------------------
				'
				AddExcelApp(objLocalExcelApp, hwndMainExcelWindow)
				' Fetches the instance again by the same string key AddExcelApp used, so the
				' workbook is attached to the CExcelApp for hwndMainExcelWindow whether that
				' instance was just created or was already held.
				objExcelApp = Me.ExcelApp(CStr(hwndMainExcelWindow))
				' GET THE CASPTION FROM THE LIVE WINDOW (WE WILL USE THIS TO SEARCH FOR THE MATCHING WORKBOOK OBJ)
				strCaption = objLiveExcelWindow.Caption
				'THIS COULD BE VERY DANGEROUS IF IT TENDS TO TAKE A LONG TIME!
				For Each objLocalExcelWorkbook In objLocalExcelApp.Workbooks
					' Matches on the workbook Name equalling the window caption. The loop does not
					' stop at the first hit, so if several workbooks match, the last one
					' enumerated is used; a caption that differs from every name leaves no match
					' and the method returns False.
					With objLocalExcelWorkbook
						If .Name = strCaption Then
							objLiveExcelWorkbook = objLocalExcelWorkbook
						End If
					End With
				Next
				If objLiveExcelWorkbook Is Nothing Then
					If mobjDiagnostics IsNot Nothing Then
						If mobjDiagnostics.IsTraceOn Then
							.AddTraceItem(MethodBase.GetCurrentMethod, "FAILED to obtain a CASTED reference to the Excel Workbook -> objLocalExcelWorkbook is NOTHING.")
						End If
					End If
					GoTo ERROR_HANDLER_EXIT
				Else
					If mobjDiagnostics IsNot Nothing Then
						If mobjDiagnostics.IsTraceOn Then
							.AddTraceItem(MethodBase.GetCurrentMethod, "SUCCESSFULLY obtained a CASTED reference to the Excel Workbook -> objLocalExcelWorkbook is NOT Nothing.")
						End If
					End If
				End If
				'
				objExcelApp.ExcelWorkbooks.AddWorkbook(objLiveExcelWorkbook, hwndWorkbook)
			Else
				If mobjDiagnostics IsNot Nothing Then
					If mobjDiagnostics.IsTraceOn Then
						.AddTraceItem(MethodBase.GetCurrentMethod, "CExcelWorkbook objext already EXISTS in the collection.")
					End If
				End If
			End If
' Reached by falling through after a successful add, when the workbook was already held, or when
' the window could not be resolved; all three cases return True.
TERMINATE:
			blnReturn = True
' Failures that jump straight here skip TERMINATE and leave blnReturn False.
ERROR_HANDLER_EXIT:
			'***************************************************************************************************
			On Error Resume Next
			objLiveExcelWindow = Nothing
			'***************************************************************************************************
			'
			If mobjDiagnostics IsNot Nothing Then
				If mobjDiagnostics.IsTraceOn Then
					.AddTraceExit(MethodBase.GetCurrentMethod, 0, stmBASE_COLOR)
				End If
			End If
		End With
		Return blnReturn
ERROR_HANDLER:
		lngErrNum = Err.Number
		strErrDescript = Err.Description
		' This one error number resumes at the next statement without being traced; every other
		' error is traced and then also resumed at the next statement.
		If lngErrNum = -2147418111 Then 'Application calls into OLE in response to a window message
			Resume Next
		End If
		'
		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn Then
				Call mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngErrNum, strErrDescript, 0, stmERR_COLOR)
			End If
		End If
		Resume Next
	End Function
	'
	Public Overrides Sub Clear()
		Try
			' Any exception from the base clear is swallowed silently, unlike ClearExcelApps,
			' which traces it.
			MyBase.Clear()
		Catch pobjException As Exception
		End Try
	End Sub
	'
	Public Sub ClearExcelApps()
		' PURPOSE: This Function clears the collection of objects
		'
		'***************************************************************************************************
		On Error GoTo ERROR_HANDLER
		Dim lngErrNum As Integer
		Dim strErrDescript As String
		'
		MyBase.Clear()
		'
		Exit Sub
' Resuming after a failed clear lands on Exit Sub, so errors are traced and the method returns
' normally.
ERROR_HANDLER:
		lngErrNum = Err.Number
		strErrDescript = Err.Description
		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn Then
				Call mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngErrNum, strErrDescript, 0, stmERR_COLOR)
			End If
		End If
		Resume Next
	End Sub
	'
	Public Sub FlagLastTargetedWorkbook(ByVal hwndExcelWorkbook As Integer)
		' PURPOSE: This Function sets the LastTargeted property of the Passed handle
		'          Workbook to TRUE and ALL other Workbooks in ALL other Excel
		'          Instances to FALSE
		'
		' ACCEPTS: hwndExcelWorkbook - Window handle of the RTP command
		'          was executed on
		'
		On Error GoTo ERROR_HANDLER
		Dim lngErrNum As Integer
		Dim strErrDescript As String
		Dim objExcelWorkbook As CExcelWorkbook
		Dim objExcelApp As CExcelApp
		'
		For Each objExcelApp In Me
			For Each objExcelWorkbook In objExcelApp.ExcelWorkbooks
				With objExcelWorkbook
					If .WorkbookHwnd = hwndExcelWorkbook Then
						.LastTargeted = True
					Else
						.LastTargeted = False
					End If
				End With
			Next
		Next
		'
ERROR_HANDLER_EXIT:
		On Error Resume Next
		Exit Sub
ERROR_HANDLER:
		lngErrNum = Err.Number
		strErrDescript = Err.Description
		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn Then
				Call mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngErrNum, strErrDescript, 0, stmERR_COLOR)
			End If
		End If
		Resume Next
	End Sub
	'
	Public Function GetExcelWorkbook_ByHwnd(ByVal hwndExcelWorkbook As Integer, _
		ByRef objExcelWorkbook As CExcelWorkbook, _
		ByRef objLiveExcelWorkbook As Excel.Workbook, _
		ByRef objExcelApp As CExcelApp, _
		ByRef objLiveExcelApp As Excel.Application) As Boolean
		' PURPOSE: This Function returns an CExcelWorkbook object and its
		'          associated Excel.Workbook object based upon the requested
		'          workbook handle.
		'
		' ACCEPTS: hwndWorkbook - Handle of the Excel.Workbook desired
		'          objExcelWorkbook - CExcelWorkbook object passed by reference
		'          objLiveExcelWorkbook - Excel.Workbook object passed by reference
		'
		' RETURNS: Boolean
		'
		'***************************************************************************************************
		On Error GoTo ERROR_HANDLER
		Dim objTestExcelWorkbook As CExcelWorkbook
		Dim lngErrNum As Integer
		Dim strErrDescript As String
		'
		If mobjDiagnostics.IsTraceOn Then
			mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod, 4, stmENTER_BASE_COLOR)
			mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Inbound param -> (hwndExcelWorkbook='" & hwndExcelWorkbook.ToString & "')", 4, 0, False, stmENTER_BASE_COLOR, True, False)
		End If
		'
		Dim blnReturn As Boolean = False
		' All four outputs are cleared first, so a caller sees Nothing in each whenever no
		' workbook matches.
		objExcelWorkbook = Nothing
		objLiveExcelWorkbook = Nothing
		objExcelApp = Nothing
		objLiveExcelApp = Nothing
		'
		If mobjDiagnostics.IsTraceOn Then
			mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "BEF looping through each ExcelApp.", 4, 0, False, stmENTER_BASE_COLOR, True, False)
		End If
		For Each objCExcelApp As CExcelApp In Me
			'
			If mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Starting next loop.", 4, 0, False, stmENTER_BASE_COLOR, True, False)
				mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "BEF attempting to get the Excel Workbook.", 4, 0, False, stmENTER_BASE_COLOR, True, False)
			End If
			' Each instance's workbook collection is keyed by the decimal text of the workbook
			' handle, and a miss here returns Nothing rather than raising.
			objTestExcelWorkbook = objCExcelApp.ExcelWorkbooks.ExcelWorkbook(CStr(hwndExcelWorkbook))
			If mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "AFT attempting to get the Excel Workbook.", 4, 0, False, stmENTER_BASE_COLOR, True, False)
			End If
			'
			If Not objTestExcelWorkbook Is Nothing Then
				If mobjDiagnostics.IsTraceOn Then    'In to the first big If block.
					mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "FOUND the CExcelWorkbook object that MATCHES the Target Handle!", 4, 0, False, stmENTER_BASE_COLOR, True, False)
				End If
				'
				'*******************
				If mobjDiagnostics.IsTraceOn Then
					mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "BEF getting objLocalExcelWorkbook.", 4, 0, False, stmENTER_BASE_COLOR, True, False)
				End If
				objExcelWorkbook = objTestExcelWorkbook
				If mobjDiagnostics.IsTraceOn Then
					mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "AFT getting objLocalExcelWorkbook.", 4, 0, False, stmENTER_BASE_COLOR, True, False)
				End If
				'
				'*******************
				If mobjDiagnostics.IsTraceOn Then
					mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "BEF getting objLocalExcelWorkbook.ExcelWorkbook.", 4, 0, False, stmENTER_BASE_COLOR, True, False)
				End If
				objLiveExcelWorkbook = objTestExcelWorkbook.ExcelWorkbook
				If mobjDiagnostics.IsTraceOn Then
					mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "AFT getting objLocalExcelWorkbook.ExcelWorkbook.", 4, 0, False, stmENTER_BASE_COLOR, True, False)
				End If
				'
				'*******************
				If mobjDiagnostics.IsTraceOn Then
					mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "BEF getting objLocalExcelApp.", 4, 0, False, stmENTER_BASE_COLOR, True, False)
				End If
				' The CExcelApp and the workbook come from the same loop pass, so the returned
				' objects belong to each other.
				objExcelApp = objCExcelApp
				If mobjDiagnostics.IsTraceOn Then
					mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "AFT getting objLocalExcelApp.", 4, 0, False, stmENTER_BASE_COLOR, True, False)
				End If
				'
				'*******************
				If mobjDiagnostics.IsTraceOn Then
					mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "BEF getting objLocalExcelWorkbook.ExcelWorkbook.Application.", 4, 0, False, stmENTER_BASE_COLOR, True, False)
				End If
				' The live application is taken from the live workbook rather than from the
				' CExcelApp wrapper.
				objLiveExcelApp = objTestExcelWorkbook.ExcelWorkbook.Application
				If mobjDiagnostics.IsTraceOn Then
					mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "AFT getting objLocalExcelWorkbook.ExcelWorkbook.Application.", 4, 0, False, stmENTER_BASE_COLOR, True, False)
				End If
				'
				blnReturn = True
				' The first instance holding the handle wins, and later instances are not
				' searched.
				Exit For
			End If
		Next
		If mobjDiagnostics.IsTraceOn Then
			mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "AFT looping through each ExcelApp.", 4, 0, False, stmENTER_BASE_COLOR, True, False)
		End If
		'
ERROR_HANDLER_EXIT:
		'***************************************************************************************************
		On Error Resume Next
		objTestExcelWorkbook = Nothing
		'***************************************************************************************************
		'
		If mobjDiagnostics.IsTraceOn Then
			mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod, 4, stmENTER_BASE_COLOR)
		End If
		' True only when a match was found; otherwise the outputs stay Nothing from the reset
		' above.
		Return blnReturn
ERROR_HANDLER:
		lngErrNum = Err.Number
		strErrDescript = Err.Description
		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn Then
				Call mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngErrNum, strErrDescript, 4, stmERR_COLOR)
			End If
		End If
		Resume Next
	End Function
	'
	Public Function GetFriendlyExcelName(ByVal strRawVersion As String) As String
		' PURPOSE: This Function returns the Friendly Version Name for the incoming
		'          Version string.
		'
		' ACCEPTS: strRawVersion - Raw Version number
		'
		' RETURNS: String
		'
		'***************************************************************************************************
		On Error GoTo ERROR_HANDLER
		Dim strNewVersion As String
		Dim lngErrNum As Integer
		Dim strErrDescript As String
		'
		If InStr(1, strRawVersion, ".") > 0 Then
			' Keeps only the text before the first dot, so "12.0" becomes "12"; a string without a
			' dot is matched exactly as given.
			strRawVersion = Left(strRawVersion, InStr(1, strRawVersion, ".") - 1)
		End If
		'
		Select Case strRawVersion
			Case "2"
				strNewVersion = "2.0"
			Case "3"
				strNewVersion = "3.0"
			Case "4"
				strNewVersion = "4.0"
			Case "5"
				strNewVersion = "5.0"
			Case "7"
				strNewVersion = "95"
			Case "8"
				strNewVersion = "97"
			Case "9"
				strNewVersion = "2000"
			Case "10"
				strNewVersion = "XP"
			Case "11"
				strNewVersion = "2003"
			Case "12"
				strNewVersion = "2007"
			Case "14"
				strNewVersion = "2010"
			' An unmapped number such as "13" or "15" gives an empty suffix, so the result is
			' "Microsoft Excel " with a trailing space.
			Case Else
				strNewVersion = ""
		End Select
		'
		GetFriendlyExcelName = Trim("Microsoft Excel") & " " & Trim(strNewVersion)
		'
ERROR_HANDLER_EXIT:
		Exit Function
ERROR_HANDLER:
		lngErrNum = Err.Number
		strErrDescript = Err.Description
		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn Then
				Call mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngErrNum, strErrDescript, 0, stmERR_COLOR)
			End If
		End If
		Resume Next
	End Function
	'
	Public Function ItemExistsByKey(ByVal strKey As String) As Boolean
		' PURPOSE: This Function tests for the existance of an item based on the Key value
		'
		' ACCEPTS: strKey
		'
		' RETURNS: Boolean
		'
		'***************************************************************************************************
		Try
			' If the base lookup throws, the function ends without a Return and so yields False.
			Return MyBase.ItemExists(strKey)
		Catch pobjException As Exception
		End Try
	End Function
	'
	Public Function ItemExistsByPosIndex(ByVal intPositionIndex As Integer) As Boolean
		' PURPOSE: This Function tests for the existance of an item based on the Position Index value
		'
		' ACCEPTS: intPositionIndex
		'
		' RETURNS: Boolean
		'
		'***************************************************************************************************
		Try
			' Same fallback as ItemExistsByKey: an exception yields False.
			Return MyBase.ItemExists(intPositionIndex)
		Catch pobjException As Exception
		End Try
	End Function
	'
	Public Sub RefreshExcelAppsAndWorkbooks()
		' PURPOSE: This Function checks the current objects for validity
		'
		'***************************************************************************************************
		On Error GoTo ERROR_HANDLER
		Dim lngErrNum As Integer
		Dim strErrDescript As String
		'
		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn Then
				' The refresh does no checking of its own; it only brackets
				' RefreshExcelAppsAndWorkbooksEvent with enter and exit traces, so any validation
				' happens in the event handlers.
				mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod, 0, stmBASE_COLOR)
			End If
		End If
		'
		RaiseEvent RefreshExcelAppsAndWorkbooksEvent()
		'
		'***************************************************************************************************
		On Error Resume Next
		'***************************************************************************************************
		'
		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod, 0, stmBASE_COLOR)
			End If
		End If
		'
		Exit Sub
ERROR_HANDLER:
		lngErrNum = Err.Number
		strErrDescript = Err.Description
		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn Then
				Call mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngErrNum, strErrDescript, 0, stmERR_COLOR)
			End If
		End If
		Resume Next
	End Sub
	'
	Public Function RemoveExcelApp(ByVal hwndDestroyedWindow As Integer) As Boolean
		' PURPOSE: This Function removes a CExcelApp object from the collection
		'
		' ACCEPTS: hwndDestroyedWindow =  Window handle of the destoryed window
		'
		' RETURNS: Boolean
		'
		'***************************************************************************************************
		On Error GoTo ERROR_HANDLER
		Dim objExcelApp As CExcelApp
		Dim blnReturn As Boolean = False
		Dim lngErrNum As Integer
		Dim strErrDescript As String
		'
		With mobjDiagnostics
			' A zero handle does nothing and returns False.
			If hwndDestroyedWindow = 0 Then
				'This section is for END Excel events
			Else
				' A handle that keys an instance removes that whole instance, including its
				' workbook collection, from this collection.
				If ItemExistsByKey(CStr(hwndDestroyedWindow)) Then
					If mobjDiagnostics IsNot Nothing AndAlso .IsTraceOn AndAlso .LogHookedMsgs Then
						.AddTraceDivider("*", 2, 100, stmBASE_COLOR)
						.AddTraceItem(MethodBase.GetCurrentMethod, "CExcelApp obj (hwndDestroyedWindow=" & Hex(hwndDestroyedWindow) & ") EXISTS in the collection -> REMOVE the CExcelApp object from the Collection!")
						.AddTraceDivider("*", 2, 100, stmBASE_COLOR)
					End If
					MyBase.Remove(CStr(hwndDestroyedWindow))
					blnReturn = True
				Else
					' NOT an ExcelApp, so try the workbooks...
					' ONLY if an Excel window that we care about got destroyed, we log this one...
					For Each objExcelApp In Me
						' Otherwise the handle is tried as a workbook key in each instance, and
						' only the first instance holding it has the workbook removed. The now
						' smaller instance stays until RemoveStaleExcelApp is called for it.
						If objExcelApp.ExcelWorkbooks.ItemExistsByKey(CStr(hwndDestroyedWindow)) Then
							objExcelApp.ExcelWorkbooks.RemoveWorkbook_ByHandle(hwndDestroyedWindow)
							blnReturn = True
							Exit For
						End If
					Next
				End If
			End If
		End With
ERROR_HANDLER_EXIT:
		'***************************************************************************************************
		On Error Resume Next
		'***************************************************************************************************
		'
		Return blnReturn
' Errors are traced only when hooked-message logging is on. The handler then jumps straight to the
' exit, so the rest of the search is abandoned and blnReturn is returned as it stood.
ERROR_HANDLER:
		lngErrNum = Err.Number
		strErrDescript = Err.Description
		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn AndAlso mobjDiagnostics.LogHookedMsgs Then
				Call mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngErrNum, strErrDescript, 1, stmERR_COLOR)
			End If
		End If
		GoTo ERROR_HANDLER_EXIT
	End Function
	'
	Public Sub RemoveStaleExcelApp(ByVal objExcelApp As CExcelApp)
		' PURPOSE: This Function removes a CExcelApp object from the collection
		'
		'***************************************************************************************************
		On Error GoTo ERROR_HANDLER
		Dim lngErrNum As Integer
		Dim strErrDescript As String
		'
		With mobjDiagnostics
			If mobjDiagnostics IsNot Nothing Then
				If mobjDiagnostics.IsTraceOn Then
					.AddTraceEnter(MethodBase.GetCurrentMethod, 0, stmBASE_COLOR)
					' The trace text reflects the expected call order: this method runs after a
					' workbook has been removed from objExcelApp, and the count read here decides
					' whether the instance goes.
					.AddTraceItem(MethodBase.GetCurrentMethod, "objExcelApp now contains " & objExcelApp.ExcelWorkbooks.Count & " Workbook(s) after the Workbook was removed.")
				End If
			End If
			'

			If objExcelApp.ExcelWorkbooks.Count < 1 Then
				If mobjDiagnostics IsNot Nothing Then
					If mobjDiagnostics.IsTraceOn Then
						.AddTraceItem(MethodBase.GetCurrentMethod, "REMOVING objExcelApp from the collection.  No more Workbookw open in this instance of Excel.")
					End If
				End If
				' Passes the instance's own Hwnd, the value AddExcelApp keyed it by, so
				' RemoveExcelApp takes its instance-removal branch; an instance with one or more
				' workbooks is kept.
				RemoveExcelApp(objExcelApp.Hwnd)
			Else
				If mobjDiagnostics IsNot Nothing Then
					If mobjDiagnostics.IsTraceOn Then
						.AddTraceItem(MethodBase.GetCurrentMethod, "Will NOT remove objExcelApp from the collection.  At least one Workbook is still open in this instance of Excel.")
					End If
				End If
			End If
			'
			If mobjDiagnostics IsNot Nothing Then
				If mobjDiagnostics.IsTraceOn Then
					.AddTraceExit(MethodBase.GetCurrentMethod, 0, stmBASE_COLOR)
				End If
			End If
		End With
		Exit Sub
ERROR_HANDLER:
		lngErrNum = Err.Number
		strErrDescript = Err.Description
		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn Then
				Call mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngErrNum, strErrDescript, 0, stmERR_COLOR)
			End If
		End If
		Resume Next
    End Sub
	'
	Public Function WorkbookExistsFromHwnd(ByVal hwndWorkbook As Integer) As Boolean
		' PURPOSE: This Function Loops through the collection of CExcelApp objects
		'          looking for the Window handle match
		'
		' ACCEPTS: hwndWorkbook - Window handle of the CExcelWorkbook object
		'
		' RETURNS: Boolean
		'
		'***************************************************************************************************
		On Error GoTo ERROR_HANDLER
		Dim lngErrNum As Integer
		Dim strErrDescript As String
		'
		For Each objExcelApp As CExcelApp In Me
			' Returns True at the first instance whose workbook collection has the handle key;
			' with no match, the function value keeps its default of False.
			If objExcelApp.ExcelWorkbooks.ItemExistsByKey(CStr(hwndWorkbook)) Then
				WorkbookExistsFromHwnd = True
				Exit For
			End If
		Next
		'
TERMINATE:
		'***************************************************************************************************
		On Error Resume Next
		'***************************************************************************************************
		'
		Exit Function
ERROR_HANDLER:
		lngErrNum = Err.Number
		strErrDescript = Err.Description
		If mobjDiagnostics IsNot Nothing Then
			If mobjDiagnostics.IsTraceOn Then
				Call mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngErrNum, strErrDescript, 0, stmERR_COLOR)
			End If
		End If
		Resume Next
	End Function
	'
	Public Overloads Property Diagnostics() As CDiag
		Get
			Return mobjDiagnostics
		End Get
		Set(ByVal Value As CDiag)
			' sets the Diagnostics object to the collection and laos to the underlying objects
			Dim objExcelApp As CExcelApp
			'
			mobjDiagnostics = Value
			' set the ExcelApp objects in this collection
			For Each objExcelApp In Me
				' Only instances already held are updated here; instances added later receive the
				' value in AddExcelApp.
				objExcelApp.Diagnostics = Value
			Next objExcelApp
			' The Win32 helper gets the same trace object as the instances.
			mobjFTWin32.Diagnostics = Value
		End Set
	End Property
	Public Property ExcelConnections() As CExcelConnections
		' PURPOSE: This Propert sets and gets the ExcelConnections object
		'
		' ACCEPTS: ExcelConnections Object
		'
		' RETURNS: ExcelConnections Object
		'
		'***************************************************************************************************
		Get
			Return mobjExcelConnections
		End Get
		Set(ByVal value As CExcelConnections)
			mobjExcelConnections = value
			Dim objExcelApp As CExcelApp
			For Each objExcelApp In Me
				' Existing instances are updated in place; each CExcelApp added later receives
				' mobjExcelConnections in AddExcelApp.
				objExcelApp.ExcelConnections = value
			Next objExcelApp
		End Set
	End Property
	'
	Public Event HandleBusyOleServerEvent(ByVal blnHandle As Boolean, ByVal lngRetryTimeMilliseconds As Integer)
	''' <summary>
	''' Raised by RefreshExcelAppsAndWorkbooks, which leaves all checking of instances and workbooks
	''' to handlers.
	''' </summary>
	Public Event RefreshExcelAppsAndWorkbooksEvent()
	Public Event SendESCToWorkbookEvent(ByVal intWindowHandle As Integer)
	''' <summary>
	''' The ByRef flag is the handlers' reply to AddExcelWorkbook; only True lets workbook
	''' registration continue.
	''' </summary>
	Public Event ForceExcelReadyStateEvent(ByVal objLiveExcelWorkbook As Excel.Workbook, ByVal hwndExcelWorkbook As Integer, ByRef blnExcelIsReady As Boolean)

End Class
'
