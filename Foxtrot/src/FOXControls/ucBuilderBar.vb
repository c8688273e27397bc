' A side bar of the kinds of action a botflow can hold. It lists the session's listable action
' definitions in a tree grouped by ActionGroup and filtered by the search box; Enter or a
' double-click passes the chosen kind to AddAction. AddAction builds the new action or pair of
' actions through NewActions, lets the user edit the first one in frmActionProperties, saves undo
' state and inserts the actions into the current task. The selector button starts targeting: a 30
' ms timer watches for the left button going down on any window, takes the target there, waits for
' the release and then offers the kinds CRun gives for the target's technology, each added on the
' target through AddAction. The bar also folds to a 28-pixel strip, and it opens the mouse
' recorder, raising blackout events around both.
Option Explicit On

Imports System.ComponentModel
Imports FTScriptProject
Imports FOXSession

Namespace Global.FOXControls

    ''' <summary>
    ''' The builder bar: the kinds of action a botflow can hold (the project's action definitions,
    ''' by group), searchable. Choosing one makes the new action (an If with its End If, a loop with
    ''' its end), lets the user fill it in and puts it into the current task after the current
    ''' action, as the task editor inserts (undoable). Its selector takes a target on another
    ''' program's window and offers the kinds of action the target's technology takes. It also
    ''' starts the mouse recorder.
    ''' </summary>
    Public Class ucBuilderBar
        Inherits UserControl

        Public Enum menmBuilderBarStyle
            Simple = 0
            menmBB_TaskEditor = 1
        End Enum

#Region "Events"
        Public Event DiagOn()
        Public Event FTError(ByVal strMsg As String, ByRef strMsgTitle As String, ByVal intErrNum As Integer)
        Public Event RecorderStopped()
        ''' <summary>
        ''' StartBlackout is raised when the recorder opens; StopBlackOut when the target-kinds menu
        ''' closes or the recorder form closes.
        ''' </summary>
        Public Event StartBlackout()
        Public Event StopBlackOut()
#End Region

#Region "Private members"
        ''' <summary>
        ''' The folded width, also the smallest width remembered as the unfolded width.
        ''' </summary>
        Private Const mintCOLLAPSED_WIDTH As Integer = 28
        Private WithEvents txtSearch As TextBox
        Private WithEvents tvwActions As TreeView
        Private WithEvents btnCollapse As Button
        Private WithEvents btnSelector As Button
        ''' <summary>
        ''' Targeting is polled rather than event-driven, since the click lands on another program's
        ''' window; the timer runs only between StartTargeting and the end of a round.
        ''' </summary>
        Private WithEvents tmrTarget As New Timer With {.Interval = 30}
        ''' <summary>
        ''' Not in the bar's Controls; rebuilt for each target and disposed in the Disposed handler.
        ''' </summary>
        Private WithEvents mnuTargetKinds As New ContextMenuStrip With {.Name = "mnuTargetKinds"}
        ''' <summary>
        ''' The target taken when the left button went down; Nothing before a press and after
        ''' Escape, which is how the end of a round tells a cancel from a pick.
        ''' </summary>
        Private mobjTarget As CAction
        ''' <summary>
        ''' The technology GetTargetInfoAtPoint reported for mobjTarget; ShowTargetKinds picks the
        ''' offered kinds by it.
        ''' </summary>
        Private menmTargetTechnology As FOXEnum.genmTechnology
        Private mobjSession As CSession
        Private menmStyle As menmBuilderBarStyle = menmBuilderBarStyle.Simple
        Private mblnCollapsed As Boolean
        Private mblnRedraw As Boolean = True
        Private mblnBlackedOut As Boolean
        ''' <summary>
        ''' The width before folding, restored on unfolding (at least 180 pixels).
        ''' </summary>
        Private mintExpandedWidth As Integer
        Private mobjSelectorIcon As Image
        Private mobjMiniSelectorIcon As Image
        Private mobjPreviewUnavailableImage As Image
        ''' <summary>
        ''' WithEvents so the form's FormClosed reaches this bar; Nothing when no recorder is open.
        ''' </summary>
        Private WithEvents mfrmRecorder As frmMouseRecorder
#End Region

        ''' <summary>
        ''' Top-docked controls stack from the one added last, so the collapse button is topmost,
        ''' then the selector, then the search box; the tree, added first, fills what is left.
        ''' </summary>
        Public Sub New()
            btnCollapse = New Button With {.Name = "btnCollapse", .Text = "<", .Dock = DockStyle.Top, .Height = 22}
            btnSelector = New Button With {.Name = "btnSelector", .Dock = DockStyle.Top, .Height = 32, .BackgroundImageLayout = ImageLayout.Zoom}
            txtSearch = New TextBox With {.Name = "txtSearch", .Dock = DockStyle.Top}
            tvwActions = New TreeView With {.Name = "tvwActions", .Dock = DockStyle.Fill, .HideSelection = False}
            Me.Controls.Add(tvwActions)
            Me.Controls.Add(txtSearch)
            Me.Controls.Add(btnSelector)
            Me.Controls.Add(btnCollapse)
        End Sub

#Region "Properties"
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property Session As CSession
            Get
                Return mobjSession
            End Get
            Set(value As CSession)
                ' True only on the change from no session to a session, so later assignments
                ' refill the list without folding the bar again. Setting Nothing empties the tree.
                Dim blnFirst As Boolean = mobjSession Is Nothing AndAlso value IsNot Nothing
                mobjSession = value
                Call FillActions()
                ' The bar opens over the task editor (frmMain lays the editor out from the collapsed
                ' edge), so it starts folded and the editor's lines are readable.
                If blnFirst Then Call Collapse(True)
            End Set
        End Property

        Public Property Style As menmBuilderBarStyle
            Get
                Return menmStyle
            End Get
            Set(value As menmBuilderBarStyle)
                menmStyle = value
            End Set
        End Property

        ''' <summary>The width of the bar when collapsed (the main window lays the editor out from it).</summary>
        Public ReadOnly Property CollapsedWidth As Integer
            Get
                Return mintCOLLAPSED_WIDTH
            End Get
        End Property

        Public Property Redraw As Boolean
            Get
                Return mblnRedraw
            End Get
            Set(value As Boolean)
                mblnRedraw = value
                ' False suspends the tree's painting until True is set again; FillActions also
                ' brackets its own refill the same way.
                If value Then tvwActions.EndUpdate() Else tvwActions.BeginUpdate()
            End Set
        End Property

        Public Property BlackedOut As Boolean
            Get
                Return mblnBlackedOut
            End Get
            Set(value As Boolean)
                ' Only the search box and the tree are disabled; the collapse and selector buttons
                ' stay usable.
                mblnBlackedOut = value
                tvwActions.Enabled = Not value
                txtSearch.Enabled = Not value
            End Set
        End Property

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property SelectorIcon As Image
            Get
                Return mobjSelectorIcon
            End Get
            Set(value As Image)
                mobjSelectorIcon = value
                ' The button shows the large or the mini icon depending on whether the bar is
                ' folded, so changing either image refreshes it.
                Call ShowSelectorImage()
            End Set
        End Property

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property MiniSelectorIcon As Image
            Get
                Return mobjMiniSelectorIcon
            End Get
            Set(value As Image)
                mobjMiniSelectorIcon = value
                Call ShowSelectorImage()
            End Set
        End Property

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property PreviewUnavailableImage As Image
            Get
                Return mobjPreviewUnavailableImage
            End Get
            Set(value As Image)
                mobjPreviewUnavailableImage = value
            End Set
        End Property

        ''' <summary>The list of action kinds (for the ones that drive the bar).</summary>
        <Browsable(False)>
        Public ReadOnly Property ActionTree As TreeView
            Get
                Return tvwActions
            End Get
        End Property

        ''' <summary>The kinds offered for the target the selector took (for the ones that drive the bar).</summary>
        <Browsable(False)>
        Public ReadOnly Property TargetKindsMenu As ContextMenuStrip
            Get
                Return mnuTargetKinds
            End Get
        End Property
#End Region

#Region "Action kinds"
        ''' <summary>Lists the listable action kinds by group, those whose name holds the search text.</summary>
        Private Sub FillActions()
            ' EndUpdate in Finally runs on every way out, including the early Exit Sub and an
            ' exception from the session's definitions, so painting always resumes.
            tvwActions.BeginUpdate()
            Try
                tvwActions.Nodes.Clear()
                ' Without a session or definitions the tree stays empty; the Clear above has
                ' already removed the old nodes.
                If mobjSession Is Nothing OrElse mobjSession.ActionDefs Is Nothing Then Exit Sub
                ' An empty or all-space filter lists every listable kind.
                Dim strFilter As String = txtSearch.Text.Trim
                For Each objDef As CActionDef In mobjSession.ActionDefs
                    If Not objDef.Listable Then Continue For
                    ' Case-insensitive substring match on the name: the filter "fil" keeps a name
                    ' such as "Copy File" and drops "Delay".
                    If strFilter <> "" AndAlso objDef.ActionName.IndexOf(strFilter, StringComparison.OrdinalIgnoreCase) < 0 Then Continue For
                    ' Definitions with a blank group are gathered under "Other".
                    Dim strGroup As String = If(objDef.ActionGroup = "", "Other", objDef.ActionGroup)
                    Dim objGroupNode As TreeNode
                    ' Group nodes are keyed by group name, so definitions of one group share one
                    ' node, and groups appear in the order their first definition comes.
                    If tvwActions.Nodes.ContainsKey(strGroup) Then
                        objGroupNode = tvwActions.Nodes(strGroup)
                    Else
                        objGroupNode = tvwActions.Nodes.Add(strGroup, strGroup)
                    End If
                    ' The child is keyed by ActionKey and its Tag holds the ActionType, which the
                    ' Enter and double-click handlers cast back to a genmAction. Group nodes get
                    ' no Tag.
                    objGroupNode.Nodes.Add(objDef.ActionKey, objDef.ActionName).Tag = objDef.ActionType
                Next
                ' Filtered results are expanded so every match can be seen; the unfiltered list
                ' keeps its groups folded.
                If strFilter <> "" Then tvwActions.ExpandAll()
            Finally
                tvwActions.EndUpdate()
            End Try
        End Sub

        ''' <summary>Shows the action kinds whose name holds the text (typing in the task editor starts this).</summary>
        Public Sub StartSearching(ByVal strSearchValue As String)
            ' The search box is hidden while folded, so the bar opens first.
            If mblnCollapsed Then Collapse(False)
            ' Setting Text raises TextChanged, which refills the tree with the matching kinds.
            txtSearch.Text = strSearchValue
            txtSearch.Focus()
            ' Puts the caret after the passed text, so further typing continues it instead of
            ' replacing it.
            txtSearch.SelectionStart = txtSearch.TextLength
        End Sub

        Private Sub txtSearch_TextChanged(sender As Object, e As EventArgs) Handles txtSearch.TextChanged
            Call FillActions()
        End Sub

        Private Sub txtSearch_KeyDown(sender As Object, e As KeyEventArgs) Handles txtSearch.KeyDown
            ' Enter adds the first kind shown, the first child of the first group that has
            ' children; with no match nothing is added.
            If e.KeyCode = Keys.Enter Then
                Dim objFirst As TreeNode = FirstActionNode()
                If objFirst IsNot Nothing Then Call AddAction(CType(objFirst.Tag, FOXEnum.genmAction))
                ' The key is swallowed even when nothing was added, so the single-line box does
                ' not beep.
                e.SuppressKeyPress = True
            End If
        End Sub

        ''' <summary>
        ''' Nothing when the tree is empty; group order follows FillActions, so this is the top
        ''' visible match.
        ''' </summary>
        Private Function FirstActionNode() As TreeNode
            For Each objGroup As TreeNode In tvwActions.Nodes
                If objGroup.Nodes.Count > 0 Then Return objGroup.Nodes(0)
            Next
            Return Nothing
        End Function

        Private Sub tvwActions_NodeMouseDoubleClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles tvwActions.NodeMouseDoubleClick
            ' Group nodes have no Tag, so double-clicking a group only expands or folds it.
            If e.Node IsNot Nothing AndAlso e.Node.Tag IsNot Nothing Then Call AddAction(CType(e.Node.Tag, FOXEnum.genmAction))
        End Sub

        ''' <summary>
        ''' Makes a new action of a kind (with the actions that close it), lets the user fill it in and
        ''' puts it into the current task. False when the user cancelled or no task is open.
        ''' </summary>
        Public Function AddAction(ByVal venmActionType As FOXEnum.genmAction, Optional ByVal objTarget As CAction = Nothing) As Boolean
            ' With no session, project or open task nothing is built and no dialog appears.
            If mobjSession Is Nothing OrElse mobjSession.Project Is Nothing OrElse mobjSession.Project.CurrentTask Is Nothing Then Return False
            ' The first element is the action the user edits; a closing End If or End Loop, when
            ' there is one, follows it unedited.
            Dim aryActions() As CAction = NewActions(venmActionType, objTarget)
            ' A new loop is of the user's default loop type (at first a loop over the data file's records).
            If venmActionType = FOXEnum.genmAction.actLoop Then Call SetNumber(aryActions(0), "LOOPTYPE", CInt(mobjSession.CurrentUser.FTOPrefVal(FOXEnum.genmFTO.fdcfgDefaultLoopType)))
            ' The display name serves as the dialog's caption text and in the undo label, for
            ' example "Add " followed by the name.
            Dim strName As String = mobjSession.ActionDefs.RetrieveActionNameFromActionType(venmActionType)
            Using frmEdit As New frmActionProperties
                frmEdit.Session = mobjSession
                frmEdit.SetAction(aryActions(0), strName)
                ' On anything but OK the built actions are dropped: no undo state is saved and the
                ' task is unchanged.
                If frmEdit.ShowDialog(Me.FindForm()) <> DialogResult.OK Then Return False
                ' The edited values are copied into the action before the Using block disposes the
                ' form.
                frmEdit.ApplyToAction()
            End Using
            Dim objProject As CProject = TryCast(mobjSession.Project, CProject)
            ' The undo state is saved before the insert, so undoing returns the task to how it was
            ' without the new actions; a project that is not a CProject gets no undo state.
            If objProject IsNot Nothing Then objProject.Command.SaveState(mobjSession.Project.CurrentTask.TaskName, "Add " & strName)
            ' The whole array goes in, so an If and its End If, or a loop and its end, always
            ' enter the task together.
            ucTaskEditor.InsertActionsIntoTask(mobjSession.Project.CurrentTask, aryActions)
            If mobjSession.Project.Dirty IsNot Nothing Then mobjSession.Project.Dirty.Dirty = True
            Return True
        End Function

        ''' <summary>
        ''' The new action(s) of a kind: an If with its End If and a loop with its end share a GUID;
        ''' the properties the run reads are there, empty, for the user to fill in. An action made on
        ''' a target starts from what the selector took of it.
        ''' </summary>
        Public Shared Function NewActions(ByVal venmActionType As FOXEnum.genmAction, Optional ByVal objTarget As CAction = Nothing) As CAction()
            ' Starts from a bare action of the kind with no extended properties.
            Dim objAction As CAction = NewAction(venmActionType)
            If objTarget IsNot Nothing Then
                ' After Copy the chosen kind is set again, so the type the copied target holds
                ' does not stand.
                objAction.Copy(objTarget)
                objAction.ActionType = venmActionType
                ' The run waits for the target as long as the default wait, and stops when it is not there.
                Call SetNumber(objAction, "TIMING", CInt(FOXEnum.genmTiming.StandardWait))
                Call SetNumber(objAction, "ERRORHANDLING", CInt(FOXEnum.genmActionErrorHandlingOptions.Stop))
            End If
            Select Case venmActionType
                Case FOXEnum.genmAction.actIf
                    ' One GUID, upper-cased, goes to both the If and its End If, which is how the
                    ' two are paired.
                    Dim strGUID As String = Guid.NewGuid().ToString().ToUpper()
                    ' These are string properties, so the flag is stored as the text "False".
                    Call SetProperties(objAction, "IFGUID", strGUID, "ITEMA", "", "OPERATOR", "Is Equal To", "ITEMB", "", "COMPARISONTYPE", "Auto", "INTERACTIVE", "False")
                    ' Two actions, the If first; AddAction edits only the first.
                    Return {objAction, NewAction(FOXEnum.genmAction.actEndIf, "IFGUID", strGUID)}
                Case FOXEnum.genmAction.actLoop
                    Dim strGUID As String = Guid.NewGuid().ToString().ToUpper()
                    ' The end value starts as the text "1" while the start value and list name
                    ' stay empty.
                    Call SetProperties(objAction, "LOOPGUID", strGUID, "LOOPENDVALUE", "1", "LOOPLISTNAME", "", "LOOPSTARTVALUE", "")
                    ' The loop trackers read these as numbers (the kinds as their enums).
                    Call SetNumber(objAction, "LOOPTYPE", CInt(FOXEnum.genmLoopType.genmLoopTypeCounter))
                    Call SetNumber(objAction, "LOOPINCREMENT", 1)
                    Call SetNumber(objAction, "LOOPSTARTTYPE", 0)
                    Call SetNumber(objAction, "LOOPENDTYPE", 0)
                    ' The End Loop carries the same LOOPGUID as its loop.
                    Return {objAction, NewAction(FOXEnum.genmAction.actEndLoop, "LOOPGUID", strGUID)}
                Case FOXEnum.genmAction.actSetVariable
                    Call SetProperties(objAction, "VARIABLE", "", "VALUE", "")
                Case FOXEnum.genmAction.actRunTask
                    Call SetProperties(objAction, "TASKNAME", "")
                Case FOXEnum.genmAction.actShowPrompt
                    ' The main window's prompt reads each of these (flags as flags, the format as its number).
                    Call SetProperties(objAction, "PROMPTTITLE", "", "PROMPTMESSAGE", "", "PROMPTHIDECANCELBUTTON", "False", "PROMPTREQUIRECONFIRMATION", "False",
                                       "PROMPTMASKINPUT", "False", "PROMPTSHOWDEFAULTVALUE", "False", "PROMPTDEFAULTVALUE", "", "PROMPTSENDINPUTTO", "", "PROMPTSENDRESPONSETO", "")
                    Call SetNumber(objAction, "PROMPTFORMAT", CInt(FOXEnum.genmShowPromptFormat.Text))
                ' The kinds made on a target: what they do with it (the target's own details come from the selector).
                Case FOXEnum.genmAction.actSendData
                    Call SetProperties(objAction, "DATA", "")
                    Call SetFlag(objAction, "ENCRYPTED", False)
                    Call SetNumber(objAction, "TRIM", CInt(FOXEnum.genmTrim.NoChange))
                    Call SetNumber(objAction, "CAPITALIZE", CInt(FOXEnum.genmCaseAdjustment.None))
                    Call SetNumber(objAction, "BEHAVIOR", CInt(FOXEnum.genmSendBehavior.Overwrite))
                    Call SetNumber(objAction, "KEYBOARDOVERRIDE", CInt(FOXEnum.genmSendKeyboardOverride.Auto))
                    Call SetNumber(objAction, "KEYBOARD", CInt(FOXEnum.genmSendKeyboard.Medium))
                Case FOXEnum.genmAction.actCopyData
                    Call SetProperties(objAction, "ITEMTOCOPY", "TEXT", "DESTINATION", "")
                    Call SetNumber(objAction, "TRIM", CInt(FOXEnum.genmTrim.NoChange))
                    Call SetNumber(objAction, "CAPITALIZE", CInt(FOXEnum.genmCaseAdjustment.None))
                    ' A position of an emulator's screen is copied over a number of characters.
                    If objAction.TargetTechnology = FOXEnum.genmTechnology.HLLAPI Then Call SetProperties(objAction, "LENGTH", "")
                Case FOXEnum.genmAction.actClick, FOXEnum.genmAction.actDoubleClick, FOXEnum.genmAction.actRightClick
                    Call SetFlag(objAction, "BYPASSMOUSE", False)
                Case FOXEnum.genmAction.actScreenshot
                    Call SetProperties(objAction, "DESTINATIONFILE", "")
                    Call SetNumber(objAction, "IMAGETARGET", CInt(FOXEnum.genmScreenShotImageTarget.ImageFile))
                    Call SetNumber(objAction, "FILEFORMAT", CInt(FOXEnum.genmScreenshotFileFormat.PNG))
                Case FOXEnum.genmAction.actNavigateWeb
                    ' Starts at the page address the selector took from the target.
                    Call SetProperties(objAction, "URL", objAction.HTMLDocURL)
                    Call SetNumber(objAction, "TYPE", CInt(FOXEnum.genmNavigateWebType.SpecificURL))
                Case FOXEnum.genmAction.actSelectItem
                    Call SetProperties(objAction, "SPECIFICITEM", "")
                    Call SetNumber(objAction, "TYPE", CInt(FOXEnum.genmSelectItem.SpecificItem))
                Case FOXEnum.genmAction.actSearchScreen
                    Call SetProperties(objAction, "SEARCHSTRING", "", "SUCCESSDESTINATION", "")
                Case FOXEnum.genmAction.actEmulatorKeys
                    Call SetNumber(objAction, "CTRLKEYTYPE", CInt(FOXEnum.genmCtrlKeyType.ctkEnter))
                Case FOXEnum.genmAction.actOpenPdf
                    ' The drive letter starts from the PDF_LETTER value the action already holds.
                    Call SetProperties(objAction, "FILEPATH", "", "LETTERTOASSIGN", CStr(objAction.ExtProp.Value("PDF_LETTER")))
                ' Files & folders, processes, workstation, FTP, detecting targets, Contentverse
                Case FOXEnum.genmAction.actCopyFile, FOXEnum.genmAction.actMoveFile, FOXEnum.genmAction.actCopyFolder, FOXEnum.genmAction.actMoveFolder
                    Call SetProperties(objAction, "FILENAME", "", "FILEDESTINATION", "")
                    Call SetFlag(objAction, "FILEOVERWRITE", False)
                Case FOXEnum.genmAction.actRenameFile, FOXEnum.genmAction.actRenameFolder
                    Call SetProperties(objAction, "FILENAME", "", "FILEDESTINATION", "")
                Case FOXEnum.genmAction.actFileExists, FOXEnum.genmAction.actFolderExists, FOXEnum.genmAction.actCreateFolder,
                     FOXEnum.genmAction.actDeleteFile, FOXEnum.genmAction.actDeleteFolder
                    Call SetProperties(objAction, "FILENAME", "")
                Case FOXEnum.genmAction.actOpenFile, FOXEnum.genmAction.actOpenFolder
                    ' One branch serves both kinds; only the property name differs.
                    Call SetProperties(objAction, If(venmActionType = FOXEnum.genmAction.actOpenFile, "FILETOOPEN", "FOLDER"), "")
                Case FOXEnum.genmAction.actWaitForFile, FOXEnum.genmAction.actWaitForFolder
                    Call SetProperties(objAction, If(venmActionType = FOXEnum.genmAction.actWaitForFile, "TARGETFILEPATH", "TARGETFOLDER"), "", "CUSTOMWAITTIME", "")
                    Call SetNumber(objAction, "WAITTYPE", CInt(FOXEnum.genmWaitForFileWaitType.WaitToAppear))
                    ' Set for every file or folder wait, whether or not it was made on a target.
                    Call SetNumber(objAction, "TIMING", CInt(FOXEnum.genmTiming.StandardWait))
                Case FOXEnum.genmAction.actZip, FOXEnum.genmAction.actUnzip
                    Call SetProperties(objAction, "ZIPFILENAME", "", "UNCOMPRESSEDPATH", "")
                    Call SetNumber(objAction, "DUPLICATESMODE", CInt(FOXEnum.genmZipDuplicatesMode.Replace))
                    ' Only a zip is written over (or added to).
                    If venmActionType = FOXEnum.genmAction.actZip Then Call SetNumber(objAction, "ZIPOVERWRITEMODE", 0)
                Case FOXEnum.genmAction.actDownloadFile
                    Call SetProperties(objAction, "FILEURL", "", "DOWNLOADTO", "")
                    Call SetFlag(objAction, "OVERWRITEFILE", False)
                Case FOXEnum.genmAction.actStartProcess, FOXEnum.genmAction.actKillProcess
                    Call SetProperties(objAction, "PROCESS", "")
                Case FOXEnum.genmAction.actLock
                    Call SetNumber(objAction, "LOCKTYPE", 0)
                Case FOXEnum.genmAction.actLogOff, FOXEnum.genmAction.actReboot, FOXEnum.genmAction.actShutDown
                    Call SetFlag(objAction, "FORCE", False)
                Case FOXEnum.genmAction.actUnlock
                    Call SetProperties(objAction, "UNLOCK_PASSWORD", "")
                    Call SetNumber(objAction, "UNLOCK_DELAYTIME", 0)
                ' An FTP action names its connection by the connection's letter.
                Case FOXEnum.genmAction.actFtpLogOn, FOXEnum.genmAction.actFtpLogOff
                    Call SetProperties(objAction, "FTP_LETTER", "")
                Case FOXEnum.genmAction.actFtpGoToFolder
                    Call SetProperties(objAction, "FTP_LETTER", "", "FOLDERPATH", "", "PARENTLEVELS", "")
                    Call SetNumber(objAction, "NAVTYPE", CInt(FOXEnum.genmFtpGoToFolderNavType.SpecificFolder))
                    Call SetFlag(objAction, "STOPATROOT", False)
                Case FOXEnum.genmAction.actFtpCreateFolder
                    Call SetProperties(objAction, "FTP_LETTER", "", "NEWFOLDERNAME", "")
                Case FOXEnum.genmAction.actFtpDeleteFile
                    Call SetProperties(objAction, "FTP_LETTER", "", "FILETODELETE", "")
                Case FOXEnum.genmAction.actFtpDownloadFile
                    Call SetProperties(objAction, "FTP_LETTER", "", "FILETODOWNLOAD", "", "TARGETFOLDER", "")
                    Call SetFlag(objAction, "OVERWRITEFILE", False)
                Case FOXEnum.genmAction.actFtpRenameFile
                    Call SetProperties(objAction, "FTP_LETTER", "", "FILETORENAME", "", "NEWFILENAME", "")
                Case FOXEnum.genmAction.actFtpUploadFile
                    Call SetProperties(objAction, "FTP_LETTER", "", "FILETOUPLOAD", "")
                    Call SetFlag(objAction, "OVERWRITEFILE", False)
                ' Data, lists, flow, loops, errors, diagnostics, Foxtrot, programming
                Case FOXEnum.genmAction.actCalculation
                    Call SetProperties(objAction, "EQUATION", "", "DESTINATION", "")
                Case FOXEnum.genmAction.actChangeSpeed
                    Call SetProperties(objAction, "SPEED", "")
                Case FOXEnum.genmAction.actClearDataFile
                    Call SetProperties(objAction, "TEMPLATENAMES", "")
                Case FOXEnum.genmAction.actClearField
                    Call SetProperties(objAction, "FIELD_1", "", "STARTRECORD", "", "ENDRECORD", "")
                    Call SetNumber(objAction, "FIELDTYPE", CInt(FOXEnum.genmClearFieldClearType.AllFields))
                    Call SetNumber(objAction, "TARGETFIELD", CInt(FOXEnum.genmClearFieldTargetRecord.cfrCurrentRecord))
                Case FOXEnum.genmAction.actClearVariable
                    Call SetProperties(objAction, "VARIABLE_1", "")
                    Call SetNumber(objAction, "CLEARVARIABLETYPE", CInt(FOXEnum.genmClearVariableClearType.AllVariables))
                Case FOXEnum.genmAction.actCloseApp
                    Call SetFlag(objAction, "ONLYWHENRUNNING", False)
                    Call SetFlag(objAction, "MARKRECORDBEFORECLOSING", False)
                    Call SetNumber(objAction, "SAVEOPTION", CInt(FOXEnum.genmCloseAppSaveOptions.Save))
                Case FOXEnum.genmAction.actCloseData
                    Call SetFlag(objAction, "MARKCURRENTRECORD", False)
                    Call SetFlag(objAction, "DELETEFILE", False)
                Case FOXEnum.genmAction.actCreateList
                    Call SetProperties(objAction, "LISTNAME", "", "PARENTFOLDER", "", "FILEFILTER", "", "CSVFILEPATH", "", "FIXEDWIDTHFILEPATH", "", "TEXTFILEPATH", "")
                    Call SetNumber(objAction, "LISTTYPE", CInt(FOXEnum.genmListType.FilesFolders))
                    Call SetNumber(objAction, "ITEMSTORETRIEVE", CInt(FOXEnum.genmFileFolderItemListType.FilesOnly))
                    Call SetNumber(objAction, "SUBFOLDERDEPTH", 0)
                    ' Every one of these options starts off.
                    For Each strFlag As String In {"INCLUDESUBFOLDERS", "LIMITSUBFOLDERDEPTH", "INCLUDEHIDDENITEMS", "INCLUDESYSTEMITEMS", "FILTERFILES", "IGNOREINACCESSIBLEFOLDERS"}
                        Call SetFlag(objAction, strFlag, False)
                    Next
                Case FOXEnum.genmAction.actCreateVariable
                    Call SetProperties(objAction, "VARIABLENAME", "", "VARIABLEVALUE", "", "VARIABLEDESCRIPTION", "")
                    Call SetNumber(objAction, "VARIABLETYPE", CInt(FOXEnum.genmVariableDataType.Str))
                    Call SetFlag(objAction, "REPLACEVARIABLE", False)
                Case FOXEnum.genmAction.actDdeCommand
                    Call SetProperties(objAction, "COMMAND", "", "CHANNEL", "")
                Case FOXEnum.genmAction.actDelay
                    Call SetProperties(objAction, "SECONDS", "", "MILLISECONDS", "")
                Case FOXEnum.genmAction.actDeleteList
                    Call SetProperties(objAction, "LISTNAME", "")
                Case FOXEnum.genmAction.actDeleteVariable
                    Call SetProperties(objAction, "VARIABLE_1", "")
                    Call SetNumber(objAction, "DELETEVARIABLETYPE", CInt(FOXEnum.genmDeleteVariableDeleteType.genmDeleteVariableDeleteType_ALL_VARIABLES))
                Case FOXEnum.genmAction.actDiagnosticLine
                    Call SetProperties(objAction, "DIAGNOSTICLINETEXT", "")
                    Call SetNumber(objAction, "DIAGNOSTICLINECOLOR", CInt(FOXEnum.genmTraceLineColor.None))
                    Call SetNumber(objAction, "DIAGNOSTICLINEINDENT", 0)
                Case FOXEnum.genmAction.actFormula
                    Call SetProperties(objAction, "FORMULA", "", "SENDRESULTSTO", "")
                Case FOXEnum.genmAction.actGoToLabel, FOXEnum.genmAction.actLabel
                    ' Go To Label goes to the Label of its name.
                    Call SetProperties(objAction, "LABELNAME", "")
                Case FOXEnum.genmAction.actGoToLoop
                    Call SetProperties(objAction, "LOOPGOTOVALUE", "")
                    Call SetNumber(objAction, "LOOPGOTOTYPE", CInt(FOXEnum.genmLoopGoToType.Unknown))
                Case FOXEnum.genmAction.actGoToRecord
                    Call SetProperties(objAction, "SPECIFICRECORD", "")
                    Call SetNumber(objAction, "RECORD", CInt(FOXEnum.genmGoToRecRecord.NextRec))
                    Call SetFlag(objAction, "SKIPRECORD", False)
                    Call SetFlag(objAction, "SKIPRECORDMARKED", False)
                    Call SetFlag(objAction, "MARKRECORD", False)
                Case FOXEnum.genmAction.actGoToStart
                    Call SetNumber(objAction, "STARTLOCATION", CInt(FOXEnum.genmGoToStart_StartLocation.StartupTask))
                Case FOXEnum.genmAction.actMarkRecord
                    Call SetProperties(objAction, "SPECIFICRECORD", "", "MARKRECORDSTARTRECORD", "", "MARKRECORDENDRECORD", "")
                    Call SetNumber(objAction, "TARGETRECORD", CInt(FOXEnum.genmTargetRecord.AllRecords))
                Case FOXEnum.genmAction.actOpenData
                    Call SetProperties(objAction, "SOURCEPATH", "", "TABLENAME", "")
                Case FOXEnum.genmAction.actPrintReport
                    Call SetNumber(objAction, "REPORTTOPRINT", CInt(FOXEnum.genmReportType.Unknown))
                Case FOXEnum.genmAction.actResumeScript
                    Call SetProperties(objAction, "RESUMELABELNAME", "", "RESUMETASKNAME", "")
                    Call SetNumber(objAction, "RESUMETYPE", CInt(FOXEnum.genmScriptErrorResumeType.Stop))
                    Call SetFlag(objAction, "RESTRICTJUMP", False)
                Case FOXEnum.genmAction.actRunVBScript
                    Call SetProperties(objAction, "CODE", "", "EXTERNALFILEPATH", "")
                    Call SetFlag(objAction, "USEEXTERNALFILE", False)
                Case FOXEnum.genmAction.actSaveProject
                    Call SetFlag(objAction, "ONLYWHENRUNNING", False)
                Case FOXEnum.genmAction.actSetClipboard
                    Call SetProperties(objAction, "VALUE", "")
                Case FOXEnum.genmAction.actSetErrorTask
                    Call SetProperties(objAction, "TASKNAME", "")
                Case FOXEnum.genmAction.actSetField
                    Call SetProperties(objAction, "FIELD", "", "VALUE", "")
                Case FOXEnum.genmAction.actSortList
                    Call SetProperties(objAction, "LISTNAME", "", "COLUMN", "")
                    Call SetNumber(objAction, "SORTMODE", CInt(FOXEnum.genmSortListSortMode.Ascending))
                    Call SetNumber(objAction, "COMPARISONTYPE", CInt(FOXEnum.genmSortListComparisonType.Auto))
                    Call SetFlag(objAction, "IGNORESPACES", False)
                Case FOXEnum.genmAction.actSwitchView
                    Call SetNumber(objAction, "SWITCHVIEW", CInt(FOXEnum.genmViewCenterView.None))
                Case FOXEnum.genmAction.actUnmarkRecord
                    Call SetProperties(objAction, "SPECIFICRECORD", "", "UNMARKRECORDSTARTRECORD", "", "UNMARKRECORDENDRECORD", "")
                    Call SetNumber(objAction, "TARGETRECORD", CInt(FOXEnum.genmTargetRecord.AllRecords))
                Case FOXEnum.genmAction.actWriteDataFile
                    Call SetProperties(objAction, "TEMPLATENAMES", "", "MESSAGETYPE", "", "CUSTOMMESSAGE", "")
                ' Feedback, display, images
                Case FOXEnum.genmAction.actBox
                    Call SetProperties(objAction, "BOXDISPLAYTIME", "")
                    Call SetNumber(objAction, "BOXCOLOR", 0)
                    Call SetNumber(objAction, "BOXTHICKNESS", 0)
                    Call SetNumber(objAction, "BOXTRANSPARENCY", CInt(FOXEnum.genmBoxTransparency.None))
                    Call SetNumber(objAction, "BOXDISPLAYTIMETYPE", 0)
                Case FOXEnum.genmAction.actEmail
                    Call SetProperties(objAction, "FROM", "", "DISPLAYNAME", "", "REPLYTO", "", "TO", "", "CC", "", "BCC", "", "SUBJECT", "", "MESSAGE", "", "ATTACHMENTS", "")
                    Call SetNumber(objAction, "PRIORITY", CInt(FOXEnum.genmEmailActionPriority.Normal))
                    Call SetNumber(objAction, "FORMAT", CInt(FOXEnum.genmEmailActionFormat.Text))
                Case FOXEnum.genmAction.actMuteUnmute
                    Call SetNumber(objAction, "TYPE", CInt(FOXEnum.genmMuteUnmuteType.Mute))
                Case FOXEnum.genmAction.actPlaySound
                    ' The run takes the sound by its name or its number.
                    Call SetProperties(objAction, "SOUND", "")
                    Call SetFlag(objAction, "AUTOUNMUTE", False)
                Case FOXEnum.genmAction.actSpeak
                    Call SetProperties(objAction, "TEXTTOSPEAK", "")
                Case FOXEnum.genmAction.actTextMessage
                    Call SetProperties(objAction, "PHONENUMBER", "", "MESSAGE", "")
                    Call SetNumber(objAction, "PHONECARRIER", CInt(FOXEnum.genmPhoneCarrier.Unknown))
                Case FOXEnum.genmAction.actFilePrompt, FOXEnum.genmAction.actFolderPrompt
                    Call SetProperties(objAction, "FILEFOLDERPROMPT_INSTRUCTIONS", "", "FILEFOLDERPROMPT_SAVEPATHTO", "")
                    Call SetFlag(objAction, "FILEFOLDERPROMPT_SHOWINSTRUCTIONS", False)
                    Call SetFlag(objAction, "FILEFOLDERPROMPT_HIDECANCEL", False)
                Case FOXEnum.genmAction.actQuestion
                    Call SetProperties(objAction, "QUESTION", "", "QUESTIONPLAINTEXT", "", "ANSWERS", "", "DEFAULTANSWER", "", "CANCELANSWER", "", "SAVEANSWERTO", "")
                Case FOXEnum.genmAction.actShowMessage
                    Call SetProperties(objAction, "TITLE", "", "MESSAGE", "")
                    ' The icon starts at the OK-only message box style.
                    Call SetNumber(objAction, "ICON", CInt(MsgBoxStyle.OkOnly))
                Case FOXEnum.genmAction.actOpenImage
                    Call SetProperties(objAction, "IMAGEFILEPATH", "")
                Case FOXEnum.genmAction.actSaveImage
                    Call SetProperties(objAction, "SAVETOFILEPATH", "")
                Case FOXEnum.genmAction.actCloseImage
                    Call SetFlag(objAction, "SAVEIMAGEBEFORECLOSING", False)
                Case FOXEnum.genmAction.actBorderImage, FOXEnum.genmAction.actCropImage, FOXEnum.genmAction.actFlipImage, FOXEnum.genmAction.actGrayscaleImage,
                     FOXEnum.genmAction.actJoinImages, FOXEnum.genmAction.actLabelImage, FOXEnum.genmAction.actPadImage, FOXEnum.genmAction.actResizeImage,
                     FOXEnum.genmAction.actRotateImage, FOXEnum.genmAction.actTrimImage
                    ' On the open image or on an image file, saved over itself or to SAVETOFILEPATH; the amounts take tokens.
                    Call SetProperties(objAction, "TARGETIMAGEFILEPATH", "", "SAVETOFILEPATH", "")
                    Call SetNumber(objAction, "TARGETIMAGETYPE", CInt(FOXEnum.genmTargetImageType.OpenImage))
                    Call SetNumber(objAction, "IMAGEPREVIEWSPEED", CInt(FOXEnum.genmImagePreviewSpeed.None))
                    ' The colour channels are only for the four kinds that add pixels (border,
                    ' join, pad, resize).
                    If {FOXEnum.genmAction.actBorderImage, FOXEnum.genmAction.actJoinImages, FOXEnum.genmAction.actPadImage, FOXEnum.genmAction.actResizeImage}.Contains(venmActionType) Then
                        Call SetProperties(objAction, "RGBRED", "", "RGBGREEN", "", "RGBBLUE", "")
                    End If
                    ' Each image kind then gets its own amounts, all as empty strings or zero.
                    Select Case venmActionType
                        Case FOXEnum.genmAction.actBorderImage
                            Call SetProperties(objAction, "BORDERSIZE", "")
                        Case FOXEnum.genmAction.actCropImage
                            Call SetProperties(objAction, "CROPPIXELSFROMALLSIDES", "", "CROPPIXELSFROMRIGHT", "", "CROPPIXELSFROMLEFT", "", "CROPPIXELSFROMTOP", "", "CROPPIXELSFROMBOTTOM", "")
                        Case FOXEnum.genmAction.actFlipImage
                            Call SetNumber(objAction, "FLIPIMAGETYPE", 0)
                        Case FOXEnum.genmAction.actJoinImages
                            Call SetProperties(objAction, "SPACESIZE", "", "IMAGETOJOIN", "")
                            Call SetNumber(objAction, "JOINIMAGETYPE", 0)
                        Case FOXEnum.genmAction.actLabelImage
                            Call SetProperties(objAction, "LABELTEXT", "")
                        Case FOXEnum.genmAction.actPadImage
                            Call SetProperties(objAction, "PADRIGHT", "", "PADLEFT", "", "PADTOP", "", "PADBOTTOM", "")
                            Call SetNumber(objAction, "PADIMAGETYPE", 0)
                        Case FOXEnum.genmAction.actResizeImage
                            Call SetProperties(objAction, "RESIZEIMAGEWIDTH", "", "RESIZEIMAGEHEIGHT", "")
                            Call SetNumber(objAction, "RESIZEIMAGETYPE", 0)
                        Case FOXEnum.genmAction.actRotateImage
                            Call SetProperties(objAction, "CUSTOMANGLE", "")
                            Call SetNumber(objAction, "ROTATEIMAGETYPE", 0)
                        Case FOXEnum.genmAction.actTrimImage
                            Call SetNumber(objAction, "TRIMBASEDON", 0)
                            Call SetFlag(objAction, "TRIMAWAYTOP", False)
                            Call SetFlag(objAction, "TRIMAWAYBOTTOM", False)
                            Call SetFlag(objAction, "TRIMAWAYLEFT", False)
                            Call SetFlag(objAction, "TRIMAWAYRIGHT", False)
                    End Select
            End Select
            ' Every kind other than If and Loop yields a single action; kinds with no Case get
            ' only what the bare action and any copied target gave them.
            Return {objAction}
        End Function

        ''' <summary>
        ''' The parameters are name and value pairs, for example NewAction(actEndIf, "IFGUID",
        ''' strGUID) gives an End If holding that one string property.
        ''' </summary>
        Private Shared Function NewAction(ByVal venmActionType As FOXEnum.genmAction, ByVal ParamArray aryProperties() As String) As CAction
            Dim objAction As New CAction
            objAction.ActionType = venmActionType
            Call SetProperties(objAction, aryProperties)
            Return objAction
        End Function

        ''' <summary>
        ''' A missing property is created as an external Lng property; one that already exists, for
        ''' example from a copied target, keeps its type and only takes the new value.
        ''' </summary>
        Private Shared Sub SetNumber(ByVal objAction As CAction, ByVal strName As String, ByVal intValue As Integer)
            If Not objAction.ExtProp.PropertyExists(strName) Then
                objAction.ExtProp.CreateProperty(strName, FOXEnum.genmPropertyDataType.Lng, FOXEnum.genmPropertyType.genmPropTypeExternal)
            End If
            objAction.ExtProp.SetValue(strName, intValue)
        End Sub

        ''' <summary>
        ''' As SetNumber, but a missing property is created as a Boolean.
        ''' </summary>
        Private Shared Sub SetFlag(ByVal objAction As CAction, ByVal strName As String, ByVal blnValue As Boolean)
            If Not objAction.ExtProp.PropertyExists(strName) Then
                objAction.ExtProp.CreateProperty(strName, FOXEnum.genmPropertyDataType.dtypBool, FOXEnum.genmPropertyType.genmPropTypeExternal)
            End If
            objAction.ExtProp.SetValue(strName, blnValue)
        End Sub

        Private Shared Sub SetProperties(ByVal objAction As CAction, ByVal ParamArray aryProperties() As String)
            ' Reads name and value pairs: with five items the loop visits indexes 0 and 2, so a
            ' trailing name with no value is ignored, and an empty array sets nothing.
            For intIndex As Integer = 0 To aryProperties.Length - 2 Step 2
                If Not objAction.ExtProp.PropertyExists(aryProperties(intIndex)) Then
                    ' New string properties are created only when missing, so a value copied from
                    ' a target is overwritten but keeps its property.
                    objAction.ExtProp.CreateProperty(aryProperties(intIndex), FOXEnum.genmPropertyDataType.genmStrType, FOXEnum.genmPropertyType.genmPropTypeExternal)
                End If
                objAction.ExtProp.SetValue(aryProperties(intIndex), aryProperties(intIndex + 1))
            Next
        End Sub
#End Region

#Region "Collapse"
        ''' <summary>Folds the bar to a narrow strip (blnCollapse False: opens it).</summary>
        Public Sub Collapse(ByVal blnCollapse As Boolean)
            ' A repeated call in the same state does nothing; without this, folding twice would
            ' remember 28 as the unfolded width.
            If blnCollapse = mblnCollapsed Then Exit Sub
            mblnCollapsed = blnCollapse
            If blnCollapse Then
                ' The width before folding, but never less than 28.
                mintExpandedWidth = Math.Max(Me.Width, mintCOLLAPSED_WIDTH)
                Me.Width = mintCOLLAPSED_WIDTH
                btnCollapse.Text = ">"
            Else
                ' Opens to at least 180 pixels, so a bar first folded at a tiny width still opens
                ' usable.
                Me.Width = Math.Max(mintExpandedWidth, 180)
                btnCollapse.Text = "<"
            End If
            ' While folded only the collapse button and the selector remain.
            txtSearch.Visible = Not blnCollapse
            tvwActions.Visible = Not blnCollapse
            ' Swaps to the mini selector icon while folded and back to the full one when open.
            Call ShowSelectorImage()
        End Sub

        Private Sub btnCollapse_Click(sender As Object, e As EventArgs) Handles btnCollapse.Click
            Call Collapse(Not mblnCollapsed)
        End Sub
#End Region

#Region "Selector"
        ''' <summary>The selector shows the theme's selector image (the small one when the bar is folded).</summary>
        Private Sub ShowSelectorImage()
            ' A null image leaves the button without a picture.
            btnSelector.BackgroundImage = If(mblnCollapsed, mobjMiniSelectorIcon, mobjSelectorIcon)
        End Sub

        Private Sub btnSelector_Click(sender As Object, e As EventArgs) Handles btnSelector.Click
            Call StartTargeting()
        End Sub

        ''' <summary>
        ''' Starts targeting: the main window steps aside and the next click, on whichever program's
        ''' window, takes what lies under the pointer as the target; Escape cancels.
        ''' </summary>
        Public Sub StartTargeting()
            ' Targeting needs an open task, since the picked kind is added to it.
            If mobjSession Is Nothing OrElse mobjSession.Project Is Nothing OrElse mobjSession.Project.CurrentTask Is Nothing Then Exit Sub
            ' A press made before targeting is not the target's click.
            Call frmMouseRecorder.ButtonPressed(Keys.LButton)
            ' Likewise an Escape pressed earlier does not cancel the new round at once.
            Call frmMouseRecorder.ButtonPressed(Keys.Escape)
            ' Cleared so a cancelled round cannot reuse the previous target.
            mobjTarget = Nothing
            ' The session's Targeting setting now governs the round: the tick stops as soon as it
            ' is off.
            mobjSession.SelectorTargetingStarted()
            ' From here each tick follows the round: waiting for the press, then waiting for the
            ' release.
            tmrTarget.Start()
        End Sub

        ''' <summary>
        ''' Waits for the target's click (the buttons and keys as the Windows API gives them); until
        ''' then a page reports the element under the pointer again each time the pointer moves on.
        ''' The target is what lies under the pointer as the button goes down; targeting ends once it
        ''' is up again (the program under it has had its whole click).
        ''' </summary>
        Private Sub tmrTarget_Tick(sender As Object, e As EventArgs) Handles tmrTarget.Tick
            Dim pntScreen As Point

            With mobjSession.SessionSettings
                ' Targeting was ended outside this bar: the timer stops without telling the
                ' session or offering a menu.
                If Not .Targeting Then
                    tmrTarget.Stop()
                    Exit Sub
                End If
                ' Escape ends the round at any point, even after the press, so a target already
                ' taken is dropped.
                If frmMouseRecorder.ButtonPressed(Keys.Escape) Then
                    ' Cancelled: nothing is added.
                    mobjTarget = Nothing
                ElseIf Not .WaitingForFirstLeftMouseUpWhileTargeting AndAlso frmMouseRecorder.ButtonPressed(Keys.LButton) Then
                    ' Screen coordinates of the pointer at the moment the press is seen.
                    mobjSession.FTWin32Helper.GetCursorPos(pntScreen.X, pntScreen.Y)
                    mobjTarget = New CAction
                    ' Fills the new action with what lies under the pointer and returns its
                    ' technology for the kinds menu.
                    menmTargetTechnology = mobjSession.Target.GetTargetInfoAtPoint(pntScreen.X, pntScreen.Y, mobjTarget)
                    ' The next ticks wait for the release instead of another press.
                    .WaitingForFirstLeftMouseUpWhileTargeting = True
                    Exit Sub
                ElseIf Not .WaitingForFirstLeftMouseUpWhileTargeting Then
                    ' Still waiting for the press: the browser's current element is cleared so the
                    ' one under the pointer is found afresh.
                    mobjSession.Target.Target_Browser.ClearCurrentTargetElem()
                    Exit Sub
                ElseIf FTWin32.modAPI_Windows.GetAsyncKeyState(Keys.LButton) < 0 Then
                    Exit Sub
                End If
                ' Reached on the release or on Escape; reset so the next round starts by waiting
                ' for a press.
                .WaitingForFirstLeftMouseUpWhileTargeting = False
            End With
            tmrTarget.Stop()
            ' The program under the pointer takes the button's release from its queue (a page's
            ' click, which targeting cancels) before targeting ends.
            Application.DoEvents()
            ' A target brings the window back with the bar open in front (blacked out behind it) to offer its kinds.
            mobjSession.SelectorTargetingStopped(mobjTarget IsNot Nothing)
            If mobjTarget IsNot Nothing Then Call ShowTargetKinds(mobjTarget, menmTargetTechnology)
        End Sub

        Private Sub ucBuilderBar_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
            ' The timer is stopped so no tick runs against a disposed bar, and the menu, not being
            ' among the bar's controls, is disposed here.
            tmrTarget.Stop()
            mnuTargetKinds.Dispose()
        End Sub

        ''' <summary>Offers the kinds of action the run carries out on the target's technology; the one picked is added on the target.</summary>
        Private Sub ShowTargetKinds(ByVal objTarget As CAction, ByVal venmTechnology As FOXEnum.genmTechnology)
            ' Rebuilt for each target, so the menu lists only the kinds for this technology.
            mnuTargetKinds.Items.Clear()
            For Each venmKind As FOXEnum.genmAction In CRun.TargetKinds(venmTechnology)
                ' Each item's handler keeps its own kind and the target taken in this round.
                mnuTargetKinds.Items.Add(mobjSession.ActionDefs.RetrieveActionNameFromActionType(venmKind), Nothing,
                                         Sub(s, e)
                                             ' The menu closes before AddAction opens its dialog,
                                             ' so the menu is not left over the dialog.
                                             mnuTargetKinds.Close()
                                             Call AddAction(venmKind, objTarget)
                                         End Sub)
            Next
            ' Drops out to the right of the selector button, level with its top.
            mnuTargetKinds.Show(btnSelector, New Point(btnSelector.Width, 0))
        End Sub

        Private Sub mnuTargetKinds_Closed(sender As Object, e As ToolStripDropDownClosedEventArgs) Handles mnuTargetKinds.Closed
            ' Raised on every close, picked or dismissed; a pick closes the menu before its dialog
            ' opens, so the blackout ends first.
            RaiseEvent StopBlackOut()
        End Sub
#End Region

#Region "Recorder"
        ''' <summary>Starts recording mouse clicks into the current task (frmMouseRecorder).</summary>
        Public Sub StartRecording()
            ' Recording needs an open task to add to.
            If mobjSession Is Nothing OrElse mobjSession.Project Is Nothing OrElse mobjSession.Project.CurrentTask Is Nothing Then Exit Sub
            ' Only one recorder at a time: a second call brings the open one forward.
            If mfrmRecorder IsNot Nothing AndAlso Not mfrmRecorder.IsDisposed Then
                mfrmRecorder.BringToFront()
                Exit Sub
            End If
            mfrmRecorder = New frmMouseRecorder With {.Session = mobjSession}
            ' Order: black out the main window, tell the session, show the form, then start it
            ' recording.
            RaiseEvent StartBlackout()
            mobjSession.StartRecording()
            mfrmRecorder.Show()
            mfrmRecorder.StartRecording()
        End Sub

        Private Sub mfrmRecorder_FormClosed(sender As Object, e As FormClosedEventArgs) Handles mfrmRecorder.FormClosed
            ' Cleared so the next StartRecording makes a new recorder instead of bringing a closed
            ' one forward.
            mfrmRecorder = Nothing
            ' The session stops recording before StopBlackOut and RecorderStopped are raised, so
            ' their handlers see recording already over.
            mobjSession.StopRecording(False)
            RaiseEvent StopBlackOut()
            RaiseEvent RecorderStopped()
        End Sub
#End Region

    End Class

End Namespace
