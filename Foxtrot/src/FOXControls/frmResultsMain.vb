Option Explicit On

Imports FOXSession

Namespace Global.FOXControls

    ''' <summary>
    ''' The small run window shown while the main window is hidden during a run: play (resume),
    ''' pause and stop of the session's run, and the run's status line. Closing it (not by the main
    ''' window) brings the main window back.
    ''' </summary>
    Public Class frmResultsMain
        Inherits Form

        Private WithEvents btnPlay As New Button
        Private WithEvents btnPause As New Button
        Private WithEvents btnStop As New Button
        Private ReadOnly lblStatus As New Label
        Private ReadOnly mobjImages As New ImageList With {.ImageSize = New Size(24, 24), .ColorDepth = ColorDepth.Depth32Bit}
        Private mobjSession As CSession
        Private WithEvents mobjRun As CRun

        Public Sub New()
            Me.FormBorderStyle = FormBorderStyle.FixedToolWindow
            Me.TopMost = True
            Me.StartPosition = FormStartPosition.Manual
            Me.ClientSize = New Size(260, 70)
            Me.Location = New Point(Screen.PrimaryScreen.WorkingArea.Right - 280, Screen.PrimaryScreen.WorkingArea.Bottom - 110)
            Dim intLeft As Integer = 8
            For Each objPair In {Tuple.Create(btnPlay, "btnPlay", "Play"), Tuple.Create(btnPause, "btnPause", "Pause"), Tuple.Create(btnStop, "btnStop", "Stop")}
                objPair.Item1.Name = objPair.Item2
                objPair.Item1.Text = objPair.Item3
                objPair.Item1.SetBounds(intLeft, 6, 74, 28)
                intLeft += 80
            Next
            lblStatus.Name = "lblStatus"
            lblStatus.SetBounds(8, 42, 244, 20)
            Me.Controls.AddRange(New Control() {btnPlay, btnPause, btnStop, lblStatus})
        End Sub

        Public Property Session As CSession
            Get
                Return mobjSession
            End Get
            Set(value As CSession)
                mobjSession = value
                mobjRun = If(value Is Nothing, Nothing, value.Run)
            End Set
        End Property

        ''' <summary>The main window (shown again when this window is closed by the user).</summary>
        Public Property MainForm As Form

        ''' <summary>Set by the main window when it closes this window itself.</summary>
        Public Property ClosedByMainForm As Boolean

        ''' <summary>The buttons' images (keys RUNBAR_PLAY, RUNBAR_PAUSE, RUNBAR_STOP).</summary>
        Public ReadOnly Property IconImagelist24x24 As ImageList
            Get
                Return mobjImages
            End Get
        End Property

        ''' <summary>Puts the images on the buttons and the run's state on them, before the window shows.</summary>
        Public Sub LastPrepBeforeDisplay()
            For Each objPair In {Tuple.Create(btnPlay, "RUNBAR_PLAY"), Tuple.Create(btnPause, "RUNBAR_PAUSE"), Tuple.Create(btnStop, "RUNBAR_STOP")}
                If mobjImages.Images.ContainsKey(objPair.Item2) Then
                    objPair.Item1.ImageList = mobjImages
                    objPair.Item1.ImageKey = objPair.Item2
                    objPair.Item1.TextImageRelation = TextImageRelation.ImageBeforeText
                End If
            Next
            Call UpdateButtons()
        End Sub

        Private Sub UpdateButtons()
            Dim blnRunning As Boolean = mobjRun IsNot Nothing AndAlso mobjRun.IsRunning
            btnPlay.Enabled = mobjRun IsNot Nothing AndAlso Not blnRunning
            btnPause.Enabled = blnRunning
            btnStop.Enabled = blnRunning OrElse (mobjRun IsNot Nothing AndAlso mobjRun.RunState = FOXEnum.genmRunState.genmRunState_Pause)
        End Sub

        Private Sub btnPlay_Click(sender As Object, e As EventArgs) Handles btnPlay.Click
            If mobjRun Is Nothing OrElse mobjRun.IsRunning Then Exit Sub
            mobjRun.RunScriptProject(False, False)
            Call UpdateButtons()
        End Sub

        Private Sub btnPause_Click(sender As Object, e As EventArgs) Handles btnPause.Click
            If mobjRun IsNot Nothing Then mobjRun.PauseRun()
        End Sub

        Private Sub btnStop_Click(sender As Object, e As EventArgs) Handles btnStop.Click
            If mobjRun IsNot Nothing Then mobjRun.StopRun()
            Call UpdateButtons()
        End Sub

        Private Sub mobjRun_RunStateChanged(ByVal intRunState As FOXEnum.genmRunState) Handles mobjRun.RunStateChanged
            Call UpdateButtons()
        End Sub

        Private Sub mobjRun_UpdateExecutionStatusEvent(ByVal strUpdate As String) Handles mobjRun.UpdateExecutionStatusEvent
            lblStatus.Text = strUpdate
        End Sub

        Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
            If Not ClosedByMainForm AndAlso MainForm IsNot Nothing AndAlso Not MainForm.IsDisposed Then
                MainForm.Show()
                If MainForm.WindowState = FormWindowState.Minimized Then MainForm.WindowState = FormWindowState.Normal
            End If
            MyBase.OnFormClosed(e)
        End Sub

    End Class

    ''' <summary>The run window in its smallest form (the main window's tiny mode).</summary>
    Public Class frmRunRemote_Tiny
        Inherits frmResultsMain

        Public Sub New()
            MyBase.New()
            Me.Text = "Foxtrot"
        End Sub

    End Class

End Namespace
