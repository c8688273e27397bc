' Shows one task's actions in a four-column list view and keeps the list, the actions' Selected
' flags and the task's action pointer in step, in both directions. Setting Session wires in the
' project, run, stack and command objects, whose events switch the task shown, apply selections,
' redraw lines and move the execution arrow. Each editing command first calls PrepareSelection,
' which makes the editor's task the project's current task. It then calls SaveState for Undo,
' changes the actions itself or through ApplyMultiSelectAction, and rebuilds the list in
' AfterChange. The mblnSyncing flag keeps the list and the model from feeding selection changes
' back into each other.
Option Explicit On

Imports System.ComponentModel
Imports FTScriptProject
Imports FOXSession

Namespace Global.FOXControls

    ''' <summary>
    ''' The task editor: the actions of the task being built, one line each (line, marks, action,
    ''' details). Its commands (edit, note, colour, cut, copy, paste, delete, go here, disable, lock,
    ''' bookmark, breakpoint, details, quick-edit of connections) act on the selected actions
    ''' through the project's editor rules (CScriptProject.ApplyMultiSelectAction ...); every change
    ''' keeps the task's state first in Project.Command, so Undo puts it back. It follows the project
    ''' (current task, selection, redraw) and the run's stack (the execution arrow).
    ''' </summary>
    Public Class ucTaskEditor
        Inherits UserControl

#Region "Events"
        ''' <summary>
        ''' Raised when the + button is clicked; the editor does nothing else on that click.
        ''' </summary>
        Public Event MenuButtonClicked()
        Public Event SelectionChanged()
        ''' <summary>
        ''' The position is given in this control's coordinates, not the list's.
        ''' </summary>
        Public Event ShowContextMenu(ByVal pntMouseLoc As System.Drawing.Point)
        ''' <summary>
        ''' Carries the single letter or digit typed while the list had the focus.
        ''' </summary>
        Public Event StartActionSearch(ByVal strSearchValue As String)
#End Region

#Region "Private members"
        ''' <summary>
        ''' Sub-item indexes of the four columns; they must match the order in which New adds the
        ''' columns.
        ''' </summary>
        Private Const mintCOL_LINE As Integer = 0
        Private Const mintCOL_MARKS As Integer = 1
        Private Const mintCOL_ACTION As Integer = 2
        Private Const mintCOL_DETAILS As Integer = 3

        Private WithEvents lvwActions As ListView
        Private WithEvents btnMenu As Button
        Private WithEvents mobjSession As CSession
        Private WithEvents mobjProject As CScriptProject
        Private WithEvents mobjTask As CTask
        Private WithEvents mobjStack As CStack
        Private WithEvents mobjRun As CRun
        Private WithEvents mobjCommand As CCommand
        Private mobjDiag As CDiag
        Private mobjBookmarkIcon As Image
        ''' <summary>
        ''' The 1-based line that shows the execution arrow, or 0 when no line shows it; showing
        ''' another task resets it to 0.
        ''' </summary>
        Private mintExecutionLine As Integer
        ''' <summary>
        ''' The kind of arrow on mintExecutionLine; ErrorLine draws "!" instead of "&gt;".
        ''' </summary>
        Private mvenmArrowType As FOXEnum.genmExecutionArrowType = FOXEnum.genmExecutionArrowType.Blank
        ''' <summary>
        ''' Set while code writes a selection into either side, so that
        ''' lvwActions_SelectedIndexChanged and SyncSelectionFromModel do not echo each other's
        ''' changes back.
        ''' </summary>
        Private mblnSyncing As Boolean
        ''' <summary>
        ''' While False, the list is frozen with BeginUpdate and RefreshList does nothing; setting
        ''' it back to True rebuilds the list.
        ''' </summary>
        Private mblnRedraw As Boolean = True
        Private mblnBlackedOut As Boolean
        ''' <summary>
        ''' While True, the stack's arrow moves are recorded but not drawn, and its selection
        ''' requests are dropped.
        ''' </summary>
        Private mblnFullSpeedLock As Boolean
        Private mblnDrawHighlight As Boolean = True
        Private mblnShowMenuButton As Boolean
        Private mblnShowingTaskRecording As Boolean
#End Region

        Public Sub New()
            lvwActions = New ListView
            With lvwActions
                .Name = "lvwActions"
                .View = View.Details
                .FullRowSelect = True
                ' Keeping HideSelection False leaves the selected lines visible while the focus is
                ' elsewhere, for example in a menu.
                .HideSelection = False
                .MultiSelect = True
                .GridLines = False
                .Dock = DockStyle.Fill
                ' These widths are starting values; FitDetailsColumn resizes the last column
                ' whenever the list is resized.
                .Columns.Add("#", 40)
                .Columns.Add("", 44)
                .Columns.Add("Action", 150)
                .Columns.Add("Details", 400)
            End With
            btnMenu = New Button
            With btnMenu
                .Text = "+"
                .Size = New Size(24, 24)
                .Anchor = AnchorStyles.Top Or AnchorStyles.Left
                .Visible = False
            End With
            Me.Controls.Add(btnMenu)
            Me.Controls.Add(lvwActions)
            Me.BackColor = Color.White
            ' The handler is also what keeps the Details column sized after later layout changes.
            AddHandler lvwActions.Resize, AddressOf FitDetailsColumn
        End Sub

        ''' <summary>The Details column takes the width left over, so the list needs no sideways scrolling.</summary>
        Private Sub FitDetailsColumn(sender As Object, e As EventArgs)
            ' Nothing is fitted until all four columns exist.
            If lvwActions.Columns.Count < 4 Then Exit Sub
            Dim intOthers As Integer = lvwActions.Columns(0).Width + lvwActions.Columns(1).Width + lvwActions.Columns(2).Width
            ' The scroll-bar width is always taken off, so the column fits even when the bar
            ' shows. Example: client width 700, other columns 40+44+150 and a 17-pixel bar give
            ' 449; any result below 120 is raised to 120.
            Dim intWidth As Integer = lvwActions.ClientSize.Width - intOthers - SystemInformation.VerticalScrollBarWidth
            lvwActions.Columns(3).Width = Math.Max(120, intWidth)
        End Sub

#Region "Properties"
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property Session As CSession
            Get
                Return mobjSession
            End Get
            Set(value As CSession)
                ' Replacing the session rewires all model objects in AttachSession; because they
                ' are WithEvents fields, the handlers move from the old objects to the new ones on
                ' assignment.
                mobjSession = value
                Call AttachSession()
            End Set
        End Property

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property Diag As CDiag
            Get
                Return mobjDiag
            End Get
            Set(value As CDiag)
                mobjDiag = value
            End Set
        End Property

        ''' <summary>The task shown (Nothing = none).</summary>
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property TaskToDisplay As CTask
            Get
                Return mobjTask
            End Get
            Set(value As CTask)
                ' Assigning the WithEvents field moves the task handlers to the new task; the old
                ' arrow line is dropped and the list is rebuilt.
                mobjTask = value
                mintExecutionLine = 0
                Call RefreshList()
            End Set
        End Property

        ''' <summary>The current action's line (the task's action pointer); 0 when no task is shown.</summary>
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property ActiveAction As Integer
            Get
                If mobjTask Is Nothing Then Return 0
                Return mobjTask.ActionPointer
            End Get
            Set(value As Integer)
                ' Values outside 1 to ActionCount are ignored; a valid value makes that line the
                ' current action and the only selected one.
                If mobjTask Is Nothing OrElse value < 1 OrElse value > mobjTask.ActionCount Then Exit Property
                Call SelectSingle(value)
            End Set
        End Property

        ''' <summary>The lines of the selected actions (ascending); the current action when none is selected.</summary>
        <Browsable(False)>
        Public ReadOnly Property SelectedActionsList As List(Of Integer)
            Get
                Dim lstSelected As New List(Of Integer)
                If mobjTask Is Nothing Then Return lstSelected
                ' Lines are 1-based to match the task's Action indexes, and scanning them in order
                ' keeps the result ascending.
                For intLine As Integer = 1 To mobjTask.ActionCount
                    If mobjTask.Action(intLine).Selected Then lstSelected.Add(intLine)
                Next
                ' With nothing selected, the current action stands in, so the commands have a line
                ' to work on whenever a pointer exists.
                If lstSelected.Count = 0 AndAlso mobjTask.ActionPointer > 0 Then lstSelected.Add(mobjTask.ActionPointer)
                Return lstSelected
            End Get
        End Property

        Public ReadOnly Property HasFocus As Boolean
            Get
                Return Me.ContainsFocus
            End Get
        End Property

        ''' <summary>Clears the editor after the project closed; True when it is empty.</summary>
        <Browsable(False)>
        Public ReadOnly Property ScriptProjectClosed As Boolean
            Get
                ' Reading this property clears the shown task. While Redraw is off, RefreshList
                ' does nothing, so the old lines stay and the result is False.
                TaskToDisplay = Nothing
                Return lvwActions.Items.Count = 0
            End Get
        End Property

        Public Property Redraw As Boolean
            Get
                Return mblnRedraw
            End Get
            Set(value As Boolean)
                ' Setting the value it already has is ignored, so each BeginUpdate is matched by
                ' exactly one EndUpdate.
                If value = mblnRedraw Then Exit Property
                mblnRedraw = value
                If value Then
                    ' Ending the freeze rebuilds the list, which picks up every change made while
                    ' it was frozen.
                    lvwActions.EndUpdate()
                    Call RefreshList()
                Else
                    lvwActions.BeginUpdate()
                End If
            End Set
        End Property

        Public Property BlackedOut As Boolean
            Get
                Return mblnBlackedOut
            End Get
            Set(value As Boolean)
                mblnBlackedOut = value
                ' Only the list is disabled; the + button keeps working.
                lvwActions.Enabled = Not value
            End Set
        End Property

        ''' <summary>While a run goes at full speed the editor does not follow each action.</summary>
        Public Property FullSpeedLock As Boolean
            Get
                Return mblnFullSpeedLock
            End Get
            Set(value As Boolean)
                mblnFullSpeedLock = value
                ' Leaving full speed rebuilds the list, so it shows the arrow that was recorded
                ' while the lock was on.
                If Not value Then Call RefreshList()
            End Set
        End Property

        Public Property DrawHighlight As Boolean
            Get
                Return mblnDrawHighlight
            End Get
            Set(value As Boolean)
                mblnDrawHighlight = value
            End Set
        End Property

        Public Property ShowMenuButton As Boolean
            Get
                Return mblnShowMenuButton
            End Get
            Set(value As Boolean)
                mblnShowMenuButton = value
                btnMenu.Visible = value
                ' Brought to the front so the docked list does not cover the button.
                If value Then btnMenu.BringToFront()
            End Set
        End Property

        Public Property ShowingTaskRecording As Boolean
            Get
                Return mblnShowingTaskRecording
            End Get
            Set(value As Boolean)
                mblnShowingTaskRecording = value
            End Set
        End Property

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property BookmarkIcon As Image
            Get
                Return mobjBookmarkIcon
            End Get
            Set(value As Image)
                mobjBookmarkIcon = value
            End Set
        End Property

        ''' <summary>The list the actions are shown in (for the ones that drive the editor).</summary>
        <Browsable(False)>
        Public ReadOnly Property ActionList As ListView
            Get
                Return lvwActions
            End Get
        End Property
#End Region

#Region "Joining the session"
        Private Sub AttachSession()
            If mobjSession Is Nothing Then
                mobjProject = Nothing
                mobjStack = Nothing
                mobjRun = Nothing
                mobjCommand = Nothing
                Exit Sub
            End If
            ' Diag is taken from the session and replaces whatever was set through the Diag
            ' property.
            mobjDiag = mobjSession.Diag
            mobjProject = mobjSession.Project
            ' CommandOf can return Nothing here; SaveState looks the command object up again
            ' before each change.
            mobjCommand = CommandOf(mobjProject)
            mobjRun = mobjSession.Run
            ' The stack is taken from the run, so the arrow and selection events come from the
            ' current run's stack.
            If mobjRun IsNot Nothing Then mobjStack = mobjRun.Stack
        End Sub

        Private Shared Function CommandOf(ByVal objProject As CScriptProject) As CCommand
            ' Undo lives on the CProject type; for any other project type the result is Nothing,
            ' and SaveState then keeps no state.
            Dim objFoxProject As CProject = TryCast(objProject, CProject)
            If objFoxProject Is Nothing Then Return Nothing
            Return objFoxProject.Command
        End Function

        ''' <summary>The session asks for a task's action to be edited (frmMain's search of mouse sequences): show the
        ''' task, select the line and open the action editor.</summary>
        Private Sub mobjSession_EditActionRequested(ByVal strTaskName As String, ByVal intActionIndex As Integer) Handles mobjSession.EditActionRequested
            ' Unknown task names are ignored. Note that the task is shown before the line is
            ' checked, so an out-of-range line still switches the view.
            If mobjProject Is Nothing OrElse Not mobjProject.TaskExists(strTaskName) Then Exit Sub
            Dim objTask As CTask = mobjProject.Task(strTaskName)
            If objTask Is Nothing Then Exit Sub
            If mobjTask IsNot objTask Then TaskToDisplay = objTask
            If intActionIndex < 1 OrElse intActionIndex > objTask.ActionCount Then Exit Sub
            ' PrepareSelection selects that line alone and makes the task current before the
            ' editor opens.
            If Not PrepareSelection(intActionIndex) Then Exit Sub
            Call DoCmd_EditAction()
        End Sub

        Private Sub mobjProject_AfterSetCurrentTask(objTask As CTask) Handles mobjProject.AfterSetCurrentTask
            TaskToDisplay = objTask
        End Sub

        Private Sub mobjProject_CurrentTaskChanged() Handles mobjProject.CurrentTaskChanged
            ' Compared by reference, so the list is rebuilt only when the current task is a
            ' different object.
            If mobjProject.CurrentTask IsNot mobjTask Then TaskToDisplay = mobjProject.CurrentTask
        End Sub

        Private Sub mobjProject_StopTaskEditorRedrawEvent(ByRef blnStoppedTaskEditorRedraw As Boolean) Handles mobjProject.StopTaskEditorRedrawEvent
            ' Hands back whether redraw was on before freezing, so the caller can tell whether it
            ' stopped a redraw.
            blnStoppedTaskEditorRedraw = mblnRedraw
            Redraw = False
        End Sub

        Private Sub mobjProject_StartTaskEditorRedrawEvent() Handles mobjProject.StartTaskEditorRedrawEvent
            Redraw = True
        End Sub

        Private Sub mobjProject_SetActionSelectionEvent(blnClearAllSelectedActions As Boolean, blnApplyRangeSelection As Boolean,
                                                        intRangeSelection_StartActionIndex As Integer, intRangeSelection_EndActionIndex As Integer,
                                                        intMoveToActionPtr As Integer, blnDeselectPrevCurrentAction As Boolean,
                                                        venmActionSelection As FOXEnum.genmActionSelection, blnMultiSelectIfActionComponents As Boolean,
                                                        blnMultiSelectLoopActionComponents As Boolean) Handles mobjProject.SetActionSelectionEvent
            ' Only the clear, range and move-to arguments are used; the other selection options
            ' are not read here.
            Call ApplySelection(blnClearAllSelectedActions, blnApplyRangeSelection, intRangeSelection_StartActionIndex, intRangeSelection_EndActionIndex, intMoveToActionPtr)
        End Sub

        Private Sub mobjProject_ProjectEdited() Handles mobjProject.ColorChanged, mobjProject.LockChanged, mobjProject.SkipChanged,
                                                        mobjProject.ClearAllBreakpointsEvent, mobjProject.ClearAllColorsEvent,
                                                        mobjProject.EnableAllActionsEvent, mobjProject.LockAllActionsEvent
            ' Colour, lock and skip changes, and the project's all-action commands, redraw every
            ' line.
            Call RefreshList()
        End Sub

        Private Sub mobjTask_ActionsChanged() Handles mobjTask.ActionAdded, mobjTask.ActionDeleted, mobjTask.RefreshActionEvent
            Call RefreshList()
        End Sub

        Private Sub mobjTask_ActionPointerChangeCompleted(intNewPtr As Integer) Handles mobjTask.ActionPointerChangeCompleted
            ' When the task moves its pointer, the list shows the new current line.
            Call SyncSelectionFromModel()
        End Sub

        Private Sub mobjStack_UpdateExecutionPointer(venmArrowType As FOXEnum.genmExecutionArrowType, intActionPointer As Integer, blnCenterArrow As Boolean) Handles mobjStack.UpdateExecutionPointer
            ' The old line is kept so its arrow can be erased once the new position is recorded.
            Dim intOld As Integer = mintExecutionLine
            mvenmArrowType = venmArrowType
            ' A Blank arrow means that no line carries it.
            mintExecutionLine = If(venmArrowType = FOXEnum.genmExecutionArrowType.Blank, 0, intActionPointer)
            ' Under FullSpeedLock the position is still recorded, and the next rebuild draws it.
            If mblnFullSpeedLock Then Exit Sub
            Call RefreshMarks(intOld)
            Call RefreshMarks(mintExecutionLine)
            ' Scrolls the arrow's line into view only when asked to and only when the line exists
            ' in the list (line n is item n - 1).
            If blnCenterArrow AndAlso mintExecutionLine > 0 AndAlso mintExecutionLine <= lvwActions.Items.Count Then
                lvwActions.Items(mintExecutionLine - 1).EnsureVisible()
            End If
        End Sub

        ''' <summary>The action that failed shows the error arrow on its line (the stack's next move puts the arrow back).</summary>
        Private Sub mobjRun_ActionFailed(objAction As CAction, strMessage As String) Handles mobjRun.ActionFailed
            ' Only when the top stack item runs the shown task (names compared without case) does
            ' a line get the error arrow, placed at the stack's pointer rather than found from
            ' objAction.
            Dim objTop As CStackItem = mobjStack.GetTopStackItem()
            If objTop Is Nothing OrElse mobjTask Is Nothing OrElse Not String.Equals(objTop.TaskName, mobjTask.TaskName, StringComparison.OrdinalIgnoreCase) Then Exit Sub
            Call mobjStack_UpdateExecutionPointer(FOXEnum.genmExecutionArrowType.ErrorLine, objTop.ActionPointer, True)
        End Sub

        Private Sub mobjStack_SetActionSelection(blnClearAllSelectedActions As Boolean, blnApplyRangeSelection As Boolean, lngRangeSelection_StartActionIndex As Integer,
                                                 lngRangeSelection_EndActionIndex As Integer, lngMoveToActionPtr As Integer, blnDeselectPrevCurrentAction As Boolean,
                                                 venmActionSelection As FOXEnum.genmActionSelection, blnMultiSelectIfActionComponents As Boolean,
                                                 blnMultiSelectLoopActionComponents As Boolean, blnMultiSelectMouseDownActionComponents As Boolean) Handles mobjStack.SetActionSelection
            ' During a full-speed run the whole selection request is dropped, not just its
            ' drawing.
            If mblnFullSpeedLock Then Exit Sub
            Call ApplySelection(blnClearAllSelectedActions, blnApplyRangeSelection, lngRangeSelection_StartActionIndex, lngRangeSelection_EndActionIndex, lngMoveToActionPtr)
        End Sub

        Private Sub mobjCommand_TaskRestored(strTaskName As String) Handles mobjCommand.TaskRestored
            ' The list is rebuilt only when Undo restored the shown task; SelectionChanged is
            ' raised for any restored task.
            If mobjTask IsNot Nothing AndAlso String.Equals(mobjTask.TaskName, strTaskName, StringComparison.OrdinalIgnoreCase) Then Call RefreshList()
            RaiseEvent SelectionChanged()
        End Sub
#End Region

#Region "Display"
        ''' <summary>Rebuilds the lines from the task.</summary>
        Public Overrides Sub Refresh()
            ' Rebuilds the lines before the normal repaint.
            Call RefreshList()
            MyBase.Refresh()
        End Sub

        Private Sub RefreshList()
            ' Does nothing while Redraw is off; setting Redraw back to True calls it again.
            If Not mblnRedraw Then Exit Sub
            ' Set during the rebuild so that clearing and adding items does not copy the list's
            ' empty selection into the model; the model's selection is applied once at the end.
            mblnSyncing = True
            Try
                lvwActions.BeginUpdate()
                lvwActions.Items.Clear()
                If mobjTask IsNot Nothing Then
                    ' The current nesting depth of If and loop blocks while lines are added top to
                    ' bottom.
                    Dim intDepth As Integer = 0
                    For intLine As Integer = 1 To mobjTask.ActionCount
                        Dim objItem As New ListViewItem(CStr(intLine))
                        objItem.SubItems.Add("")
                        objItem.SubItems.Add("")
                        objItem.SubItems.Add("")
                        lvwActions.Items.Add(objItem)
                        Call FillLine(intLine)
                        ' The lines inside an If or a loop are indented under it.
                        Dim venmType As FOXEnum.genmAction = mobjTask.Action(intLine).ActionType
                        Select Case venmType
                            ' Closing and middle lines step out first, so End If and Else line up
                            ' with their If. Example: If, Log, Else, Log, End If gives depths 0,
                            ' 1, 0, 1, 0.
                            Case FOXEnum.genmAction.actEndIf, FOXEnum.genmAction.actEndLoop, FOXEnum.genmAction.ElseIf_, FOXEnum.genmAction.actElse
                                intDepth = Math.Max(0, intDepth - 1)
                        End Select
                        ' Four spaces per level are put in front of the action name.
                        If intDepth > 0 Then objItem.SubItems(mintCOL_ACTION).Text = New String(" "c, 4 * intDepth) & objItem.SubItems(mintCOL_ACTION).Text
                        Select Case venmType
                            Case FOXEnum.genmAction.actIf, FOXEnum.genmAction.actLoop, FOXEnum.genmAction.ElseIf_, FOXEnum.genmAction.actElse
                                ' ElseIf and Else are in both lists: they step out for their own
                                ' line and back in for the lines after it.
                                intDepth += 1
                        End Select
                    Next
                End If
                ' Paired with the BeginUpdate above. This method runs only while mblnRedraw is
                ' True, so it never ends a freeze started by Redraw = False.
                lvwActions.EndUpdate()
            Finally
                mblnSyncing = False
            End Try
            ' Runs after the guard is cleared, so the model's selection and pointer are shown on
            ' the new items.
            Call SyncSelectionFromModel()
        End Sub

        Private Sub FillLine(ByVal intLine As Integer)
            Dim objAction As CAction = mobjTask.Action(intLine)
            Dim objItem As ListViewItem = lvwActions.Items(intLine - 1)
            objItem.SubItems(mintCOL_ACTION).Text = ActionName(objAction)
            objItem.SubItems(mintCOL_DETAILS).Text = ActionDetails(objAction)
            ' Disabled actions are drawn in grey; the marks column is filled separately in
            ' RefreshMarks.
            objItem.ForeColor = If(objAction.Disabled, Color.Gray, Color.Black)
            objItem.BackColor = ActionBackColor(objAction.Color)
            ' The note shows as the line's tooltip and as an "n" in the marks column.
            objItem.ToolTipText = objAction.Notes
            Call RefreshMarks(intLine)
        End Sub

        ''' <summary>The marks column: execution arrow, breakpoint, bookmark, lock, note.</summary>
        Private Sub RefreshMarks(ByVal intLine As Integer)
            ' Lines out of range are ignored, so callers may pass 0 (no arrow) or a line the list
            ' does not have yet.
            If mobjTask Is Nothing OrElse intLine < 1 OrElse intLine > lvwActions.Items.Count OrElse intLine > mobjTask.ActionCount Then Exit Sub
            Dim objAction As CAction = mobjTask.Action(intLine)
            Dim strMarks As String = String.Empty
            ' Marks are joined in a fixed order; for example, the run's current line with a
            ' breakpoint and a note shows ">*n".
            If intLine = mintExecutionLine Then strMarks &= If(mvenmArrowType = FOXEnum.genmExecutionArrowType.ErrorLine, "!", ">")
            If objAction.Breakpoint Then strMarks &= "*"
            If objAction.Bookmarked Then strMarks &= "B"
            If objAction.Locked Then strMarks &= "L"
            If objAction.Notes <> "" Then strMarks &= "n"
            lvwActions.Items(intLine - 1).SubItems(mintCOL_MARKS).Text = strMarks
        End Sub

        Private Function ActionName(ByVal objAction As CAction) As String
            Dim strName As String = String.Empty
            If mobjSession IsNot Nothing AndAlso mobjSession.ActionDefs IsNot Nothing Then
                strName = mobjSession.ActionDefs.RetrieveActionNameFromActionType(objAction.ActionType)
            End If
            ' Falls back to the enum member's name when no action definition supplies a name.
            If strName = "" Then strName = objAction.ActionType.ToString
            Return strName
        End Function

        Private Function ActionDetails(ByVal objAction As CAction) As String
            Dim strDetails As String = String.Empty
            Try
                ' If the detail caption cannot be built, the exception is ignored and the action's
                ' own Caption is used when it has one.
                strDetails = objAction.GetDetailLineCaption(1)
            Catch ex As Exception
            End Try
            If strDetails = "" AndAlso objAction.Caption <> "" Then strDetails = objAction.Caption
            Return strDetails
        End Function

        Private Shared Function ActionBackColor(ByVal venmColor As FOXEnum.genmActionColors) As Color
            ' Each palette colour maps to a fixed system colour; any value not listed gives a
            ' white line.
            Select Case venmColor
                Case FOXEnum.genmActionColors.genmColorLightBlue : Return Color.LightBlue
                Case FOXEnum.genmActionColors.genmColorLightBrown : Return Color.BurlyWood
                Case FOXEnum.genmActionColors.genmColorLightCyan : Return Color.LightCyan
                Case FOXEnum.genmActionColors.genmColorLightGreen : Return Color.LightGreen
                Case FOXEnum.genmActionColors.genmColorLightHotPink : Return Color.Pink
                Case FOXEnum.genmActionColors.genmColorLightLime : Return Color.PaleGreen
                Case FOXEnum.genmActionColors.genmColorLightOrange : Return Color.Moccasin
                Case FOXEnum.genmActionColors.genmColorLightPeach : Return Color.PeachPuff
                Case FOXEnum.genmActionColors.genmColorLightPurple : Return Color.Thistle
                Case FOXEnum.genmActionColors.genmColorLightRed : Return Color.MistyRose
                Case FOXEnum.genmActionColors.genmColorLightTurquoise : Return Color.PaleTurquoise
                Case FOXEnum.genmActionColors.genmColorLightYellow : Return Color.LightYellow
                Case FOXEnum.genmActionColors.genmColorMildBlue : Return Color.CornflowerBlue
                Case FOXEnum.genmActionColors.genmColorMildBrown : Return Color.Peru
                Case FOXEnum.genmActionColors.genmColorMildCyan : Return Color.Aquamarine
                Case FOXEnum.genmActionColors.genmColorMildDarkBlue : Return Color.SteelBlue
                Case FOXEnum.genmActionColors.genmColorMildGray : Return Color.Silver
                Case FOXEnum.genmActionColors.genmColorMildGreen : Return Color.MediumSeaGreen
                Case FOXEnum.genmActionColors.genmColorMildHotPink : Return Color.HotPink
                Case FOXEnum.genmActionColors.genmColorMildLime : Return Color.LimeGreen
                Case FOXEnum.genmActionColors.genmColorMildOrange : Return Color.Orange
                Case FOXEnum.genmActionColors.genmColorMildPeach : Return Color.LightSalmon
                Case FOXEnum.genmActionColors.genmColorMildPurple : Return Color.MediumPurple
                Case FOXEnum.genmActionColors.genmColorMildRed : Return Color.Salmon
                Case FOXEnum.genmActionColors.genmColorMildTan : Return Color.Tan
                Case FOXEnum.genmActionColors.genmColorMildTurquoise : Return Color.Turquoise
                Case FOXEnum.genmActionColors.genmColorMildYellow : Return Color.Gold
                Case Else : Return Color.White
            End Select
        End Function
#End Region

#Region "Selection"
        ''' <summary>Applies a selection the project or the run asks for, then shows it.</summary>
        Private Sub ApplySelection(ByVal blnClearAll As Boolean, ByVal blnApplyRange As Boolean, ByVal intRangeStart As Integer,
                                   ByVal intRangeEnd As Integer, ByVal intMoveTo As Integer)
            ' A request made while the project has another task current first switches the list to
            ' that task.
            If mobjProject IsNot Nothing AndAlso mobjProject.CurrentTask IsNot Nothing AndAlso mobjProject.CurrentTask IsNot mobjTask Then
                TaskToDisplay = mobjProject.CurrentTask
            End If
            If mobjTask Is Nothing Then Exit Sub
            If blnClearAll Then mobjTask.ClearAllSelectedActions()
            If blnApplyRange Then
                ' The range is clipped to 1 through ActionCount; a start after the end selects
                ' nothing.
                For intLine As Integer = Math.Max(1, intRangeStart) To Math.Min(intRangeEnd, mobjTask.ActionCount)
                    mobjTask.Action(intLine).Selected = True
                Next
            End If
            If intMoveTo >= 1 AndAlso intMoveTo <= mobjTask.ActionCount Then
                ' The move-to line is also selected, so the current action is part of the
                ' resulting selection.
                mobjTask.MoveTo(intMoveTo, False)
                mobjTask.Action(intMoveTo).Selected = True
            End If
            Call SyncSelectionFromModel()
            RaiseEvent SelectionChanged()
        End Sub

        ''' <summary>Makes one action the current and only selected one.</summary>
        Private Sub SelectSingle(ByVal intLine As Integer)
            ' The selection is cleared before the move, so only this line stays selected.
            mobjTask.ClearAllSelectedActions()
            mobjTask.MoveTo(intLine, False)
            mobjTask.Action(intLine).Selected = True
            Call SyncSelectionFromModel()
            RaiseEvent SelectionChanged()
        End Sub

        ''' <summary>Shows the model's selection (CAction.Selected and the task's pointer) in the list.</summary>
        Private Sub SyncSelectionFromModel()
            ' Skipped while the list is copying its own selection into the model, so the two
            ' directions never nest.
            If mobjTask Is Nothing OrElse mblnSyncing Then Exit Sub
            mblnSyncing = True
            Try
                For intLine As Integer = 1 To Math.Min(mobjTask.ActionCount, lvwActions.Items.Count)
                    Dim blnSelected As Boolean = mobjTask.Action(intLine).Selected
                    ' Only items whose state differs are written.
                    If lvwActions.Items(intLine - 1).Selected <> blnSelected Then lvwActions.Items(intLine - 1).Selected = blnSelected
                Next
                Dim intPointer As Integer = mobjTask.ActionPointer
                If intPointer >= 1 AndAlso intPointer <= lvwActions.Items.Count Then
                    ' The list's focused item follows the task's pointer.
                    lvwActions.FocusedItem = lvwActions.Items(intPointer - 1)
                End If
            Finally
                mblnSyncing = False
            End Try
        End Sub

        Private Sub lvwActions_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvwActions.SelectedIndexChanged
            If mblnSyncing OrElse mobjTask Is Nothing Then Exit Sub
            mblnSyncing = True
            Try
                ' Copies every item's state into the model, so the model matches the list line for
                ' line.
                For intLine As Integer = 1 To Math.Min(mobjTask.ActionCount, lvwActions.Items.Count)
                    mobjTask.Action(intLine).Selected = lvwActions.Items(intLine - 1).Selected
                Next
                If lvwActions.FocusedItem IsNot Nothing AndAlso lvwActions.FocusedItem.Selected Then
                    mobjTask.MoveTo(lvwActions.FocusedItem.Index + 1, False)
                ElseIf lvwActions.SelectedIndices.Count > 0 Then
                    mobjTask.MoveTo(lvwActions.SelectedIndices(lvwActions.SelectedIndices.Count - 1) + 1, False)
                End If
            Finally
                mblnSyncing = False
            End Try
            ' Raised after the guard is cleared, so handlers see the model already updated.
            RaiseEvent SelectionChanged()
        End Sub

        Private Sub lvwActions_MouseUp(sender As Object, e As MouseEventArgs) Handles lvwActions.MouseUp
            If e.Button <> MouseButtons.Right Then Exit Sub
            ' The menu's commands act on the editor when it has the focus: the right-click gives it.
            lvwActions.Focus()
            ' The event position is relative to the list, so it is converted to this control's
            ' coordinates.
            RaiseEvent ShowContextMenu(Me.PointToClient(lvwActions.PointToScreen(e.Location)))
        End Sub

        Private Sub lvwActions_DoubleClick(sender As Object, e As EventArgs) Handles lvwActions.DoubleClick
            Call DoCmd_EditAction()
        End Sub

        Private Sub lvwActions_KeyPress(sender As Object, e As KeyPressEventArgs) Handles lvwActions.KeyPress
            ' Typing in the editor starts a search for an action to add (the builder bar).
            If Char.IsLetterOrDigit(e.KeyChar) Then
                RaiseEvent StartActionSearch(CStr(e.KeyChar))
                ' Marking the key handled stops the list from using it to jump to a line.
                e.Handled = True
            End If
        End Sub

        Private Sub btnMenu_Click(sender As Object, e As EventArgs) Handles btnMenu.Click
            RaiseEvent MenuButtonClicked()
        End Sub

        ''' <summary>Selects the actions the commands work on when the list has none selected (the current action).</summary>
        Private Function PrepareSelection(Optional ByVal intLine As Integer = 0) As Boolean
            ' Refused when there is no project, no task or no actions, so each command can rely on
            ' a valid current line after this check.
            If mobjProject Is Nothing OrElse mobjTask Is Nothing OrElse mobjTask.ActionCount = 0 Then Return False
            If intLine > 0 AndAlso intLine <= mobjTask.ActionCount Then
                ' A given line replaces the whole selection with that line alone.
                Call SelectSingle(intLine)
            ElseIf SelectedActionsList.Count > 0 Then
                ' Otherwise the lines from SelectedActionsList are marked selected; when nothing
                ' was selected, this selects the current action.
                For Each intSelected As Integer In SelectedActionsList
                    mobjTask.Action(intSelected).Selected = True
                Next
            End If
            ' The editor's task is the project's current one: the project's rules work on that.
            If mobjProject.CurrentTask IsNot mobjTask Then mobjProject.SetCurrentTask(mobjTask.TaskName, False)
            Return True
        End Function
#End Region

#Region "Commands"
        ''' <summary>Keeps the task's state for Undo before a change.</summary>
        Private Sub SaveState(ByVal strDescription As String)
            ' Looked up again here in case the project had no command object when the session was
            ' set.
            If mobjCommand Is Nothing Then mobjCommand = CommandOf(mobjProject)
            ' Saves the whole task by name, with the description that labels the step for Undo.
            If mobjCommand IsNot Nothing AndAlso mobjTask IsNot Nothing Then mobjCommand.SaveState(mobjTask.TaskName, strDescription)
        End Sub

        Private Sub AfterChange()
            ' Every change rebuilds all lines and then raises SelectionChanged.
            Call RefreshList()
            RaiseEvent SelectionChanged()
        End Sub

        ''' <summary>
        ''' Puts new actions into the current task after the current action (before it when the
        ''' current action is the task's End Task), the last one becoming current. The builder bar adds
        ''' actions this way; Undo takes them out again.
        ''' </summary>
        Public Function InsertActions(ByVal ParamArray aryActions() As CAction) As Boolean
            If mobjProject Is Nothing OrElse mobjTask Is Nothing Then Return False
            ' The state is saved once before any action goes in, so a single Undo removes all of
            ' them.
            Call SaveState("Insert")
            Dim blnOk As Boolean = InsertActionsIntoTask(mobjTask, aryActions)
            ' Afterwards only the current action, the last one inserted, is selected.
            mobjTask.ClearAllSelectedActions()
            If mobjTask.ActionPointer > 0 Then mobjTask.Action(mobjTask.ActionPointer).Selected = True
            Call AfterChange()
            Return blnOk
        End Function

        ''' <summary>The task editor's insertion rule, for callers that hold the task only (the builder bar).</summary>
        Public Shared Function InsertActionsIntoTask(ByVal objTask As CTask, ByVal aryActions() As CAction) As Boolean
            For Each objAction As CAction In aryActions
                Dim intPointer As Integer = objTask.ActionPointer
                If intPointer < 1 Then intPointer = 1
                If objTask.ActionCount = 0 Then
                    objTask.AddAction(objAction, True, True)
                ElseIf objTask.Action(intPointer).ActionType = FOXEnum.genmAction.actEndTask Then
                    ' Before the End Task: the new action takes its line and becomes current.
                    objTask.MoveTo(intPointer, False)
                    ' This branch differs from the others only in the False passed as AddAction's
                    ' second argument.
                    objTask.AddAction(objAction, False, True)
                Else
                    objTask.MoveTo(intPointer, False)
                    objTask.AddAction(objAction, True, True)
                End If
            Next
            Return True
        End Function

        ''' <summary>Edits the current action's caption and properties.</summary>
        Public Sub DoCmd_EditAction()
            ' Works on the task's current action, not on every selected line.
            If Not PrepareSelection() Then Exit Sub
            Dim objAction As CAction = mobjTask.Action(mobjTask.ActionPointer)
            If objAction Is Nothing Then Exit Sub
            ' Action types whose definition is not Editable open no editor.
            If mobjSession.ActionDefs IsNot Nothing AndAlso Not mobjSession.ActionDefs.GetActionDefFromActionType(objAction.ActionType).Editable Then Exit Sub
            Using frmEdit As New frmActionProperties
                frmEdit.Session = mobjSession
                frmEdit.SetAction(objAction, ActionName(objAction))
                ' Cancelling the form changes nothing and saves no undo state.
                If frmEdit.ShowDialog(Me.FindForm()) <> DialogResult.OK Then Exit Sub
                ' Saved after OK but before the form writes to the action, so Undo brings back the
                ' old values.
                Call SaveState("Edit")
                frmEdit.ApplyToAction()
            End Using
            ' The commands that change actions directly mark the project dirty here.
            If mobjProject.Dirty IsNot Nothing Then mobjProject.Dirty.Dirty = True
            Call AfterChange()
        End Sub

        ''' <summary>Edits the note of the current action.</summary>
        Public Sub DoCmd_Note()
            If Not PrepareSelection() Then Exit Sub
            Dim objAction As CAction = mobjTask.Action(mobjTask.ActionPointer)
            Dim strNote As String = objAction.Notes
            ' Cancelling the prompt leaves both the note and the undo history untouched.
            If Not AskText(Me.FindForm(), "Note", "Note for " & ActionName(objAction) & ":", strNote, True) Then Exit Sub
            Call SaveState("Note")
            objAction.Notes = strNote
            If mobjProject.Dirty IsNot Nothing Then mobjProject.Dirty.Dirty = True
            Call AfterChange()
        End Sub

        Public Sub DoCmd_Color(ByVal venmColor As FOXEnum.genmActionColors)
            If Not PrepareSelection() Then Exit Sub
            Call SaveState("Color")
            ' ChangeColor is paired with SetTrue; the colour itself is the third argument.
            mobjProject.ApplyMultiSelectAction(FOXEnum.genmMultiSelectAction.ChangeColor, FOXEnum.genmActionBlnValue.SetTrue, venmColor)
            Call AfterChange()
        End Sub

        Public Sub DoCmd_Cut()
            If Not PrepareSelection() Then Exit Sub
            ' End Task is taken out before counting, so a selection holding only End Task does
            ' nothing.
            Call DeselectEndTask()
            If SelectedOnly().Count = 0 Then Exit Sub
            Call SaveState("Cut")
            mobjProject.ApplyMultiSelectAction(FOXEnum.genmMultiSelectAction.Cut)
            Call AfterChange()
        End Sub

        Public Sub DoCmd_Copy()
            If Not PrepareSelection() Then Exit Sub
            Call DeselectEndTask()
            ' Copy changes no action, so no undo state is saved and the list is not rebuilt.
            mobjProject.ApplyMultiSelectAction(FOXEnum.genmMultiSelectAction.Copy)
            RaiseEvent SelectionChanged()
        End Sub

        ''' <summary>Pastes the project's clipboard after the current action (intLine &gt; 0: after that line).</summary>
        Public Sub DoCmd_Paste(ByVal intLine As Integer)
            If Not PrepareSelection(intLine) Then Exit Sub
            ' Needs something in the project's clipboard and the project's permission to paste at
            ' this point.
            If Not mobjProject.HasClipboard OrElse Not mobjProject.IsPasteAllowed() Then Exit Sub
            Call SaveState("Paste")
            mobjProject.ApplyMultiSelectAction(FOXEnum.genmMultiSelectAction.Paste)
            Call AfterChange()
        End Sub

        ''' <summary>Deletes the selected actions (intLine &gt; 0: that line only).</summary>
        Public Sub DoCmd_Delete(ByVal intLine As Integer)
            If Not PrepareSelection(intLine) Then Exit Sub
            Call DeselectEndTask()
            If SelectedOnly().Count = 0 Then Exit Sub
            Call SaveState("Delete")
            mobjProject.ApplyMultiSelectAction(FOXEnum.genmMultiSelectAction.Delete)
            Call AfterChange()
        End Sub

        ''' <summary>Moves the selected actions up (blnUp) or down, past the action or the block beside them.</summary>
        Public Sub DoCmd_Move(ByVal blnUp As Boolean)
            If Not PrepareSelection() Then Exit Sub
            Call DeselectEndTask()
            If SelectedOnly().Count = 0 Then Exit Sub
            Call SaveState(If(blnUp, "Move Up", "Move Down"))
            mobjProject.ApplyMultiSelectAction(If(blnUp, FOXEnum.genmMultiSelectAction.MoveUp, FOXEnum.genmMultiSelectAction.MoveDown))
            Call AfterChange()
        End Sub

        Public Sub DoCmd_ToggleDisabled()
            If Not PrepareSelection() Then Exit Sub
            Call DeselectEndTask()
            Call SaveState("Disable")
            ' Toggle lets the project switch each selected line between enabled and disabled.
            mobjProject.ApplyMultiSelectAction(FOXEnum.genmMultiSelectAction.Skip, FOXEnum.genmActionBlnValue.Toggle)
            Call AfterChange()
        End Sub

        Public Sub DoCmd_ToggleLock()
            If Not PrepareSelection() Then Exit Sub
            Call SaveState("Lock")
            ' Unlike the disable command, locking keeps End Task in the selection.
            mobjProject.ApplyMultiSelectAction(FOXEnum.genmMultiSelectAction.Lock, FOXEnum.genmActionBlnValue.Toggle)
            Call AfterChange()
        End Sub

        Public Sub DoCmd_ToggleBreakpoint()
            If Not PrepareSelection() Then Exit Sub
            Call SaveState("Breakpoint")
            mobjProject.ApplyMultiSelectAction(FOXEnum.genmMultiSelectAction.Breakpoint, FOXEnum.genmActionBlnValue.Toggle)
            Call AfterChange()
        End Sub

        ''' <summary>Bookmarks the selected actions, or takes the bookmark off when the first one has it.</summary>
        Public Sub DoCmd_ToggleBookmark()
            If Not PrepareSelection() Then Exit Sub
            Dim lstSelected As List(Of Integer) = SelectedActionsList
            If lstSelected.Count = 0 Then Exit Sub
            Dim blnBookmark As Boolean = Not mobjTask.Action(lstSelected(0)).Bookmarked
            Call SaveState("Bookmark")
            For Each intLine As Integer In lstSelected
                mobjTask.Action(intLine).Bookmarked = blnBookmark
            Next
            If mobjProject.Dirty IsNot Nothing Then mobjProject.Dirty.Dirty = True
            Call AfterChange()
        End Sub

        ''' <summary>Shows everything about the current action (read only).</summary>
        Public Sub DoCmd_ShowActionDetails()
            If Not PrepareSelection() Then Exit Sub
            Dim objAction As CAction = mobjTask.Action(mobjTask.ActionPointer)
            Using frmDetails As New frmActionProperties
                ' Nothing is written back, so no undo state is saved; the title adds the line
                ' number.
                frmDetails.SetAction(objAction, ActionName(objAction) & " (line " & CStr(mobjTask.ActionPointer) & ")", True)
                frmDetails.ShowDialog(Me.FindForm())
            End Using
        End Sub

        ''' <summary>"Go here": the run goes on at the current action.</summary>
        Public Sub SetNextAction()
            If Not PrepareSelection() OrElse mobjSession.Run Is Nothing Then Exit Sub
            ' The stack sends the run on from the action that PrepareSelection made current.
            mobjSession.Run.Stack.SetNextAction()
        End Sub

        ''' <summary>Moves the pass of the loop around the current action (restart, previous, next, last, go to).</summary>
        Public Sub DoCmd_AdjustLoop(ByVal venmAdjustLoopType As FOXEnum.genmAdjustLoopType)
            If Not PrepareSelection() OrElse mobjSession.Run Is Nothing Then Exit Sub
            Dim intStart As Integer = 0
            Dim intEnd As Integer = 0
            ' Needs a loop around the current action; intStart is the loop's first line, whose
            ' LOOPGUID property identifies it.
            If Not mobjTask.GetLoopActionPositionIndices(mobjTask.ActionPointer, intStart, intEnd) OrElse intStart < 1 Then Exit Sub
            Dim strGUID As String = CStr(mobjTask.Action(intStart).ExtProp.Value("LOOPGUID")).ToUpper
            ' The tracker is found by the loop's GUID together with the current stack depth, so
            ' the same loop at another call depth has a different tracker.
            Dim intLevel As Integer = mobjSession.Run.Stack.StackItems.StackCount
            Dim objTracker As CLoopTracker = mobjSession.Run.LoopTrackers.ItemByGUIDStackLevel(strGUID, intLevel)
            If objTracker Is Nothing Then Exit Sub
            With objTracker
                Select Case venmAdjustLoopType
                    Case FOXEnum.genmAdjustLoopType.constRESTARTLOOP
                        .Iteration = .Start
                    Case FOXEnum.genmAdjustLoopType.constPREVIOUSLOOP
                        ' Example with Start 1, 10 passes and the loop on pass 4: previous gives
                        ' 3, next gives 5, last gives 10; next on pass 10 stays at 10.
                        .Iteration = Math.Max(.Start, .Iteration - 1)
                    Case FOXEnum.genmAdjustLoopType.constNEXTLOOP
                        ' An infinite loop always moves on; a finite one stops at TotalIterations.
                        If .IsInfinite OrElse .Iteration < .TotalIterations Then .Iteration += 1
                    Case FOXEnum.genmAdjustLoopType.constLASTLOOP
                        ' Infinite loops have no last pass, so this does nothing for them.
                        If Not .IsInfinite Then .Iteration = .TotalIterations
                    Case FOXEnum.genmAdjustLoopType.constGOTOLOOP
                        Dim strPass As String = CStr(.Iteration)
                        ' Input that is not numeric is ignored. Numbers are raised to Start and,
                        ' for finite loops, capped at TotalIterations; for example, 25 with 10
                        ' passes gives 10.
                        If AskText(Me.FindForm(), "Go to loop", "Pass (" & CStr(.Start) & " - " & CStr(.TotalIterations) & "):", strPass) AndAlso IsNumeric(strPass) Then
                            .Iteration = Math.Max(.Start, If(.IsInfinite, CInt(strPass), Math.Min(.TotalIterations, CInt(strPass))))
                        End If
                End Select
            End With
        End Sub

        Public Sub DoCmd_QuickEditFTPConnection()
            ' Each of these four kinds passes its letters and its own multi-select action to the
            ' shared QuickEditConnection.
            Call QuickEditConnection("FTP connection", LettersOf(mobjProject.FtpConnections), FOXEnum.genmMultiSelectAction.genmMultiSelectActionSetFtpConnectionID)
        End Sub

        Public Sub DoCmd_QuickEditPDFConnection()
            Call QuickEditConnection("PDF connection", LettersOf(mobjProject.PdfConnections), FOXEnum.genmMultiSelectAction.genmMultiSelectActionSetPdfConnectionID)
        End Sub

        Public Sub DoCmd_QuickEditExcelConnection()
            Call QuickEditConnection("Excel connection", LettersOf(mobjProject.ExcelConnections), FOXEnum.genmMultiSelectAction.genmMultiSelectActionSetWorkbookID)
        End Sub

        Public Sub DoCmd_QuickEditEmulatorConnection()
            Call QuickEditConnection("emulator connection", LettersOf(mobjProject.EmulatorConnections), FOXEnum.genmMultiSelectAction.genmMultiSelectActionSetEmulatorConnectionID)
        End Sub

        Public Sub DoCmd_QuickEditEmailConnection()
            Call NoConnectionsOfKind("email account", If(mobjSession Is Nothing OrElse mobjSession.EmailAccounts Is Nothing, 0, mobjSession.EmailAccounts.Count))
        End Sub

        Public Sub DoCmd_QuickEditNWCConnection()
            Call NoConnectionsOfKind("NWC connection", If(mobjSession Is Nothing OrElse mobjSession.NWCConnections Is Nothing, 0, mobjSession.NWCConnections.Count))
        End Sub

        Public Sub DoCmd_QuickEditSlackConnection()
            Call NoConnectionsOfKind("Slack connection", If(mobjSession Is Nothing OrElse mobjSession.SlackConnections Is Nothing, 0, mobjSession.SlackConnections.Count))
        End Sub

        Public Sub DoCmd_QuickEditSQLConnection()
            Call NoConnectionsOfKind("SQL connection", If(mobjSession Is Nothing OrElse mobjSession.SQLConnections Is Nothing, 0, mobjSession.SQLConnections.Count))
        End Sub

        ''' <summary>The letters of a project's connections (each connection class keys its items by letter).</summary>
        Private Shared Function LettersOf(ByVal objConnections As Object) As List(Of String)
            ' A Nothing collection gives an empty list, which QuickEditConnection reports as
            ' having no connections.
            Dim lstLetters As New List(Of String)
            If objConnections Is Nothing Then Return lstLetters
            For Each objConnection As Object In CType(objConnections, IEnumerable)
                Dim strLetter As String = String.Empty
                Try
                    ' A late-bound read of Letter; items without one, or with an empty one, are
                    ' left out.
                    strLetter = CStr(objConnection.Letter)
                Catch ex As Exception
                End Try
                If strLetter <> "" Then lstLetters.Add(strLetter)
            Next
            Return lstLetters
        End Function

        ''' <summary>Gives the selected actions another connection of a kind (chosen from the project's connections).</summary>
        Private Sub QuickEditConnection(ByVal strKind As String, ByVal lstLetters As List(Of String), ByVal venmAction As FOXEnum.genmMultiSelectAction)
            If Not PrepareSelection() Then Exit Sub
            If lstLetters.Count = 0 Then
                Call NoConnectionsOfKind(strKind, 0)
                Exit Sub
            End If
            ' The first letter is offered as the default choice.
            Dim strLetter As String = lstLetters(0)
            If Not ChooseFrom(Me.FindForm(), "Quick edit", "Use this " & strKind & " for the selected actions:", lstLetters, strLetter) Then Exit Sub
            Call SaveState("Connection")
            ' Each kind passes the chosen letter through its own named argument of
            ' ApplyMultiSelectAction.
            Select Case venmAction
                Case FOXEnum.genmMultiSelectAction.genmMultiSelectActionSetFtpConnectionID
                    mobjProject.ApplyMultiSelectAction(venmAction, strFtpConnectionID:=strLetter)
                Case FOXEnum.genmMultiSelectAction.genmMultiSelectActionSetPdfConnectionID
                    mobjProject.ApplyMultiSelectAction(venmAction, strPdfConnectionID:=strLetter)
                Case FOXEnum.genmMultiSelectAction.genmMultiSelectActionSetWorkbookID
                    mobjProject.ApplyMultiSelectAction(venmAction, strWorkbookID:=strLetter)
                Case FOXEnum.genmMultiSelectAction.genmMultiSelectActionSetEmulatorConnectionID
                    mobjProject.ApplyMultiSelectAction(venmAction, strEmulatorConnectionID:=strLetter)
            End Select
            Call AfterChange()
        End Sub

        Private Sub NoConnectionsOfKind(ByVal strKind As String, ByVal intCount As Integer)
            ' Speaks only when the count is zero.
            If intCount = 0 Then MsgBox("This botflow has no " & strKind & ".", MsgBoxStyle.Information, "Quick edit")
        End Sub

        ''' <summary>The End Task line cannot be cut, deleted, copied or disabled: it is left out of the selection.</summary>
        Private Sub DeselectEndTask()
            ' Every line is scanned, so each End Task line in the task is deselected.
            For intLine As Integer = 1 To mobjTask.ActionCount
                If mobjTask.Action(intLine).ActionType = FOXEnum.genmAction.actEndTask Then mobjTask.Action(intLine).Selected = False
            Next
        End Sub

        ''' <summary>
        ''' Unlike SelectedActionsList, there is no fallback to the current action: an empty result
        ''' means nothing is selected.
        ''' </summary>
        Private Function SelectedOnly() As List(Of Integer)
            Dim lstSelected As New List(Of Integer)
            For intLine As Integer = 1 To mobjTask.ActionCount
                If mobjTask.Action(intLine).Selected Then lstSelected.Add(intLine)
            Next
            Return lstSelected
        End Function
#End Region

    End Class

End Namespace
