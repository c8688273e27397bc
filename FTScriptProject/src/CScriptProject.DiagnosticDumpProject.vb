' Writes a nested, readable trace of a script project into a diagnostics trace and, when asked,
' saves that trace to a text file. The single method walks the project from the top down. It
' starts with identity and package fields and the project properties, then writes optional
' sections: task groups with their tasks and actions, four kinds of connection, file templates,
' variables, lookup lists with their value rows, and integration-package buttons with menus,
' actions and target-window data. Each optional section has its own Boolean switch. Nothing is
' written unless a diagnostics object exists with tracing on, and a failing statement is logged
' and skipped rather than stopping the dump.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports System.Threading
Imports FTCollection.CGeneric_Collection
Imports GalvoTra
Imports LansaVik
Imports ZenveRel
Imports MiraRex
Imports CyleNo
Imports FTWin32.CWin32
Imports JalriRel
Imports FTTimer.CTimers
Imports ZenviZa
Imports ZallaVel
Imports System.Environment


Partial Public Class CScriptProject

	''' <summary>
	''' Because objScriptProject and objDiagnostics are ByRef, a caller variable that holds Nothing
	''' comes back set to the defaults chosen below. The trailing integer on each AddTraceItem call
	''' grows with nesting depth: project fields use 1, task fields 4, and menu-item action details
	''' go up to 7. Each bracketed counter in the output is a 1-based position within its own
	''' collection.
	''' </summary>
	Public Sub DiagnosticDump_ScriptProjectDetails(ByVal strDescription As String, Optional ByVal blnIncludeTaskDetails As Boolean = True, Optional ByVal blnIncludeActionDetails As Boolean = True, Optional ByVal blnIncludeConnectionDetails As Boolean = True, Optional ByVal blnIncludeIntegrationPkgDetails As Boolean = True, Optional ByVal blnIncludeFileTemplateDetails As Boolean = True, Optional ByVal blnIncludeVariableDetails As Boolean = True, Optional ByVal blnIncludeLookupListDetails As Boolean = True, Optional ByRef objScriptProject As CScriptProject = Nothing, Optional ByRef objDiagnostics As EvlaRo.CDiag = Nothing, Optional ByVal blnSaveToFile As Boolean = False, Optional ByVal strFullSavePath As String = "", Optional ByVal intOwnerHandle As Integer = 0)

		' The title and filter are used only by the save dialog at the end. The filter offers .txt
		' first and then all files, and strFullPath receives the path the user picks.
		Dim strPromptTitle As String : strPromptTitle = "Select File Name and Destination for Script Project Detail File"
		Dim strFilter As String : strFilter = "(*.txt)|*.txt|All Files (*.*)|*.*"
		Dim strFullPath As String : strFullPath = ""

		' With this handler, any failing statement is logged and execution resumes at the
		' statement after it. One unreadable property or bad item therefore drops only that trace
		' line, and the rest of the dump carries on.
		On Error GoTo modErrorHandler


		' Falls back to the class's own diagnostics object. If neither object exists, or tracing
		' is off, the method returns before doing any work, and that includes the save step.
		If objDiagnostics Is Nothing Then objDiagnostics = mobjDiagnostics

		If objDiagnostics Is Nothing Then Exit Sub
		If objDiagnostics.IsTraceOn = False Then Exit Sub

		' Defaults to dumping this instance, but any CScriptProject can be dumped into any
		' diagnostics object.
		If (objScriptProject Is Nothing) Then objScriptProject = Me

		With objDiagnostics

			' Inside this With block a leading dot means objDiagnostics. The nested With blocks
			' further down change that meaning, which is why the calls inside them name
			' objDiagnostics explicitly.
			.AddTraceDivider("=", , 100)

			' An empty description skips both the heading line and its second divider, so the dump
			' starts straight with the project header.
			If strDescription <> "" Then
				.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, strDescription)
				.AddTraceDivider("=", , 100)
			End If

			' The project header sits at the outermost level with its fields one level in, and
			' every section below repeats this heading-then-indented-fields layout.
			.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "ScriptProject:")
			.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "GUID = " & objScriptProject.GUID, 1)
			.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "FullPath = '" & objScriptProject.FullPath & "'", 1)

			' The package identity lines are always written, unlike the button details, which
			' depend on blnIncludeIntegrationPkgDetails.
			.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Integration Pkg GUID = " & objScriptProject.IntegrationPackage.GUID, 1)
			.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Deployment Version = " & CStr(objScriptProject.IntegrationPackage.DeploymentVersion), 1)
			.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Deployment Notes = " & objScriptProject.IntegrationPackage.DeploymentNotes, 1)


			' Reads the project's private property collection directly, which works because this
			' code sits in the same class even when objScriptProject is not Me. For example, two
			' properties produce "Property (1) -> [A] = 'x'" followed by a "Property (2)" line.
			.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Project Properties:", 1)
			Dim intIdx As Integer : intIdx = 0
			For Each objNextprop As CProperty In objScriptProject.mobjProjectProperties
				intIdx = intIdx + 1
				.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Property (" & intIdx & ") -> [" & objNextprop.Name & "] = '" & CStr(objNextprop.Value) & "'", 2)
			Next

			' Task section: for each task group it writes the group's fields, then each task's
			' fields, then, if action details are wanted, each action through
			' DiagnosticDump_ActionDetails.
			If blnIncludeTaskDetails = True Then

				Dim objActionDefs As New CActionDefs
				Dim objNextAction As CAction
				Dim objTaskgroup As CTaskGroup
				Dim objTask As CTask
				' The counters restart for each group, each task and each sequence. The numbers
				' therefore show the position inside the immediate parent, not a running total
				' across the project.
				Dim intTaskGrpCount As Integer, intTskCount As Integer
				Dim intActionCount As Integer
				Dim intActionCount2 As Integer

				.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "TaskGroups:")
				intTaskGrpCount = 0

				' TaskGroups is enumerated without the Nothing check that the connection,
				' template, variable and lookup collections get further down.
				For Each objTaskgroup In objScriptProject.TaskGroups
					intTaskGrpCount = intTaskGrpCount + 1
					.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "CTaskGroup (" & intTaskGrpCount & "):", 1)
					.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "TaskGroupName = " & objTaskgroup.TaskGroupName, 2)
					.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "SystemGroup = " & CStr(objTaskgroup.SystemGroup), 2)
					.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "IconID = " & CStr(objTaskgroup.IconID), 2)
					.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Version = " & CStr(objTaskgroup.Version), 2)

					.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "CTasks:", 2)

					intTskCount = 0


					For Each objTask In objTaskgroup.Tasks
						intTskCount = intTskCount + 1
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "CTask (" & intTskCount & "):", 3)
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "TaskName = " & objTask.TaskName, 4)
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "TaskDescription = " & objTask.TaskDescription, 4)
						' Enum-typed fields are written with ToString, which gives the member name
						' rather than its number.
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "TaskType = " & objTask.TaskType.ToString(), 4)
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "IsErrorTask = " & CStr(objTask.IsErrorTask), 4)
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "TaskGUID = " & objTask.TaskGUID, 4)
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "IconID = " & CStr(objTask.IconID), 4)
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Version = " & CStr(objTask.Version), 4)
						' ActionCount is the task's own figure. It is written independently of the
						' actions enumerated below, and it is the only hint of action numbers when
						' action details are off.
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "ActionCount = " & CStr(objTask.ActionCount), 4)

						If blnIncludeActionDetails = True Then

							.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "CActions:", 4)
							intActionCount = 0
							' The task object itself is enumerated to yield its actions.
							For Each objNextAction In objTask
								intActionCount = intActionCount + 1
								.AddTraceDivider("=", , 100)
								' Top-level actions are passed to the shared detail dumper with
								' False; the flag is True only for the children of a sequence,
								' below.
								DiagnosticDump_ActionDetails(objNextAction, intActionCount, objDiagnostics, False)
								' Only sequence actions have their children walked here, and only
								' one level deep. This method does not walk the children of a
								' sequence nested inside another sequence.
								If objNextAction.ActionType = GalvoTra.genmActionType.atSequence Then
									intActionCount2 = 0
									For Each objNextAction2 As CAction In objNextAction.SequenceActions
										intActionCount2 = intActionCount2 + 1
										' A dash divider starting at 6 separates child actions,
										' while a full-width '=' divider separates top-level
										' actions.
										.AddTraceDivider("-", 6, 100)
										DiagnosticDump_ActionDetails(objNextAction2, intActionCount2, objDiagnostics, True)
									Next
								End If
							Next
						End If

					Next
				Next

			End If


			' The connection section covers emulator, Excel, FTP and PDF connections in that
			' order, each with its own '=' divider and heading.
			If blnIncludeConnectionDetails = True Then

				Dim objNextEmulatorConnection As CEmulatorConnection
				Dim objNextExcelConection As CExcelConnection
				Dim objNextFTPConnection As CFtpConnection
				Dim objNextPdfConnection As CPdfConnection

				Dim intCounter As Integer

				.AddTraceDivider("=", , 100)
				.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "EmulatorConnections:")
				intCounter = 0
				' The heading is written even when the collection is Nothing. An empty section in
				' the output can mean either no collection or a collection with no entries.
				If Not (objScriptProject.EmulatorConnections Is Nothing) Then
					For Each objNextEmulatorConnection In objScriptProject.EmulatorConnections
						intCounter = intCounter + 1
						.AddTraceDivider("-")
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "EmulatorConnection (" & intCounter & "):", 1)
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Letter = " & objNextEmulatorConnection.Letter, 2)
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "EmulatorName = " & objNextEmulatorConnection.EmulatorName, 2)
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "EmulatorType = " & objNextEmulatorConnection.EmulatorType.ToString(), 2)
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "HostType = " & objNextEmulatorConnection.HostType.ToString(), 2)
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "ShortName = " & objNextEmulatorConnection.ShortName, 2)
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Note = " & objNextEmulatorConnection.Note, 2)

					Next
				End If


				.AddTraceDivider("=", , 100)
				.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "ExcelConnections:")
				intCounter = 0
				If Not (objScriptProject.ExcelConnections Is Nothing) Then
					For Each objNextExcelConection In objScriptProject.ExcelConnections
						intCounter = intCounter + 1
						.AddTraceDivider("-")
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "ExcelConnection (" & intCounter & "):", 1)
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Letter = " & objNextExcelConection.Letter, 2)
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "WorkbookName = " & objNextExcelConection.WorkbookName, 2)
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "LastTargeted = " & objNextExcelConection.LastTargeted.ToString(), 2)
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Note = " & objNextExcelConection.Note, 2)

					Next
				End If


				.AddTraceDivider("=", , 100)
				.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "FtpConnections:")
				intCounter = 0
				If Not (objScriptProject.FtpConnections Is Nothing) Then
					For Each objNextFTPConnection In objScriptProject.FtpConnections
						intCounter = intCounter + 1
						.AddTraceDivider("-")
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "FtpConnection (" & intCounter & "):", 1)
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Letter = " & objNextFTPConnection.Letter, 2)
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "CurrentFolder = " & objNextFTPConnection.CurrentFolder, 2)
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Host = " & objNextFTPConnection.Host, 2)
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "LoginType = " & objNextFTPConnection.LoginType.ToString(), 2)
						' Port is concatenated with & directly, relying on the implicit conversion
						' that Option Strict Off allows.
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Port = " & objNextFTPConnection.Port, 2)
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Username = " & objNextFTPConnection.Username, 2)
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "LastTargeted = " & objNextFTPConnection.LastTargeted.ToString(), 2)
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Note = " & objNextFTPConnection.Note, 2)

					Next
				End If


				.AddTraceDivider("=", , 100)
				.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "PdfConnections:")
				intCounter = 0
				If Not (objScriptProject.PdfConnections Is Nothing) Then
					For Each objNextPdfConnection In objScriptProject.PdfConnections
						intCounter = intCounter + 1
						.AddTraceDivider("-")
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "PdfConnection (" & intCounter & "):", 1)
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Letter = " & objNextPdfConnection.Letter, 2)
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Note = " & objNextPdfConnection.Note, 2)
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "PdfName = " & objNextPdfConnection.PdfName, 2)
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "LastTargeted = " & objNextPdfConnection.LastTargeted.ToString(), 2)
					Next
				End If

			End If

			' File template section: one numbered block per template, with its name, delimiter,
			' header settings, location and log items.
			If blnIncludeFileTemplateDetails = True Then

				.AddTraceDivider("=", , 100)
				.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "FileTemplates:")
				' Declared inside this If block, so this counter is separate from the connection
				' counter of the same name.
				Dim intCounter As Integer = 0
				If Not (objScriptProject.FileTemplates Is Nothing) Then
					For Each objFileTemp As CFileTemplate In objScriptProject.FileTemplates
						intCounter = intCounter + 1
						.AddTraceDivider("-")
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "FileTemplate (" & intCounter & "):", 1)
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Name = " & objFileTemp.Name, 2)
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Description = " & objFileTemp.Description, 2)
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Delimiter = " & objFileTemp.Delimiter, 2)
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Header = " & CStr(objFileTemp.Header), 2)
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "HeaderText = " & objFileTemp.HeaderText, 2)
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Id = " & objFileTemp.Id.ToString(), 2)
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Location = " & objFileTemp.Location, 2)
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "LogItems = " & objFileTemp.LogItems, 2)

					Next
				End If
			End If

			If blnIncludeVariableDetails = True Then

				.AddTraceDivider("=", , 100)
				.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Variables:")
				Dim intCounter As Integer = 0
				If Not (objScriptProject.Variables Is Nothing) Then
					For Each objNextVariable As CVariable In objScriptProject.Variables
						intCounter = intCounter + 1
						.AddTraceDivider("-")
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Variable (" & intCounter & "):", 1)
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Name = " & objNextVariable.Name, 2)
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "DataType = " & objNextVariable.DataType.ToString(), 2)
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Description = " & objNextVariable.Description, 2)
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Note = " & objNextVariable.Note, 2)
						' The value is cast to Object before ToString so that values of any data
						' type can be printed. A value of Nothing raises an error there, which the
						' handler logs before resuming, so only that variable's Value line is
						' lost.
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Value = " & CType(objNextVariable.Value, System.Object).ToString(), 2)

					Next
				End If

			End If

			' Lookup list section: each list's own fields, then its column definitions, then a
			' grid of its stored values written row by row.
			If blnIncludeLookupListDetails = True Then

				.AddTraceDivider("=", , 100)
				.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "LookupLists:")
				Dim intLLCount As Integer : intLLCount = 0
				If Not (objScriptProject.LookupLists Is Nothing) Then

					For Each objLUL As CLookupList In objScriptProject.LookupLists

						intLLCount = intLLCount + 1
						.AddTraceDivider("-")
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "LookupList (" & intLLCount & "):", 1)
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Name = " & objLUL.Name, 2)
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Description = " & objLUL.Description, 2)
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "GUID = " & objLUL.GUID, 2)
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "ListType = " & objLUL.ListType.ToString(), 2)

						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "LookupListCols:", 2)
						' These are re-declared inside the loop, and VB keeps block-local
						' variables from one iteration to the next unless they are assigned. The
						' explicit resets make each list start from zero and an empty name string.
						Dim intCounter As Integer : intCounter = 0
						Dim strColumnNames As String : strColumnNames = ""
						For Each objCol As CLookupListCol In objLUL.Columns
							intCounter = intCounter + 1
							.AddTraceDivider("-")
							.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "LookupListCol (" & intCounter & "):", 3)
							.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "ColumnName = " & objCol.ColumnName, 4)
							.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "ColumnOrder = " & objCol.ColumnOrder, 4)
							.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "ColumnWidthInTwips = " & objCol.ColumnWidthInTwips.ToString(), 4)
							.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "IsHidden = " & objCol.IsHidden.ToString(), 4)
							.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "ExceptionValue = " & objCol.ExceptionValue, 4)


							' Builds a comma list of column names in enumeration order. For
							' example, columns Code and Desc give "Code,Desc", which the
							' "Columns:" line then prints as a header for the value rows.
							If intCounter = 1 Then
								strColumnNames = objCol.ColumnName
							Else
								strColumnNames = strColumnNames & "," & objCol.ColumnName
							End If

						Next

						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "LookupListValues:", 2)

						' Dump the column names for which we have any values.
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Columns: " & strColumnNames, 3)
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Values:", 4)

						' Rows and columns are addressed from 1. intRow and intColumn are each
						' incremented before use, so the loops request rows 1 to RowCount and
						' columns 1 to Columns.Count. A list with zero rows writes only the
						' headings.
						Dim intRow As Integer : intRow = 0
						Dim intTotalRows As Integer : intTotalRows = objLUL.RowCount
						Do While intRow < intTotalRows

							Dim intColumn As Integer : intColumn = 0
							Dim intTotalCols As Integer : intTotalCols = objLUL.Columns.Count
							Dim strValue As String : strValue = ""
							Dim strFullValue As String : strFullValue = ""

							' Dump all values for each target row.
							intRow = intRow + 1
							Do While intColumn < intTotalCols

								' strValue is cleared before each lookup. If the call leaves it
								' unassigned, the cell then prints empty instead of repeating the
								' previous column's value.
								strValue = ""
								intColumn = intColumn + 1
								objLUL.GetLookupValueRowColumn(intRow, intColumn, strValue)

								' Example: row 2 with cells "10" and "Ten" builds strFullValue
								' "10, Ten", written as "(2): 10, Ten". Values are joined with a
								' comma and a space, unlike the column names above.
								If intColumn = 1 Then
									strFullValue = strValue
								Else
									strFullValue = strFullValue & ", " & strValue
								End If

							Loop
							.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "(" & intRow & "): " & strFullValue, 5)

						Loop

					Next


				End If

			End If

			' Package section: each button's own fields, then its actions or its menu items
			' depending on ButtonType, then its target-window data.
			If blnIncludeIntegrationPkgDetails = True Then

				.AddTraceDivider("=", , 100)
				.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "PackageButtons:")

				Dim intBtnCount As Integer, intMnuCount As Integer
				Dim intActCount As Integer : intActCount = 0
				Dim objButton As CPackage_Button : objButton = Nothing
				Dim objMnuItem As CPackage_MenuItem : objMnuItem = Nothing

				intBtnCount = 0
				For Each objButton In objScriptProject.IntegrationPackage.PackageButtons

					intBtnCount = intBtnCount + 1

					' Inside this With a leading dot means the button, so each trace call names
					' objDiagnostics explicitly.
					With objButton

						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Button (" & intBtnCount & "):", 1)
						objDiagnostics.AddTraceDivider("-", 2)

						'------------------------------------------------------------------
						' Dump info about the button
						'------------------------------------------------------------------
						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "GUID = " & .GUID, 2)

						' These enum fields go through GetEnumName on the shared helper object
						' instead of ToString.
						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "ButtonType = " & mobjFTWin32.GetEnumName(.ButtonType), 2)
						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "ButtonStyle = " & mobjFTWin32.GetEnumName(.ButtonStyle), 2)
						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "ButtonPresetIcon = " & mobjFTWin32.GetEnumName(.ButtonPresetIcon), 2)

						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "ButtonName = " & .ButtonName, 2)
						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "ButtonDescription = " & .ButtonDescription, 2)
						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "ButtonText = " & .ButtonText, 2)

						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "ButtonHeight = " & CStr(.ButtonHeight), 2)
						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "ButtonWidth = " & CStr(.ButtonWidth), 2)
						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "AnchorTop = " & CStr(.AnchorTop), 2)
						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "AnchorLeft = " & CStr(.AnchorLeft), 2)
						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "AnchorRight = " & CStr(.AnchorRight), 2)
						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "AnchorBottom = " & CStr(.AnchorBottom), 2)

						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "TopMargin = " & CStr(.TopMargin), 2)
						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "LeftMargin = " & CStr(.LeftMargin), 2)
						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "RightMargin = " & CStr(.RightMargin), 2)
						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "BottomMargin = " & CStr(.BottomMargin), 2)

						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "ButtonSnapHeight = " & CStr(.ButtonSnapHeight), 2)
						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "ButtonSnapRight = " & CStr(.ButtonSnapRight), 2)
						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "ButtonSnapTop = " & CStr(.ButtonSnapTop), 2)

						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "ButtonLocation = " & mobjFTWin32.GetEnumName(.ButtonLocation), 2)
						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "AmIMDIWindow = " & CStr(.AmIMDIWindow), 2)

						' The images and icons are not dumped themselves. IIf reports only whether
						' each object is set, and the line after it shows the stored handle value.
						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "ButtonCustomIcon " & CStr(IIf(.ButtonCustomIcon Is Nothing, " IS NOTHING", "is NOT Nothing")), 2)
						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "ButtonCustomIconHandle = " & CStr(.ButtonCustomIconHandle), 2)

						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "ButtonCustomUpImage " & CStr(IIf(.ButtonCustomUpImage Is Nothing, " IS NOTHING", "is NOT Nothing")), 2)
						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "ButtonCustomUpImageHandle = " & CStr(.ButtonCustomUpImageHandle), 2)

						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "ButtonCustomDownImage " & CStr(IIf(.ButtonCustomDownImage Is Nothing, " IS NOTHING", "is NOT Nothing")), 2)
						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "ButtonCustomDownImageHandle = " & CStr(.ButtonCustomDownImageHandle), 2)

						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "ButtonCustomHoverImage " & CStr(IIf(.ButtonCustomHoverImage Is Nothing, " IS NOTHING", "is NOT Nothing")), 2)
						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "ButtonCustomHoverImageHandle = " & CStr(.ButtonCustomHoverImageHandle), 2)

						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Screenshot " & CStr(IIf(.Screenshot Is Nothing, " IS NOTHING", "is NOT Nothing")), 2)
						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "ScreenshotHandle = " & CStr(.ScreenshotHandle), 2)

						objDiagnostics.AddTraceDivider("-", 2)

					End With
					'------------------------------------------------------------------
					' Dump info about the button action(s) ...
					'------------------------------------------------------------------
					If objButton.ButtonType = genmPackageButtonType.btButtonAction Then

						' After End With, the dot refers to objDiagnostics again. Only action-type
						' buttons list PackageActions and only menu-type buttons list MenuItems;
						' any other button type skips both.
						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "CPackage_Action objects:", 3)
						intActCount = 0

						' Actions are listed in enumeration order. The Order value printed for
						' each is the action's own field, shown next to its bracketed position.
						For Each objAct As CPackage_Action In objButton.PackageActions
							intActCount = intActCount + 1
							.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "CPackage_Action (" & intActCount & "):", 4)

							With objAct

								objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "GUID = " & .GUID, 5)
								objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Order = " & CStr(.Order), 5)
								objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "PackageActionType = " & mobjFTWin32.GetEnumName(.PackageActionType), 5)
								'------------------------------------------------------------------
								' Dump info about each custom action type (so far)
								'------------------------------------------------------------------
								Select Case .PackageActionType

									' Only these three action types have extended properties
									' dumped; any other type shows just GUID, Order and type. Each
									' case reads a fixed ExtProp key and calls ToString, so a
									' value returned as Nothing raises an error that is logged,
									' and that line is skipped.
									Case GalvoTra.genmPackageActionTypes.paRunTask
										objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "gstrPKG_EP_RUNTASK_TASKGUID =  '" & .ExtProp.Value("TASKGUID").ToString() & "'", 6)
										objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "gstrPKG_EP_RUNTASK_SAVESCRIPTPROJECT =  '" & .ExtProp.Value("SAVESCRIPTPROJECT").ToString() & "'", 6)

									Case GalvoTra.genmPackageActionTypes.paLaunchApp
										objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "gstrPKG_EP_LAUNCHAPP_EXEPATH =  '" & .ExtProp.Value("EXEPATH").ToString() & "'", 6)

									Case GalvoTra.genmPackageActionTypes.paLaunchURL
										objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "gstrPKG_EP_LAUNCHURL_URL =  '" & .ExtProp.Value("URL").ToString() & "'", 6)

								End Select

							End With

						Next

					ElseIf objButton.ButtonType = genmPackageButtonType.btMenu Then

						.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "CPackage_MenuItem objects:", 3)
						intMnuCount = 0
						' Each menu item gets its own fields followed by its own action list, and
						' intActCount is reset for each menu item.
						For Each objMnuItem In objButton.MenuItems
							intMnuCount = intMnuCount + 1
							.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "CPackage_MenuItem (" & intMnuCount & "):", 4)

							'------------------------------------------------------------------
							' Dump info about the menu item
							'------------------------------------------------------------------
							With objMnuItem
								objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "GUID = " & .GUID, 5)
								objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "MenuItemType = " & .MenuItemType.ToString(), 5)
								objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "ItemHideable = " & CStr(.ItemHideable), 5)
								objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Visible = " & CStr(.Visible), 5)
								objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "VisibleDefault = " & CStr(.VisibleDefault), 5)
								objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "ItemLevel = " & CStr(.ItemLevel), 5)
								objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "ItemOrder = " & CStr(.ItemOrder), 5)
								' A menu item whose text is a single hyphen is shown as DIVIDER.
								objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "ItemText = " & CStr(IIf(objMnuItem.ItemText = "-", "DIVIDER", objMnuItem.ItemText)), 5)
								objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "ItemPresetIcon = " & .ItemPresetIcon.ToString(), 5)

								objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "ItemCustomIcon = " & .GUID, 5)
								objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "ItemCustomIcon " & CStr(IIf(.ItemCustomIcon Is Nothing, " IS NOTHING", "is NOT Nothing")), 5)

							End With


							'------------------------------------------------------------------
							' Dump info about the menu item's action(s) ...
							'------------------------------------------------------------------
							.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "CPackage_Action objects:", 5)
							intActCount = 0
							For Each objAct As CPackage_Action In objMnuItem.PackageActions
								intActCount = intActCount + 1
								.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "CPackage_Action (" & intActCount & "):", 6)

								With objAct
									objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "GUID = " & .GUID, 7)
									objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Order = " & CStr(.Order), 7)
									objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "PackageActionType = " & .PackageActionType.ToString(), 5)

									'------------------------------------------------------------------
									' Dump info about each custom action type (so far)
									'------------------------------------------------------------------
									Select Case .PackageActionType

										Case GalvoTra.genmPackageActionTypes.paRunTask
											objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "gstrPKG_EP_RUNTASK_TASKGUID = '" & .ExtProp.Value("TASKGUID").ToString() & "'", 7)
											objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "gstrPKG_EP_RUNTASK_SAVESCRIPTPROJECT = '" & .ExtProp.Value("SAVESCRIPTPROJECT").ToString() & "'", 7)

										Case GalvoTra.genmPackageActionTypes.paLaunchApp
											objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "gstrPKG_EP_LAUNCHAPP_EXEPATH = '" & .ExtProp.Value("EXEPATH").ToString() & "'", 7)

										Case GalvoTra.genmPackageActionTypes.paLaunchURL
											objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "gstrPKG_EP_LAUNCHURL_URL = '" & .ExtProp.Value("URL").ToString() & "'", 7)

									End Select

								End With
							Next
						Next
					End If

					'------------------------------------------------------------------
					' Dump environment target info
					'------------------------------------------------------------------
					With objButton.TargetAppInfo
						' Target window details are written for every button, whatever its type,
						' after its actions or menu items.
						objDiagnostics.AddTraceDivider("-", 2)

						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "TargetAppInfo (CAction) Details:", 2)
						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "GUID = " & .GUID, 3)
						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Caption = " & .Caption, 3)
						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "CaptionCheckLen = " & CStr(.CaptionCheckLen), 3)
						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "CaptionCheckMode = " & CStr(.CaptionCheckMode), 3)
						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "MouseX = " & CStr(.MouseX), 3)
						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "MouseY = " & CStr(.MouseY), 3)
						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "WindowOffsetLeft = " & CStr(.WindowOffsetLeft), 3)
						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "WindowOffsetTop = " & CStr(.WindowOffsetTop), 3)
						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "WindowOffsetRight = " & CStr(.WindowOffsetRight), 3)
						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "WindowOffsetBottom = " & CStr(.WindowOffsetBottom), 3)

						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "ClassId = " & .ClassId, 3)
						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "ClassName = " & .ClassName, 3)
						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "RootCaption = " & .RootCaption, 3)
						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "RootClassID = " & .RootClassID, 3)
						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "RootClassName = " & .RootClassName, 3)
						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "RootOwnerCaption = " & .RootOwnerCaption, 3)
						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "RootOwnerClassID = " & .RootOwnerClassID, 3)
						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "RootOwnerClassName = " & .RootOwnerClassName, 3)

						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Parentage Info:", 3)
						' Parent windows are indexed from 1 to ParentageDepth, and each gets its
						' caption, class and edge coordinates. A depth of zero writes only the
						' "Parentage Info:" heading.
						For idx As Integer = 1 To .ParentageDepth
							objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Parent (" & idx & "):", 4)
							objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "ParentCaption = " & .GetParentCaption(idx), 5)
							objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "ParentClassID = " & .GetParentClassID(idx), 5)
							objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "ParentClassName = " & .GetParentClassName(idx), 5)
							objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "ParentLeft = " & CStr(.GetParentLeft(idx)), 5)
							objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "ParentTop = " & CStr(.GetParentTop(idx)), 5)
							objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "ParentRight = " & CStr(.GetParentRight(idx)), 5)
							objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "ParentBottom = " & CStr(.GetParentBottom(idx)), 5)
						Next

						objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Extended Properties:", 3)
						' Every extended property of the target info is listed as its name and its
						' value.
						For Each objNextExtProp As CProperty In .ExtProp
							objDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, objNextExtProp.Name & ": " & objNextExtProp.Value.ToString(), 4)
						Next

						objDiagnostics.AddTraceDivider("-", 2)

					End With
				Next

			End If

			' === Diagnostic Trace: End the section of trace code.... ===
			.AddTraceDivider("=", , 100)

		End With

		' If requested caller, Prompt the user to save the artifact (for debugging)
		If blnSaveToFile = True Then

			' The executable's folder is the default start folder for the save dialog.
			Dim strLocalExePath As String = mobjFTWin32.GetLocalExePath
			' A valid full path is written to without asking the user.
			If (mobjFTWin32.IsValidFullPath(strFullSavePath)) Then

				If mobjFTWin32.FileExists(strFullSavePath, True) Then
					' Any existing file at the target path is deleted first, so
					' WriteDiagnosticTrace writes to a path where no earlier file remains.
					System.IO.File.Delete(strFullSavePath)
				End If
				objDiagnostics.WriteDiagnosticTrace(strFullSavePath, True, True, True, True)

				' Need to allow a keepfile path to pass in a just a file name, or just a path
				' to the original location where the workspace was opened.
			ElseIf ((strFullSavePath = "") OrElse (Not mobjFTWin32.IsValidFullPath(strFullSavePath))) Then

				' If given a path and/or file name, first see if the path is
				' a full path to a destination folder.
				If mobjFTWin32.DirectoryExists(strFullSavePath) Then

					' A directory passed in strFullSavePath replaces the executable folder as the
					' dialog's start folder. Anything else, including an empty string, leaves the
					' executable folder as the start.
					strLocalExePath = strFullSavePath

				End If

				' The ElseIf above is reached whenever the path is not a valid full path, so in
				' that case the user is prompted. Nothing is written if the dialog returns False.
				If (mobjFTWin32.PromptForSaveFileName(intOwnerHandle, strPromptTitle, strLocalExePath, strFilter, strFullPath, ".txt", , True) = True) Then

					' Same delete-then-write step as above, applied to the path chosen in the
					' dialog, which comes back in strFullPath with .txt as the default extension.
					If mobjFTWin32.FileExists(strFullPath, True) Then
						System.IO.File.Delete(strFullPath)
					End If
					objDiagnostics.WriteDiagnosticTrace(strFullPath, True, True, True, True)

				End If
			End If

		End If

		On Error Resume Next
		' Leaving here keeps normal flow from falling into the handler label below.
		Exit Sub

modErrorHandler:

		' The error number and text are copied first, before any other call can reset Err.
		Dim lngErrNum As Integer : lngErrNum = Err.Number
		Dim strErrDesc As String : strErrDesc = Err.Description

		' Errors are logged to the class's own mobjDiagnostics rather than to the objDiagnostics
		' parameter, and only while that object's trace is on.
		If (Not mobjDiagnostics Is Nothing) Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErrNum, strErrDesc)

		' Resume Next continues at the statement after the failing one, so inside loops the dump
		' moves on to the next field or item.
		Resume Next

	End Sub
End Class
