Option Explicit On
Option Strict On

Imports FOXClientLicense.modLicense
Imports FOXCommonControls
Imports FOXConstants.modConstants
Imports FOXControls
Imports FOXControls.modControls
Imports FOXCore.modCoreUtils
Imports FOXDiag
Imports FOXDiag.modDiag
Imports FOXEnum.modEnum
Imports FOXLanguage.modLanguage
Imports FOXProject.modProjectUtils
Imports FOXSession
Imports FOXSession.modSession
Imports FOXTargetTech.modTargetTech
Imports FOXTechRPABot
'System.IO is needed to allow Directory/File calls to avoid ambiguity between two different
'classes with the same name in different namespaces.
Imports System.IO
Imports FOXTechImages.modTechImages
Imports FOXTechEmail
Imports System.Runtime.InteropServices
Imports FOXCore
Imports FOXTimer
Imports FOXLicenseControls.frmUpgrade

Partial Public Class frmMain
  Inherits System.Windows.Forms.Form

  Private Delegate Function CloseProjectDelegate(ByVal intThreadID As Integer) As Object()
  Private Delegate Function CopyProjectFromMgrShareDelegate(ByVal strSharedFilePath As String, ByVal strFileName As String, ByVal intQueueItemID As Integer, ByRef intErrorCode As Integer, ByRef strErrorDescription As String) As Boolean
  Private Delegate Function PauseRunningBotDelegate(ByVal intThreadID As Integer) As Object()
  Private Delegate Function ProcessBotRecordDelegate(ByRef objRecord As FOXTechRPABot.CRecord) As Object()
  Private Delegate Function ReceiveProjectFromMgrDelegate(ByRef objRemotableProjectCore As FOXProject.CRemotableProjectCore, ByVal strProjectID As String, ByRef intErrorCode As Integer, ByRef strErrorDescription As String, ByVal strProjectName As String) As Boolean
  Private Delegate Function RecoverErroredBotDelegate(ByVal venmBotStateDetail As FOXEnum.genmBotRunState_Detail, ByVal intThreadID As Integer) As Object()
  Private Delegate Function ResumeRunningBotDelegate(ByVal intThreadID As Integer) As Object()
  Private Delegate Function RunAfterTaskDelegate(ByVal intThreadID As Integer) As Object()
  Private Delegate Function RunSoloJobDelegate(ByVal intThreadID As Integer) As Object()

  Private Enum menmFoxtrotLogoPosition As Integer
    Middle = 0
    Top = 1
  End Enum

  Private Enum menmSearchToolsMode As Integer
    Off = 0
    Toolbar = 1
    Pane = 2
  End Enum

  '------------------------------------------------------------------------------
  'ABSTRACT:  Runs the automated test project when the build definition asks for it,
  '           then shuts down.
  'SYNTAX:    Private Sub RunTestCode()
  'RETURNS:   Nothing
  '------------------------------------------------------------------------------
  Private Sub RunTestCode()
    '------------------------------------------------------------------------------
    On Error GoTo ErrorHandler
    '------------------------------------------------------------------------------
    If mobjSession IsNot Nothing Then
      '*** FOR LEGACY and AUTOMATION/TANDEM ONLY ***
      'Determine if Automated Tests should be run.
      If mobjSession.BuildDef.RunAutomatedTests Then
        'Locate AutomatedTaskTests project path relative to the
        'current directory to avoid hard coding paths.
        'The path includes "\.." to account for the directory structure.
        mobjSession.Project.OpenProject(Me.Handle, Path.GetFullPath(My.Application.Info.DirectoryPath & "\..\..\FOXFiles\AutomatedTaskTests.fox"),
                                       True, False, False, True, True, False, False, False)
        ' Reset to False before the run so that a run which never sets it reads back as a failed
        ' test.
        mobjSession.Project.Variables.Variable("AutomatedTestResults").SetValue(False, True)
        mobjSession.Run.RunState = genmRunState.RunEverything
        ' Run speed for the test run.
        mobjSession.Run.RunSpeed = 12
        ' The result is read on the next line, so the test outcome depends on this call returning
        ' only after the project has run.
        mobjSession.Run.RunScriptProject(False, False)
        'Results should be True in the project file on disk.
        mblnTestsPassed = CBool(mobjSession.Project.Variables.Variable("AutomatedTestResults").Value(False))
        'Prevent unwanted prompting for save since we changed the variable value at runtime
        'but did not modify the FOX source.
        mblnPromptForDirtySave = False
        'Exit and shut down.
        Me.Close()
      End If
      '------------------------------------------------------------------------------
      'If we are running FT in legacy mode, let FT know that this is what we are doing
      If (mobjSession.FTWin32Helper IsNot Nothing) Then
        ' This still runs in a test run, because Me.Close() does not leave this method.
        mobjSession.FTWin32Helper.RunningAsEXE()
      End If
      '------------------------------------------------------------------------------
    End If
On Error Resume Next
Exit Sub
'------------------------------------------------------------------------------
ErrorHandler:
' The error number and text are copied first so that later calls cannot clear Err before they are
' logged.
Dim lngNumber As Integer
Dim strDescription As String
lngNumber = Err.Number
strDescription = Err.Description
MyPrintErr(Reflection.MethodInfo.GetCurrentMethod, lngNumber, strDescription)
' Resumes at the statement after the one that failed, so one failing step is logged and the rest
' still run, including Close and the helper notice.
Resume Next
End Sub

End Class
