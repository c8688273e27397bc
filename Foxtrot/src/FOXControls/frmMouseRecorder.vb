Option Explicit On

Imports FTScriptProject
Imports FOXSession

Namespace Global.FOXControls

    ''' <summary>
    ''' The mouse recorder: a small window that stays on top while the user clicks elsewhere on the
    ''' screen. Each click outside it becomes a "send mouse click" action in the current task, after
    ''' the current action: on the top-level window under the click (its caption and class, the click
    ''' as an offset from its corner), or on the screen when no window is there. Stop (or closing the
    ''' window) ends it.
    ''' </summary>
    Public Class frmMouseRecorder
        Inherits Form

        Private WithEvents tmrPoll As New Timer With {.Interval = 30}
        Private WithEvents btnStop As New Button
        Private ReadOnly lblCount As New Label
        Private mobjSession As CSession
        Private mintRecorded As Integer

        Public Sub New()
            Me.Text = "Recording"
            Me.FormBorderStyle = FormBorderStyle.FixedToolWindow
            Me.TopMost = True
            Me.ShowInTaskbar = False
            Me.StartPosition = FormStartPosition.Manual
            Me.ClientSize = New Size(220, 70)
            Me.Location = New Point(Screen.PrimaryScreen.WorkingArea.Right - 240, Screen.PrimaryScreen.WorkingArea.Top + 20)
            lblCount.SetBounds(10, 10, 200, 20)
            lblCount.Text = "Click where the botflow should click."
            btnStop.Name = "btnStop"
            btnStop.Text = "Stop"
            btnStop.SetBounds(135, 36, 75, 25)
            Me.Controls.Add(lblCount)
            Me.Controls.Add(btnStop)
        End Sub

        Public Property Session As CSession
            Get
                Return mobjSession
            End Get
            Set(value As CSession)
                mobjSession = value
            End Set
        End Property

        ''' <summary>How many clicks were recorded.</summary>
        Public ReadOnly Property RecordedCount As Integer
            Get
                Return mintRecorded
            End Get
        End Property

        Public Sub StartRecording()
            ' A press made before recording is no click to record.
            Call ButtonPressed(Keys.LButton)
            Call ButtonPressed(Keys.RButton)
            tmrPoll.Start()
        End Sub

        Public Sub StopRecording()
            tmrPoll.Stop()
            Me.Close()
        End Sub

        ''' <summary>A button pressed outside this window, on whichever program's window, is a click to record.</summary>
        Private Sub tmrPoll_Tick(sender As Object, e As EventArgs) Handles tmrPoll.Tick
            Dim enmPressed As MouseButtons = MouseButtons.None
            If ButtonPressed(Keys.LButton) Then enmPressed = MouseButtons.Left
            If ButtonPressed(Keys.RButton) Then enmPressed = MouseButtons.Right
            If enmPressed = MouseButtons.None Then Exit Sub
            Dim pntScreen As Point
            mobjSession.FTWin32Helper.GetCursorPos(pntScreen.X, pntScreen.Y)
            If Me.Bounds.Contains(pntScreen) Then Exit Sub
            Call RecordClick(pntScreen, enmPressed)
        End Sub

        ''' <summary>True when the button or key went down since the last look, as the Windows API tells it (GetAsyncKeyState's low bit).</summary>
        Public Shared Function ButtonPressed(ByVal enmKey As Keys) As Boolean
            Return (FTWin32.modAPI_Windows.GetAsyncKeyState(enmKey) And 1) <> 0
        End Function

        ''' <summary>Adds a click at a screen position to the current task (undoable, as the task editor inserts).</summary>
        Public Sub RecordClick(ByVal pntScreen As Point, ByVal enmButton As MouseButtons)
            If mobjSession Is Nothing OrElse mobjSession.Project Is Nothing OrElse mobjSession.Project.CurrentTask Is Nothing Then Exit Sub
            Dim objAction As New CAction
            mobjSession.Target.GetWindowInfoAtPoint(pntScreen.X, pntScreen.Y, objAction, Me.Handle)
            With objAction
                .ActionType = If(enmButton = MouseButtons.Right, FOXEnum.genmAction.actRightClick, FOXEnum.genmAction.actSuperClick)
                .Caption = "Click at " & CStr(.MouseX) & ", " & CStr(.MouseY) & If(.RootCaption = "", "", " in " & .RootCaption)
            End With
            Dim objProject As CProject = TryCast(mobjSession.Project, CProject)
            If objProject IsNot Nothing Then objProject.Command.SaveState(mobjSession.Project.CurrentTask.TaskName, "Record")
            ucTaskEditor.InsertActionsIntoTask(mobjSession.Project.CurrentTask, {objAction})
            If mobjSession.Project.Dirty IsNot Nothing Then mobjSession.Project.Dirty.Dirty = True
            mintRecorded += 1
            lblCount.Text = CStr(mintRecorded) & " click(s) recorded."
        End Sub

        Private Sub btnStop_Click(sender As Object, e As EventArgs) Handles btnStop.Click
            Call StopRecording()
        End Sub

        Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
            tmrPoll.Stop()
            MyBase.OnFormClosed(e)
        End Sub

    End Class

End Namespace
