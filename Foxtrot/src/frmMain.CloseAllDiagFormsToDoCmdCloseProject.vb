' Closes the main window's open work and runs a few menu commands. One group tears down the
' diagnostic view forms and closes an open image or project. It also closes a project when the
' manager asks, reporting the exe version and bot run state back, and copies a project from a
' shared path into a local per-queue-item folder before reading it. Another group builds modal
' prompt and credential dialogs from an action's extended properties. mblnFoxtrotX switches
' between prompting or saving and closing silently, and most EH handlers log through MyPrintErr
' and resume at the next statement instead of aborting.
Option Strict Off
Option Explicit On

Imports System.Diagnostics
Imports System.IO
Imports FOXClientLicense
Imports FOXClientLicense.modLicenseConstants
Imports FOXCommonControls
Imports FOXConstants
Imports FOXControls
Imports FOXControls.frmDiag_View
Imports FOXControls.ucPropertiesView
Imports FOXControls.ucProjectView
Imports FOXControls.ucActionPanel
Imports FOXControls.ucOptionsPnl
Imports FOXControls.ucItemsView
Imports FOXControls.ucRibbonToolStrip
Imports FOXControls.ucDictionaryView
Imports FOXControls.ucInspectorView
Imports FOXControls.ucNotificationBar
Imports FOXControls.ucRunSuite
Imports FOXControls.ucExecuteScript
Imports FOXControls.ucExecuteAction
Imports FOXControls.ucExecuteFunctionBase
Imports FOXControls.ucExecuteFunction
Imports FOXCore.modCore
Imports FOXCore.modCoreFunctions
Imports FOXDiag
Imports FOXDiag.modDiag
Imports FOXEncryptionHelper
Imports FOXEnum
Imports FOXEnum.modEnumeration
Imports FOXLanguage.CLanguage
Imports FOXProject
Imports FOXProject.CProject
Imports FOXProject.CAction
Imports FOXProject.modProjCoreFunctions
Imports FOXSession
Imports FOXSession.CSessionConsts
Imports FOXTechRPABot
Imports FOXTechRPABot.CBotActionItem
Imports FOXTechRPABot.CBotActions
Imports FOXTechRPABot.CBotRunState
Imports FOXTechRPABot.modBotRunState
Imports FOXTechImages.CTarget_Images
Imports FOXTechImages.modImageClickHelperFunctions
Imports FOXTechSQL.CTarget_SQL_Server
Imports FOXTarget.modTarget
Imports FOXThemes.ThemeConstants

Partial Public Class frmMain
    Inherits Form

#Region " Global Variables "

#Region " Session "

#End Region ' Session

#Region " Controls "

#End Region ' Controls

#Region " Forms "

#Disable Warning CA2213 ' Disposable fields should be disposed
    ' Diagnostic View Windows
#Enable Warning CA2213 ' Disposable fields should be disposed

#End Region ' Forms

#Region " Splash Screen "

#End Region ' Splash Screen

#Region " Project Loading/Unloading/Copying "

#End Region ' Project Loading/Unloading/Copying

#Region " Program Settings "

#End Region ' Program Settings

#Region " File Version Info "

#End Region ' File Version Info

#End Region ' Global Variables

#Region " Subs & Functions "

#Region " Close "

    ''' <summary>
    ''' Closes, disposes and clears each diagnostic view form field in a fixed order. A field that
    ''' is already Nothing is skipped, so a second call finds every field cleared and does nothing.
    ''' </summary>
    Private Sub CloseAndDisposeAllDiagForms()

        On Error GoTo EH

        If mobjViewBrowsersForm IsNot Nothing Then
            mobjViewBrowsersForm.Close()

#Disable Warning CA1508 ' Avoid dead conditional code
            If mobjViewBrowsersForm IsNot Nothing Then
#Enable Warning CA1508 ' Avoid dead conditional code
                mobjViewBrowsersForm.Dispose()
                ' Clearing the field after Dispose keeps a later call, or the outer check, from
                ' touching a disposed form.
                mobjViewBrowsersForm = Nothing
            End If
        End If

        If mobjUIAInspectorForm IsNot Nothing Then
            mobjUIAInspectorForm.Close()

#Disable Warning CA1508 ' Avoid dead conditional code
            If mobjUIAInspectorForm IsNot Nothing Then
#Enable Warning CA1508 ' Avoid dead conditional code
                mobjUIAInspectorForm.Dispose()
                mobjUIAInspectorForm = Nothing
            End If
        End If

        If mobjViewEmulatorsForm IsNot Nothing Then
            mobjViewEmulatorsForm.Close()

#Disable Warning CA1508 ' Avoid dead conditional code
            If mobjViewEmulatorsForm IsNot Nothing Then
#Enable Warning CA1508 ' Avoid dead conditional code
                mobjViewEmulatorsForm.Dispose()
                mobjViewEmulatorsForm = Nothing
            End If
        End If

        If mobjEmulatorDictionaryForm IsNot Nothing Then
            mobjEmulatorDictionaryForm.Close()

#Disable Warning CA1508 ' Avoid dead conditional code
            If mobjEmulatorDictionaryForm IsNot Nothing Then
#Enable Warning CA1508 ' Avoid dead conditional code
                mobjEmulatorDictionaryForm.Dispose()
                mobjEmulatorDictionaryForm = Nothing
            End If
        End If

        If mobjViewWorkbooksForm IsNot Nothing Then
            mobjViewWorkbooksForm.Close()

#Disable Warning CA1508 ' Avoid dead conditional code
            If mobjViewWorkbooksForm IsNot Nothing Then
#Enable Warning CA1508 ' Avoid dead conditional code
                mobjViewWorkbooksForm.Dispose()
                mobjViewWorkbooksForm = Nothing
            End If
        End If

        If mobjViewPdfsForm IsNot Nothing Then
            mobjViewPdfsForm.Close()

#Disable Warning CA1508 ' Avoid dead conditional code
            If mobjViewPdfsForm IsNot Nothing Then
#Enable Warning CA1508 ' Avoid dead conditional code
                mobjViewPdfsForm.Dispose()
                mobjViewPdfsForm = Nothing
            End If
        End If

        If mobjRunStackForm IsNot Nothing Then
            mobjRunStackForm.Close()

#Disable Warning CA1508 ' Avoid dead conditional code
            If mobjRunStackForm IsNot Nothing Then
#Enable Warning CA1508 ' Avoid dead conditional code
                mobjRunStackForm.Dispose()
                mobjRunStackForm = Nothing
            End If
        End If

        If mobjTestStackForm IsNot Nothing Then
            mobjTestStackForm.Close()

#Disable Warning CA1508 ' Avoid dead conditional code
            If mobjTestStackForm IsNot Nothing Then
#Enable Warning CA1508 ' Avoid dead conditional code
                mobjTestStackForm.Dispose()
                mobjTestStackForm = Nothing
            End If
        End If

        If mobjLoopTrackersForm IsNot Nothing Then
            mobjLoopTrackersForm.Close()

#Disable Warning CA1508 ' Avoid dead conditional code
            If mobjLoopTrackersForm IsNot Nothing Then
#Enable Warning CA1508 ' Avoid dead conditional code
                mobjLoopTrackersForm.Dispose()
                mobjLoopTrackersForm = Nothing
            End If
        End If

        If mobjHistoryForm IsNot Nothing Then
            mobjHistoryForm.Close()

#Disable Warning CA1508 ' Avoid dead conditional code
            If mobjHistoryForm IsNot Nothing Then
#Enable Warning CA1508 ' Avoid dead conditional code
                mobjHistoryForm.Dispose()
                mobjHistoryForm = Nothing
            End If
        End If

        If mobjUnlockerStatusForm IsNot Nothing Then
            mobjUnlockerStatusForm.Close()

#Disable Warning CA1508 ' Avoid dead conditional code
            If mobjUnlockerStatusForm IsNot Nothing Then
#Enable Warning CA1508 ' Avoid dead conditional code
                mobjUnlockerStatusForm.Dispose()
                mobjUnlockerStatusForm = Nothing
            End If
        End If

        If mobjSAPInspectorForm IsNot Nothing Then
            mobjSAPInspectorForm.Close()

#Disable Warning CA1508 ' Avoid dead conditional code
            If mobjSAPInspectorForm IsNot Nothing Then
#Enable Warning CA1508 ' Avoid dead conditional code
                mobjSAPInspectorForm.Dispose()
                mobjSAPInspectorForm = Nothing
            End If
        End If

        On Error Resume Next

        Exit Sub

EH:
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)

        ' Resume Next returns to the statement after the one that failed. An error in one form's
        ' Close therefore still leads on to its re-check and Dispose, and to the remaining forms.
        Resume Next

    End Sub

    ''' <summary>
    ''' Returns True when there is nothing to close, that is, no session or no open image. In
    ''' FoxtrotX mode the image is closed without prompting or saving and True is returned.
    ''' Otherwise the result of CloseImage, called with the form's prompt-for-dirty-save and
    ''' autosave flags, is passed back unchanged.
    ''' </summary>
    Private Function CloseOpenImage() As Boolean

        Dim intErrNum As Integer
        Dim strErrDesc As String

        On Error GoTo EH

        ' Both guards jump to VariablesNotConfigured, which reports success, so callers treat "no
        ' image" the same as "image closed".
        If mobjSession Is Nothing Then GoTo VariablesNotConfigured
        If mobjSession.Target.Target_Images.IsImageOpen = False Then GoTo VariablesNotConfigured

        If mblnFoxtrotX Then

            ' If the form is running in FoxtrotX just close the open image, do not save it.
            ' We never overwrite a .PNG or .BMP File from the Developer. We can write these image files locally, but we should never save them back to the original path passed in to FoxtrotX.
            mobjSession.Target.Target_Images.CloseImage(False, False, "", True)
            ' Set after the call rather than from its result, so a logged error in CloseImage
            ' still yields True, because Resume Next continues on this line.
            CloseOpenImage = True

        Else

            ' If CloseImage raises an error, no value is assigned. Resume Next then goes on to the
            ' GoTo, and the function returns its default False.
            CloseOpenImage = mobjSession.Target.Target_Images.CloseImage(mblnPromptForDirtySave, mblnAutoSave, "", True)

        End If

        GoTo CleanUp

VariablesNotConfigured:
        CloseOpenImage = True

CleanUp:
        On Error Resume Next ' We don't really care about errors in the CleanUp process.

        If mobjDiag Is Nothing Then

            GoTo ExitRoutine

        ElseIf mobjDiag.IsTraceOn = False Then

            GoTo ExitRoutine

        Else

            mobjDiag.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.Black, -1)

        End If

ExitRoutine:
        Exit Function

EH:
        intErrNum = Err.Number
        strErrDesc = Err.Description

        If mobjDiag IsNot Nothing Then
            If mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 0, genmTraceLineColor.Red, -1)
        End If

        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc)

        ' After logging, execution resumes at the statement after the failing one, so the method
        ' still reaches CleanUp and returns whatever value was set by then.
        Resume Next

    End Function

    ''' <summary>
    ''' Closes the session's project and returns whether that succeeded; no session or no project
    ''' counts as already closed and returns True. With a user interface, the project's CloseProject
    ''' runs with the prompt-for-dirty-save and autosave flags and its result is returned, so
    ''' DoCmd_CloseProject can trace a False. In FoxtrotX mode the first three arguments are False
    ''' and the result is always True.
    ''' </summary>
    Private Function CloseProject() As Boolean

        Dim intErrNum As Integer
        Dim strErrDesc As String

        On Error GoTo EH

        If mobjDiag IsNot Nothing Then
            If mobjDiag.IsTraceOn Then mobjDiag.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.Black, -1)
        End If

        If mobjSession Is Nothing Then GoTo CalledClosed
        If mobjSession.Project Is Nothing Then GoTo CalledClosed

        ' If running with no user interface it won't ever prompt for save project changes.
        If mblnFoxtrotX = False Then
            CloseProject = mobjSession.Project.CloseProject(True, mblnPromptForDirtySave, mblnAutoSave, True, True)
        Else
            ' The call's own result is ignored, and True is set on the next line. That line is
            ' still reached if the call raises an error, because Resume Next continues there.
            mobjSession.Project.CloseProject(False, False, False, True, True)
            CloseProject = True
        End If

        GoTo CleanUp

CalledClosed:
        CloseProject = True

CleanUp:

        On Error Resume Next

        If mobjDiag IsNot Nothing Then
            If mobjDiag.IsTraceOn Then mobjDiag.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.Black, -1)
        Else
            GoTo ExitRoutine
        End If

ExitRoutine:
        Exit Function

EH:
        intErrNum = Err.Number
        strErrDesc = Err.Description

        If mobjDiag IsNot Nothing Then
            If mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 0, genmTraceLineColor.Red, -1)
        End If

        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc)

        Resume Next

    End Function

    ''' <summary>
    ''' Closes the open project for the manager and returns a three-element array: index 0 is the
    ''' exe version string, 1 the current BotRunState and 2 its BotRunState_Detail. The version is
    ''' read before any close step. The run state is read in CleanUp, after the close and the
    ''' AfterCloseProject handling, so it reflects the state those steps leave behind.
    ''' </summary>
    Private Function CloseProjectFromMgr(ByVal intThreadID As Integer) As Object()

        ' An upper bound of 2 gives indexes 0 to 2, one slot for each returned value.
        Dim objReturnArray(2) As Object
        Dim intErrNum As Integer
        Dim strErrDesc As String

        On Error GoTo EH

        ' The function's result stays Nothing until CleanUp assigns the filled array.
        CloseProjectFromMgr = Nothing
        objReturnArray(0) = mobjSession.SessionSettings.GetExeVersionAsString

        ' Close the project if it is open
        If mobjDiag IsNot Nothing Then
            If mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Bef -> call to  mobjProject.CloseProject(False, False, False, False, False", 0, 0, False, genmTraceLineColor.Black, True, False, -1)
        End If
        ' The close is skipped when no project is open, and all five arguments are False, unlike
        ' the True values CloseProject passes from the main window.
        If mobjSession.Project.IsProjectOpen Then mobjSession.Project.CloseProject(False, False, False, False, False)
        If mobjDiag IsNot Nothing Then
            If mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Aft -> call to mobjProject.CloseProject(False, False, False, False, False", 0, 0, False, genmTraceLineColor.Black, True, False, -1)
        End If

        ' CloseProjectFromMgr is actually being called by the BotThread and not by the Main thread.
        ' But instead of raising a separate event "AfterCloseProjectFromMgr" I am going to reset all of the UI and allow it to
        ' update the UI in case that was the thread that had an active run going on.

        If mobjDiag IsNot Nothing Then
            If mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Bef -> RaiseEvent AfterCloseProject()", 0, 0, False, genmTraceLineColor.Black, True, False, -1)
        End If
        ' The handler runs synchronously on the calling thread before CleanUp reads the run state,
        ' so the returned state includes whatever the handler changes.
        mobjSession_AfterCloseProject(True)

        GoTo CleanUp

' Unlike the other handlers in this file, this one has no Resume Next; after logging it falls
' straight into CleanUp. The first error therefore skips all remaining close steps, yet the caller
' still receives the array. If the version read itself fails, index 0 stays Nothing.
EH:
        intErrNum = Err.Number
        strErrDesc = Err.Description

        If mobjDiag IsNot Nothing Then
            If mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 0, genmTraceLineColor.Red, intThreadID)
        End If

        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc)

CleanUp:

        On Error Resume Next

        objReturnArray(1) = mobjBotRunState.BotRunState
        objReturnArray(2) = mobjBotRunState.BotRunState_Detail
        CloseProjectFromMgr = objReturnArray

        If mobjDiag IsNot Nothing Then
            If mobjDiag.IsTraceOn Then
                mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "RETURN the BotRunState: " & mobjBotRunState.BotRunState.ToString & ")", 0, 0, False, genmTraceLineColor.Black, True, False, intThreadID)
                mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "RETURN the BotRunState_Detail: " & mobjBotRunState.BotRunState_Detail.ToString & ")", 0, 0, False, genmTraceLineColor.Black, True, False, intThreadID)
            End If
        Else
            GoTo ExitRoutine
        End If

        ' This exit trace sits outside the Nothing check but runs only when mobjDiag exists,
        ' because the Else branch above jumps past it to ExitRoutine.
        If mobjDiag.IsTraceOn Then mobjDiag.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.Black, intThreadID)

ExitRoutine:
    End Function

    ''' <summary>
    ''' Copies a .fox project from a shared path into a local folder named after the queue item and
    ''' reads it from there. Returns True only when the source exists, the folder is created, the
    ''' copy is found at its new path and ReadProject succeeds; every other outcome is traced and
    ''' returns False. intErrorCode and strErrorDescription are written only when an error reaches
    ''' EH, so a plain failure such as a missing source leaves the caller's values as passed.
    ''' </summary>
    Private Function CopyProjectFromMgrShare(ByVal strSharedFilePath As String, ByVal strFileName As String, intQueueItemID As Integer, ByRef intErrorCode As Integer, ByRef strErrorDescription As String) As Boolean

        Dim strUniqueFolderName As String
        Dim strUserProfileFolder As String
        Dim strNewFoxSharedFilePath As String
        Dim blnProjectRead As Boolean

        ' The managed thread ID tags each trace line so entries from this call can be told apart
        ' from those of other threads.
        Dim intThreadID As Integer = Threading.Thread.CurrentThread.ManagedThreadId
        Dim intErrNum As Integer
        Dim strErrDesc As String

        strUniqueFolderName = ""
        strNewFoxSharedFilePath = ""
        strUserProfileFolder = ""

        On Error GoTo EH

        CopyProjectFromMgrShare = False

        If mobjDiag IsNot Nothing Then
            If mobjDiag.IsTraceOn Then mobjDiag.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.Black, intThreadID)
        End If
        ' Only logs whether the session and its project exist. Nothing here stops the method when
        ' they are Nothing, and a later use of them raises an error handled by EH.
        If mobjDiag IsNot Nothing Then
            If mobjDiag.IsTraceOn Then
                If mobjSession IsNot Nothing Then
                    mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "mobjSession IsNot Nothing", 0, 0, False, genmTraceLineColor.Black, True, False, intThreadID)
                    If mobjSession.Project IsNot Nothing Then mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "mobjSession.Project IsNot Nothing", 0, 0, False, genmTraceLineColor.Black, True, False, intThreadID) Else mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "mobjSession.Project is NOTHING!", 0, 0, False, genmTraceLineColor.Black, True, False, intThreadID)
                Else
                    mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "mobjSession is NOTHING!", 0, 0, False, genmTraceLineColor.Black, True, False, intThreadID)
                End If
            End If
        End If

        If File.Exists(strSharedFilePath) Then
            If mobjDiag IsNot Nothing Then
                If mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The Source .Fox Project file EXISTS -> (" & strSharedFilePath & ")", 0, 0, False, genmTraceLineColor.Black, True, False, intThreadID)
            End If

            ' Make a new unique folder in the SharedMgrData folder of the program data folder
            strUniqueFolderName = mobjSession.FTWin32Helper.GetFoxtrotProgramDataFolder() & "SharedMgrData\" & intQueueItemID

            ' Change the strNewFoxSharedFilePath
            strNewFoxSharedFilePath = System.IO.Path.Combine(strUniqueFolderName, strFileName)

            ' strUniqueFolderName is built by plain concatenation, so no separator is added after
            ' the program data folder; only the file name is joined with Path.Combine. For queue
            ' item 42 and file "Bot.fox", the folder ends in "SharedMgrData\42" and the target in
            ' "SharedMgrData\42\Bot.fox".
            If mobjSession.FTWin32Helper.CreateFolderPath(strUniqueFolderName, strUserProfileFolder) Then

                ' SUCCESS: CreateFolderPath()
                If mobjDiag IsNot Nothing Then
                    ' The copy that follows uses overwrite False. If the target already exists
                    ' from an earlier run with the same queue item ID, File.Copy throws an
                    ' IOException, and EH stores it in the ByRef error outputs. Resume Next then
                    ' reaches the Exists check, which finds the existing file and reads that one.
                    If mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Aft -> CreateFolderPath(" & strUniqueFolderName & ") -> Success!", 0, 0, False, genmTraceLineColor.Black, True, False, intThreadID)
                End If

                ' SUCCESS: CreateFolderPath()
                ' Copy the file from the shared location to the local path.
                File.Copy(strSharedFilePath, strNewFoxSharedFilePath, False)
                ' The project must be read again to update the current path of the project to the new path.
                If File.Exists(strNewFoxSharedFilePath) Then
                    If mobjDiag IsNot Nothing Then
                        If mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Successfully Copied File From -> (" & strSharedFilePath & ") -> To -> (" & strNewFoxSharedFilePath & ")", 0, 0, False, genmTraceLineColor.Black, True, False, intThreadID)
                    End If
                    ' SUCCESS: File.Copy()

                    ' Now we MUST read the project 
                    blnProjectRead = mobjSession.Project.ReadProject(strNewFoxSharedFilePath, False, False, True, True, True, True, True, True, True, True, True, True, True, True, True, True, genmProjectReadType.ProjectDefaultBot, True, True, True)
                    ' Only a successful ReadProject of the local copy sets True; every other path
                    ' keeps the False assigned at the start.
                    If blnProjectRead Then
                        CopyProjectFromMgrShare = True
                        If mobjDiag IsNot Nothing Then
                            If mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Call Succeeded to -> mobjSession.Project.ReadProject(" & strNewFoxSharedFilePath & ")", 0, 0, False, genmTraceLineColor.Black, True, False, intThreadID)
                        End If

                    Else
                        ' FAILED: mobjSession.Project.ReadProject(strNewFoxSharedFilePath)
                        If mobjDiag IsNot Nothing Then
                            If mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Call Failed to -> mobjSession.Project.ReadProject(" & strNewFoxSharedFilePath & ")", 0, 0, False, genmTraceLineColor.Black, True, False, intThreadID)
                        End If
                    End If

                Else
                    ' FAILED: File.Copy() -> The File is Missing
                    If mobjDiag IsNot Nothing Then
                        If mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Failed to Copy File From -> (" & strSharedFilePath & ") -> To -> (" & strNewFoxSharedFilePath & ")", 0, 0, False, genmTraceLineColor.Black, True, False, intThreadID)
                    End If

                End If

            Else
                ' FAILED: CreateFolderPath()
                If mobjDiag IsNot Nothing Then
                    If mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Aft -> CreateFolderPath(" & strUniqueFolderName & ") -> Failed!", 0, 0, False, genmTraceLineColor.Black, True, False, intThreadID)
                End If
            End If

        Else
            ' FAILED: The Source .Fox Project file DOES NOT EXIST
            If mobjDiag IsNot Nothing Then
                If mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The Source .Fox Project file does NOT exist -> (" & strSharedFilePath & ")", 0, 0, False, genmTraceLineColor.Black, True, False, intThreadID)
            End If
        End If

CleanUp:
        On Error Resume Next

        If mobjDiag IsNot Nothing Then
            If mobjDiag.IsTraceOn Then mobjDiag.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), "Return(" & CopyProjectFromMgrShare & "), intErrorCode(" & intErrorCode & "), strErrorDescription(" & strErrorDescription & ")", 0, genmTraceLineColor.Black, intThreadID)
        End If

        Exit Function

EH:
        intErrNum = Err.Number
        strErrDesc = Err.Description
        ' The error number and text go into the ByRef outputs, so the caller sees the last error
        ' raised even when later steps succeed and the function returns True.
        intErrorCode = intErrNum
        strErrorDescription = strErrDesc

        If mobjDiag IsNot Nothing Then
            If mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 0, genmTraceLineColor.Red, -1)
        End If

        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc)

        Resume Next

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    End Function
#Enable Warning BC42105 ' Function doesn't return a value on all code paths

#End Region ' Close

#Region " Prompt Functions "

    ''' <summary>
    ''' Shows a modal frmPrompt configured from the action's PROMPT extended properties and hands
    ''' the answer back through the ByRef parameters. Title, message, default value and the length,
    ''' minimum and maximum strings pass through TranslateEntireString; flags and format are
    ''' converted directly. OK yields mmrOK with the form's InputValue, and any other dialog result
    ''' yields mmrCancel with an empty string.
    ''' </summary>
    Private Sub DisplayFormPrompt(ByRef ObjAction As CAction, ByRef strValue As String, _
   ByRef Response As genmMsgBoxResult, ByRef blnSuccess As Boolean)

        Dim strTitle As String
        Dim strMessage As String
        Dim blnHideCancelButton As Boolean
        Dim blnRequireConfirmation As Boolean
        Dim blnMaskInput As Boolean
        Dim enmShowPromptFormat As genmShowPromptFormat
        Dim blnShowDefaultValue As Boolean
        Dim strDefaultValue As String

        ' Text / Numeric Options
        Dim blnMultiline As Boolean
        Dim blnAllowBlank As Boolean
        Dim blnLimitLength As Boolean
        Dim strLengthLimit As String

        ' Numeric Options
        Dim blnEnforceMin As Boolean
        Dim strMin As String
        Dim blnEnforceMax As Boolean
        Dim strMax As String
        Dim blnCurrency As Boolean

        Dim objForm As frmPrompt
        Dim strSendInputTo As String
        Dim strSendResponseTo As String
        Dim intErrNum As Integer
        Dim strErrDesc As String

        ' Every option starts from a default, so settings not read for the chosen format reach the
        ' form as False or empty.
        strTitle = String.Empty
        strMessage = String.Empty
        blnHideCancelButton = False
        blnRequireConfirmation = False
        blnMaskInput = False
        blnShowDefaultValue = False
        strDefaultValue = String.Empty

        ' Text / Numeric Options
        blnMultiline = False
        blnAllowBlank = False
        blnLimitLength = False
        strLengthLimit = String.Empty

        ' Numeric Options
        blnEnforceMin = False
        strMin = String.Empty
        blnEnforceMax = False
        strMax = String.Empty
        blnCurrency = False

        strSendInputTo = String.Empty
        strSendResponseTo = String.Empty

        On Error GoTo EH

        objForm = New frmPrompt

        With ObjAction

            strTitle = CStr(.ExtProp("PROMPTTITLE"))
            strTitle = mobjSession.Core.TranslateEntireString(strTitle)
            strMessage = CStr(.ExtProp("PROMPTMESSAGE"))
            strMessage = mobjSession.Core.TranslateEntireString(strMessage)
            blnHideCancelButton = CBool(.ExtProp("PROMPTHIDECANCELBUTTON"))
            blnRequireConfirmation = CBool(.ExtProp("PROMPTREQUIRECONFIRMATION"))
            blnMaskInput = CBool(.ExtProp("PROMPTMASKINPUT"))
            ' DirectCast converts only a value already stored as this enum or its underlying type.
            ' Anything else raises an error that EH logs, after which the format keeps its default
            ' value.
            enmShowPromptFormat = DirectCast(.ExtProp("PROMPTFORMAT"), genmShowPromptFormat)
            blnShowDefaultValue = CBool(.ExtProp("PROMPTSHOWDEFAULTVALUE"))
            strDefaultValue = CStr(.ExtProp("PROMPTDEFAULTVALUE"))
            strDefaultValue = mobjSession.Core.TranslateEntireString(strDefaultValue)

            ' Select based on the Format
            Select Case enmShowPromptFormat
                ' Only the TextNumber and Numeric formats read extra options; for any other format
                ' those options keep their defaults.
                Case genmShowPromptFormat.TextNumber

                    blnMultiline = CBool(.ExtProp("PROMPTMULTILINE"))
                    blnAllowBlank = CBool(.ExtProp("PROMPTALLOWBLANK"))
                    blnLimitLength = CBool(.ExtProp("PROMPTLIMITLENGTH"))
                    strLengthLimit = CStr(.ExtProp("PROMPTLENGTH"))
                    strLengthLimit = mobjSession.Core.TranslateEntireString(strLengthLimit)

                Case genmShowPromptFormat.Numeric

                    blnEnforceMin = CBool(.ExtProp("PROMPTENFORCEMIN"))
                    strMin = CStr(.ExtProp("PROMPTMIN"))
                    strMin = mobjSession.Core.TranslateEntireString(strMin)
                    blnEnforceMax = CBool(.ExtProp("PROMPTENFORCEMAX"))
                    strMax = CStr(.ExtProp("PROMPTMAX"))
                    strMax = mobjSession.Core.TranslateEntireString(strMax)
                    blnCurrency = CBool(.ExtProp("PROMPTCURRENCY"))

            End Select

            ' These two targets are read as raw text, without TranslateEntireString.
            strSendInputTo = CStr(.ExtProp("PROMPTSENDINPUTTO"))
            strSendResponseTo = CStr(.ExtProp("PROMPTSENDRESPONSETO"))

        End With

        With objForm
            .Session = mobjSession

            .Message = strMessage
            .Title = strTitle
            .HideCancelButton = blnHideCancelButton
            .RequireConfirmation = blnRequireConfirmation
            .MaskInput = blnMaskInput
            .ShowPromptFormat = enmShowPromptFormat
            .ShowDefaultValue = blnShowDefaultValue
            .DefaultMessage = strDefaultValue

            ' Text / Numeric Options
            .Multiline = blnMultiline
            .AllowBlank = blnAllowBlank
            .LimitLength = blnLimitLength
            .LengthLimit = strLengthLimit

            ' Numeric Options
            .EnforceMin = blnEnforceMin
            .Min = strMin
            .EnforceMax = blnEnforceMax
            .Max = strMax
            .Currency = blnCurrency


            ' ShowDialog blocks until the user closes the form, after which the form's
            ' DialogResult is read.
            .ShowDialog()

            If .DialogResult = Windows.Forms.DialogResult.OK Then
                Response = genmMsgBoxResult.mmrOK
                strValue = .InputValue
            Else
                Response = genmMsgBoxResult.mmrCancel
                strValue = ""
            End If

        End With

        ' Errors resume at the next statement, so this line is also reached after a logged error,
        ' and blnSuccess becomes True whenever the method runs to its end.
        blnSuccess = True

CleanUp:

        On Error Resume Next

        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here on
        ' both the normal and the error path.
        If objForm IsNot Nothing Then
            objForm.Dispose()
            objForm = Nothing
        End If

        Exit Sub

EH:
        intErrNum = Err.Number
        strErrDesc = Err.Description

        If mobjDiag IsNot Nothing Then
            If mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 0, genmTraceLineColor.Red, -1)
        End If

        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc)

        Resume Next

    End Sub

    ''' <summary>
    ''' Shows a modal frmPromptCredential for the credential named in strCredential and returns the
    ''' entered user name and password through the ByRef parameters. On any result other than OK,
    ''' both are empty and Response is mmrCancel.
    ''' </summary>
    Private Sub DisplayFormPromptCredential(ByRef ObjAction As CAction, ByRef strCredential As String, _
   ByRef strUsername As String, ByRef strPassword As String, _
   ByRef Response As genmMsgBoxResult, ByRef blnSuccess As Boolean)

        Dim objForm As frmPromptCredential
        Dim intErrNum As Integer
        Dim strErrDesc As String

        On Error GoTo EH

        objForm = New frmPromptCredential

        With objForm

            .Session = mobjSession
            .Credential = strCredential

            .ShowDialog()

            If .DialogResult = Windows.Forms.DialogResult.OK Then
                Response = genmMsgBoxResult.mmrOK
                strUsername = .InputUsername
                strPassword = .InputPassword
            Else
                Response = genmMsgBoxResult.mmrCancel
                strUsername = ""
                strPassword = ""
            End If

        End With

        blnSuccess = True

CleanUp:

        On Error Resume Next

        If objForm IsNot Nothing Then
            objForm.Dispose()
            objForm = Nothing
        End If

        Exit Sub

EH:
        intErrNum = Err.Number
        strErrDesc = Err.Description

        If mobjDiag IsNot Nothing Then
            If mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 0, genmTraceLineColor.Red, -1)
        End If

        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc)

        Resume Next

    End Sub

#End Region ' Prompt Functions

#Region " Password Security "

    ''' <summary>
    ''' Users whose account is flagged CannotChangePassword only get a warning. Everyone else goes
    ''' to AppSecurity.ChangePassword with their profile ID and this window's handle as a 32-bit
    ''' integer.
    ''' </summary>
    Private Sub DoCmd_ChangePassword()

        On Error GoTo EH

        If mobjSession.CurrentUser.CannotChangePassword Then
            MsgBox("The password on this account may not be changed.", MsgBoxStyle.Exclamation, "Warning")
        Else
            mobjSession.Core.AppSecurity.ChangePassword(mobjSession.CurrentUser.ProfileID, Me.Handle.ToInt32)
        End If

CleanUp:
        On Error Resume Next

        Exit Sub

EH:
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)

        Resume Next

    End Sub

#End Region ' Password Security

#Region " Check For Updates "

    ''' <summary>
    ''' Asks the license activation helper for a version update only when the edition ID is 34.
    ''' Then, if the notification bar is set to display, it makes the bar visible, re-lays out the
    ''' main window for the current startup step and shows the notification from the stored
    ''' version-update fields.
    ''' </summary>
    Private Sub DoCmd_CheckForUpdates()

        Dim objProductInfo As ProductInfo

        objProductInfo = Nothing

        On Error GoTo EH

        With mobjSessionStarter.LicActivationHelper

            If mobjSessionStarter.LicActivationHelper.Edition.EditionID = 34 Then
                .CheckProductVersionUpdate(True, objProductInfo, True)
            End If
        End With

        If mblnDisplayNotificationBar = True Then

            With ucNotificationBar1
                .Visible = True
                .Enabled = True
            End With

            ' Only the Complete and ProjectLoaded steps trigger a resize; at any other startup
            ' step the bar is shown without re-laying out the window.
            Select Case mvenmStartupStep

                Case menmStartupStep.StartupStep_Complete

                    Call DoResize_Home()

                Case menmStartupStep.StartupStep_ProjectLoaded

                    Call DoResize_Project()

            End Select

            ucNotificationBar1.ShowNotification(mvenmProductVersionUpdate, mstrNotificationBarIconKey, mstrNotificationBarText, mstrNotificationBarLinkText)
        End If

CleanUp:

        On Error Resume Next

        objProductInfo = Nothing

        Exit Sub

EH:
        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)

        Resume Next

    End Sub

#End Region ' Check For Updates

#Region " Close Database A/C Info "

    ''' <summary>
    ''' Closes the database through the items view, passing True, and traces entry and exit. An
    ''' error is logged, and execution resumes after the failing statement.
    ''' </summary>
    Private Sub DoCmd_CloseDatabase()

        Dim intErrNum As Integer
        Dim strErrDesc As String

        On Error GoTo EH

        If mobjDiag IsNot Nothing Then
            If mobjDiag.IsTraceOn Then mobjDiag.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.Black, -1)
        End If

        ucItemsView1.CloseDatabase(True)

        On Error Resume Next

        If mobjDiag IsNot Nothing Then
            If mobjDiag.IsTraceOn Then mobjDiag.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.Black, -1)
        End If

        Exit Sub

EH:
        intErrNum = Err.Number
        strErrDesc = Err.Description

        If mobjDiag IsNot Nothing Then
            If mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 0, genmTraceLineColor.Red, -1)
        End If

        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc)

        Resume Next

    End Sub

#End Region ' Close Database A/C Info

#Region " Close Project A/C Info "

    ''' <summary>
    ''' Menu-level wrapper around CloseProject. A False result is only traced in red; no message is
    ''' shown to the user and nothing is returned to the caller.
    ''' </summary>
    Private Sub DoCmd_CloseProject()

        Dim intErrNum As Integer
        Dim strErrDesc As String

        On Error GoTo EH

        If mobjDiag IsNot Nothing Then
            If mobjDiag.IsTraceOn Then mobjDiag.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.Black, -1)
        End If

        ' Try to close the project
        If CloseProject() = False Then
            If mobjDiag IsNot Nothing Then
                If mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The call to frmMain.DoCmd_CloseProject() FAILED.", 0, 0, True, genmTraceLineColor.Red, True, False, -1)
            End If
        End If

        On Error Resume Next
        If mobjDiag IsNot Nothing Then
            If mobjDiag.IsTraceOn Then mobjDiag.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.Black, -1)
        End If

        Exit Sub

EH:
        intErrNum = Err.Number
        strErrDesc = Err.Description

        If mobjDiag IsNot Nothing Then
            If mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 0, genmTraceLineColor.Red, -1)
        End If

        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc)

        Resume Next

    End Sub

#End Region ' Close Project A/C Info

#End Region ' Subs & Functions

End Class
