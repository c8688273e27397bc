' Helps a host program work with the Foxtrot.exe engine. It finds the engine on disk, starts it or
' passes commands to a running copy, keeps temporary local copies of .fsp script project files,
' reads and writes a "Name: value" preferences text file, and keeps a shortcut in the user's
' Startup folder. The constructor creates the Win32 helper objects that nearly every method uses
' for file and path work. The host assigns Diagnostics, NotifyIcon, ScriptProject and User before
' calling the methods that use them. StartFoxtrotOne and PassDDECommandToFoxtrotOne raise a
' waiting flag, show the busy icon, and loop until the flag is cleared through its Waiting...
' property or a timeout passes, then restore the normal icon. Preference reads go through
' InitalizeFoxtrotExtenderPrefs, which moves an older prefs file into the program-data folder by
' way of SaveToFile.
Imports System.IO
Imports EvlaRo
Imports MiraRex
Imports FTTimer
Imports FTWin32
Imports FenreBex
Imports FTScriptProject
Imports GalvoTra
Imports JalriRel

''' <summary>
''' ComClass exposes the public members of this class to COM clients, which also requires the public
''' parameterless constructor New below.
''' </summary>
<ComClass()>
Public Class CHelper

    ''' <summary>
    ''' Only InitalizeUserObject reads this constants table, to get the default user name.
    ''' </summary>
    Private mobjConst As MiraRex.CConstants
    ''' <summary>
    ''' Stays Nothing until the Diagnostics property is set. Most methods test it before tracing,
    ''' but StartFoxtrotOne reads FTDiagMode directly. If it is unset there, that method drops to
    ''' its error handler and returns False without launching anything.
    ''' </summary>
    Private mobjDiagnostics As CDiag = Nothing
    ''' <summary>
    ''' Created in New and used by almost every method for file existence, path splitting, app
    ''' launching and folder lookups.
    ''' </summary>
    Private mobjFTWin32 As CWin32Helper = Nothing
    Private mobjFenreBex As CWin32APIHelper = Nothing
    Private mobjScriptProject As CScriptProject = Nothing
    Private mobjUser As JalriRel.CUser = Nothing

    ''' <summary>
    ''' Set by the host. The two waiting methods switch its icon to the busy image and back.
    ''' </summary>
    Private mobjNotifyIcon As NotifyIcon

    Private mblnApplyCheckForScriptProjectUpdates As Boolean = False

    Private mintFoxtrotXHandle As Integer = 0
    Private mintTempFoxtrotXBtnHandle As Integer = 0

    ''' <summary>
    ''' Raised by StartFoxtrotOne just before it launches the engine. Its second wait loop ends as
    ''' soon as this is cleared, and it is always reset to False when that method finishes.
    ''' </summary>
    Private mblnWaitingForFoxtrotToCompleteStartup As Boolean
    ''' <summary>
    ''' Raised by PassDDECommandToFoxtrotOne before it starts the DDE helper. That method's wait
    ''' loop ends when this is cleared, and it is reset to False on every exit path.
    ''' </summary>
    Private mblnWaitingForFoxtrotToProcessDDECommand As Boolean

#Region " Properties and Methods "

    Property ApplyCheckForScriptProjectUpdates As Boolean
        Get
            Return mblnApplyCheckForScriptProjectUpdates
        End Get
        Set
            mblnApplyCheckForScriptProjectUpdates = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter passes the same diagnostics object to both Win32 helpers, so their tracing
    ''' follows this class's settings. It relies on New having created both helpers.
    ''' </summary>
    Property Diagnostics As CDiag
        Get
            Return mobjDiagnostics
        End Get
        Set
            mobjDiagnostics = Value
            mobjFTWin32.Diagnostics = Value
            mobjFenreBex.Diagnostics = Value
        End Set
    End Property

    Property FoxtrotXButtonHandle As Integer
        Get
            Return mintTempFoxtrotXBtnHandle
        End Get
        Set
            mintTempFoxtrotXBtnHandle = Value
        End Set
    End Property

    Property FoxtrotXHandle As Integer
        Get
            Return mintFoxtrotXHandle
        End Get
        Set
            mintFoxtrotXHandle = Value
        End Set
    End Property

    ''' <summary>
    ''' Application.ExecutablePath is the running process's .exe. When this class is hosted by
    ''' another program, this is the host's folder, not the folder holding this assembly.
    ''' </summary>
    ReadOnly Property GetLocalExePath() As String
        Get
            Dim strRetVal As String = String.Empty

            'RETURN the folder of the running .exe, without a trailing "\"
            strRetVal = Path.GetDirectoryName(Application.ExecutablePath)
            Return strRetVal
        End Get
    End Property

    ''' <summary>
    ''' StartFoxtrotOne and PassDDECommandToFoxtrotOne set this icon's text and image, so assign it
    ''' before calling either method.
    ''' </summary>
    Property NotifyIcon As NotifyIcon
        Get
            Return mobjNotifyIcon
        End Get
        Set
            mobjNotifyIcon = Value
        End Set
    End Property

    ''' <summary>
    ''' CheckForScriptProjectUpdates compares update files against this object's GUID and
    ''' IntegrationPackage.DeploymentVersion, so it must hold the loaded project first.
    ''' </summary>
    Property ScriptProject As CScriptProject
        Get
            Return mobjScriptProject
        End Get
        Set
            mobjScriptProject = Value
        End Set
    End Property

    ''' <summary>
    ''' SaveFoxtrotExtenderPrefs writes the saved preference values back into this user object.
    ''' </summary>
    Property User As JalriRel.CUser
        Get
            Return mobjUser
        End Get
        Set
            mobjUser = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting this to False from outside ends StartFoxtrotOne's wait for the engine to finish
    ''' starting, before the timeout.
    ''' </summary>
    Property WaitingForFoxtrotOneToCompleteStartup As Boolean
        Get
            Return mblnWaitingForFoxtrotToCompleteStartup
        End Get
        Set
            mblnWaitingForFoxtrotToCompleteStartup = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting this to False from outside ends PassDDECommandToFoxtrotOne's wait, before its
    ''' timeout.
    ''' </summary>
    Property WaitingForFoxtrotOneToProcessDDECommand As Boolean
        Get
            Return mblnWaitingForFoxtrotToProcessDDECommand
        End Get
        Set
            mblnWaitingForFoxtrotToProcessDDECommand = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Any exception here is swallowed. A helper whose constructor failed stays Nothing, and later
    ''' calls on it fail inside the callers' own error handling.
    ''' </summary>
    Sub New()
        Try
            mobjFTWin32 = New CWin32Helper
            mobjFenreBex = New CWin32APIHelper
            mobjConst = New MiraRex.CConstants

            mblnWaitingForFoxtrotToCompleteStartup = False
            mblnWaitingForFoxtrotToProcessDDECommand = False
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' A script project on a non-local path is copied beside the original as
    ''' &lt;name&gt;_ESITEMP_&lt;n&gt;.fsp, using the lowest free n from 1 up, and the copy's path
    ''' is returned. A local path, an empty path or a missing file is returned unchanged, as is the
    ''' original path on any exception. DeleteTempScriptProjectFile recognises exactly this naming
    ''' and removes such copies when the project is closed.
    ''' </summary>
    Function AdjustScriptProjectPath(strOrigScriptProjectFullPath As String) As String

        Dim strRetVal As String
        Dim strCopyToFullPath As String = String.Empty
        Dim intFileNameExtension As Integer = 1
        Dim intWaitForFileCopyTimeout As Integer = 0

        Try
            'Default to the Original
            strRetVal = strOrigScriptProjectFullPath

            ' The copy is only attempted for a non-empty path to a file that exists. Otherwise the
            ' default set just above is kept.
            If strOrigScriptProjectFullPath <> String.Empty And strOrigScriptProjectFullPath <> "" And mobjFTWin32.FileExists(strOrigScriptProjectFullPath) = True Then
                If mobjFTWin32.IsLocalPath(strOrigScriptProjectFullPath) = False Then
                    intFileNameExtension = 1
                    ' Left(..., Len - 4) drops the last four characters, which assumes a
                    ' four-character extension such as ".fsp". The suffix and ".fsp" are then
                    ' appended. Example: "...\Proj.fsp" becomes "...\Proj_ESITEMP_1.fsp".
                    strCopyToFullPath = Left(strOrigScriptProjectFullPath, Len(strOrigScriptProjectFullPath) - 4) & "_ESITEMP_" & intFileNameExtension & ".fsp"
                    ' Each taken name moves the counter up by one. If Proj_ESITEMP_1.fsp and
                    ' Proj_ESITEMP_2.fsp both exist, the copy becomes Proj_ESITEMP_3.fsp, so an
                    ' existing copy is never overwritten.
                    Do While mobjFTWin32.FileExists(strCopyToFullPath) = True
                        intFileNameExtension = intFileNameExtension + 1
                        strCopyToFullPath = Left(strOrigScriptProjectFullPath, Len(strOrigScriptProjectFullPath) - 4) & "_ESITEMP_" & intFileNameExtension & ".fsp"
                    Loop
                    ' File.Copy without the overwrite flag throws if the target already exists or
                    ' the folder cannot be written. The Catch then returns the original path.
                    System.IO.File.Copy(strOrigScriptProjectFullPath, strCopyToFullPath)
                    ' Waits for the copy to show up: at most 26 passes of 200 ms, about 5.2
                    ' seconds, counting 0 through 25.
                    Do While (mobjFTWin32.FileExists(strCopyToFullPath) = False And intWaitForFileCopyTimeout <= 25)
                        Threading.Thread.Sleep(200)
                        intWaitForFileCopyTimeout = intWaitForFileCopyTimeout + 1
                    Loop
                    ' If the copy still cannot be seen, only a message is shown. The copy's path
                    ' is still returned below.
                    If mobjFTWin32.FileExists(strCopyToFullPath) = False Then
                        MsgBox("Please contact your Foxtrot Administrator to ensure you have 'Write' privileges to the folder containing the Foxtrot Script Project:" & vbNewLine & vbNewLine & strOrigScriptProjectFullPath, MsgBoxStyle.Information, GetProductName())
                    End If
                    strRetVal = strCopyToFullPath
                End If
            End If
        Catch ex As Exception
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error = '" & ex.ToString & "'")
                End If
            End If
            strRetVal = strOrigScriptProjectFullPath
        End Try

        Return strRetVal

    End Function

    ''' <summary>
    ''' Scans every .fsp file in the update folder. A file is offered to the user only when its
    ''' project ID equals the loaded project's GUID and its version is higher than the deployed
    ''' version. The first file the user accepts is copied into the local project's folder, and the
    ''' new path is returned. "" is returned when either path is blank, nothing is applied, or an
    ''' error occurs.
    ''' </summary>
    Function CheckForScriptProjectUpdates(strScriptProjectPath As String, strScriptProjectUpdatePath As String) As String
        Dim strLocalScriptProjectFolder As String = String.Empty
        Dim strLocalScriptProjectName As String = String.Empty
        Dim strUpdateScriptProjectFileFullPath As String = String.Empty
        Dim strUpdateScriptProjectID As String = String.Empty
        Dim intUpdateScriptProjectLocalVersion As Integer
        Dim strNewScriptProjectFileName As String = String.Empty
        Dim strNewScriptProjectFullPath As String = String.Empty
        Dim blnUpdatesAvailable As Boolean = False
        Dim blnUpdated As Boolean = False

        Try
            ' Assigning to the function name sets the return value, so each early Exit Function
            ' below returns "".
            CheckForScriptProjectUpdates = ""

            'Check if the Script Project Path AND Script Project UPDATE Path are StillValid?
            If strScriptProjectPath.Trim() = "" Or strScriptProjectUpdatePath.Trim() = "" Then Exit Function

            'INITIALIZE Vars
            strLocalScriptProjectFolder = Path.GetDirectoryName(strScriptProjectPath)
            strLocalScriptProjectName = Path.GetFileName(strScriptProjectPath)

            'For each .fsp (Script Project File) located in the sScriptProjectUpdatePath directory
            For Each strUpdateScriptProjectFileFullPath In Directory.GetFiles(strScriptProjectUpdatePath, "*.fsp")
                'Extract the version info from the Script Project in the Script Project Update Folder!
                'to see if there is an Update Available...
                If mobjScriptProject.ReadScriptProjectUpdateInfo(strUpdateScriptProjectFileFullPath, strUpdateScriptProjectID, intUpdateScriptProjectLocalVersion) = True Then
                    ' The version test is strictly greater than. With DeploymentVersion 3, a file
                    ' reporting 4 is offered, but one reporting 3 is not.
                    If strUpdateScriptProjectID = mobjScriptProject.GUID AndAlso intUpdateScriptProjectLocalVersion > mobjScriptProject.IntegrationPackage.DeploymentVersion Then
                        blnUpdatesAvailable = True
                        ' Each matching file gets its own prompt. Saying No moves on to the next
                        ' matching file in the folder.
                        Dim nUpdateProjectResult = MsgBox("An update is available for your Project." & vbNewLine & vbNewLine & _
                                                          "Project Filename: " & strUpdateScriptProjectFileFullPath & vbNewLine & _
                                                          "Project ID: " & strUpdateScriptProjectID & vbNewLine & _
                                                          "Version: " & intUpdateScriptProjectLocalVersion & vbNewLine & vbNewLine & _
                                                          "Would you like to apply the update now?", vbQuestion + vbYesNo, "Project Update")
                        If nUpdateProjectResult = MsgBoxResult.Yes Then
                            strNewScriptProjectFileName = Path.GetFileName(strUpdateScriptProjectFileFullPath)
                            ' The destination keeps the update file's own name. If that differs
                            ' from the current project's name, the old local file stays, and the
                            ' returned path points to the new one.
                            strNewScriptProjectFullPath = strLocalScriptProjectFolder & Path.DirectorySeparatorChar & strNewScriptProjectFileName
                            ' Overwrite is True, so a local file with the same name is replaced.
                            File.Copy(strUpdateScriptProjectFileFullPath, strNewScriptProjectFullPath, True)
                            CheckForScriptProjectUpdates = strNewScriptProjectFullPath
                            blnUpdated = True
                            ' Only the first accepted update is applied. Later files are not
                            ' examined.
                            Exit For
                        End If
                    End If
                End If
            Next

            ' If at least one update was offered but every one was declined, neither message
            ' appears.
            If Not blnUpdatesAvailable Then
                MsgBox("There are no updates available.", vbInformation, "Update")
            ElseIf blnUpdated = True Then
                MsgBox("The Project was successfully updated.", vbInformation, "Update")
            End If

        Catch ex As Exception
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error = '" & ex.ToString & "'")
                End If
            End If
            ' Directory.GetFiles throws for a missing or unreachable update folder, so that case
            ' ends here with "" and no message.
            CheckForScriptProjectUpdates = ""
        End Try
    End Function

    ''' <summary>
    ''' Closes the project, then deletes its file only if it is an _ESITEMP_ temp copy, so closing a
    ''' project opened from its original file leaves that file in place. Nothing happens for a
    ''' Nothing object or an empty FullPath.
    ''' </summary>
    Sub CloseScriptProject(ByRef objScriptProject As CScriptProject)
        Dim strTempScriptProjectFullPath As String = String.Empty

        Try
            'Check for a valid objScriptProject object
            If objScriptProject Is Nothing Then Exit Sub

            'Check for a valid ScriptProjectFullPath
            If objScriptProject.FullPath = "" Then Exit Sub

            'SAVE Script Project FullPath (so it can be deleted out!)
            strTempScriptProjectFullPath = objScriptProject.FullPath

            'Close Script Project!!!
            objScriptProject.CloseScriptProject(False, True, False, True, True)

            'Delete Temp Script Project (if it exists)
            DeleteTempScriptProjectFile(strTempScriptProjectFullPath)
        Catch ex As Exception
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error = '" & ex.ToString & "'")
                End If
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Returns True both when the shortcut is created and when it already exists. It returns False
    ''' only if an exception occurs. The shortcut is "&lt;product name&gt;.lnk" in the user's
    ''' Startup special folder, obtained through the Windows Script Host shell.
    ''' </summary>
    Public Function CreateShortcutInWindowsStartup() As Boolean

        Dim strStartupPath As String = String.Empty

        Try
            'Is the Shortcut Created yet?
            If ShortcutExistsInWindowsStartupFolder() = False Then
                Dim objWShell As New IWshRuntimeLibrary.WshShell
                strStartupPath = objWShell.SpecialFolders("Startup")
                Dim objLink As IWshRuntimeLibrary.IWshShortcut = objWShell.CreateShortcut(strStartupPath & "\" & GetProductName() & ".lnk")
                ' The target is the file of the assembly holding this class, which can differ from
                ' the executable folder that GetLocalExePath reports.
                objLink.TargetPath = System.Reflection.Assembly.GetExecutingAssembly.Location
                objLink.WindowStyle = 1 '1=Normal window, 3=Maximized, 7=Minimized(sans focus)
                objLink.Description = GetProductName()
                ' The ", 0" suffix selects the first icon resource inside the target file.
                objLink.IconLocation = System.Reflection.Assembly.GetExecutingAssembly.Location & ", 0"
                objLink.Save()

            End If
            Return True
        Catch ex As Exception
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error = '" & ex.ToString & "'")
                End If
            End If
            Return False
        Finally
            strStartupPath = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Deletes a file only when all of these hold: it exists, it ends in ".fsp" (any case), and the
    ''' part before the extension ends in "_ESITEMP_" followed by numeric text. Example:
    ''' "Proj_ESITEMP_12.fsp" is deleted, but "Proj.fsp" and "Proj_ESITEMP_a.fsp" are left alone.
    ''' Failures are only traced.
    ''' </summary>
    Public Sub DeleteTempScriptProjectFile(strTempScriptProjectFullPath As String)

        Dim strTempScriptProjectFullPathNoExt As String = String.Empty
        Dim intFoundPos As Integer = 0
        Dim intWaitForFileDeleteTimeout As Integer = 0

        Try
            'Check for a valid ScriptProjectFullPath & IF File Exists?
            If mobjFTWin32.FileExists(strTempScriptProjectFullPath) = False Then Exit Sub

            If UCase(Right(strTempScriptProjectFullPath, 4)) <> ".FSP" Then Exit Sub

            'Check for a Temp Script Project File (IF has _ESITEMP_ somewhere in the File Path
            strTempScriptProjectFullPathNoExt = Left(strTempScriptProjectFullPath, Len(strTempScriptProjectFullPath) - 4)
            ' InStrRev finds the last occurrence, using a case-sensitive binary compare, so a
            ' lower-case marker is not recognised.
            intFoundPos = InStrRev(strTempScriptProjectFullPathNoExt, "_ESITEMP_", , vbBinaryCompare)
            If intFoundPos <= 0 Then
                'Script Project is Not a Temp Script Project
                'DO NOTHING!!!
                Exit Sub
            Else
                'Check if "_ESITEMP_" being in the Filename is part of a valid Temp Script Project
                strTempScriptProjectFullPathNoExt = Mid(strTempScriptProjectFullPathNoExt, intFoundPos + 9)
                If IsNumeric(strTempScriptProjectFullPathNoExt) = False Then
                    'Script Project is Not a Temp Script Project
                    'DO NOTHING!!!
                    Exit Sub
                Else
                    If mobjFTWin32.FileExists(strTempScriptProjectFullPath) = True Then
                        System.IO.File.Delete(strTempScriptProjectFullPath)
                        ' Waits for the delete to take effect: at most 21 passes of 100 ms, about
                        ' 2.1 seconds, counting 0 through 20.
                        Do While (mobjFTWin32.FileExists(strTempScriptProjectFullPath) = True And intWaitForFileDeleteTimeout <= 20)
                            Threading.Thread.Sleep(100)
                            intWaitForFileDeleteTimeout = intWaitForFileDeleteTimeout + 1
                        Loop
                        If mobjFTWin32.FileExists(strTempScriptProjectFullPath) = True Then
                            MsgBox("Please contact your Foxtrot Administrator to ensure you have 'Delete' privileges to the folder containing the Foxtrot Script Project:" & vbNewLine & vbNewLine & System.IO.Path.GetDirectoryName(strTempScriptProjectFullPath) & System.IO.Path.DirectorySeparatorChar, MsgBoxStyle.Information, GetProductName())
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error = '" & ex.ToString & "'")
                End If
            End If
        End Try

    End Sub

    ''' <summary>
    ''' This name is used both as the Startup shortcut's file name and as the message box title.
    ''' Changing it means ShortcutExistsInWindowsStartupFolder no longer finds shortcuts created
    ''' under the old name.
    ''' </summary>
    Function GetProductName() As String

        Try
            Return "Foxtrot Extender"
        Catch ex As Exception
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error = '" & ex.ToString & "'")
                End If
            End If
            Return "Foxtrot Extender"
        End Try

    End Function

    ''' <summary>
    ''' Looks for Foxtrot.exe first in the executable's folder, then in each parent folder up to the
    ''' drive root, and returns the first one found. When nothing is found, the unquoted path in the
    ''' executable's own folder set below is returned, so callers must check that the file exists.
    ''' Quotes are added only when a file is found and quoting was requested.
    ''' </summary>
    Public Function GetFoxtrotOneFullExePath(blnEncloseInDoubleQuotes As Boolean) As String
        On Error GoTo ErrorHandler

        GetFoxtrotOneFullExePath = ""
        Dim strLocalFoxtrotXExePath As String
        Dim strFoxtrotFullExePath As String


        strLocalFoxtrotXExePath = GetLocalExePath 'NOTE:  GetLocalExePath returns the folder without a trailing "\"!!
        ' The ?. operator makes this test come out false when Diagnostics is unset, so tracing is
        ' skipped instead of raising an error.
        If mobjDiagnostics?.IsTraceOn = True Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "strLocalFoxtrotXExePath = [" & strLocalFoxtrotXExePath & "]")
        End If


        ' This default is what gets returned if the search below finds nothing.
        strFoxtrotFullExePath = Path.Combine(strLocalFoxtrotXExePath, "Foxtrot.exe")
        If mobjDiagnostics?.IsTraceOn = True Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "INITIALIZE strFoxtrotFullExePath to -> [" & strFoxtrotFullExePath & "]")
        End If

        'FIRST try to find Foxtrot.exe in the LOCAL PATH of FoxtrotX.exe
        If mobjFTWin32.FileExists(Path.Combine(strLocalFoxtrotXExePath, "Foxtrot.exe")) Then

            If blnEncloseInDoubleQuotes Then
                strFoxtrotFullExePath = """" & Path.Combine(strLocalFoxtrotXExePath, "Foxtrot.exe") & """"
            Else
                strFoxtrotFullExePath = Path.Combine(strLocalFoxtrotXExePath, "Foxtrot.exe")
            End If

            If mobjDiagnostics?.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "FOUND Foxtrot.exe in FoxtrotX.exe's LOCAL PATH -> [" & strLocalFoxtrotXExePath & "]")
            End If

        Else
            'Could NOT Find Foxtrot.exe in the LOCAL PATH of FoxtrotX.exe -> Look for Foxtrot.exe in any Folder in the Path!

            Dim blnFoundFoxtrotExe As Boolean = False
            Dim intLastBackslashPos As Integer = 0
            Dim strCurrentPath As String = strLocalFoxtrotXExePath

            If mobjDiagnostics?.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Look for Foxtrot.exe in any Folder in Path -> [" & strLocalFoxtrotXExePath & "]")
            End If

            ' Example: executable folder "C:\A\B". The loop checks "C:\A", then "C:", which is
            ' treated as the root. It checks "C:\Foxtrot.exe" and stops there whether found or
            ' not.
            Do While blnFoundFoxtrotExe = False
                intLastBackslashPos = InStrRev(strCurrentPath, "\", , vbBinaryCompare)

                ' With no backslash left, there is no parent folder to try, so the search ends.
                If intLastBackslashPos = 0 Then
                    'Could NOT find another backslash!!
                    If mobjDiagnostics?.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "WARNING: Could NOT locate Foxtrot.exe -> strCurrentPath = [" & strCurrentPath & "]")
                    End If

                    Exit Do
                End If

                'Remove last Backslash and all text to the right of it
                strCurrentPath = Mid(strCurrentPath, 1, intLastBackslashPos - 1)
                ' The search stops at the first parent folder that does not exist.
                If mobjFTWin32.DirectoryExists(strCurrentPath) = False Then
                    If mobjDiagnostics?.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "WARNING: Could NOT locate Foxtrot.exe -> strCurrentPath = [" & strCurrentPath & "]")
                    End If


                    Exit Do
                End If

                'Reached the drive root?
                If Len(strCurrentPath) = 2 And Right(strCurrentPath, 1) = ":" Then
                    If mobjFTWin32.FileExists(strCurrentPath & "\Foxtrot.exe") Then

                        If blnEncloseInDoubleQuotes Then
                            strFoxtrotFullExePath = """" & strCurrentPath & "\Foxtrot.exe" & """"
                        Else
                            strFoxtrotFullExePath = strCurrentPath & "\Foxtrot.exe"
                        End If

                        If mobjDiagnostics?.IsTraceOn = True Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "FOUND Foxtrot.exe in current Folder Path being examined!! -> strCurrentPath = [" & strCurrentPath & "]")
                        End If


                        blnFoundFoxtrotExe = True
                        Exit Do
                    Else
                        If mobjDiagnostics?.IsTraceOn = True Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "WARNING: Could NOT locate Foxtrot.exe -> strCurrentPath = [" & strCurrentPath & "]")
                        End If


                        Exit Do
                    End If
                Else
                    'KEEP Cycling up the Directory Structure
                    If mobjFTWin32.FileExists(strCurrentPath & "\Foxtrot.exe") Then

                        If blnEncloseInDoubleQuotes Then
                            strFoxtrotFullExePath = """" & strCurrentPath & "\Foxtrot.exe" & """"
                        Else
                            strFoxtrotFullExePath = strCurrentPath & "\Foxtrot.exe"
                        End If


                        If mobjDiagnostics?.IsTraceOn = True Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "FOUND Foxtrot.exe in current Folder Path being examined!! -> strCurrentPath = [" & strCurrentPath & "]")
                        End If


                        blnFoundFoxtrotExe = True
                        Exit Do
                    Else
                        If mobjDiagnostics?.IsTraceOn = True Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Could NOT locate Foxtrot.exe in current Folder being examined -> strCurrentPath = [" & strCurrentPath & "] -> CONTINUE the search with the NEXT Folder ABOVE this one")
                        End If
                    End If
                End If
            Loop
        End If

        If mobjDiagnostics?.IsTraceOn = True Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "RETURN Foxtrot.exe Path -> [" & strFoxtrotFullExePath & "]")
        End If

        GetFoxtrotOneFullExePath = strFoxtrotFullExePath

        On Error Resume Next
        Exit Function

ErrorHandler:
        Dim l_strErrDesc As String = Err.Description
        Dim l_lngError As Integer = Err.Number
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error " & l_lngError & ": '" & Err.Description & "'")
            End If
        End If
        ' Resume Next continues with the statement after the one that failed, so the function
        ' still runs to the end and returns whatever strFoxtrotFullExePath holds then.
        Resume Next
    End Function

    ''' <summary>
    ''' Get the appropriate Icon for the NotifyIcon to use
    ''' </summary>
    Function GetIcon(enmIcon As CEnums.enum_IconType) As Icon
        ' The PNG icon is converted again on every call. Any enum value not listed returns
        ' Nothing, which the callers assign to the NotifyIcon as it is.
        Try
            Select Case enmIcon
                Case CEnums.enum_IconType.enmIconType_Alvitro
                    Return mobjFTWin32.ConvertPngToIcon(My.Resources.PNG_AlviTro_NotifyIcon)
                Case CEnums.enum_IconType.enmIconType_FoxtrotX
                    Return My.Resources.ICO_FoxtrotExtender
                Case CEnums.enum_IconType.enmIconType_FoxtrotXBusy
                    Return My.Resources.ICO_FoxtrotExtenderBusy
                Case Else
                    Return Nothing
            End Select
        Catch ex As Exception
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error = '" & ex.ToString & "'")
                End If
            End If
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Makes sure FoxtrotExtenderPrefs.txt exists in the program-data folder and returns its path
    ''' through the ByRef argument. If it already exists, it is used as it is. If an older
    ''' FoxtrotXPrefs.txt exists in the writable output folder, its non-blank lines are written to
    ''' the new file and the old file is then deleted. Otherwise an empty new file is created. It
    ''' returns False, leaving the argument unchanged, when the new file cannot be confirmed or an
    ''' error occurs.
    ''' </summary>
    Friend Function InitalizeFoxtrotExtenderPrefs(ByRef strFoxtrotExtenderPrefsFullPath As String) As Boolean
        On Error GoTo ErrorHandler

        Dim strProgramDataFoxtrotXPrefsFullPath As String = String.Empty
        Dim strFoxtrotXPrefsFullPath As String = String.Empty
        Dim strDefault As String = String.Empty
        Dim strLineData As String = String.Empty

        InitalizeFoxtrotExtenderPrefs = False

        'INITIALIZE Vars
        strFoxtrotXPrefsFullPath = mobjFTWin32.GetWritableOutputPath() & "\FoxtrotXPrefs.txt"
        ' The file name is appended with no separator, so GetFoxtrotProgramDataFolder must return
        ' a path ending in a separator. SaveToFile builds the same path the same way, and the
        ' existence checks below depend on the two matching.
        strProgramDataFoxtrotXPrefsFullPath = mobjFTWin32.GetFoxtrotProgramDataFolder() + "FoxtrotExtenderPrefs.txt"


        'DOES User have CV_DATA_PATH%\FoxtrotExtenderPrefs.txt Setup?
        If mobjFTWin32.FileExists(strProgramDataFoxtrotXPrefsFullPath) = False Then

            'FoxtrotExtenderPrefs.txt does NOT exist in CV_DATA_PATH%
            If mobjFTWin32.FileExists(strFoxtrotXPrefsFullPath) = True Then
                'FoxtrotXPrefs.txt EXISTS in .exe Path -> COPY to CV_DATA_PATH%
                Using oSR As StreamReader = New StreamReader(strFoxtrotXPrefsFullPath)
                    ' Blank lines are dropped, and each kept line is rebuilt with vbNewLine. The
                    ' copied file therefore has the same entries without empty lines.
                    Do
                        strLineData = oSR.ReadLine()
                        If strLineData IsNot Nothing AndAlso strLineData <> "" Then
                            strDefault = strDefault & strLineData & vbNewLine
                        End If
                    Loop Until strLineData Is Nothing
                End Using

                ' SaveToFile always writes the program-data file, not a path passed in. The check
                ' below confirms the write worked.
                SaveToFile(strDefault)

                If mobjFTWin32.FileExists(strProgramDataFoxtrotXPrefsFullPath) = True Then
                    'SAVE Preference File Path
                    strFoxtrotExtenderPrefsFullPath = strProgramDataFoxtrotXPrefsFullPath

                    'Attempt to DELETE .exe Path / FoxtrotXPrefs.txt
                    If mobjFTWin32.DeleteFile(strFoxtrotXPrefsFullPath) = True Then
                        'DELETE of FoxXPrefs.txt SUCCESS
                    End If
                Else
                    Exit Function
                End If
            Else
                'FoxtrotXPrefs.txt does NOT EXISTS in .exe Path -> Create Default
                SaveToFile(strDefault)

                If mobjFTWin32.FileExists(strProgramDataFoxtrotXPrefsFullPath) = True Then
                    'SAVE Preference File Path
                    strFoxtrotExtenderPrefsFullPath = strProgramDataFoxtrotXPrefsFullPath
                Else
                    Exit Function
                End If
            End If
        Else
            'FoxtrotExtenderPrefs.txt EXISTS in CV_DATA_PATH% -> nothing to do!

            strFoxtrotExtenderPrefsFullPath = strProgramDataFoxtrotXPrefsFullPath
        End If


        InitalizeFoxtrotExtenderPrefs = True

        On Error Resume Next
        Exit Function

ErrorHandler:
        Dim l_lngError As Integer = Err.Number
        Dim l_strError As String = Err.Description
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error " & l_lngError & ": '" & l_strError)
            End If
        End If
        ' Unlike most handlers here, this one exits instead of resuming, so any error returns
        ' False.
        Exit Function
    End Function

    ''' <summary>
    ''' Fills a user object with this product's defaults: prefs set up for the Foxtrot Extender
    ''' product, the executable's folder as its config path, profile 1, the user name from the
    ''' constants table, an empty password, a standard profile and no access level. A Nothing object
    ''' returns at once.
    ''' </summary>
    Friend Sub InitalizeUserObject(ByRef objUser As CUser)
        On Error GoTo ErrorHandler

        If objUser Is Nothing Then
            On Error Resume Next
            Exit Sub
        End If

        With objUser
            .InitializePrefs(genmProduct.enmProduct_FoxtrotExtender)
            ' GetLocalExePath gives a folder, not a file, and it has no trailing backslash.
            .FTConfigFile_FullPath = GetLocalExePath
            .ProfileID = 1
            .UserName = mobjConst.GetConst(MiraRex.CConstants.genm.enmUser_User)
            .Password = ""
            .ProfileType = genmProfileType.enmProfileType_Standard
            .UserAccessLevel = genmUserAccessLevel.enmAccessLevel_None
        End With

        On Error Resume Next
        Exit Sub

ErrorHandler:
        Dim l_strErrDesc As String = Err.Description
        Dim l_lngError As Integer = Err.Number
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error " & l_lngError & ": '" & Err.Description & "'")
            End If
        End If
        ' Resume Next skips only the assignment that failed, so the remaining assignments still
        ' run.
        Resume Next

    End Sub

    ''' <summary>
    ''' The engine is recognized only by a main window titled exactly gstrFOXTROTONE_APP_TITLE. A process
    ''' without a main window has an empty title and is not found. The first match is returned; with
    ''' no match, the ByRef argument is left unchanged.
    ''' </summary>
    Friend Function IsFoxtrotOneRunning(Optional ByRef objFoxtrotOneProcess As System.Diagnostics.Process = Nothing) As Boolean
        Try
            IsFoxtrotOneRunning = False
            ' Any exception while scanning the process list ends the search with False, even if a
            ' later process would have matched.
            Dim objProcesses = System.Diagnostics.Process.GetProcesses()
            For Each objProcess In objProcesses
                If objProcess.MainWindowTitle = gstrFOXTROTONE_APP_TITLE Then
                    objFoxtrotOneProcess = objProcess
                    Return True
                End If
            Next
        Catch ex As Exception
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error = '" & ex.ToString & "'")
                End If
            End If
            Return False
        End Try

    End Function

    ''' <summary>
    ''' True only when a process is found by main window title and the Win32 IsWindowVisible call on
    ''' its main window handle returns a non-zero value.
    ''' </summary>
    Friend Function IsFoxtrotOneVisible() As Boolean
        Dim objFoxtrotOne As Process = Nothing

        Try
            IsFoxtrotOneVisible = False
            If IsFoxtrotOneRunning(objFoxtrotOne) = True Then
                If Not objFoxtrotOne Is Nothing Then
                    If modWin32API.IsWindowVisible(objFoxtrotOne.MainWindowHandle.ToInt32()) <> 0 Then IsFoxtrotOneVisible = True
                End If
            End If
            Exit Function
        Catch ex As Exception
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error = '" & ex.ToString & "'")
                End If
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' When the engine is already running, the arguments are forwarded as a DDE command, skipped if
    ''' empty, and the result is True however that command fares. Otherwise a new instance is
    ''' started, and the result is StartFoxtrotOne's.
    ''' </summary>
    Public Function OpenFoxtrotOne(strCommandLineArguments As String) As Boolean
        On Error GoTo ErrorHandler

        OpenFoxtrotOne = False

        Dim l_lngError As Integer
        Dim l_strError As String

        Dim objFoxtrotOneProcess As Process = Nothing
        If IsFoxtrotOneRunning(objFoxtrotOneProcess) = True Then
            If strCommandLineArguments <> "" Then
                PassDDECommandToFoxtrotOne(strCommandLineArguments)
            End If
        Else
            ' Jumping to AllDone skips the True assignment, so a failed start returns False.
            If StartFoxtrotOne(strCommandLineArguments) = False Then GoTo AllDone
        End If

        OpenFoxtrotOne = True

AllDone:
        On Error Resume Next
        Exit Function

ErrorHandler:
        l_lngError = Err.Number
        l_strError = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), l_lngError, l_strError)
        End If
        ' Resume Next continues with the statement after the failing one, so the method can still
        ' reach the True assignment.
        Resume Next
    End Function

    ''' <summary>
    ''' Send a DDE command out to an already running FoxtrotX.exe instance
    ''' </summary>
    ''' <param name="strDDECommand">The DDE Command to pass to FoxtrotX.exe</param>
    ''' <param name="dblTimeoutTimer_Milliseconds">The time, expressed in milliseconds, to wait for FoxtrotX.exe to respond to Function and OK FoxtrotExtender.exe.  Default = 3600000 milliseconds (60 min)</param>
    Public Sub PassDDECommandToFoxtrotOne(ByRef strDDECommand As String, Optional ByVal dblTimeoutTimer_Milliseconds As Double = 1 * 60 * 60 * 1000)   '1 Hr to Wait!

        Dim objHiPerfTimer As New CHighPerformanceTimer
        Dim objTimeoutTimer As New CHighPerformanceTimer

        On Error GoTo ErrorHandler

        ' An empty command returns before the icon or the flag is touched.
        If strDDECommand = "" Then Exit Sub

        Dim l_lngError As Integer
        Dim l_strError As String
        Dim objFoxtrotOneProcess As Process = Nothing


        If IsFoxtrotOneRunning(objFoxtrotOneProcess) = True Then
            'Foxtrot is currently running -> SEND DDE COMMAND to it!

            'INITIALIZE the NotifyIcon -> Busy
            With mobjNotifyIcon
                .Text = GetProductName()
                .Icon = GetIcon(CEnums.enum_IconType.enmIconType_FoxtrotXBusy)
            End With

            'INDICATE a DDE Command processing is starting!
            mblnWaitingForFoxtrotToProcessDDECommand = True


            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Foxtrot is ALREADY running -> Pass it DDE Command by launching (" & GetLocalExePath & "\FTExtenderDDE.exe) -> strDDECommand = [" & strDDECommand & "]")
            End If
            ' The result of LaunchApp is not checked. If the helper never runs, only the flag
            ' being cleared from outside or the timeout ends the wait below.
            mobjFTWin32.LaunchApp(GetLocalExePath & "\FTExtenderDDE.exe", "/FoxtrotX " & strDDECommand)

            objTimeoutTimer.StartTimer()

            ' Elapsed time is measured by objTimeoutTimer. Pause on the other timer only spaces
            ' out the checks, so the number of passes does not change when the loop ends.
            Do While (mblnWaitingForFoxtrotToProcessDDECommand = True And (objTimeoutTimer.CalculateElapsedTime() < dblTimeoutTimer_Milliseconds))
                objHiPerfTimer.Pause()
            Loop
            If mobjDiagnostics?.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "mblnWaitingForFoxtrotToProcessDDECommand = " & mblnWaitingForFoxtrotToProcessDDECommand & " -> Allow FoxtrotX to continue with its Processing")
            End If

        Else
            'Foxtrot is NOT running -> CANNOT send a DDE COMMAND to it!
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Foxtrot is NOT running -> FAILED to Pass it strDDECommand = [" & strDDECommand & "]")
            End If
        End If

        ' Both branches end up here. The flag is reset, and the normal icon is restored even in
        ' the not-running branch, where it was never changed. Resume Next stops these cleanup
        ' steps from jumping back to the handler.
        On Error Resume Next
        mblnWaitingForFoxtrotToProcessDDECommand = False

        'INITIALIZE the NotifyIcon -> Display Foxtrot Extender Icon!!!
        With mobjNotifyIcon
            .Text = GetProductName()
            .Icon = GetIcon(CEnums.enum_IconType.enmIconType_FoxtrotX)
        End With

        objHiPerfTimer = Nothing
        objTimeoutTimer = Nothing

        Exit Sub

ErrorHandler:
        l_lngError = Err.Number
        l_strError = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), l_lngError, l_strError)
        End If
        ' Resume Next returns to the statement after the failing one, so the later steps,
        ' including the cleanup above, still run.
        Resume Next
    End Sub

    ''' <summary>
    ''' Reads the prefs file, one "Name: value" entry per line, into objUser. Only StartWithWindows,
    ''' ScriptProjectPath and ScriptProjectUpdatePath are recognised, and other names are ignored.
    ''' It uses the path from InitalizeFoxtrotExtenderPrefs, or falls back to the older file in the
    ''' writable output folder. blnEmpty is set to True for a file with no lines and is otherwise
    ''' left as the caller passed it.
    ''' </summary>
    Public Sub ReadFoxtrotExtenderPrefs(ByRef objUser As CUser, Optional ByRef blnEmpty As Boolean = False)
        Dim l_strFullPath As String = String.Empty
        Dim l_lngDteline As Integer = 0
        Dim l_strVariable As String = ""

        Try
            If InitalizeFoxtrotExtenderPrefs(l_strFullPath) = False Then
                'CAN NOT FIND the Prefs file -> use the .exe Path Folder Version!
                l_strFullPath = mobjFTWin32.GetWritableOutputPath() & "\FoxtrotXPrefs.txt"
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "InitalizeFoxtrotExtenderPrefs FAILED TO create strFoxtrotExtenderPrefs.txt")
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "strFoxtrotExtenderPrefsFullPath -> [" & l_strFullPath & "]")
                    End If
                End If
            Else
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "InitalizeFoxtrotExtenderPrefs SUCCESSFULLY created strFoxtrotExtenderPrefs.txt")
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "strFoxtrotExtenderPrefsFullPath -> [" & l_strFullPath & "]")
                    End If
                End If
            End If

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "strFoxtrotExtenderPrefsFullPath -> [" & l_strFullPath & "]")
                End If
            End If
            ' If no prefs file exists at either path, nothing is read, and blnEmpty keeps the
            ' caller's value.
            If mobjFTWin32.FileExists(l_strFullPath) = False Then
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "FileExists(" & l_strFullPath & ") = FALSE!")
                    End If
                End If
            Else
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "FileExists(" & l_strFullPath & ") = TRUE -> Read in all FoxtrotX Preferences")
                    End If
                End If

                Dim l_strPrefName As String
                Using oSR As StreamReader = New StreamReader(l_strFullPath)
                    Dim l_strLineData As String
                    Dim l_intLineCount As Integer = 0

                    Do
                        l_strLineData = oSR.ReadLine
                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn = True Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), " " & "Line #" & l_intLineCount & " -> [" & l_strLineData & "]", 1)
                            End If
                        End If
                        If l_strLineData IsNot Nothing Then
                            l_strLineData = l_strLineData.Trim()
                        End If

                        If l_strLineData IsNot Nothing Then
                            If l_strLineData <> "" Then
                                ' The split is at the first colon only, so values can contain
                                ' colons. Example: "ScriptProjectPath: C:\P\A.fsp" has its colon
                                ' at index 17, giving name "ScriptProjectPath" and, after Trim,
                                ' value "C:\P\A.fsp". A non-blank line without a colon makes
                                ' Substring(0, -1) throw. The Catch then ends reading, and later
                                ' lines are not applied.
                                l_lngDteline = l_strLineData.IndexOf(":", 0)
                                l_strPrefName = l_strLineData.Substring(0, l_lngDteline)
                                l_strVariable = l_strLineData.Substring(l_lngDteline + 1).Trim()
                                If l_strPrefName = "StartWithWindows" Then
                                    ' SaveFoxtrotExtenderPrefs writes CInt(True), which is -1.
                                    ' Only -1 turns the setting on and makes sure the Startup
                                    ' shortcut exists. Other numbers leave the preference as it
                                    ' was. Non-numeric text throws, and reading ends.
                                    If CInt(l_strVariable) = -1 Then
                                        objUser.FTXPref(genmFTX.enmFTX_StartWithWindows).SetValue(True)
                                        CreateShortcutInWindowsStartup()
                                    End If
                                ElseIf l_strPrefName = "ScriptProjectPath" Then
                                    objUser.FTXPref(genmFTX.enmFTX_ScriptProjectPath).SetValue(l_strVariable)
                                ElseIf l_strPrefName = "ScriptProjectUpdatePath" Then
                                    objUser.FTXPref(genmFTX.enmFTX_ScriptProjectUpdatePath).SetValue(l_strVariable)
                                End If
                                l_lngDteline = 0
                                l_strPrefName = Nothing
                            End If
                        End If

                        l_intLineCount = l_intLineCount + 1
                    Loop While l_strLineData IsNot Nothing

                    ' The counter goes up once per ReadLine, including the final Nothing. An empty
                    ' file therefore ends with a count of 1 and is reported empty, while a file of
                    ' only blank lines counts higher and is not.
                    If l_intLineCount = 1 Then blnEmpty = True

                    oSR.Close()

                End Using
            End If
            Exit Sub
        Catch ex As System.Exception
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error = '" & ex.ToString & "'")
                End If
            End If
            Exit Sub
        Finally
            l_strVariable = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the object is not Nothing, the path has a folder part and exists, the
    ''' project loads, and it does not need a newer license. A project that loads but needs a
    ''' license is reported to the user and closed, which also deletes it if it is an _ESITEMP_
    ''' copy, and False is returned.
    ''' </summary>
    Public Function ReadScriptProject(strFullScriptProjectPath As String, ByRef objScriptProject As CScriptProject) As Boolean

        Try
            ReadScriptProject = False

            'Check for a VALID objScriptProject object
            If objScriptProject Is Nothing Then
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "objScriptProject IS NOTHING!")
                    End If
                End If
                Exit Function
            End If

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Bef call to objScriptProject.ReadScriptProject('" & strFullScriptProjectPath & "')")
                End If
            End If

            Dim strDrive As String = ""
            Dim strFolder As String = ""
            Dim strFName As String = ""
            Dim strExt As String = ""
            ' GetPathElements splits the path into drive, folder, name and extension, and only the
            ' folder part is checked here. A bare file name with no folder is refused.
            mobjFTWin32.GetPathElements(strFullScriptProjectPath, strDrive, strFolder, strFName, strExt)

            If strFolder = "" Then
                'Skip Update of Display with Folder Name!
                Exit Function
            ElseIf mobjFTWin32.FileExists(strFullScriptProjectPath) = False Then
                'Skip Update of Display with Folder Name!
                Exit Function
            End If


            If objScriptProject.ReadScriptProject(strFullScriptProjectPath, , , True, , True, True) = False Then
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Aft call to objScriptProject.ReadScriptProject('" & strFullScriptProjectPath & "') -> Returned FALSE -> FAILED!")
                    End If
                End If
            Else
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Aft call to objScriptProject.ReadScriptProject('" & strFullScriptProjectPath & "') -> Returned TRUE -> SUCCESS!")
                    End If
                End If
                If objScriptProject.RequireLicense = True Then
                    MsgBox("The Script Project requires a newer version of " & GetProductName() & "." & vbNewLine & "Please configure a Script Project supported by this version of " & GetProductName() & "." _
                       & vbNewLine & vbNewLine & "Script Project: " & strFullScriptProjectPath, MsgBoxStyle.Exclamation, GetProductName())
                    ' CloseScriptProject removes the file only when it is a temp copy made by
                    ' AdjustScriptProjectPath.
                    CloseScriptProject(objScriptProject)
                Else
                    ReadScriptProject = True
                End If

            End If
        Catch ex As Exception
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error = '" & ex.ToString & "'")
                End If
            End If
        End Try

    End Function

    ''' <summary>
    ''' Writes all three preferences in the "Name: value" form that ReadFoxtrotExtenderPrefs parses.
    ''' Only if that write succeeds does it update the User object and add or remove the Startup
    ''' shortcut to match. It requires the User property to be set.
    ''' </summary>
    Public Sub SaveFoxtrotExtenderPrefs(blnStartWithWindows As Boolean, strScriptProjectPath As String, strScriptProjectUpdatePath As String)
        Dim strSave As String = ""

        Try
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "blnStartWithWindows= " & blnStartWithWindows & ", strScriptProjectPath='" & strScriptProjectPath & "', strScriptProjectUpdatePath='" & strScriptProjectUpdatePath & "'")
                End If
            End If
            ' CInt(True) is -1 and CInt(False) is 0, matching the -1 test in
            ' ReadFoxtrotExtenderPrefs. Example: (True, "C:\P\A.fsp", "") writes
            ' "StartWithWindows: -1", "ScriptProjectPath: C:\P\A.fsp" and
            ' "ScriptProjectUpdatePath: ", each followed by vbNewLine.
            strSave = "StartWithWindows: " & CInt(blnStartWithWindows) & vbNewLine
            strSave = strSave & "ScriptProjectPath: " & strScriptProjectPath & vbNewLine
            strSave = strSave & "ScriptProjectUpdatePath: " & strScriptProjectUpdatePath & vbNewLine
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "strSave to WRITE to FoxtrotExtenderPrefs.txt file = '" & strSave & "'")
                End If
            End If
            If SaveToFile(strSave) = True Then
                If CBool(mobjUser.FTXPref(genmFTX.enmFTX_StartWithWindows).Value) <> blnStartWithWindows Then
                    mobjUser.FTXPref(genmFTX.enmFTX_StartWithWindows).SetValue(blnStartWithWindows)
                End If
                If blnStartWithWindows = False Then
                    ' The existence check looks in the Windows Script Host "Startup" folder, but
                    ' the delete uses mobjFTWin32.GetWindowsStartupPath. Both have to name the
                    ' same folder for the shortcut to be removed.
                    If ShortcutExistsInWindowsStartupFolder() = True Then System.IO.File.Delete(mobjFTWin32.GetWindowsStartupPath() + "\" + GetProductName() + ".lnk")
                Else
                    If ShortcutExistsInWindowsStartupFolder() = False Then CreateShortcutInWindowsStartup()
                End If
                If CStr(mobjUser.FTXPref(genmFTX.enmFTX_ScriptProjectUpdatePath).Value) <> strScriptProjectUpdatePath Then
                    mobjUser.FTXPref(genmFTX.enmFTX_ScriptProjectUpdatePath).SetValue(strScriptProjectUpdatePath)
                End If
                ' Unlike the two settings above, which change only when different, the project
                ' path is always written back.
                mobjUser.FTXPref(genmFTX.enmFTX_ScriptProjectPath).SetValue(strScriptProjectPath)
            End If
        Catch ex As Exception
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error = '" & ex.ToString & "'")
                End If
            End If
        Finally
            strSave = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the program-data FoxtrotExtenderPrefs.txt with strData and returns True. On any
    ''' exception it traces the error and returns False, the function's default value. The folder
    ''' must already exist, because the StreamWriter creates or truncates only the file.
    ''' </summary>
    Public Function SaveToFile(strData As String) As Boolean

        Dim l_strFullPath As String = String.Empty

        Try
            ' The path is built exactly as in InitalizeFoxtrotExtenderPrefs, which checks for this
            ' file after calling here.
            l_strFullPath = mobjFTWin32.GetFoxtrotProgramDataFolder() + "FoxtrotExtenderPrefs.txt"
            If mobjDiagnostics Is Nothing = False Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "FullPath => '" & l_strFullPath & "'")
                End If
            End If

            Dim objWriter As New System.IO.StreamWriter(l_strFullPath)
            objWriter.Write(strData)
            objWriter.Close()

            Return True
        Catch ex As System.Exception
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error = '" & ex.ToString & "'")
                End If
            End If
        Finally
            l_strFullPath = Nothing
        End Try

        ' Reached only after the Catch. The result was never assigned there, so False is returned.
        Exit Function
    End Function

    ''' <summary>
    ''' Sets three run-time preferences on the user object. The 5 is passed through as given. Under
    ''' Resume Next, each SetValue that fails, including every one when objUser is Nothing, is
    ''' skipped, and the method simply returns.
    ''' </summary>
    Sub SetUserRunSettingsPrefs(ByRef objUser As CUser)

        On Error GoTo ErrorHandler

        objUser.FTOPref(genmFTO.enmFTO_WebLinkWindowState).SetValue(5)
        objUser.FTOPref(genmFTO.enmFTO_WaitForWebLinkCols).SetValue(True)
        objUser.FTOPref(genmFTO.enmFTO_WaitForWebLinkNot).SetValue(True)
        objUser.FTOPref(genmFTO.enmFTO_WaitForWebLinkNot).SetValue(True)

        On Error Resume Next
        Exit Sub
ErrorHandler:
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            Dim l_lngError As Integer = Err.Number
            Dim l_strError As String = Err.Description
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), l_lngError, l_strError)
        End If
        Resume Next
    End Sub

    ''' <summary>
    ''' Checks for "&lt;product name&gt;.lnk" in the user's Startup folder, found through the
    ''' Windows Script Host shell. Any error counts as not present, so
    ''' CreateShortcutInWindowsStartup will then try to create the shortcut.
    ''' </summary>
    Public Function ShortcutExistsInWindowsStartupFolder() As Boolean
        Dim strStartupPath As String

        Try
            Dim objWShell As New IWshRuntimeLibrary.WshShell
            strStartupPath = objWShell.SpecialFolders("Startup")
            If System.IO.File.Exists(strStartupPath + "\" + GetProductName() + ".lnk") = True Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error = '" & ex.ToString & "'")
                End If
            End If
            Return False
        Finally
            strStartupPath = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' This function will launch another instance of Foxtrot in NON-Interactive Mode with the passed in Command-Line Argument.
    ''' This function WAITS for Foxtrot to Startup and Load the indicated Script Project before EXITING!
    ''' </summary>
    ''' <param name="strCommandLineArguments">The Command-Line Argument to launch Foxtrot with!</param>
    ''' <param name="dblTimeoutTimer_Milliseconds">The Time Period to wait, in Milliseconds, for Foxtrot to load the Script Project before TIMING-OUT!  Slows down the Turnaround
    ''' Time for the NotifyIcon Context Menu Selections!</param>
    ''' <returns>Boolean -> True - Foxtrot successfully STARTED the designated Script Project
    ''' => False - Foxtrot did NOT startup the designated Script Project Successfully!</returns>
    Public Function StartFoxtrotOne(strCommandLineArguments As String, Optional ByVal dblTimeoutTimer_Milliseconds As Double = 1.5 * 60 * 1000) As Boolean

        Dim strFoxtrotOneFullExePath As String = String.Empty

        Dim objHiPerfTimer As New CHighPerformanceTimer
        Dim objTimeoutTimer As New CHighPerformanceTimer

        Dim blnSuccess As Boolean = False

        Dim strDebugCmdLine As String = String.Empty
        Dim blnprocessStarted As Boolean = False
        ' A fixed 5,000 ms limit for the process to appear. It is separate from the load timeout
        ' parameter, whose default is 1.5 * 60 * 1000 = 90,000 ms.
        Dim dblnprocessTimeout As Double = 5 * 1000     ' 5 Seconds.
        On Error GoTo ErrorHandler

        ' The unquoted form is requested because the path is passed straight to FileExists and
        ' LaunchApp.
        strFoxtrotOneFullExePath = GetFoxtrotOneFullExePath(False)
        If mobjFTWin32.FileExists(strFoxtrotOneFullExePath) = True Then
            'INITIALIZE the NotifyIcon -> Busy
            With mobjNotifyIcon
                .Text = GetProductName()
                .Icon = GetIcon(CEnums.enum_IconType.enmIconType_FoxtrotXBusy)
            End With

            'INDICATE a Load of ScriptProject / Foxtrot Extender Starting UP!
            mblnWaitingForFoxtrotToCompleteStartup = True

            ' In diagnostic mode "/STARTLOG " is inserted, with its trailing space, between
            ' "/Silent " and the caller's arguments.
            If mobjDiagnostics.FTDiagMode Then
                strDebugCmdLine = "/STARTLOG "
            End If
            If mobjFTWin32.LaunchApp(strFoxtrotOneFullExePath, "/FoxtrotX /Silent " & strDebugCmdLine & strCommandLineArguments) = True Then
                If mobjDiagnostics?.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Successfully Launched Silent instance of Foxtrot for FoxtrotX -> strCommandLineArguments=" & strCommandLineArguments)
                End If


                objTimeoutTimer.StartTimer()

                'Need to establish that the Foxtrot process has started.
                ' Loop until Foxtrot process is started or 5 seconds has elapsed.
                Do While (blnprocessStarted = False) And (objTimeoutTimer.CalculateElapsedTime() < dblnprocessTimeout)
                    objHiPerfTimer.Pause()
                    If Not IsFoxtrotOneRunning Then
                        If mobjDiagnostics?.IsTraceOn = True Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Foxtrot has not started yet continue to wait.")
                        End If
                    Else
                        If mobjDiagnostics?.IsTraceOn = True Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "The Foxtrot process has been detected exit this loop and wiat for the project to load.")
                        End If
                        blnprocessStarted = True
                    End If
                Loop

                If blnprocessStarted Then
                    ' Stopping and restarting the timer makes the load timeout count from
                    ' detection. If the process appears after 2 seconds, the total wait is at most
                    ' about 92 seconds.
                    objTimeoutTimer.StopTimer()
                    objTimeoutTimer.StartTimer()
                    If mobjDiagnostics?.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Restart Timer, blnprocessStarted --> " & blnprocessStarted & ".")
                    End If
                Else
                    objTimeoutTimer.StopTimer()
                    If mobjDiagnostics?.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Do NOT Restart Timer, blnprocessStarted --> " & blnprocessStarted & ".")
                    End If

                    ' No process was seen within 5 seconds, so False is returned even if the
                    ' launched engine appears later.
                    GoTo AllDone
                End If

                ' Now wait for Timeout or for Foxtrot to complete its startup
                Do While (mblnWaitingForFoxtrotToCompleteStartup = True And objTimeoutTimer.CalculateElapsedTime() < dblTimeoutTimer_Milliseconds)
                    objHiPerfTimer.Pause()
                    ' If the engine's window disappears during the load wait, the wait ends with
                    ' False.
                    If Not IsFoxtrotOneRunning Then
                        If mobjDiagnostics?.IsTraceOn = True Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Foxtrot has stopped working or did not start.")
                        End If
                        GoTo AllDone
                    End If


                Loop
                If mobjDiagnostics?.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "mblnWaitingForFoxtrotToCompleteStartup = " & mblnWaitingForFoxtrotToCompleteStartup & " -> Allow FoxtrotX to continue with its Processing")
                End If

                ' The flag result is not used here. The outcome depends only on
                ' mobjFTWin32.IsFoxtrotExeRunning.
                If mobjFTWin32.IsFoxtrotExeRunning() = True Then blnSuccess = True
            Else
                'LOG Start Up FAILURE!
                If mobjDiagnostics?.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "FAILED to Launch Silent instance of Foxtrot for FoxtrotX -> strCommandLineArguments=" & strCommandLineArguments)
                End If

            End If
        Else
            If mobjDiagnostics?.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Could NOT locate Foxtrot.exe for launching -> strFoxtrotOneFullExePath = '" & strFoxtrotOneFullExePath & "'")
            End If
        End If

' Every path ends here, including the error handler. The flag is cleared and the normal icon
' restored before returning.
AllDone:
        On Error Resume Next
        mblnWaitingForFoxtrotToCompleteStartup = False

        'INITIALIZE the NotifyIcon -> Display Foxtrot Extender Icon!!!
        With mobjNotifyIcon
            .Text = GetProductName()
            .Icon = GetIcon(CEnums.enum_IconType.enmIconType_FoxtrotX)
        End With

        objHiPerfTimer = Nothing
        objTimeoutTimer = Nothing

        Return blnSuccess

ErrorHandler:
        Dim l_lngError As Integer
        Dim l_strError As String
        l_lngError = Err.Number
        l_strError = Err.Description
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), l_lngError, l_strError)
        End If
        ' Errors jump to AllDone, not back into the method, so cleanup still runs, and the method
        ' returns blnSuccess as it stood, normally False.
        GoTo AllDone

    End Function

End Class
