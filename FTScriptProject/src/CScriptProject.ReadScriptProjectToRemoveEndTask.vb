Imports System.Windows.Forms
Imports System.Security.Cryptography
Imports MiraRex.CConstants
Imports JalriRel.CGeneric_AccessDatabase
Imports JalriRel.CProjectConstants
Imports FTEncryption.CencryptUtil
Imports DAO
Imports EvlaRo.CDiag
Imports GalvoTra.CEnum
Imports FTWin32.CWin32Helper

Partial Public Class CScriptProject

#Region "Member Variables"

    'Set a CDiag instance for internal debug tracing

    'Set a Win32Helper instance for internal Windows system functions

#End Region

#Region "Events"

    '
    ' This event is raised whenever a trappable run-time error is detected
    '

    'This event is used to trigger a re-assignment of the Emulator Connection in ThisWorkbook coding

    'This event is used to trigger a re-assignment of the FTP Connection in ThisWorkbook coding

    'This event is used to trigger a re-assignment of the PDF Connection in ThisWorkbook coding

    'This event is used to trigger a re-assignment of the Workbook Connection in ThisWorkbook coding

    'Raised before a Script Project is opened

    'Raised after a Script Project is opened - Subscribe to this event to add custom items

    'Raised whenever a CScriptProject instance is about to be changed

    'Raised whenever a CProject instance change has failed

    'Raised whenever a CScriptProject's CurrentTask or StartupTask instance changes

#End Region

#Region "Public Methods"


    '------------------------------------------------------------------------------------------------------------------
    ' Name:         ReadScriptProject
    ' Inputs:       strDbasePath - path to the '.fsp' Script Project file, plus flags selecting what is read
    ' Returns:      Boolean
    ' Description:  Reads the Script Project
    '------------------------------------------------------------------------------------------------------------------
    '
    Public Function ReadScriptProject(ByVal strDbasePath As String, Optional ByVal blnPromptForDirtySave As Boolean = True,
                                      Optional ByVal blnAutoSave As Boolean = False, Optional ByVal blnCloseOpenDB As Boolean = True,
                                      Optional ByVal blnResetStack As Boolean = True, Optional blnReadTaskGroups As Boolean = True,
                                      Optional blnReadIntegrationPkg As Boolean = True, Optional blnReadVariables As Boolean = True,
                                      Optional blnReadFileTemplates As Boolean = True, Optional blnReadLookupLists As Boolean = True,
                                      Optional blnReadEmulatorConnections As Boolean = True, Optional blnReadExcelConnections As Boolean = True,
                                      Optional blnReadFtpConnections As Boolean = True, Optional blnReadPdfConnections As Boolean = True,
                                      Optional blnReadActions As Boolean = True) As Boolean

        ' Starts as Nothing so CleanExit can test it on every path, even when an error occurs
        ' before the database is opened.
        Dim objScriptProjectDB As Database = Nothing
        Dim strPath As String = String.Empty
        Dim strFileName As String = String.Empty
        Dim strFileExt As String = String.Empty
        Dim strMsg As String = String.Empty

        ' Any run-time error from here on jumps to ErrorHandler. A few error numbers there resume
        ' at the next statement, so the read continues with that step skipped.
        On Error GoTo ErrorHandler

        'Initialize Function
        ReadScriptProject = False

        'Check for '.FSP' file - if improper file type, inform user and exit
        If (Trim(UCase(System.IO.Path.GetExtension(strDbasePath))) <> ".FSP") Then
            MsgBox("This version of Foxtrot does not recognize the project file " & strDbasePath.ToString &
                   ".  Please open a '.fsp' file.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Foxtrot")
            Exit Function
        End If

        'Add the Trace if it is ON
        If Not (mobjDiagnostics Is Nothing) Then
            ' Trace calls are guarded twice, so a missing CDiag instance or tracing turned off
            ' costs nothing.
            If (mobjDiagnostics.IsTraceOn = True) Then
                Call mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod)
            End If
        End If

        'Lock the Dirty Flag so that the Recordsets, Controls, Forms, etc can be reset without causing a false Dirty Flag Event
        'Do NOT Raise the DirtyChangeEvents at this time, they will be raised when the Flag is unlocked
        mobjDirty.LockDirtyFlag = True
        ' Every exit path after this point passes UnlockExit, where both
        ' settings are restored.
        mobjDirty.RaiseDirtyChangedEventOn = False

        'Now that we know that the CScriptProject instance will change we can raise the ReadProjectWillChange Event
        RaiseEvent ReadProjectWillChange(mstrScriptProjectName)


        'Split apart the contents of 'strDbasePath' into individual Path Elements (i.e. Short Path, Short FileName) and assign them to the respective variables
        If Not (mobjDiagnostics Is Nothing) Then
            If (mobjDiagnostics.IsTraceOn = True) Then
                Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                           "Bef Call to -> mobjFTWin32.GetPathElements(" & "strDbasePath='" & strDbasePath & "', strPath='" & strPath & "', strFileName='" & strFileName & "', strFileExt='" & strFileExt & "')")
            End If
        End If
        ' This fills strPath, strFileName and strFileExt, which are joined again below. For
        ' example "C:\Work\" & "Billing" & ".fsp" gives the full path, and "Billing" later becomes
        ' the project name.
        Call mobjFTWin32.GetPathElements(strDbasePath, strPath, strFileName, strFileExt, "", False)

        If Not (mobjDiagnostics Is Nothing) Then
            If (mobjDiagnostics.IsTraceOn = True) Then
                Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                           "Aft Call to -> mobjFTWin32.GetPathElements(" & "strDbasePath='" & strDbasePath & "', strPath='" & strPath & "', strFileName='" & strFileName & "', strFileExt='" & strFileExt & "')")

                Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                           "Bef Call to -> CloseScriptProject()")
            End If
        End If

        'Call routine to close out any active Tables/Recordsets
        Call CloseScriptProject(True, blnPromptForDirtySave, blnAutoSave, blnCloseOpenDB, blnResetStack)

        If Not (mobjDiagnostics Is Nothing) Then
            If (mobjDiagnostics.IsTraceOn = True) Then
                Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                           "Aft Call to -> CloseScriptProject()")
            End If
        End If

        'Build the full path to the Script Project file
        mstrFullScriptProjectPath = strPath & strFileName & strFileExt
        ' The full path is rebuilt only after CloseScriptProject has run, so the previous
        ' project's path is still in place while it is closed.
        If Not (mobjDiagnostics Is Nothing) Then
            If (mobjDiagnostics.IsTraceOn = True) Then
                Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                           "mstrFullScriptProjectPath = [" & mstrFullScriptProjectPath & "]")
            End If
        End If

        'Validate Path to Script Project DB
        If (mobjFTWin32.FileExists(mstrFullScriptProjectPath, True, False) = False) Then
            ' By this point the previous project has already been closed. A missing file leaves no
            ' project open and returns False, and ReadProjectFailed is not raised.
            strMsg = "'" & mstrFullScriptProjectPath & "' does NOT exist. Failed to Open Script Project file."
            RaiseEvent FTError(strMsg, System.Reflection.MethodBase.GetCurrentMethod.ToString, 0, 64)
            ReadScriptProject = False
            GoTo CleanExit
        End If

        ' mstrScriptProjectName is only replaced after the open succeeds. This event and
        ' ReadProjectWillChange above therefore still receive the previous project's name.
        RaiseEvent BeforeOpenScriptProject(mstrScriptProjectName)

        'Now Open the Script Project file
        objScriptProjectDB = mobjAccessDatabaseHelper.OpenAccessDatabase(mstrFullScriptProjectPath, False, False, "", True)

        ' A failed open returns Nothing and is only traced; no FTError is raised. On success the
        ' project name becomes the file name without its extension.
        If (objScriptProjectDB Is Nothing) Then

            If Not (mobjDiagnostics Is Nothing) Then
                If (mobjDiagnostics.IsTraceOn = True) Then
                    Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                               "Call To -> mobjAccessDatabaseHelper.OpenAccessDatabase(" & mstrFullScriptProjectPath & ", False, False) -> FAILED")
                End If
            End If
            GoTo CleanExit

        Else
            'Successful OpenScriptProjectDatabase!!!
            'Save the Project Path Information
            mstrScriptProjectName = strFileName
            If Not (mobjDiagnostics Is Nothing) Then
                If (mobjDiagnostics.IsTraceOn = True) Then
                    Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                               "mstrScriptProjectName = [" & mstrScriptProjectName & "]")
                End If
            End If
        End If

        'READ Task Groups
        If (blnReadTaskGroups = True) Then
            If Not (mobjDiagnostics Is Nothing) Then
                If (mobjDiagnostics.IsTraceOn = True) Then
                    Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                                     "Bef Call to -> ReadTaskGroups(objScriptProjectDB).")
                End If
            End If
            ' blnReadActions only has an effect when task groups are read.
            Call ReadTaskGroups(objScriptProjectDB, blnReadActions)
            If Not (mobjDiagnostics Is Nothing) Then
                If (mobjDiagnostics.IsTraceOn = True) Then
                    Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                                     "Aft Call to -> ReadTaskGroups(objScriptProjectDB).")
                End If
            End If
        Else
            If Not (mobjDiagnostics Is Nothing) Then
                If (mobjDiagnostics.IsTraceOn = True) Then
                    Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                                     "Do NOT Call -> ReadTaskGroups(objScriptProjectDB).")
                End If
            End If
        End If

        'READ Integration Package
        If (blnReadIntegrationPkg = True) Then
            If Not (mobjDiagnostics Is Nothing) Then
                If (mobjDiagnostics.IsTraceOn = True) Then
                    Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                                     "Bef Call to -> ReadIntegrationPkg(objScriptProjectDB).")
                End If
            End If
            Call ReadIntegrationPkg(objScriptProjectDB)
            If Not (mobjDiagnostics Is Nothing) Then
                If (mobjDiagnostics.IsTraceOn = True) Then
                    Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                                     "Aft Call to -> ReadIntegrationPkg(objScriptProjectDB).")
                End If
            End If
        Else
            If Not (mobjDiagnostics Is Nothing) Then
                If (mobjDiagnostics.IsTraceOn = True) Then
                    Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                                     "Do NOT Call -> ReadIntegrationPkg(objScriptProjectDB).")
                End If
            End If
        End If

        'READ Project Variables
        If (blnReadVariables = True) Then
            If Not (mobjDiagnostics Is Nothing) Then
                If (mobjDiagnostics.IsTraceOn = True) Then
                    Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                                     "Bef Call to -> ReadVariables(objScriptProjectDB).")
                End If
            End If
            Call ReadVariables(objScriptProjectDB)
            If Not (mobjDiagnostics Is Nothing) Then
                If (mobjDiagnostics.IsTraceOn = True) Then
                    Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                                     "Aft Call to -> ReadVariables(objScriptProjectDB).")
                End If
            End If
        Else
            If Not (mobjDiagnostics Is Nothing) Then
                If (mobjDiagnostics.IsTraceOn = True) Then
                    Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                                     "Do NOT Call -> ReadVariables(objScriptProjectDB).")
                End If
            End If
        End If

        'READ File Templates
        If (blnReadFileTemplates = True) Then
            If Not (mobjDiagnostics Is Nothing) Then
                If (mobjDiagnostics.IsTraceOn = True) Then
                    Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                                     "Bef Call to -> ReadFileTemplates(objScriptProjectDB).")
                End If
            End If
            Call ReadFileTemplates(objScriptProjectDB)
            If Not (mobjDiagnostics Is Nothing) Then
                If (mobjDiagnostics.IsTraceOn = True) Then
                    Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                                     "Aft Call to -> ReadFileTemplates(objScriptProjectDB).")
                End If
            End If
        Else
            If Not (mobjDiagnostics Is Nothing) Then
                If (mobjDiagnostics.IsTraceOn = True) Then
                    Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                                     "Do NOT Call -> ReadFileTemplates(objScriptProjectDB).")
                End If
            End If
        End If

        ' Project properties are always read, whatever the read flags say, after the file
        ' templates and before the lookup lists.
        Call ReadProjectProperties(objScriptProjectDB)

        'READ LookupLists
        If (blnReadLookupLists = True) Then
            If Not (mobjDiagnostics Is Nothing) Then
                If (mobjDiagnostics.IsTraceOn = True) Then
                    Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                                     "Bef Call to -> ReadLookupLists(objScriptProjectDB).")
                End If
            End If
            Call ReadLookupLists(objScriptProjectDB)
            If Not (mobjDiagnostics Is Nothing) Then
                If (mobjDiagnostics.IsTraceOn = True) Then
                    Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                                     "Aft Call to -> ReadLookupLists(objScriptProjectDB).")
                End If
            End If
        Else
            If Not (mobjDiagnostics Is Nothing) Then
                If (mobjDiagnostics.IsTraceOn = True) Then
                    Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                                     "Do NOT Call -> ReadLookupLists(objScriptProjectDB).")
                End If
            End If
        End If

        'READ Emulator Connections
        If (blnReadEmulatorConnections = True) Then
            If Not (mobjDiagnostics Is Nothing) Then
                If (mobjDiagnostics.IsTraceOn = True) Then
                    Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                                     "Bef Call to -> ReadEmulatorConnections(objScriptProjectDB).")
                End If
            End If
            Call ReadEmulatorConnections(objScriptProjectDB)
            If Not (mobjDiagnostics Is Nothing) Then
                If (mobjDiagnostics.IsTraceOn = True) Then
                    Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                                     "Aft Call to -> ReadEmulatorConnections(objScriptProjectDB).")
                End If
            End If
        Else
            If Not (mobjDiagnostics Is Nothing) Then
                If (mobjDiagnostics.IsTraceOn = True) Then
                    Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                                     "Do NOT Call -> ReadEmulatorConnections(objScriptProjectDB).")
                End If
            End If
        End If

        'READ Excel Connections
        If (blnReadExcelConnections = True) Then
            If Not (mobjDiagnostics Is Nothing) Then
                If (mobjDiagnostics.IsTraceOn = True) Then
                    Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                                     "Bef Call to -> ReadExcelConnections(objScriptProjectDB).")
                End If
            End If
            Call ReadExcelConnections(objScriptProjectDB)
            If Not (mobjDiagnostics Is Nothing) Then
                If (mobjDiagnostics.IsTraceOn = True) Then
                    Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                                     "Aft Call to -> ReadExcelConnections(objScriptProjectDB).")
                End If
            End If
        Else
            If Not (mobjDiagnostics Is Nothing) Then
                If (mobjDiagnostics.IsTraceOn = True) Then
                    Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                                     "Do NOT Call -> ReadExcelConnections(objScriptProjectDB).")
                End If
            End If
        End If

        'READ FTP Connections
        If (blnReadFtpConnections = True) Then
            If Not (mobjDiagnostics Is Nothing) Then
                If (mobjDiagnostics.IsTraceOn = True) Then
                    Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                                     "Bef Call to -> ReadFtpConnections(objScriptProjectDB).")
                End If
            End If
            Call ReadFtpConnections(objScriptProjectDB)
            If Not (mobjDiagnostics Is Nothing) Then
                If (mobjDiagnostics.IsTraceOn = True) Then
                    Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                                     "Aft Call to -> ReadFtpConnections(objScriptProjectDB).")
                End If
            End If
        Else
            If Not (mobjDiagnostics Is Nothing) Then
                If (mobjDiagnostics.IsTraceOn = True) Then
                    Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                                     "Do NOT Call -> ReadFtpConnections(objScriptProjectDB).")
                End If
            End If
        End If

        'READ PDF Connections
        If (blnReadPdfConnections = True) Then
            If Not (mobjDiagnostics Is Nothing) Then
                If (mobjDiagnostics.IsTraceOn = True) Then
                    Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                                     "Bef Call to -> ReadPDFConnections(objScriptProjectDB).")
                End If
            End If
            Call ReadPDFConnections(objScriptProjectDB)
            If Not (mobjDiagnostics Is Nothing) Then
                If (mobjDiagnostics.IsTraceOn = True) Then
                    Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                                     "Aft Call to -> ReadPDFConnections(objScriptProjectDB).")
                End If
            End If
        Else
            If Not (mobjDiagnostics Is Nothing) Then
                If (mobjDiagnostics.IsTraceOn = True) Then
                    Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod,
                                                     "Do NOT Call -> ReadPDFConnections(objScriptProjectDB).")
                End If
            End If
        End If

        'Now that the CScriptProject instance has been read we can raise the AfterOpenScriptProject Event
        'Place any Custom Reads here
        RaiseEvent AfterOpenScriptProject(mstrScriptProjectName)

        'Configure the System Task Group as the CurrentTaskGroup
        Dim clsTaskGroup As CTaskGroup
        Dim clsTask As CTask

        ' Only the first group with SystemGroup set is used. It becomes both the System and the
        ' Current Task Group, and later system groups are ignored.
        For Each clsTaskGroup In mobjTaskGroups

            If (clsTaskGroup.SystemGroup = True) Then
                'Set this Task Group as the Current Task Group
                Call SetSystemTaskGroup(clsTaskGroup.TaskGroupName, True)
                Call SetCurrentTaskGroup(clsTaskGroup.TaskGroupName, True)
                Exit For

            End If
        Next clsTaskGroup

        'Configure the StartupTask as the first Main Task in each TaskGroup
        For Each clsTaskGroup In mobjTaskGroups

            ' Exit For leaves only this inner loop, so every group is scanned. With groups A and B
            ' each holding a Main task, the Startup and Current Task end up as B's first Main
            ' task.
            For Each clsTask In clsTaskGroup.Tasks

                If (clsTask.TaskType = TASK_TYPE_MAIN) Then
                    'Set this Task as the Startup Task
                    Call SetStartupTask(clsTask.TaskName, True, False, False, False)
                    Call SetCurrentTask(clsTask.TaskName, True)
                    Exit For
                End If
            Next
        Next

        'Configure the ErrorTask
        For Each clsTaskGroup In mobjTaskGroups
            ' Exit For leaves only the inner loop, so the Error Task ends up in the last group
            ' that contains one. Within a group the first task flagged IsErrorTask wins.
            For Each clsTask In clsTaskGroup.Tasks
                If (clsTask.IsErrorTask = True) Then
                    Call SetErrorTask(clsTask.TaskName, True, True, False)
                    Exit For
                End If
            Next
        Next


        'Fire any 'CurrentTaskChanged' Events
        RaiseEvent CurrentOrStartupTaskChanged()

        ' The function returns True and Ready is set only when a Startup Task was found. Without
        ' one it returns False and raises no error event, even though the database was read.
        If (Me.StartupTask Is Nothing) Then
            'ERROR - No Startup Task!!!!
        Else
            'No Errors occurred - Flag the object as 'Ready'
            Me.Ready = True

            ReadScriptProject = True
        End If

        'Reassign the CDirty instance to each Task Group instance
        For Each clsTaskGroup In mobjTaskGroups
            ' Every Task Group is given this same CDirty instance, so all of them report through
            ' the one flag that is unlocked at UnlockExit. The error paths jump past this loop.
            clsTaskGroup.Dirty = mobjDirty
        Next

' Reached from the normal path and from every error case that leaves through GoTo. It closes the
' project database whenever it was opened.
CleanExit:

        'Close the Script Project database
        If Not (objScriptProjectDB Is Nothing) Then
            objScriptProjectDB.Close()
            objScriptProjectDB = Nothing
        End If

UnlockExit:
        ' Errors are ignored from here so the unlock steps below always run, including after an
        ' error.
        On Error Resume Next

        'Do NOT change the order of this PropertyItem within the sub
        'Unlock the Dirty Flag so that the Recordsets, Controls, Forms, etc have a chance to completely update
        'before applying any potential Dirty Changed events to the running project somehwere in the IDE
        mobjDirty.LockDirtyFlag = False
        ' Change events are switched back on before Dirty is cleared. Subscribers therefore see a
        ' clean project after every exit past the file-type check, failed reads included.
        mobjDirty.RaiseDirtyChangedEventOn = True
        mobjDirty.Dirty = False

        If Not (mobjDiagnostics Is Nothing) Then
            If (mobjDiagnostics.IsTraceOn = True) Then
                Call mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)
            End If
        End If
        ' Keeps the normal path from running into ErrorHandler.
        Exit Function

ErrorHandler:
        ' The error number and text are copied first so that the trace calls below cannot
        ' overwrite them.
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description
        Select Case intErrNumber

            ' The message names a read-only or unavailable folder. The name is cleared and the
            ' function returns False, but ReadProjectFailed is not raised; only Case Else raises
            ' it.
            Case 3050 ''DAO Specific Error
                mstrScriptProjectName = ""
                If Not (mobjDiagnostics Is Nothing) Then
                    If (mobjDiagnostics.IsTraceOn = True) Then
                        Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrNumber, strErrDescription)
                    End If
                End If
                RaiseEvent FTError("Error 3050: The target Path for the Script Project, '" _
                                   & mstrFullScriptProjectPath & "', is Read-Only or otherwise unavailable. " &
                                   "Please select another Script Project or check to ensure that you have both " &
                                   "Read and Write permissions for the folder.", System.Reflection.MethodBase.GetCurrentMethod.ToString, 0, 0)

                GoTo CleanExit

            Case 3420 ''DAO Specific Error
                ' Execution resumes at the statement after the failing one, so that single step is
                ' skipped and the read goes on.
                Resume Next

            Case 94
                Resume Next

            ' These errors raise FTError and clear the name, but do not raise ReadProjectFailed.
            Case 3024, 3044, 3078
                If Not (mobjDiagnostics Is Nothing) Then
                    If (mobjDiagnostics.IsTraceOn = True) Then
                        Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrNumber, strErrDescription)
                    End If
                End If
                RaiseEvent FTError(Err.Description, System.Reflection.MethodBase.GetCurrentMethod.ToString, intErrNumber, 48)
                mstrScriptProjectName = ""
                GoTo CleanExit

            Case Else
                If Not (mobjDiagnostics Is Nothing) Then
                    If (mobjDiagnostics.IsTraceOn = True) Then
                        Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrNumber, strErrDescription)
                    End If
                End If
                RaiseEvent FTError(Err.Description, System.Reflection.MethodBase.GetCurrentMethod.ToString, intErrNumber, 48)
                mstrScriptProjectName = ""
                ' This is the only path that raises ReadProjectFailed.
                RaiseEvent ReadProjectFailed()
                GoTo CleanExit
        End Select

        Return ReadScriptProject
    End Function

    '------------------------------------------------------------------------------------------------------------------
    '
    ' Name:         ReadScriptProjectUpdateInfo
    ' Purpose:      Reads the Script Project GUID and the Integration Package Deployment Version from a Script Project DB
    '
    ' Inputs:       strFullScriptProjectPath
    ' Returns:      Boolean; strScriptProjectGUID and intDeploymentVersion ByRef
    '
    '------------------------------------------------------------------------------------------------------------------
    Public Function ReadScriptProjectUpdateInfo(strFullScriptProjectPath As String, ByRef strScriptProjectGUID As String,
                                                ByRef intDeploymentVersion As Integer) As Boolean

        ' Returns True only when both records were found and the version was read. If the Objects
        ' query is empty, strScriptProjectGUID has already been set but the result is False.
        Dim strMainObjectGUID As String = String.Empty
        Dim strSQL As String = String.Empty
        Dim objDb As Database = Nothing
        Dim objRsTest As Recordset = Nothing
        Dim objMainRecordset As Recordset = Nothing

        On Error GoTo ErrorHandler

        'Initialize Function
        ReadScriptProjectUpdateInfo = False

        'Open the Script Project Access DB
        objDb = mobjAccessDatabaseHelper.OpenAccessDatabase(strFullScriptProjectPath, False, False, "", True)

        'Check that the Script Project DB was opened successfully
        If (objDb Is Nothing) Then
            ' Nothing has been opened yet, so the function can leave directly; it returns False.
            Exit Function
        End If

        'Get the Project GUID first (If it is an early Version of the Script Project DB, then the record MAY NOT EXIST)
        strSQL = "SELECT * FROM ProjectProperties WHERE PROPERTY_NAME = " & mobjFTWin32.QuoteWrap("SCRIPTPROJECTGUID", True)
        ' Project files without this property row return False, and both ByRef outputs are left
        ' unchanged.
        objRsTest = objDb.OpenRecordset(strSQL, RecordsetTypeEnum.dbOpenDynaset)
        If (mobjAccessDatabaseHelper.IsEmptyRecordset(objRsTest)) Then
            GoTo CleanExit
        End If
        strScriptProjectGUID = CStr(objRsTest.Fields("VALUE").Value)

        'Open the Script Project Table and Get the Main Object GUID
        strSQL = "SELECT * FROM Objects WHERE OBJECT_TYPE = " & CStr(1)
        ' Only the first matching row is used.
        objMainRecordset = objDb.OpenRecordset(strSQL, RecordsetTypeEnum.dbOpenDynaset)
        If (mobjAccessDatabaseHelper.IsEmptyRecordset(objMainRecordset)) Then
            GoTo CleanExit
        End If
        strMainObjectGUID = CStr(objMainRecordset.Fields("GUID").Value)

        'Now get the intDeploymentVersion
        intDeploymentVersion = CInt(mobjAccessDatabaseHelper.ReadObjectProperty(objDb, strMainObjectGUID, GalvoTra.genmObject_Property_Table.mObjectProperty,
                        "INTEGRATION_PKG_DEPLOYMENT_VERSION", 0, True))

        'Return True because we were able to successfully run this function
        ReadScriptProjectUpdateInfo = True

        'Exit here because we do not want to process the code below
        GoTo CleanExit

ErrorHandler:
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description
        Select Case intErrNumber
            ' Resuming skips only the failing statement, so later steps still run and the function
            ' can still reach its True result.
            Case 3420 ''DAO Specific Error
                Resume Next

            Case 94
                Resume Next

            ' These errors return False without raising FTError or adding a trace.
            Case 3024, 3044, 3078
                ReadScriptProjectUpdateInfo = False
                GoTo CleanExit

                'Non-Specific DAO Errors
            Case Else
                If Not (mobjDiagnostics Is Nothing) Then
                    If (mobjDiagnostics.IsTraceOn = True) Then
                        Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrNumber, strErrDescription)
                    End If
                End If
                RaiseEvent FTError(Err.Description, System.Reflection.MethodBase.GetCurrentMethod.ToString, intErrNumber, 48)
                GoTo CleanExit
        End Select

' The recordsets are closed before the database they belong to. This runs on both the success and
' the failure paths.
CleanExit:
        'Close the following variables so that they can be used by other processes.

        If Not (objRsTest Is Nothing) Then
            objRsTest.Close()
            objRsTest = Nothing
        End If

        If Not (objMainRecordset Is Nothing) Then
            objMainRecordset.Close()
            objMainRecordset = Nothing
        End If

        If Not (objDb Is Nothing) Then
            objDb.Close()
            objDb = Nothing
        End If

        On Error Resume Next
        Return ReadScriptProjectUpdateInfo
    End Function

    '------------------------------------------------------------------------------------------------------------------
    ' Name:        ReassignEmulatorConnection
    ' Inputs:      none
    ' Returns:     none
    ' Description: This subroutine raises the ReassignEmulatorConnectionEvent.
    '              It is used to trigger a reassignment of the ActiveEmulatorConnection
    '              when a Foxtrot Emulator is closed by the user.  When a Foxtrot Emulator
    '              instance is closed the associated WithEvents variable becomes 'Nothing'
    '              and thus the ActiveEmulatorConnection is no longer available.  The
    '              reassignment, if successful, will set ActiveEmulatorConnection to either
    '              the Connection with a TargetDesc = FOXTROT, or, the last open Emulator Connection.
    '
    '------------------------------------------------------------------------------------------------------------------
    Public Sub ReassignEmulatorConnection()
        ' An error raised by a handler of this event is traced and resumed past. Resume Next then
        ' reaches Exit Sub, so the error never reaches the caller.
        On Error GoTo ErrorHandler

        'Raise the ReassignEmulatorConnection Event to have the connection reassigned'
        RaiseEvent ReassignEmulatorConnectionEvent()
        Exit Sub

ErrorHandler:
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description
        If Not (mobjDiagnostics Is Nothing) Then
            If (mobjDiagnostics.IsTraceOn = True) Then
                Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrNumber, strErrDescription)
            End If
        End If
        Resume Next
    End Sub

    '------------------------------------------------------------------------------------------------------------------
    ' Name:        ReassignFtpConnection
    ' Inputs:      none
    ' Returns:     none
    ' Description: This subroutine raises the ReassignFTPConnectionEvent.
    '
    '
    '------------------------------------------------------------------------------------------------------------------
    Public Sub ReassignFtpConnection()
        ' As in ReassignEmulatorConnection, a handler's error is traced and goes no further.
        On Error GoTo ErrorHandler

        'Raise the ReassignFtpConnection Event to have the connection reassigned'
        RaiseEvent ReassignFtpConnectionEvent()
        Exit Sub

ErrorHandler:
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description
        If Not (mobjDiagnostics Is Nothing) Then
            If (mobjDiagnostics.IsTraceOn = True) Then
                Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrNumber, strErrDescription)
            End If
        End If
        Resume Next
    End Sub

    '------------------------------------------------------------------------------------------------------------------
    ' Name:        ReassignPdfConnection
    ' Inputs:      none
    ' Returns:     none
    ' Description: This subroutine raises the ReassignPDFConnectionEvent.
    '
    '
    '------------------------------------------------------------------------------------------------------------------
    Public Sub ReassignPdfConnection()
        ' As in ReassignEmulatorConnection, a handler's error is traced and goes no further.
        On Error GoTo ErrorHandler

        'Raise the ReassignPdfConnection Event to have the connection reassigned'
        RaiseEvent ReassignPdfConnectionEvent()
        Exit Sub

ErrorHandler:
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description
        If Not (mobjDiagnostics Is Nothing) Then
            If (mobjDiagnostics.IsTraceOn = True) Then
                Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrNumber, strErrDescription)
            End If
        End If
        Resume Next
    End Sub


    '------------------------------------------------------------------------------------------------------------------
    ' Name:        ReassignWorkbookConnection
    ' Inputs:      none
    ' Returns:     none
    ' Description: This subroutine raises the ReassignWorkbookConnectionEvent.
    '              It is used to trigger a reassignment of the ActiveWorkbookConnection
    '
    '------------------------------------------------------------------------------------------------------------------
    Public Sub ReassignWorkbookConnection()
        ' As in ReassignEmulatorConnection, a handler's error is traced and goes no further.
        On Error GoTo ErrorHandler

        'Raise the ReassignWorkbookConnection Event to have the connection reassigned'
        RaiseEvent ReassignWorkbookConnectionEvent()
        Exit Sub

ErrorHandler:
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description
        If Not (mobjDiagnostics Is Nothing) Then
            If (mobjDiagnostics.IsTraceOn = True) Then
                Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrNumber, strErrDescription)
            End If
        End If
        Resume Next
    End Sub

    '------------------------------------------------------------------------------------------------------------------
    ' Name:         RemoveEndTaskFromMultiselectList
    ' Inputs:       None
    ' Returns:      None
    ' Description:  Makes sure that End Task Action is removed from the multiselect collection
    '
    '------------------------------------------------------------------------------------------------------------------
    Public Sub RemoveEndTaskFromMultiselectList()
        On Error GoTo ErrorHandler

        ' Action(ActionCount) is treated as the task's last action. Only that action is
        ' deselected; other selected actions stay in the list. Any error, such as no CurrentTask,
        ' is traced and not passed on.
        If (CurrentTask.Action(CurrentTask.ActionCount).Selected = True) Then
            Call CurrentTask.RemoveActionFromMultiselectList(CurrentTask.ActionCount)
        End If

        On Error Resume Next
        Exit Sub

ErrorHandler:
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description
        If Not (mobjDiagnostics Is Nothing) Then
            If (mobjDiagnostics.IsTraceOn = True) Then
                Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrNumber, strErrDescription)
            End If
        End If
        Resume Next
    End Sub

#End Region

End Class
