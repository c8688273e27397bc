' Handles the main form's responses to search navigation, closing, the expression builder, botflow
' publishing, the declare dialogs and the account panel. GoToSearchItem turns a search result into
' a task switch or a center-view switch, checks the item still exists, then selects it.
' Handle_PublishValueChanged saves, publishes or unpublishes through mobjSession, then syncs the
' unpublished bar. HandleBotflowUnpublished sets the publish flags first and then calls
' Handle_PublishValueChanged with events off. Each method logs runtime errors with MyPrintErr and
' resumes at the next statement, except Handle_PublishValueChanged, whose handler jumps to its bar
' refresh.
Option Explicit On
Option Strict On

Imports FOXClientLicense.modConstants_ProductKey_Div1
Imports FOXClientLicense.modConstants_ProductKey_Environments
Imports FOXCollection.modCollection
Imports FOXConstants.modConstants_ProductInfo
Imports FOXControls.modControls
Imports FOXDiag.modDiag
Imports FOXEncryptionHelper.modEncHelperDefs
Imports FOXEnum
Imports FOXLanguage.modLanguage
Imports FOXWin32.modWin32
Imports FOXTechEmail.modTechEmail
Imports FOXTechHllapi.modTechHllapi
Imports FOXTechImages
Imports FOXTechRPABot
Imports FOXTechSAP

Partial Public Class frmMain
	Inherits Form

#Region " Member Variables "

	'Represents the license model used by botflows..

#End Region

#Region " Expression Builder Events "
	''' <summary>
	''' Moves the UI to the item a search result points at. It picks a branch by ItemType, switches
	''' the task or center view, confirms the item still exists, then selects it in the task editor
	''' or in ucItemsView1. A not-found path jumps to LX, which shows strErrorDescription, or
	''' generic text when that is empty. Success jumps to LZ, which skips the message box.
	''' </summary>
	Private Sub GoToSearchItem(ByVal objSearchResult As FOXCore.CSearchResult)
		Dim strErrorDescription As String
		Dim objSearchTask As FOXProject.CTask
		Dim strTaskGUID As String
		Dim strTaskName As String

		strErrorDescription = String.Empty
		objSearchTask = Nothing
		strTaskGUID = String.Empty
		strTaskName = String.Empty

		On Error GoTo LH

		With objSearchResult
			' This is checked before any member of the With target is read, so a Nothing result
			' reaches the message instead of raising an error.
			If (objSearchResult Is Nothing) Then
				strErrorDescription = "The item could not be found.  It may have been renamed or deleted."
				GoTo LX
			End If

			Select Case .ItemType
				Case genmSearchItemType.TaskName
					With mobjSession.Project
						' For a task result, ItemGUID is the task's own GUID.
						strTaskGUID = objSearchResult.ItemGUID

						objSearchTask = .TaskByGUID(strTaskGUID)

						If (objSearchTask Is Nothing) Then
							strErrorDescription = "The selected Task could not be found. It may have been renamed or deleted."
							GoTo LX
						End If

						' SetCurrentTask takes a task name, not a GUID, so the name is read here
						' from the GUID lookup.
						strTaskName = .TaskByGUID(strTaskGUID).TaskName

						'If the name of the required task is not the same as the current task name then look for the required task...
						If (strTaskGUID <> .CurrentTask.TaskGUID) Then
							.SetCurrentTask(strTaskName)
						End If

						'If the search result requires the task level then set it...
						If (CType(tbrSearch.Item("cboSearch").ComboBox.SelectedItemTag, FOXEnum.genmSearchItemType) = genmSearchItemType.TaskName) Then
							' The first action line is selected only when the search combo on
							' tbrSearch is filtering on task names. The tag of its selected item
							' is cast to the search item type for the comparison.
							mobjSession.Project.SetActionSelection(True, 1)
						End If
					End With

				Case genmSearchItemType.Action
					With mobjSession.Project
						' For an action result, ParentTaskGUID names the task holding the action
						' and ItemGUID is the action's own GUID. The action is later matched on
						' both its line number and that GUID.
						strTaskGUID = objSearchResult.ParentTaskGUID
						objSearchTask = .TaskByGUID(strTaskGUID)

						If (objSearchTask Is Nothing) Then
							strErrorDescription = "The Task containing the selected Action could not be found. It may have been renamed or deleted."
							GoTo LX

						Else
							' A mouse sequence task is not opened directly. It is reached by
							' editing the action in another task that references it, so the code
							' searches for that referencing action.
							If (objSearchTask.TaskType = genmTaskType.MouseSequence) Then
								Dim lngTaskIndex As Integer
								Dim objTask As FOXProject.CTask
								Dim lngActionLoopIndex As Integer
								Dim objAction As FOXProject.CAction
								Dim objProject As FOXProject.CProject
								Dim objTaskGroup As FOXProject.CTaskGroup
								Dim lngTaskGroupIndex As Integer

								objProject = mobjSession.Project
								With objProject
									' Walks every task group and every task using 1-based indexes,
									' skipping mouse sequence tasks. It stops at the first
									' MouseSequence action whose SEQGUID extended property equals
									' the sequence task's GUID. lngActionLoopIndex is then that
									' action's line in objTask.
									For lngTaskGroupIndex = 1 To .TaskGroups.Count
										objTaskGroup = .TaskGroups(lngTaskGroupIndex)
										For lngTaskIndex = 1 To objTaskGroup.Tasks.Count
											objTask = objTaskGroup.Tasks(lngTaskIndex)
											If (objTask.TaskType <> genmTaskType.MouseSequence) Then
												For lngActionLoopIndex = 1 To objTask.ActionCount
													objAction = objTask.Action(lngActionLoopIndex)
													If (objAction.ActionType = genmActionType.MouseSequence) Then
														If (CStr(objAction.ExtProp.Value("SEQGUID")) = objSearchTask.TaskGUID) Then
															'If the current task is a mouse sequence set the selected sequence and edit action...
															If (.CurrentTask.TaskType = genmTaskType.MouseSequence) Then
																' If a different sequence is open, it is closed
																' before editing of the referencing action is
																' requested. If the same sequence is already
																' current, only the selection below changes.
																If (.CurrentTask.TaskGUID <> objSearchTask.TaskGUID) Then
																	'close the current mouse sequence
																	mobjSession.Project.CloseMouseSequence()
																	mobjSession.RequestEditAction(objTask.TaskName, lngActionLoopIndex)
																End If
															Else
																mobjSession.RequestEditAction(objTask.TaskName, lngActionLoopIndex)
															End If
															' ActionLineNo is applied inside the sequence that
															' is now being edited. Exit Sub skips LZ, which only
															' clears locals.
															mobjSession.Project.SetActionSelection(True, objSearchResult.ActionLineNo)
															Exit Sub
														End If
													End If
												Next
											End If
										Next lngTaskIndex
									Next
								End With

								' Reached only when no task in any group references this mouse
								' sequence.
								strErrorDescription = "The selected Action could not be found. It may have been moved or deleted."
								GoTo LX

							Else
								'Only perform task switching when the tasks are not equivalent...
								If (strTaskGUID <> .CurrentTask.TaskGUID) Then
									' The task is switched only when the result's task is not
									' already current, which avoids reloading the editor.
									.SetCurrentTask(.TaskByGUID(strTaskGUID).TaskName)
								End If

								If (objSearchResult.ItemType = genmSearchItemType.TaskName) Then
									mobjSession.Project.SetActionSelection(True, 1)
								End If
								' The text is set before the checks so that either failing branch
								' below shows it. On success it stays set but is never displayed,
								' because GoTo LZ bypasses the message box.
								strErrorDescription = "The selected Action could not be found. It may have been moved or deleted."
								If (.CurrentTask.ActionCount >= objSearchResult.ActionLineNo) Then
									If (.CurrentTask.Action(objSearchResult.ActionLineNo).GUID = objSearchResult.ItemGUID) Then
										mobjSession.Project.SetActionSelection(True, objSearchResult.ActionLineNo)
									Else
										GoTo LX
									End If
								Else
									GoTo LX
								End If
							End If
						End If
					End With

				Case genmSearchItemType.DataTable
					' For a data table result, ActionLineNo is used as the position passed to
					' DataEng.MoveTo, and Details is the text handed to the items view to select.
					SwitchViewCenterView(genmViewCenterView.System_Data)
					mobjSession.DataEng.MoveTo(objSearchResult.ActionLineNo, True, False)
					ucItemsView1.SetSearchItemSelection(objSearchResult.Details, genmSearchItemType.DataTable)

				Case genmSearchItemType.EmailAccount
					Dim objEmailAccounts As FOXTechEmail.CEmailAccounts

					'Show the Email Accounts view
					SwitchViewCenterView(genmViewCenterView.System_Email)

					'Set selected email account
					objEmailAccounts = mobjSession.EmailAccounts
					' This and each case below follow one pattern. The center view is switched
					' first, even if the item turns out to be gone. Then existence is checked in
					' the session or project collection, and only then is the item selected in
					' ucItemsView1.
					If (objEmailAccounts.ItemExists(objSearchResult.ItemGUID) = True) Then
						ucItemsView1.SetSearchItemSelection(objSearchResult.ItemGUID, genmSearchItemType.EmailAccount)
					Else
						strErrorDescription = "The selected email account could not be found. It may have been modified or deleted."
						GoTo LX
					End If

				Case genmSearchItemType.EmulatorConnection
					Dim objEmulatorConnections As FOXTechHllapi.CEmulatorConnections

					'Show the Emulator Connections view
					SwitchViewCenterView(genmViewCenterView.System_EmulatorConnnection)

					'Set selected emulator connection
					objEmulatorConnections = mobjSession.EmulatorConnections
					' Emulator connections are looked up by connection letter, and the letter
					' travels in ItemGUID.
					If (objEmulatorConnections.ConnectionLetterExists(objSearchResult.ItemGUID) = True) Then
						ucItemsView1.SetSearchItemSelection(objSearchResult.ItemGUID, genmSearchItemType.EmulatorSessionSpecObjName)
					Else
						strErrorDescription = "The selected emulator connection could not be found. It may have been modified or deleted."
						GoTo LX
					End If

				Case genmSearchItemType.ExcelConnection
					Dim objExcelConnections As FOXTechExcel.CExcelConnections

					'Show the Excel Connections view
					SwitchViewCenterView(genmViewCenterView.System_ExcelConnection)

					'Set selected Excel workbook
					objExcelConnections = mobjSession.Target.Target_Excel.ExcelConnections
					' Excel, FTP and Slack connections come from the session's Target objects,
					' while the other connection kinds come straight from the session.
					If (objExcelConnections.ItemExists(objSearchResult.ItemGUID) = True) Then
						ucItemsView1.SetSearchItemSelection(objSearchResult.ItemGUID, genmSearchItemType.EmulatorSessionSpecObjName)
					Else
						strErrorDescription = "The selected Excel workbook could not be found. It may have been modified or deleted."
						GoTo LX
					End If

				Case genmSearchItemType.FTPConnection
					Dim objFTPConnections As FOXTechFTP.CFtpConnections

					'Show the FTP Connections view
					SwitchViewCenterView(genmViewCenterView.System_FTPConnection)

					'Set selected FTP connection
					objFTPConnections = mobjSession.Target.Target_FTP.FtpConnections
					If (objFTPConnections.ItemExists(objSearchResult.ItemGUID) = True) Then
						ucItemsView1.SetSearchItemSelection(objSearchResult.ItemGUID, genmSearchItemType.EmulatorSessionSpecObjName)
					Else
						strErrorDescription = "The selected FTP Connection could not be found. It may have been modified or deleted."
						GoTo LX
					End If

				Case genmSearchItemType.LookupList
					Dim objLookupLists As FOXCore.CLookupLists

					'Show Lookup Lists view
					SwitchViewCenterView(genmViewCenterView.Rules_LookupLists)

					'Set selected lookup list
					objLookupLists = mobjSession.LookupLists
					' Lookup lists, logs and variables are matched by ItemName. The connection
					' kinds above are matched by ItemGUID.
					If (objLookupLists.LookupListExists(objSearchResult.ItemName) = True) Then
						ucItemsView1.SetSearchItemSelection(objSearchResult.ItemName, genmSearchItemType.EmulatorSessionSpecObjName)
					Else
						strErrorDescription = "The selected list could not be found. It may have been renamed or deleted."
						GoTo LX
					End If

				Case genmSearchItemType.Log
					Dim objFileTemplates As FOXCore.CFileTemplates

					'Show Logs view
					SwitchViewCenterView(genmViewCenterView.System_Logs)

					'Set selected log
					objFileTemplates = mobjSession.Project.FileTemplates
					' A log result is checked against the project's file templates.
					If (objFileTemplates.Exists(objSearchResult.ItemName) = True) Then
						ucItemsView1.SetSearchItemSelection(objSearchResult.ItemName, genmSearchItemType.EmulatorSessionSpecObjName)
					Else
						strErrorDescription = "The selected log could not be found. It may have been renamed or deleted."
						GoTo LX
					End If

				Case genmSearchItemType.NWCConnection
					Dim objNwcConnections As FOXTechNWC.CNWCConnections

					'Show the Workflow Connections view
					SwitchViewCenterView(genmViewCenterView.System_WorkflowConnection)

					'Set selected workflow connection
					objNwcConnections = mobjSession.NWCConnections
					If (objNwcConnections.ItemExists(objSearchResult.ItemGUID) = True) Then
						ucItemsView1.SetSearchItemSelection(objSearchResult.ItemGUID, genmSearchItemType.EmulatorSessionSpecObjName)
					Else
						strErrorDescription = "The selected Workflow Connection could not be found. It may have been modified or deleted."
						GoTo LX
					End If

				Case genmSearchItemType.PDFConnection
					Dim objPdfConnections As FOXTechPDF.CPdfConnections

					'Show the PDF Connections view
					SwitchViewCenterView(genmViewCenterView.System_PdfConnection)

					'Set selected PDF connection
					objPdfConnections = mobjSession.PdfConnections
					If (objPdfConnections.ItemExists(objSearchResult.ItemGUID) = True) Then
						ucItemsView1.SetSearchItemSelection(objSearchResult.ItemGUID, genmSearchItemType.EmulatorSessionSpecObjName)
					Else
						strErrorDescription = "The selected PDF Connection could not be found. It may have been modified or deleted."
						GoTo LX
					End If

				Case genmSearchItemType.SlackConnection
					Dim objSlackConnections As FOXTechSlack.CSlackConnections

					'Show the Slack Connections view
					SwitchViewCenterView(genmViewCenterView.System_Slack)

					'Set selected Slack connection
					objSlackConnections = mobjSession.Target.Target_Slack.SlackConnections
					If (objSlackConnections.ItemExists(objSearchResult.ItemGUID) = True) Then
						ucItemsView1.SetSearchItemSelection(objSearchResult.ItemGUID, genmSearchItemType.EmulatorSessionSpecObjName)
					Else
						strErrorDescription = "The selected Slack Connection could not be found. It may have been modified or deleted."
						GoTo LX
					End If

				Case genmSearchItemType.SQLConnection
					Dim objSQLConnections As FOXTechSQL.CSQLConnections

					'Show the SQL Connections view
					SwitchViewCenterView(genmViewCenterView.System_SQLConnection)

					'Set selected SQL connection
					objSQLConnections = mobjSession.SQLConnections
					If (objSQLConnections.ItemExists(objSearchResult.ItemGUID) = True) Then
						ucItemsView1.SetSearchItemSelection(objSearchResult.ItemGUID, genmSearchItemType.EmulatorSessionSpecObjName)
					Else
						strErrorDescription = "The selected SQL Connection could not be found. It may have been modified or deleted."
						GoTo LX
					End If

				Case genmSearchItemType.Variable
					Dim objVariables As FOXCore.CVariables

					'Show variables view
					SwitchViewCenterView(genmViewCenterView.System_Variables)

					'Set selected variable
					objVariables = mobjSession.Project.Variables
					If (objVariables.VariableExists(objSearchResult.ItemName) = True) Then
						ucItemsView1.SetSearchItemSelection(objSearchResult.ItemName, genmSearchItemType.EmulatorSessionSpecObjName)
					Else
						strErrorDescription = "The selected variable could not be found. It may have been renamed or deleted."
						GoTo LX
					End If

				Case Else
					' An unhandled item type reaches LX with an empty description, so the generic
					' message is shown.
					GoTo LX
			End Select
		End With

		GoTo LZ

LX:
		' From here on, errors are ignored so that the message and the cleanup always finish.
		On Error Resume Next

		' Cases that set no text, such as Case Else, get this generic wording.
		If (strErrorDescription = "") Then strErrorDescription = "The selected item could not be found.  It may have been moved, renamed or deleted."
		MsgBox(strErrorDescription, MsgBoxStyle.Exclamation, gstrPRODUCT_NAME_FOXTROT)

LZ:
		On Error Resume Next

		objSearchResult = Nothing
		objSearchTask = Nothing

		Exit Sub
LH:
		Dim lngErrorCode As Integer
		Dim strErrorMsg As String

		' The error is traced only when diagnostics exist and tracing is on, and it is always
		' printed. Resume Next then continues after the failing statement, so the rest of the
		' current case still runs.
		lngErrorCode = Err.Number
		strErrorMsg = Err.Description

		If (mobjDiag IsNot Nothing) Then
			If (mobjDiag.IsTraceOn = True) Then
				mobjDiag.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), lngErrorCode, strErrorMsg)
			End If
		End If

		MyPrintErr(Reflection.MethodBase.GetCurrentMethod(), lngErrorCode, strErrorMsg)

		Resume Next
	End Sub

	''' <summary>
	''' Closes the main form. A failure during Close is printed and then ignored.
	''' </summary>
	Private Sub HandleExit()
		On Error GoTo LH

		Close()

		On Error Resume Next
		Exit Sub
LH:
		Dim lngErrorCode As Integer
		Dim strErrorMsg As String

		lngErrorCode = Err.Number
		strErrorMsg = Err.Description

		MyPrintErr(Reflection.MethodBase.GetCurrentMethod(), lngErrorCode, strErrorMsg)

		Resume Next
	End Sub

	''' <summary>
	''' Keeps the items view the expression builder is using in mobjItemsView. The parameter is
	''' ByRef but is only read.
	''' </summary>
	Private Sub HandleExpressionBuilder_SetContext(ByRef objItemsView As FOXControls.ucItemsView)
		On Error GoTo LH

		mobjItemsView = objItemsView

		On Error Resume Next
		Exit Sub
LH:

		Dim lngErrorCode As Integer
		Dim strErrorMsg As String

		lngErrorCode = Err.Number
		strErrorMsg = Err.Description

		MyPrintErr(Reflection.MethodBase.GetCurrentMethod(), lngErrorCode, strErrorMsg)

		Resume Next
	End Sub

	''' <summary>
	''' Maps the expression builder view to a popup menu key on tbrMain and shows that menu at the
	''' mouse point. Views other than Data, Variables and Misc_Empty show no menu.
	''' </summary>
	Private Sub HandleExpressionBuilder_ShowContextMenu(ByVal pntMouseLoc As Point, ByVal venmView As genmExpressionBuilderView)
		On Error GoTo LH

		Select Case venmView
			Case genmExpressionBuilderView.Data
				tbrMain.ShowContextMenu(mstrMENUKEY_POPUP_DATA, pntMouseLoc)
			Case genmExpressionBuilderView.Variables
				tbrMain.ShowContextMenu(mstrMENUKEY_POPUP_VARIABLES, pntMouseLoc)
			Case genmExpressionBuilderView.Misc_Empty
				tbrMain.ShowContextMenu(mstrMENUKEY_POPUP_BLANKDATA, pntMouseLoc)
		End Select

		On Error Resume Next
		Exit Sub
LH:
		Dim lngErrorCode As Integer
		Dim strErrorMsg As String

		lngErrorCode = Err.Number
		strErrorMsg = Err.Description

		MyPrintErr(Reflection.MethodBase.GetCurrentMethod(), lngErrorCode, strErrorMsg)

		Resume Next
	End Sub
	''' <summary>
	''' Applies a publish-state change for botflow-licensed sessions. Publishing, or a new project,
	''' may first ask to save; otherwise the method unpublishes. Publish and Unpublish are called
	''' only when blnRaiseEvents is True. Every path, including early exits and errors, ends at LX,
	''' which syncs the unpublished bar with RequiresPublishing.
	''' </summary>
	Private Sub Handle_PublishValueChanged(ByVal blnPublish As Boolean, ByVal blnNewProject As Boolean, Optional ByVal blnRaiseEvents As Boolean = True)
		' This Static flag persists between calls and blocks re-entry while a save, publish or
		' unpublish is running. Every exit taken after it is set clears it, including the error
		' handler.
		Static blnInProcess As Boolean = False
		Dim blnDoResize As Boolean = False
		Dim strErrorDescription As String
		Dim blnSuccess As Boolean

		On Error GoTo LH

		'The property should not run if not a botflow license model or a publish process is already running...
		If (Not mblnBotFlowLicenseModel) Then GoTo LX
		' A re-entrant call skips the work but still falls through to LX, so the bar state is
		' refreshed.
		If (blnInProcess = True) Then GoTo LX
		blnInProcess = True

		If (mobjSession Is Nothing OrElse mobjSession.Project Is Nothing) Then
			blnInProcess = False
			GoTo LX
		End If

		'Save the Botflow after changing Publish flags...
		If (blnNewProject = True OrElse blnPublish = True) Then
			'If the Dirty flag has been set then save the project
			If (blnNewProject = False) Then
				' Only an existing project is checked, and it counts as unsaved when it is dirty
				' or its FullPath is empty. Worked example: blnPublish False with blnNewProject
				' True takes the publish branch with no prompt. blnPublish True on a dirty
				' existing project asks first, and No abandons the publish.
				If (mobjSession.Project.Dirty.Dirty = True OrElse mobjSession.Project.FullPath.Length < 1) Then
					'Ask the user if they want to save the Botflow change
					If (MsgBox("A Botflow must be saved before it can be published.  Do you want to save and publish your project?", MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, mobjSession.Lang("GENERAL_MSGBOX_TITLEBARTEXT_WARNING")) <> MsgBoxResult.Yes) Then
						blnInProcess = False
						GoTo LX
					End If

					' SaveProject returns a MsgBoxResult, and anything other than Yes stops before
					' publishing.
					Dim objSurveyResult As MsgBoxResult = mobjSession.Project.SaveProject(False, True, True, True)
					If (objSurveyResult <> MsgBoxResult.Yes) Then
						blnInProcess = False
						GoTo LX
					End If
				End If
			End If

			' With blnRaiseEvents False, as HandleBotflowUnpublished passes, the save prompt still
			' runs but Publish does not, leaving only the bar refresh.
			If (blnRaiseEvents = True) Then
				blnSuccess = mobjSession.Publish()
				If (blnSuccess = True) Then
					If (mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn) Then
						strErrorDescription = "Aft mobjSession.Publish() -> SUCCESS"
						mobjDiag.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), strErrorDescription)
					End If
				Else
					If (mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn) Then
						strErrorDescription = "Aft mobjSession.Publish() -> FAILED"
						mobjDiag.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), strErrorDescription, 0, 0, True)
					End If
				End If
			End If
		Else
			' Reached when blnPublish and blnNewProject are both False.
			If (blnRaiseEvents = True) Then
				blnSuccess = mobjSession.Unpublish()
				If (blnSuccess = True) Then
					If (mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn) Then
						strErrorDescription = "Aft mobjSession.Unpublish() -> SUCCESS"
						mobjDiag.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), strErrorDescription)
					End If
				Else
					If (mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn) Then
						strErrorDescription = "Aft mobjSession.Unpublish() -> FAILED!"
						mobjDiag.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), strErrorDescription, 0, 0, True)
					End If
				End If
			End If
		End If

		blnInProcess = False

LX:
		'Show/hide the unpublished bar under certain startup conditions and when the Botflow needs publishing...
		On Error Resume Next

		'Show/hide unpublished bar..
		mblnBotFlowRequiresPublishing = mobjSession.Project.Publish.RequiresPublishing
		' The layout changes only when RequiresPublishing disagrees with what the bar currently
		' shows, and only once startup has reached Complete. Earlier calls update
		' mblnBotFlowRequiresPublishing and leave the layout alone.
		If (mobjSession.Project.Publish.RequiresPublishing <> UcUnpublishedBar1.PublishBarVisible) Then
			blnDoResize = True
		End If
		If (blnDoResize = True) Then
			If (mvenmStartupStep = menmStartupStep.Complete) Then
				If (mobjSession.Project.Publish.RequiresPublishing = True) Then
					DoResize_Project()
					' The layout is resized before the bar is given its warning-light image key
					' and its localized captions. When publishing is no longer required, only the
					' layout is recomputed.
					UcUnpublishedBar1.ShowUnPublished("WARNING_LIGHT", mobjSession.Lang("UNPUBLISHBAR_UNPUBLISHED"), mobjSession.Lang("UNPUBLISHBAR_PUBLISH"))
				Else
					DoResize_Project()
				End If
			End If
		End If

		Exit Sub
LH:

		Dim lngErrorCode As Integer
		Dim strErrorMsg As String

		lngErrorCode = Err.Number
		strErrorMsg = Err.Description

		MyPrintErr(Reflection.MethodBase.GetCurrentMethod(), lngErrorCode, strErrorMsg)

		' The guard is cleared and control jumps to LX instead of resuming, so the rest of the
		' save or publish is abandoned but the bar is still refreshed.
		blnInProcess = False

		GoTo LX
	End Sub
#End Region

#Region " Accounts "
	''' <summary>
	''' Opens the websites dialog for botflows, or the declared items dialog otherwise, and waits
	''' for it to close. Both are then disposed.
	''' </summary>
	Private Sub HandleManageWebsitesClicked(ByVal blnIsBotFlow As Boolean)
		Dim objMyDeclairedItems As FOXControls.frmMyDeclairedItems

		objMyDeclairedItems = Nothing

		On Error GoTo LH

		If (blnIsBotFlow = True) Then
			' The botflow dialog lives in the mobjDeclairedBotflows field while it is open. It is
			' created in ManageWebsites mode and receives diagnostics, core, images, language
			' engine, license data and theme before being shown modally, owned by this form.
			mobjDeclairedBotflows = New FOXLicenseControls.frmBotflows(genmFormMode.ManageWebsites)

			With mobjDeclairedBotflows
				.Diag = mobjDiag
				.Core = mobjSession.Core
				.ImageList = ilMain
				.LanguagEngine = mobjLanguage
				.ProductKeyinfo = mobjSession.LicenseActivationHelper.ProductKeyInfo
				.LicenseActivation = mobjSession.LicenseActivationHelper.LicenseActivation
				.Theme = mobjTheme

				.ShowDialog(Me)

			End With
		Else
			' The non-botflow path shows the declared items form with BotFlow False and the
			' session, modally and without an owner.
			objMyDeclairedItems = New FOXControls.frmMyDeclairedItems

			With objMyDeclairedItems
				.BotFlow = False
				.Session = mobjSession
				.ShowDialog()
			End With
		End If

		' After either dialog returns, any form still referenced is closed, disposed and cleared
		' with errors ignored, so the field does not outlive this call.
		On Error Resume Next

		If (objMyDeclairedItems IsNot Nothing) Then
			objMyDeclairedItems.Close()

			If (objMyDeclairedItems IsNot Nothing) Then
				objMyDeclairedItems.Dispose()
				objMyDeclairedItems = Nothing
			End If
		End If

		If (mobjDeclairedBotflows IsNot Nothing) Then
			mobjDeclairedBotflows.Close()

			If (mobjDeclairedBotflows IsNot Nothing) Then
				mobjDeclairedBotflows.Dispose()
				mobjDeclairedBotflows = Nothing
			End If
		End If

		Exit Sub
LH:
		Dim lngErrorCode As Integer
		Dim strErrorMsg As String

		lngErrorCode = Err.Number
		strErrorMsg = Err.Description

		MyPrintErr(Reflection.MethodBase.GetCurrentMethod(), lngErrorCode, strErrorMsg)

		Resume Next
	End Sub

#End Region

#Region " Botflows "
	''' <summary>
	''' Marks the project as needing publishing and not published, saves it through
	''' SaveAfterPublishedChanged and traces the Boolean result. It then calls
	''' Handle_PublishValueChanged with events off, so nothing is published or unpublished. Once
	''' startup is complete, that call shows the unpublished bar if it is hidden.
	''' </summary>
	Private Sub HandleBotflowUnpublished(ByVal blnPublish As Boolean, blnNewProject As Boolean)
		On Error GoTo LH

		'mess with Botflow published properties
		With mobjSession.Project.Publish
			' These flags are set before the save and before the bar refresh, and the refresh
			' reads RequiresPublishing to decide whether to show the bar.
			.RequiresPublishing = True
			.Published = False
		End With

		If (mobjSession.Project.SaveAfterPublishedChanged = True) Then
			If (mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn) Then
				mobjDiag.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Aft Call mobjSession.Project.SaveBotfowSignature() -> SUCCESS", 1, 0, False, genmTraceLineColor.Success)
			End If
		Else
			If (mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn) Then
				mobjDiag.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Aft Call mobjSession.Project.SaveBotfowSignature() -> FAILED", 1, 0, True)
			End If
		End If

		Handle_PublishValueChanged(blnPublish, blnNewProject, False)

		On Error Resume Next
		Exit Sub
LH:
		Dim lngErrorCode As Integer
		Dim strErrorMsg As String

		lngErrorCode = Err.Number
		strErrorMsg = Err.Description

		MyPrintErr(Reflection.MethodBase.GetCurrentMethod(), lngErrorCode, strErrorMsg)

		Resume Next
	End Sub

	''' <summary>
	''' Only prints a fixed message through MyPrintMsg.
	''' </summary>
	Private Sub HandleTest()

		On Error GoTo LH

		MyPrintMsg(Reflection.MethodBase.GetCurrentMethod(), "Botflow removed")

		On Error Resume Next
		Exit Sub
LH:
		Dim lngErrorCode As Integer
		Dim strErrorMsg As String

		lngErrorCode = Err.Number
		strErrorMsg = Err.Description

		MyPrintErr(Reflection.MethodBase.GetCurrentMethod(), lngErrorCode, strErrorMsg)

		Resume Next
	End Sub
#End Region

#Region " Declare "
	''' <summary>
	''' Shows the declare dialog for a name and, for botflows, a signature. When a declaration is
	''' added it flags the session, and for botflows it also saves the project. lngCurrentThreadId
	''' is captured first.
	''' </summary>
	Private Sub HandleShowDeclareForm(ByVal strNameToDeclare As String, ByVal strSignatureToDeclare As String, ByVal blnIsEmbeddedBrowser As Boolean, ByVal blnIsBotFlow As Boolean)
		Dim lngCurrentThreadId As Integer

		lngCurrentThreadId = Threading.Thread.CurrentThread.ManagedThreadId

		On Error GoTo LH

		Dim objDeclare As New FOXControls.frmDeclare

		' For non-botflow declarations, selector targeting is stopped before the dialog opens.
		If (blnIsBotFlow = False) Then mobjSession.SelectorTargetingStopped(True)

		With objDeclare
			.Session = mobjSession
			.IsEmbeddedBrowser = blnIsEmbeddedBrowser
			.NameToDeclare = strNameToDeclare
			If (blnIsBotFlow = False) Then
				.FormMode = genmDeclareFormMode.Normal
			Else
				.FormMode = genmDeclareFormMode.BotFlow
				.SignatureToDeclare = strSignatureToDeclare
			End If
			.ShowDialog()

			' Read after the modal dialog returns. Botflow additions save the project and trace
			' the result, and both kinds set DeclarationAdded on the session.
			If (.DeclarationAddedSuccessfully = True) Then
				If (blnIsBotFlow = True) Then
					If (mobjSession.Project.SaveAfterPublishedChanged = True) Then
						If (mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn) Then
							mobjDiag.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Aft Call mobjSession.Project.SaveBotfowSignature() -> SUCCESS")
						End If
					Else
						If (mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn) Then
							mobjDiag.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Aft Call mobjSession.Project.SaveBotfowSignature() -> FAILED", 0, 0, True)
						End If
					End If
				End If

				mobjSession.DeclarationAdded = True
			End If

		End With

		'Suppress error
		On Error Resume Next

		' The form is disposed here with errors suppressed, whether or not a declaration was
		' added.
		If (objDeclare IsNot Nothing) Then
			objDeclare.Dispose()
			objDeclare = Nothing
		End If

		Exit Sub
LH:

		Dim lngErrorCode As Integer
		Dim strErrorMsg As String

		lngErrorCode = Err.Number
		strErrorMsg = Err.Description

		If (mobjDiag IsNot Nothing) Then
			If (mobjDiag.IsTraceOn = True) Then
				mobjDiag.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), lngErrorCode, strErrorMsg)
			End If
		End If

		MyPrintErr(Reflection.MethodBase.GetCurrentMethod(), lngErrorCode, strErrorMsg)

		Resume Next
	End Sub

	''' <summary>
	''' Shows the declare form in its limit-reached mode, with a botflow variant, and traces entry
	''' and exit when tracing is on.
	''' </summary>
	Private Sub Handle_ShowDeclaredLimitReachedMsg(ByVal blnIsBotFlow As Boolean)
		On Error GoTo LH

		If (mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn = True) Then
			mobjDiag.AddTraceEnter(Reflection.MethodBase.GetCurrentMethod())
		End If

		Dim objDeclare As New FOXControls.frmDeclare

		If (blnIsBotFlow = False) Then mobjSession.SelectorTargetingStopped(True)

		With objDeclare
			If (blnIsBotFlow = False) Then
				.FormMode = genmDeclareFormMode.LimitReached
			Else
				.FormMode = genmDeclareFormMode.BotFlow_ItemLimitReached
			End If
			.Session = mobjSession

			' The cursor is reset to the default before the modal dialog, so the user is not left
			' looking at another cursor over the message.
			Cursor.Current = Cursors.Default
			.ShowDialog()
		End With

		'Suppress error
		On Error Resume Next

		If (objDeclare IsNot Nothing) Then
			objDeclare.Dispose()
			objDeclare = Nothing
		End If

		' This exit trace pairs with the entry trace at the start and runs even after an error,
		' because the handler resumes here.
		If (mobjDiag Is Nothing) = False AndAlso mobjDiag.IsTraceOn Then
			mobjDiag.AddTraceExit(Reflection.MethodBase.GetCurrentMethod())
		End If

		Exit Sub
LH:
		Dim lngErrorCode As Integer
		Dim strErrorMsg As String

		lngErrorCode = Err.Number
		strErrorMsg = Err.Description

		If (mobjDiag IsNot Nothing) Then
			If (mobjDiag.IsTraceOn = True) Then
				mobjDiag.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), lngErrorCode, strErrorMsg)
			End If
		End If

		MyPrintErr(Reflection.MethodBase.GetCurrentMethod(), lngErrorCode, strErrorMsg)

		Resume Next
	End Sub
#End Region

	''' <summary>
	''' Collapses the account toolbar item and tears down the account panel after hiding its
	''' language, experience-level and theme sub panels.
	''' </summary>
	Private Sub HideAccountPanel()
		Static blnExecuting As Boolean = False

		On Error GoTo LH

		' This Static flag makes a nested call return at once, such as one made while the sub
		' panels are being hidden.
		If (blnExecuting = True) Then Exit Sub
		blnExecuting = True

		' The toolbar item is collapsed and repainted before any panel is removed.
		tbrMain.ToolbarItem(mstrMENUKEY_ACCOUNT).Expanded = False

		tbrMain.Refresh()

		' The sub panels go first: losing the focus, each looks at the account panel.
		If (mobjLanguagePanel IsNot Nothing) Then
			HideLanguagePanel()
		End If

		If (mobjExperienceLevelPanel IsNot Nothing) Then
			HideExperienceLevelPanel()
		End If

		If (mobjThemePanel IsNot Nothing) Then
			HideThemePanel()
		End If

		If (mobjAccountPanel IsNot Nothing) Then
			' The panel is removed from pnlMain before it is disposed. The field is then cleared,
			' so a later call skips this block.
			pnlMain.Controls.Remove(mobjAccountPanel)

			mobjAccountPanel.Dispose()
			mobjAccountPanel = Nothing
		End If

		' Because the handler resumes at the next statement after an error, execution still
		' reaches this line and the flag is cleared.
		blnExecuting = False

		On Error Resume Next
		Exit Sub
LH:
		Dim lngErrorCode As Integer
		Dim strErrorMsg As String

		lngErrorCode = Err.Number
		strErrorMsg = Err.Description

		MyPrintErr(Reflection.MethodBase.GetCurrentMethod(), lngErrorCode, strErrorMsg)

		Resume Next
	End Sub

End Class
