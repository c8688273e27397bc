' Decides whether an action is unavailable under the edition settings in mobjEditionInfo, and
' whether the clipboard's actions may be pasted into the current task. IsActionBlocked first finds
' the action's task among mobjTaskGroups. It then swaps closing If and Mouse Up actions for their
' opening partners and recurses into mouse sequence tasks. Finally it tests the chosen action's
' target technology and then its action type against the edition flags, stops at the first denial
' and reports it through a ByRef feature code. IsInsertAllowed applies the per-type placement
' rules from CActionDefs to mobjClipboard.StartupTask; the rules differ inside and outside mouse
' sequences and between a Mouse Down and its Mouse Up. Both methods trace through mobjDiagnostics
' only when tracing is on, and both handle failures with On Error handlers rather than exceptions.
Imports MiraRex
Imports EvlaRo
Imports FTEncryption
Imports GalvoTra
Imports FTTechBrowserSystem
Imports System.Reflection
Imports System.Runtime.InteropServices

Partial Public Class CScriptProject

    ''' <summary>
    ''' Returns True when the edition denies the action and sets venmBlockedFeature to the first
    ''' feature that failed. It returns False with None when the action is allowed, when objAction
    ''' is Nothing, or when no edition info is loaded. intTRACE_INDENT only shifts trace lines and
    ''' grows by one per recursive call. Checks run in a fixed order, technology before action type,
    ''' so an action failing both reports the technology's feature.
    ''' </summary>
    Public Function IsActionBlocked(ByVal objAction As CAction, Optional ByRef venmBlockedFeature As genmBlockableFeatures = genmBlockableFeatures.None, Optional ByVal intTRACE_INDENT As Integer = 0) As Boolean
        ' Stays False unless a check below sets it; this flag is the only result returned,
        ' including after errors handled by ErrorHandler.
        Dim blnBlocked As Boolean = False
        Dim objTask As CTask = Nothing
        Dim intIndex As Integer = 0
        Dim objTempAction As CAction = Nothing
        Dim objActionToUse As CAction = Nothing
        Dim objTaskGroup As CTaskGroup = Nothing
        Dim objTaskItem As CTask = Nothing
        Dim enmTechnology As genmTechnology = genmTechnology.None
        Dim intErrNum As Integer
        Dim strErrDesc As String

        ' Errors jump to ErrorHandler, which traces them and resumes at the next statement, so a
        ' failing lookup does not abort the method. Later steps run with whatever variables were
        ' set before the error.
        On Error GoTo ErrorHandler

        ' Each trace call is guarded, so a missing or switched-off diagnostics object costs only
        ' this check.
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), intTRACE_INDENT, genmTraceLineColor.Normal)
        End If

        ' Reset first because the parameter is ByRef and the same variable is handed to the
        ' recursive calls for mouse sequences. Each inner call clears it, so after a sequence scan
        ' it holds either None or the feature of the inner action found blocked.
        venmBlockedFeature = genmBlockableFeatures.None

        ' A missing action is treated as not blocked: the method exits with False.
        If objAction Is Nothing Then
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "objAction is Nothing! -> Aborting now.", intTRACE_INDENT, 0, False, genmTraceLineColor.Highlight, True, False)
            End If
            GoTo ExitHere
        End If

        ' Without edition info no flag can be read, so the action is likewise reported as not
        ' blocked.
        If mobjEditionInfo Is Nothing Then
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "mobjEditionInfo is Nothing! -> Aborting now.", intTRACE_INDENT, 0, False, genmTraceLineColor.Highlight, True, False)
            End If
            GoTo ExitHere
        End If

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "objAction.ActionType.ToString = '" & objAction.ActionType.ToString & "'", intTRACE_INDENT, 0, False, genmTraceLineColor.Normal, True, False)
        End If

        ' Finds the task that owns objAction by TaskId across all task groups. objTask stays
        ' Nothing when no task matches, while the If and Mouse Up cases below read its actions.
        For Each objTaskGroup In mobjTaskGroups
            For Each objTaskItem In objTaskGroup.Tasks
                If objTaskItem.TaskId = objAction.TaskId Then
                    If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "FOUND the Action's Task -> '" & objTaskItem.TaskName & "'", intTRACE_INDENT, 0, False, genmTraceLineColor.Normal, True, False)
                    End If
                    objTask = objTaskItem
                    ' GoTo leaves both loops at once; the first task with a matching TaskId wins.
                    GoTo FoundTask
                End If
            Next
        Next

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "FAILED to find the Action's Task!" & objTaskItem.TaskName & "'", intTRACE_INDENT, 0, False, genmTraceLineColor.Normal, True, False)
        End If

FoundTask:
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            If objAction Is Nothing Then
                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "BEFORE Case 'objAction.ActionType' -> objAction is NOTHING!" & objTaskItem.TaskName & "'", intTRACE_INDENT, 0, False, genmTraceLineColor.Normal, True, False)
            Else
                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "BEFORE Case 'objAction.ActionType' -> objAction is NOT Nothing." & objTaskItem.TaskName & "'", intTRACE_INDENT, 0, False, genmTraceLineColor.Normal, True, False)
            End If
        End If

        ' Chooses the action whose settings decide the outcome. Closing If parts and Mouse Up
        ' defer to their opening action, and a mouse sequence defers to the first blocked action
        ' inside its sequence task. Any other type leaves objActionToUse Nothing, so the action is
        ' judged by itself.
        Select Case objAction.ActionType
            Case genmAction.IfElse, genmAction.IfEnd
                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "BEFORE attempting to find the parent 'If' Action.", intTRACE_INDENT, 0, False, genmTraceLineColor.Normal, True, False)
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "objTask.ActionCount=" & objTask.ActionCount.ToString, intTRACE_INDENT, 0, False, genmTraceLineColor.Normal, True, False)
                End If

                ' Task actions are indexed from 1 to ActionCount. The opening If is matched by
                ' sharing the IFGUID extended property with objAction, compared as strings, and
                ' Exit For keeps the first match. Example: an IfEnd whose IFGUID equals that of
                ' the IfBegin at index 4 is judged by the technology and type of index 4.
                For intIndex = 1 To objTask.ActionCount
                    objTempAction = objTask.Action(intIndex)

                    If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                        If objTempAction Is Nothing Then
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "objTempAction is NOTHING!", intTRACE_INDENT, 0, False, genmTraceLineColor.Normal, True, False)
                        Else
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "objTempAction is SOMETHING! -> objAction.ActionType='" & CStr(objAction.ActionType) & "'", intTRACE_INDENT, 0, False, genmTraceLineColor.Normal, True, False)
                        End If
                    End If

                    If objTempAction.ActionType = genmAction.IfBegin AndAlso objTempAction.ExtProp.Value("IFGUID").ToString = objAction.ExtProp.Value("IFGUID").ToString Then
                        objActionToUse = objTempAction
                        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "FOUND the parent 'If' Action.", intTRACE_INDENT, 0, False, genmTraceLineColor.Normal, True, False)
                        End If
                        Exit For
                    End If
                Next

                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "AFTER attempting to find the parent 'If' Action.", intTRACE_INDENT, 0, False, genmTraceLineColor.Normal, True, False)
                End If

            Case genmAction.MouseUp
                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "BEFORE attempting to find the parent 'Mouse Down' Action.", intTRACE_INDENT, 0, False, genmTraceLineColor.Normal, True, False)
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "objTask.ActionCount=" & objTask.ActionCount.ToString, intTRACE_INDENT, 0, False, genmTraceLineColor.Normal, True, False)
                End If

                ' Same search as for If blocks, pairing this Mouse Up with the Mouse Down that
                ' carries the same MOUSEBUTTONGUID, so the pair is allowed or blocked together.
                For intIndex = 1 To objTask.ActionCount
                    objTempAction = objTask.Action(intIndex)

                    If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                        If objTempAction Is Nothing Then
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "objTempAction is NOTHING!", intTRACE_INDENT, 0, False, genmTraceLineColor.Normal, True, False)
                        Else
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "objTempAction is SOMETHING! -> objAction.ActionType='" & CStr(objAction.ActionType) & "'", intTRACE_INDENT, 0, False, genmTraceLineColor.Normal, True, False)
                        End If
                    End If

                    If objTempAction.ActionType = genmAction.MouseDown AndAlso objTempAction.ExtProp.Value("MOUSEBUTTONGUID").ToString = objAction.ExtProp.Value("MOUSEBUTTONGUID").ToString Then
                        objActionToUse = objTempAction
                        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "FOUND the parent 'Mouse Down' Action.", intTRACE_INDENT, 0, False, genmTraceLineColor.Normal, True, False)
                        End If
                        Exit For
                    End If
                Next

                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "AFTER attempting to find the parent 'Mouse Down' Action.", intTRACE_INDENT, 0, False, genmTraceLineColor.Normal, True, False)
                End If

            Case genmAction.MouseSequence
                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "BEFORE attempting to find BLOCKED Action inside the Mouse Seq TASK.", intTRACE_INDENT, 0, False, genmTraceLineColor.Normal, True, False)
                End If

                ' The sequence action points at its own task through SEQGUID, which is matched
                ' against the TaskGUID of tasks whose type is MouseSequence. Example: a sequence
                ' task holding a click and then a browser action, with browser targeting off,
                ' yields the browser action.
                For Each objTaskGroup In mobjTaskGroups
                    For Each objTaskItem In objTaskGroup.Tasks
                        If objTaskItem.TaskType = genmTaskType.MouseSequence AndAlso objTaskItem.TaskGUID = objAction.ExtProp.Value("SEQGUID").ToString Then
                            For intIndex = 1 To objTaskItem.ActionCount
                                objTempAction = objTaskItem.Action(intIndex)
                                ' Each action in the sequence task is tested by a recursive call
                                ' sharing the same ByRef feature variable. The first one found
                                ' blocked becomes objActionToUse, and its feature stays in
                                ' venmBlockedFeature.
                                If IsActionBlocked(objTempAction, venmBlockedFeature, intTRACE_INDENT + 1) Then
                                    objActionToUse = objTempAction
                                    If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "FOUND a BLOCKED Action in Mouse Seq TASK -> (objActionToUse.ActionType=" & objActionToUse.ActionTypeAsString & ")(objActionToUse.TargetTechnology=" & objActionToUse.TargetTechnologyAsString & ")", intTRACE_INDENT, 0, False, genmTraceLineColor.Normal, True, False)
                                    End If
                                    ' Jumps past the 'none found' trace. When nothing is blocked,
                                    ' objActionToUse stays Nothing and the sequence action itself
                                    ' is checked below.
                                    GoTo FoundBlockedAction
                                End If
                            Next
                        End If
                    Next
                Next

                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Found NO Blocked Actions in Mouse Seq Task.", intTRACE_INDENT, 0, False, genmTraceLineColor.Normal, True, False)
                End If

FoundBlockedAction:
                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "AFTER attempting to find BLOCKED Action inside the Mouse Seq TASK.", intTRACE_INDENT, 0, False, genmTraceLineColor.Normal, True, False)
                End If
        End Select

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "AFTER Case 'objAction.ActionType'." & objTaskItem.TaskName & "'", intTRACE_INDENT, 0, False, genmTraceLineColor.Normal, True, False)
        End If

        ' Fallback for every action type without a partner, and for partner searches that found
        ' nothing. Since objAction was checked earlier, objActionToUse is not Nothing past this
        ' block.
        If objActionToUse Is Nothing Then
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Use objAction ITSELF to set objActionToUse.", intTRACE_INDENT, 0, False, genmTraceLineColor.Normal, True, False)
                If objAction Is Nothing Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "BEFORE setting objActionToUse = objAction -> (objAction is NOTHING!)", intTRACE_INDENT, 0, False, genmTraceLineColor.Normal, True, False)
                Else
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "BEFORE setting objActionToUse = objAction -> (objAction is NOT Nothing.)", intTRACE_INDENT, 0, False, genmTraceLineColor.Normal, True, False)
                End If
            End If

            objActionToUse = objAction

            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                If objActionToUse Is Nothing Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "AFTER setting objActionToUse = objAction -> (objActionToUse is NOTHING!)", intTRACE_INDENT, 0, False, genmTraceLineColor.Normal, True, False)
                Else
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "AFTER setting objActionToUse = objAction -> (objActionToUse is NOT Nothing!)", intTRACE_INDENT, 0, False, genmTraceLineColor.Normal, True, False)
                End If
            End If
        End If

        ' The technology comes from the chosen action, so an IfEnd inherits its IfBegin's target
        ' and a mouse sequence inherits the blocked inner action's target. The same value feeds
        ' the GetData and TableLoop tests further down.
        enmTechnology = objActionToUse.TargetTechnology

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "BEFORE blocking certain Technologies.", intTRACE_INDENT, 0, False, genmTraceLineColor.Highlight, True, False)
        End If

        ' First gate: each technology maps to one edition flag, and a denial exits at once,
        ' skipping the action-type checks. Technologies not listed here, such as Csv, pass this
        ' gate and can only be blocked by the action-type checks.
        Select Case enmTechnology
            Case genmTechnology.Windows
                ' Reads objAction's own type and EXEPATH here, not those of objActionToUse.
                ' Running a program whose path ends in \IEXPLORE.EXE (compared upper-cased, so
                ' case does not matter) passes if either the Windows or the browser flag is on.
                ' Example: Windows off and browser on gives not blocked; both off gives blocked
                ' with WindowsTargeting. Either way it exits here without the action-type checks.
                If objAction.ActionType = genmAction.RunProgram AndAlso objAction.ExtProp.Value("EXEPATH").ToString.ToUpper.EndsWith("\IEXPLORE.EXE") Then
                    If mobjEditionInfo.AllowWindowsTargeting Or mobjEditionInfo.AllowBrowserTargeting Then
                        blnBlocked = False
                    Else
                        blnBlocked = True
                        venmBlockedFeature = genmBlockableFeatures.WindowsTargeting
                    End If
                    GoTo ExitHere
                ElseIf Not mobjEditionInfo.AllowWindowsTargeting Then
                    blnBlocked = True
                    venmBlockedFeature = genmBlockableFeatures.WindowsTargeting
                    GoTo ExitHere
                End If

            Case genmTechnology.WindowsObject
                If Not mobjEditionInfo.AllowWindowsTargeting Then
                    blnBlocked = True
                    venmBlockedFeature = genmBlockableFeatures.WindowsTargeting
                    GoTo ExitHere
                End If

            Case genmTechnology.Browser
                If Not mobjEditionInfo.AllowBrowserTargeting Then
                    blnBlocked = True
                    venmBlockedFeature = genmBlockableFeatures.BrowserTargeting
                    GoTo ExitHere
                End If

            Case genmTechnology.Emulator
                If Not mobjEditionInfo.AllowEmulatorTargeting Then
                    blnBlocked = True
                    venmBlockedFeature = genmBlockableFeatures.EmulatorTargeting
                    GoTo ExitHere
                End If

            Case genmTechnology.Excel
                If Not mobjEditionInfo.AllowExcelTargeting Then
                    blnBlocked = True
                    venmBlockedFeature = genmBlockableFeatures.ExcelTargeting
                    GoTo ExitHere
                End If

            Case genmTechnology.Ftp
                If Not mobjEditionInfo.AllowFtpActions Then
                    blnBlocked = True
                    venmBlockedFeature = genmBlockableFeatures.FtpActions
                    GoTo ExitHere
                End If

            Case genmTechnology.FileFolder
                If Not mobjEditionInfo.AllowFileFolderActions Then
                    blnBlocked = True
                    venmBlockedFeature = genmBlockableFeatures.FileFolderActions
                    GoTo ExitHere
                End If

            ' All three PDF technologies share the single PDF flag.
            Case genmTechnology.PdfText, genmTechnology.PdfForm, genmTechnology.PdfImage
                If Not mobjEditionInfo.AllowPdfTargeting Then
                    blnBlocked = True
                    venmBlockedFeature = genmBlockableFeatures.PdfTargeting
                    GoTo ExitHere
                End If
        End Select

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "AFTER blocking certain Technologies.", intTRACE_INDENT, 0, False, genmTraceLineColor.Normal, True, False)
        End If

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "BEFORE blocking specific Actions.", intTRACE_INDENT, 0, False, genmTraceLineColor.Normal, True, False)
        End If

        ' Second gate, by the chosen action's type, reached only when the technology gate did not
        ' block. Types not listed here are never blocked by this gate.
        Select Case objActionToUse.ActionType
            Case genmAction.ExcelMacro
                If Not mobjEditionInfo.AllowExcelTargeting Then
                    blnBlocked = True
                    venmBlockedFeature = genmBlockableFeatures.ExcelTargeting
                    GoTo ExitHere
                End If

            Case genmAction.ExcelRead
                If Not mobjEditionInfo.AllowExcelTargeting Then
                    blnBlocked = True
                    venmBlockedFeature = genmBlockableFeatures.ExcelTargeting
                    GoTo ExitHere
                End If

            Case genmAction.RunScript
                If Not mobjEditionInfo.AllowProgrammingTools Then
                    blnBlocked = True
                    venmBlockedFeature = genmBlockableFeatures.ProgrammingTools
                    GoTo ExitHere
                End If

            ' GetData is gated by the source it reads from: Excel and Csv sources need Excel
            ' targeting, PDF sources need PDF targeting, and other technologies pass.
            Case genmAction.GetData
                Select Case enmTechnology
                    Case genmTechnology.Excel, genmTechnology.Csv
                        If Not mobjEditionInfo.AllowExcelTargeting Then
                            blnBlocked = True
                            venmBlockedFeature = genmBlockableFeatures.ExcelTargeting
                            GoTo ExitHere
                        End If
                    Case genmTechnology.PdfText, genmTechnology.PdfForm, genmTechnology.PdfImage
                        If Not mobjEditionInfo.AllowPdfTargeting Then
                            blnBlocked = True
                            venmBlockedFeature = genmBlockableFeatures.PdfTargeting
                            GoTo ExitHere
                        End If
                End Select

            Case genmAction.BrowserCommand
                If Not mobjEditionInfo.AllowBrowserTargeting Then
                    blnBlocked = True
                    venmBlockedFeature = genmBlockableFeatures.BrowserTargeting
                    GoTo ExitHere
                End If

            Case genmAction.EmulatorCommand
                If Not mobjEditionInfo.AllowEmulatorTargeting Then
                    blnBlocked = True
                    venmBlockedFeature = genmBlockableFeatures.EmulatorTargeting
                    GoTo ExitHere
                End If

            Case genmAction.ExcelCommand
                If Not mobjEditionInfo.AllowExcelTargeting Then
                    blnBlocked = True
                    venmBlockedFeature = genmBlockableFeatures.ExcelTargeting
                    GoTo ExitHere
                End If

            Case genmAction.PdfCommand
                If Not mobjEditionInfo.AllowPdfTargeting Then
                    blnBlocked = True
                    venmBlockedFeature = genmBlockableFeatures.PdfTargeting
                    GoTo ExitHere
                End If

            ' Browser downloads need two flags, and the browser flag is tested first, so with both
            ' off the reported feature is BrowserTargeting.
            Case genmAction.BrowserDownload
                If Not mobjEditionInfo.AllowBrowserTargeting Then
                    blnBlocked = True
                    venmBlockedFeature = genmBlockableFeatures.BrowserTargeting
                    GoTo ExitHere
                End If
                If Not mobjEditionInfo.AllowFileFolderActions Then
                    blnBlocked = True
                    venmBlockedFeature = genmBlockableFeatures.FileFolderActions
                    GoTo ExitHere
                End If

            Case genmAction.FileCommand
                If Not mobjEditionInfo.AllowFileFolderActions Then
                    blnBlocked = True
                    venmBlockedFeature = genmBlockableFeatures.FileFolderActions
                    GoTo ExitHere
                End If

            Case genmAction.BrowserNavigate
                If Not mobjEditionInfo.AllowBrowserTargeting Then
                    blnBlocked = True
                    venmBlockedFeature = genmBlockableFeatures.BrowserTargeting
                    GoTo ExitHere
                End If

            Case genmAction.FileCopy
                If Not mobjEditionInfo.AllowFileFolderActions Then
                    blnBlocked = True
                    venmBlockedFeature = genmBlockableFeatures.FileFolderActions
                    GoTo ExitHere
                End If

            Case genmAction.FileMove
                If Not mobjEditionInfo.AllowFileFolderActions Then
                    blnBlocked = True
                    venmBlockedFeature = genmBlockableFeatures.FileFolderActions
                    GoTo ExitHere
                End If

            Case genmAction.PdfMerge
                If Not mobjEditionInfo.AllowPdfTargeting Then
                    blnBlocked = True
                    venmBlockedFeature = genmBlockableFeatures.PdfTargeting
                    GoTo ExitHere
                End If

            Case genmAction.ExcelOpen
                If Not mobjEditionInfo.AllowExcelTargeting Then
                    blnBlocked = True
                    venmBlockedFeature = genmBlockableFeatures.ExcelTargeting
                    GoTo ExitHere
                End If

            Case genmAction.RunCode
                If Not mobjEditionInfo.AllowProgrammingTools Then
                    blnBlocked = True
                    venmBlockedFeature = genmBlockableFeatures.ProgrammingTools
                    GoTo ExitHere
                End If

            ' Table loops follow the same source-based rule as GetData, with Csv again counted as
            ' Excel.
            Case genmAction.TableLoop
                Select Case enmTechnology
                    Case genmTechnology.Excel, genmTechnology.Csv
                        If Not mobjEditionInfo.AllowExcelTargeting Then
                            blnBlocked = True
                            venmBlockedFeature = genmBlockableFeatures.ExcelTargeting
                            GoTo ExitHere
                        End If
                    Case genmTechnology.PdfText, genmTechnology.PdfForm, genmTechnology.PdfImage
                        If Not mobjEditionInfo.AllowPdfTargeting Then
                            blnBlocked = True
                            venmBlockedFeature = genmBlockableFeatures.PdfTargeting
                            GoTo ExitHere
                        End If
                End Select

            Case genmAction.FolderCreate
                If Not mobjEditionInfo.AllowFileFolderActions Then
                    blnBlocked = True
                    venmBlockedFeature = genmBlockableFeatures.FileFolderActions
                    GoTo ExitHere
                End If

            Case genmAction.FolderDelete
                If Not mobjEditionInfo.AllowFileFolderActions Then
                    blnBlocked = True
                    venmBlockedFeature = genmBlockableFeatures.FileFolderActions
                    GoTo ExitHere
                End If
        End Select

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "AFTER blocking specific Actions.", intTRACE_INDENT, 0, False, genmTraceLineColor.Normal, True, False)
        End If

' Every path ends here, including early exits and errors resumed past. Resume Next keeps failures
' in the closing trace calls from changing the result.
ExitHere:
        On Error Resume Next

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            If Not blnBlocked Then
                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Action is NOT blocked.", intTRACE_INDENT, 0, False, genmTraceLineColor.Normal, True, False)
            Else
                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Action is BLOCKED -> (venmBlockedFeature=" & venmBlockedFeature.ToString & ")", intTRACE_INDENT, 0, False, genmTraceLineColor.Normal, True, False)
            End If
        End If

        ' The result is assigned only here, so a GoTo ExitHere before any check returns False.
        IsActionBlocked = blnBlocked

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), intTRACE_INDENT, genmTraceLineColor.Normal)
        End If
        Exit Function

' Traces the error number and text, then resumes at the statement after the failing one, so the
' method keeps checking with the state it already has. The value returned is whatever blnBlocked
' holds when ExitHere is reached.
ErrorHandler:
        intErrNum = Err.Number
        strErrDesc = Err.Description
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, intTRACE_INDENT, genmTraceLineColor.ErrorLine)
        End If
        Resume Next
    End Function

    ''' <summary>
    ''' Returns True only when every action on the clipboard's startup task may be placed at the
    ''' current task's insertion point. A missing or empty clipboard task, or any error, gives
    ''' False.
    ''' </summary>
    Public Function IsInsertAllowed() As Boolean
        Dim objActionDefs As CActionDefs = Nothing
        Dim intErrNum As Integer
        Dim strErrDesc As String
        Dim intIndex As Integer

        On Error GoTo ErrorHandler

        ' Defaulting to False first means every GoTo ExitHere answers no, including the one from
        ' ErrorHandler.
        IsInsertAllowed = False

        If mobjClipboard.StartupTask Is Nothing Then
            GoTo ExitHere
        End If

        If mobjClipboard.StartupTask.ActionCount <= 0 Then
            GoTo ExitHere
        End If

        ' CActionDefs is indexed by action type and supplies the placement flags checked below;
        ' the reference is dropped at ExitHere.
        objActionDefs = New CActionDefs

        ' Outside a mouse sequence the only rule is that each clipboard action allows use outside
        ' one, and a single failing action rejects the whole paste.
        If CurrentTask.TaskType <> genmTaskType.MouseSequence Then
            For Each objClipAction As CAction In mobjClipboard.StartupTask
                If Not objActionDefs(objClipAction.ActionType).AllowOutsideMouseSeq Then
                    GoTo ExitHere
                End If
            Next
            IsInsertAllowed = True
        Else
            ' Inside a mouse sequence each action must allow that placement, and a menu selection
            ' whose MENUTYPE is Popup is refused there.
            For Each objClipAction As CAction In mobjClipboard.StartupTask
                If Not objActionDefs(objClipAction.ActionType).AllowInMouseSeq Then
                    GoTo ExitHere
                End If
                If objClipAction.ActionType = genmAction.MenuSelect Then
                    If DirectCast(objClipAction.ExtProp.Value("MENUTYPE"), genmMenuType) = genmMenuType.Popup Then
                        GoTo ExitHere
                    End If
                End If
            Next

            ' Walks backwards from the action before ActionPointer to tell whether the insertion
            ' point lies inside a held mouse button. Meeting a MouseUp first ends the scan;
            ' meeting a MouseDown first requires each clipboard action to allow placement inside a
            ' mouse button. Example: with MouseDown at 1, Click at 2, MouseUp at 3 and
            ' ActionPointer 3, the scan sees 2 then 1 and applies the button rule. With
            ' ActionPointer 4 it meets the MouseUp at 3 and stops.
            For intIndex = CurrentTask.ActionPointer - 1 To 1 Step -1
                Select Case CurrentTask.Action(intIndex).ActionType
                    Case genmAction.MouseDown
                        For Each objClipAction As CAction In mobjClipboard.StartupTask
                            If Not objActionDefs(objClipAction.ActionType).AllowInMouseButton Then
                                GoTo ExitHere
                            End If
                        Next
                    Case genmAction.MouseUp
                        ' Exit For leaves only the backward scan, so the paste is still allowed
                        ' below.
                        Exit For
                End Select
            Next

            IsInsertAllowed = True
        End If

' Reached on success, on rejection and from ErrorHandler; the result set before arriving here is
' what the caller gets.
ExitHere:
        On Error Resume Next
        objActionDefs = Nothing
        Exit Function

' Errors are traced at indent 0 and end the method through ExitHere. Because True is assigned only
' after all checks, an error always leaves the result False.
ErrorHandler:
        intErrNum = Err.Number
        strErrDesc = Err.Description
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 0, genmTraceLineColor.ErrorLine)
        End If
        GoTo ExitHere
    End Function

End Class
