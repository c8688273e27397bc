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
        Private menmLastButtons As MouseButtons = MouseButtons.None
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
            menmLastButtons = Control.MouseButtons
            tmrPoll.Start()
        End Sub

        Public Sub StopRecording()
            tmrPoll.Stop()
            Me.Close()
        End Sub

        ''' <summary>A button that went down outside this window is a click to record.</summary>
        Private Sub tmrPoll_Tick(sender As Object, e As EventArgs) Handles tmrPoll.Tick
            Dim enmButtons As MouseButtons = Control.MouseButtons
            Dim enmPressed As MouseButtons = enmButtons And Not menmLastButtons
            menmLastButtons = enmButtons
            If enmPressed = MouseButtons.None Then Exit Sub
            Dim pntScreen As Point = Control.MousePosition
            If Me.Bounds.Contains(pntScreen) Then Exit Sub
            Call RecordClick(pntScreen, enmPressed)
        End Sub

        ''' <summary>Adds a click at a screen position to the current task (undoable, as the task editor inserts).</summary>
        Public Sub RecordClick(ByVal pntScreen As Point, ByVal enmButton As MouseButtons)
            If mobjSession Is Nothing OrElse mobjSession.Project Is Nothing OrElse mobjSession.Project.CurrentTask Is Nothing Then Exit Sub
            Dim objAction As New CAction
            Dim rectWindow As FTWin32.modAPI_Windows.RECT
            Dim hwndWindow As IntPtr = WindowAt(pntScreen, rectWindow)
            With objAction
                .ActionType = If(enmButton = MouseButtons.Right, FOXEnum.genmAction.actRightClick, FOXEnum.genmAction.actSuperClick)
                .TargetTechnology = FOXEnum.genmTechnology.Windows
                .MouseX = pntScreen.X - rectWindow.Left
                .MouseY = pntScreen.Y - rectWindow.Top
                If hwndWindow <> IntPtr.Zero Then
                    .RootCaption = mobjSession.FTWin32Helper.GetWndCaption(hwndWindow)
                    .RootClassName = mobjSession.FTWin32Helper.GetWndClassName(hwndWindow)
                End If
                .Caption = "Click at " & CStr(.MouseX) & ", " & CStr(.MouseY) & If(.RootCaption = "", "", " in " & .RootCaption)
            End With
            Dim objProject As CProject = TryCast(mobjSession.Project, CProject)
            If objProject IsNot Nothing Then objProject.Command.SaveState(mobjSession.Project.CurrentTask.TaskName, "Record")
            ucTaskEditor.InsertActionsIntoTask(mobjSession.Project.CurrentTask, {objAction})
            If mobjSession.Project.Dirty IsNot Nothing Then mobjSession.Project.Dirty.Dirty = True
            mintRecorded += 1
            lblCount.Text = CStr(mintRecorded) & " click(s) recorded."
        End Sub

        ''' <summary>The topmost visible top-level window (not this one) holding the screen point, with its rectangle; zero when none.</summary>
        Private Function WindowAt(ByVal pntScreen As Point, ByRef rectWindow As FTWin32.modAPI_Windows.RECT) As IntPtr
            With mobjSession.FTWin32Helper
                Dim hwndWindow As IntPtr = .GetWindow(.GetDesktopWindowHandle(), FenreBex.genmGetWindowRelationship.GW_ChildFirst)
                Do While hwndWindow <> IntPtr.Zero
                    If hwndWindow <> Me.Handle AndAlso .IsWindowVisible(hwndWindow) AndAlso .GetWindowScreenRect(hwndWindow, rectWindow) AndAlso
                       Rectangle.FromLTRB(rectWindow.Left, rectWindow.Top, rectWindow.Right, rectWindow.Bottom).Contains(pntScreen) Then Return hwndWindow
                    hwndWindow = .GetWindow(hwndWindow, FenreBex.genmGetWindowRelationship.GW_HwndNext)
                Loop
            End With
            rectWindow = Nothing
            Return IntPtr.Zero
        End Function

        Private Sub btnStop_Click(sender As Object, e As EventArgs) Handles btnStop.Click
            Call StopRecording()
        End Sub

        Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
            tmrPoll.Stop()
            MyBase.OnFormClosed(e)
        End Sub

    End Class

End Namespace
