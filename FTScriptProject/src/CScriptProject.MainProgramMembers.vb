Option Strict Off
Option Explicit On

Imports GalvoTra

''' <summary>
''' Members the main program (Foxtrot, as FOXProject.CProject) and its bot mode call on the project:
''' the two-argument selection request, the botflow publishing state, taking in a project
''' received from a bot's manager, and the paste checks for block parts on the clipboard.
''' </summary>
Partial Public Class CScriptProject

#Region "Declarations"
    Private mobjPublish As CPublish
    ' What DoCopy_MultiSelect noted when it filled this project as a clipboard: the GUID of a block
    ' part copied without the rest of its block, and where that block ran in the source task.
    Private mstrClipboardRestrictedGUID As String = ""
    Private mintMinInsertionPt As Integer
    Private mintMaxInsertionPt As Integer
#End Region

#Region "Selection"
    ''' <summary>Clears the selection if asked and moves to one action, selecting it alone.</summary>
    Public Sub SetActionSelection(ByVal blnClearAllSelectedActions As Boolean, ByVal intMoveToActionPtr As Integer)
        SetActionSelection(blnClearAllSelectedActions, False, 0, 0, intMoveToActionPtr, True, genmActionSelection.SelectInstruction, False, False)
    End Sub
#End Region

#Region "Publishing"
    ''' <summary>The botflow publishing state, kept with the project's properties.</summary>
    Public ReadOnly Property Publish As CPublish
        Get
            Return mobjPublish
        End Get
    End Property

    ''' <summary>
    ''' Writes the publishing state into the project file. False when the project has no file yet or
    ''' a property does not write.
    ''' </summary>
    Public Function SaveAfterPublishedChanged() As Boolean
        Dim blnVerifyTables As Boolean = True

        If mstrFullScriptProjectPath = "" OrElse Not System.IO.File.Exists(mstrFullScriptProjectPath) Then Return False
        For Each strName As String In CPublish.PropertyNames
            If Not WriteProjectProperty(mobjProjectProperties.ItemByPropertyName(strName), blnVerifyTables) Then Return False
            blnVerifyTables = False
        Next
        Return True
    End Function
#End Region

#Region "Received projects"
    ''' <summary>
    ''' Takes in a project that came from elsewhere (a bot's manager): its stored file is written to
    ''' the received-projects folder under its name and read into this project. False, with the
    ''' reason, when nothing came or the file does not read.
    ''' </summary>
    Public Function CopyFromProjectCore(ByVal objCore As IProjectCore, ByRef intErrorCode As Integer, ByRef strErrorDescription As String) As Boolean
        Dim strName As String
        Dim strPath As String

        If objCore Is Nothing OrElse objCore.ProjectFile Is Nothing OrElse objCore.ProjectFile.Length = 0 Then
            intErrorCode = 1
            strErrorDescription = "No project was received."
            Return False
        End If
        Try
            strName = System.IO.Path.GetFileNameWithoutExtension(If(objCore.ProjectName, String.Empty))
            If strName.Length = 0 Then strName = "Received"
            strPath = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "FoxtrotReceivedProjects")
            System.IO.Directory.CreateDirectory(strPath)
            strPath = System.IO.Path.Combine(strPath, strName & ".fsp")
            System.IO.File.WriteAllBytes(strPath, objCore.ProjectFile)
            If Not ReadScriptProject(strPath, blnPromptForDirtySave:=False) Then
                intErrorCode = 2
                strErrorDescription = "The received project '" & strName & "' could not be read."
                Return False
            End If
            Return True
        Catch ex As Exception
            intErrorCode = 3
            strErrorDescription = ex.Message
            Return False
        End Try
    End Function
#End Region

#Region "Clipboard restrictions"
    ''' <summary>On the clipboard project: it holds an ElseIf whose If block was not copied with it.</summary>
    Public ReadOnly Property ClipboardContainsElseIfAction As Boolean
        Get
            Return mstrClipboardRestrictedGUID <> "" AndAlso ClipboardHolds(genmAction.ElseIf_)
        End Get
    End Property

    ''' <summary>On the clipboard project: it holds a mouse button action copied without its partner.</summary>
    Public ReadOnly Property ClipboardContainsRestrictedMouseBtn As Boolean
        Get
            Return mstrClipboardRestrictedGUID <> "" AndAlso (ClipboardHolds(genmAction.genmActionMOUSEDOWN) Or ClipboardHolds(genmAction.genmActionMOUSEUP))
        End Get
    End Property

    ''' <summary>On the clipboard project: it holds an action that may only stand inside a mouse sequence.</summary>
    Public ReadOnly Property ClipboardNotAllowedOutOfSequence As Boolean
        Get
            Dim objActionDefs As New CActionDefs
            If StartupTask Is Nothing Then Return False
            For Each objAction As CAction In StartupTask
                If Not objActionDefs.GetActionDefFromActionType(objAction.ActionType).AllowOutsideMouseSeq Then Return True
            Next
            Return False
        End Get
    End Property

    ''' <summary>The GUID of the block the restricted action belongs to ("" when there is none).</summary>
    Public ReadOnly Property ClipboardRestictedActionGIUID As String
        Get
            Return mstrClipboardRestrictedGUID
        End Get
    End Property

    ''' <summary>The position of the restricted action's block start in the task it was copied from.</summary>
    Public ReadOnly Property MinInsertionPt As Integer
        Get
            Return mintMinInsertionPt
        End Get
    End Property

    ''' <summary>The position of the restricted action's block end in the task it was copied from.</summary>
    Public ReadOnly Property MaxInsertionPt As Integer
        Get
            Return mintMaxInsertionPt
        End Get
    End Property

    ''' <summary>
    ''' A copied ElseIf may be pasted (after intPos) only inside its own If block: the block must be
    ''' in the task, and intPos at or after its If and before its EndIf.
    ''' </summary>
    Public Function IsElseIfPasteAllowed(ByVal strIfGUID As String, ByVal objTask As CTask, ByVal intPos As Integer, ByVal intMinInsertionPt As Integer, ByVal intMaxInsertionPt As Integer) As Boolean
        If objTask Is Nothing OrElse strIfGUID = "" Then Return False
        If objTask.GetIfActionsMatchingEndIfPosition(strIfGUID) = 0 Then Return False
        Return intPos >= intMinInsertionPt AndAlso intPos < intMaxInsertionPt
    End Function

    ''' <summary>
    ''' A copied mouse down or mouse up may be pasted (after intPos) only inside its own mouse button
    ''' block: the block's other part must be in the task, and intPos within the block's range.
    ''' </summary>
    Public Function IsMouseButtonPasteAllowed(ByVal objTask As CTask, ByVal intPos As Integer, ByVal strMouseButtonGUID As String, ByVal intMinInsertionPt As Integer, ByVal intMaxInsertionPt As Integer) As Boolean
        If objTask Is Nothing OrElse strMouseButtonGUID = "" Then Return False
        If objTask.GetMouseButtonActionsMatchingMouseDownPosition(strMouseButtonGUID) = 0 And
           objTask.GetMouseButtonActionsMatchingMouseUpPosition(strMouseButtonGUID) = 0 Then Return False
        Return intPos >= intMinInsertionPt AndAlso intPos < intMaxInsertionPt
    End Function

    ''' <summary>
    ''' Called by DoCopy_MultiSelect on the clipboard it filled from objSourceTask: notes an ElseIf
    ''' or mouse button action that came without the rest of its block, and the block's range.
    ''' </summary>
    Friend Sub NoteClipboardRestrictions(ByVal objSourceTask As CTask)
        Dim strGUID As String

        mstrClipboardRestrictedGUID = ""
        mintMinInsertionPt = 0
        mintMaxInsertionPt = 0
        If StartupTask Is Nothing OrElse objSourceTask Is Nothing Then Exit Sub

        For Each objAction As CAction In StartupTask
            Select Case objAction.ActionType
                Case genmAction.ElseIf_
                    strGUID = CStr(objAction.ExtProp.Value("IFGUID") & "")
                    If strGUID <> "" AndAlso StartupTask.GetIfActionsMatchingEndIfPosition(strGUID) = 0 Then
                        mstrClipboardRestrictedGUID = strGUID
                        mintMaxInsertionPt = objSourceTask.GetIfActionsMatchingEndIfPosition(strGUID)
                        For intIndex As Integer = mintMaxInsertionPt To 1 Step -1
                            If objSourceTask.Action(intIndex).ActionType = genmAction.genmActionIF AndAlso CStr(objSourceTask.Action(intIndex).ExtProp.Value("IFGUID") & "") = strGUID Then
                                mintMinInsertionPt = intIndex
                                Exit For
                            End If
                        Next
                        Exit Sub
                    End If
                Case genmAction.genmActionMOUSEDOWN, genmAction.genmActionMOUSEUP
                    strGUID = CStr(objAction.ExtProp.Value("MOUSEBUTTONGUID") & "")
                    If strGUID <> "" AndAlso (StartupTask.GetMouseButtonActionsMatchingMouseDownPosition(strGUID) = 0 Or
                                               StartupTask.GetMouseButtonActionsMatchingMouseUpPosition(strGUID) = 0) Then
                        mstrClipboardRestrictedGUID = strGUID
                        mintMinInsertionPt = objSourceTask.GetMouseButtonActionsMatchingMouseDownPosition(strGUID)
                        mintMaxInsertionPt = objSourceTask.GetMouseButtonActionsMatchingMouseUpPosition(strGUID)
                        Exit Sub
                    End If
            End Select
        Next
    End Sub

    Private Function ClipboardHolds(ByVal venmActionType As genmAction) As Boolean
        If StartupTask Is Nothing Then Return False
        Return StartupTask.TaskIncludesActionType(venmActionType)
    End Function
#End Region

End Class
