' A transport bar for the session's CRun. The Session setter caches the run and the data engine,
' whose events the bar handles, and each command checks the run's state before calling
' RunScriptProject, PauseRun or StopRun. UpdateButtons derives every button's enabled state from
' whether a project is loaded and whether the run is running or halted. It runs after each
' command, on run-state changes while Redraw is on, and when the bar is re-enabled. The speed
' track bar writes the run's RunSpeed; the settings button raises show and hide events for the
' settings panel, which sends back the button text. LastPrepBeforeDisplay attaches the images and
' applies the user's experience level.
Option Explicit On

Imports System.ComponentModel
Imports FOXSession

Namespace Global.FOXControls

    ''' <summary>
    ''' The run bar: play (or resume), pause, stop and step of the session's run (Session.Run), the
    ''' run speed, and the run settings button with the text of the run's repeat settings.
    ''' </summary>
    Public Class ucRunBar
        Inherits UserControl

#Region "Events"
        Public Event BotPaused()
        Public Event BotResumed()
        Public Event HideRunSettingsPanel()
        Public Event ResetInfoPanelStats()
        Public Event ShowRunSettingsPanel()
        Public Event UpdateRunSettingsPanelAfterDatabaseChange()
#End Region

#Region "Private members"
        Private WithEvents btnRewind As Button
        Private WithEvents btnPlay As Button
        Private WithEvents btnPause As Button
        Private WithEvents btnStop As Button
        Private WithEvents btnStep As Button
        Private WithEvents btnRunSettings As Button
        Private WithEvents trkSpeed As TrackBar
        Private ReadOnly lblSpeed As Label
        Private mobjSession As CSession
        ''' <summary>
        ''' Declared WithEvents, so reassigning it in the Session setter moves the RunStateChanged
        ''' handler from the old run to the new one.
        ''' </summary>
        Private WithEvents mobjRun As CRun
        ''' <summary>
        ''' Also WithEvents; opening or closing a database on this engine asks the settings panel to
        ''' refresh.
        ''' </summary>
        Private WithEvents mobjDataEng As JalriRel.CEngine_Database
        Private mblnRedraw As Boolean = True
        Private mblnBlackedOut As Boolean
        ''' <summary>
        ''' Flipped on each click of the settings button; it is the bar's only record of whether the
        ''' panel is shown.
        ''' </summary>
        Private mblnSettingsShown As Boolean
        ''' <summary>
        ''' Starts empty until the host fills it through IconImagelist24x24; a button gets an image
        ''' only if its key is present.
        ''' </summary>
        Private ReadOnly mobjImages As New ImageList With {.ImageSize = New Size(24, 24), .ColorDepth = ColorDepth.Depth32Bit}
#End Region

        Public Sub New()
            ' The buttons are 74 wide and placed 78 apart from x=4 (4, 82, 160, 238, 316), which
            ' leaves a 4-pixel gap between them.
            btnRewind = NewButton("btnRewind", "Rewind", 4)
            btnPlay = NewButton("btnPlay", "Play", 82)
            btnPause = NewButton("btnPause", "Pause", 160)
            btnStop = NewButton("btnStop", "Stop", 238)
            btnStep = NewButton("btnStep", "Step", 316)
            lblSpeed = New Label With {.Text = "Speed", .AutoSize = True, .Location = New Point(400, 12)}
            ' Starts at 10, the fastest; the Session setter replaces it with the run's speed.
            trkSpeed = New TrackBar With {.Name = "trkSpeed", .Minimum = 0, .Maximum = 10, .Value = 10, .TickFrequency = 1,
                                          .Location = New Point(442, 4), .Width = 120, .AutoSize = False, .Height = 30}
            btnRunSettings = New Button With {.Name = "btnRunSettings", .Text = "Run once", .Location = New Point(570, 6),
                                              .Size = New Size(150, 26), .Anchor = AnchorStyles.Top Or AnchorStyles.Left}
            Me.Controls.AddRange(New Control() {btnRewind, btnPlay, btnPause, btnStop, btnStep, lblSpeed, trkSpeed, btnRunSettings})
            Me.BackColor = Color.White
            ' There is no session yet, so every run button starts disabled.
            Call UpdateButtons()
        End Sub

        Private Shared Function NewButton(ByVal strName As String, ByVal strText As String, ByVal intLeft As Integer) As Button
            Return New Button With {.Name = strName, .Text = strText, .Location = New Point(intLeft, 6), .Size = New Size(74, 26)}
        End Function

#Region "Properties"
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property Session As CSession
            Get
                Return mobjSession
            End Get
            Set(value As CSession)
                mobjSession = value
                ' A Nothing session clears both fields, which detaches their handlers.
                mobjRun = If(value Is Nothing, Nothing, value.Run)
                mobjDataEng = If(value Is Nothing, Nothing, value.DataEng)
                ' The run joins its project, token engine and target to each other now, not only at its
                ' first play (the tasks report and the tokens of the builder use the target's project).
                If mobjRun IsNot Nothing AndAlso value.Target IsNot Nothing AndAlso value.Project IsNot Nothing Then mobjRun.JoinSession()
                ' Clamped because TrackBar.Value throws outside 0..10. If the position changes,
                ' trkSpeed_ValueChanged writes the clamped value back to the run. For example, a
                ' run speed of 15 shows as 10 and becomes 10 on the run if the bar was not already
                ' there.
                If mobjRun IsNot Nothing Then trkSpeed.Value = Math.Max(0, Math.Min(10, mobjRun.RunSpeed))
                Call UpdateButtons()
            End Set
        End Property

        Public Property Redraw As Boolean
            Get
                Return mblnRedraw
            End Get
            Set(value As Boolean)
                mblnRedraw = value
                If value Then Call UpdateButtons()
            End Set
        End Property

        ''' <summary>The buttons' images (keys RUNBAR_REWIND, RUNBAR_PLAY, RUNBAR_PAUSE, RUNBAR_STOP).</summary>
        <Browsable(False)>
        Public ReadOnly Property IconImagelist24x24 As ImageList
            Get
                Return mobjImages
            End Get
        End Property

        Public Property BlackedOut As Boolean
            Get
                Return mblnBlackedOut
            End Get
            Set(value As Boolean)
                mblnBlackedOut = value
                ' Every child is switched, hidden ones included. Re-enabling turns them all on, so
                ' UpdateButtons must follow to disable the buttons that do not apply.
                For Each objControl As Control In Me.Controls
                    objControl.Enabled = Not value
                Next
                If Not value Then Call UpdateButtons()
            End Set
        End Property
#End Region

#Region "Commands"
        ''' <summary>Play: runs the botflow (resumes a paused run). Returns when the run finished, paused or stopped.</summary>
        Public Sub ExecuteScript()
            ' Nothing happens without a run or while one is running, so a second click cannot
            ' start a nested run.
            If mobjRun Is Nothing OrElse mobjRun.IsRunning Then Exit Sub
            ' Resuming keeps the info panel's statistics; a fresh start asks for them to be reset
            ' first.
            If IsHalted() Then
                RaiseEvent BotResumed()
            Else
                RaiseEvent ResetInfoPanelStats()
            End If
            ' True marks the run as running before RunScriptProject starts: Play, Step and Rewind
            ' are disabled and Pause and Stop are enabled.
            Call UpdateButtons(True)
            mobjRun.RunScriptProject(False, False)
            ' Runs after RunScriptProject returns, so the buttons show the state the run ended in.
            Call UpdateButtons()
        End Sub

        ''' <summary>Step: runs the next action only.</summary>
        Public Sub ExecuteStep()
            If mobjRun Is Nothing OrElse mobjRun.IsRunning Then Exit Sub
            ' Unlike Play, stepping from a halt raises no BotResumed.
            If Not IsHalted() Then RaiseEvent ResetInfoPanelStats()
            ' Differs from Play's call only in its first argument.
            mobjRun.RunScriptProject(True, False)
            Call UpdateButtons()
        End Sub

        Public Sub PauseScript()
            ' Pause is ignored unless the run is running; BotPaused is raised only after PauseRun
            ' has been called.
            If mobjRun Is Nothing OrElse Not mobjRun.IsRunning Then Exit Sub
            mobjRun.PauseRun()
            RaiseEvent BotPaused()
        End Sub

        Public Sub StopScript()
            ' No IsRunning check, so Stop also ends a halted run.
            If mobjRun Is Nothing Then Exit Sub
            mobjRun.StopRun()
            Call UpdateButtons()
        End Sub

        ''' <summary>True while a run is paused or halted (a breakpoint, a step): play resumes it.</summary>
        Private Function IsHalted() As Boolean
            Return mobjRun IsNot Nothing AndAlso mobjRun.IsHalted()
        End Function

        ''' <summary>The run speed (0 slowest .. 10 no pause between actions).</summary>
        Public Sub UpdateRunSpeed(ByVal intSpeed As Integer)
            ' For example, 12 becomes 10 and -3 becomes 0. Setting trkSpeed.Value can also fire
            ' ValueChanged, which writes the same value to the run.
            intSpeed = Math.Max(trkSpeed.Minimum, Math.Min(trkSpeed.Maximum, intSpeed))
            trkSpeed.Value = intSpeed
            If mobjRun IsNot Nothing Then mobjRun.RunSpeed = intSpeed
        End Sub

        ''' <summary>The text of the run settings button (the run settings panel sends it).</summary>
        Public Sub UpdateRunSettingsText(ByVal strNewText As String)
            btnRunSettings.Text = strNewText
        End Sub

        Public Function RunSettingsButtonFocused() As Boolean
            Return btnRunSettings.Focused
        End Function

        ''' <summary>Novice users see play, pause and stop only.</summary>
        Public Sub ApplyExperienceLevel()
            Dim blnNovice As Boolean = False
            ' Any failure while reading the preference leaves blnNovice False, so the full bar is
            ' shown.
            Try
                If mobjSession IsNot Nothing AndAlso mobjSession.CurrentUser IsNot Nothing Then
                    ' The stored preference is converted with CInt and compared with eelNovice;
                    ' every other level counts as non-novice.
                    blnNovice = (CInt(mobjSession.CurrentUser.FTOPrefVal(FOXEnum.genmFTO.UserExperienceLevelIDE)) = FOXEnum.genmExperienceLevel.eelNovice)
                End If
            Catch ex As Exception
            End Try
            btnStep.Visible = Not blnNovice
            trkSpeed.Visible = Not blnNovice
            lblSpeed.Visible = Not blnNovice
        End Sub

        ''' <summary>Brings the bar in line with the session just before it is shown.</summary>
        Public Sub LastPrepBeforeDisplay()
            ' If the session's Run object was replaced since the setter last ran, reassigning
            ' Session re-caches the run and data engine and rewires their events.
            If mobjSession IsNot Nothing AndAlso mobjSession.Run IsNot mobjRun Then Session = mobjSession
            For Each objPair In {Tuple.Create(btnRewind, "RUNBAR_REWIND"), Tuple.Create(btnPlay, "RUNBAR_PLAY"),
                                 Tuple.Create(btnPause, "RUNBAR_PAUSE"), Tuple.Create(btnStop, "RUNBAR_STOP")}
                ' A key missing from the list leaves that button text-only; Step is never given an
                ' image.
                If mobjImages.Images.ContainsKey(objPair.Item2) Then
                    objPair.Item1.ImageList = mobjImages
                    objPair.Item1.ImageKey = objPair.Item2
                    objPair.Item1.TextImageRelation = TextImageRelation.ImageBeforeText
                End If
            Next
            Call ApplyExperienceLevel()
            Call UpdateButtons()
        End Sub

        Private Sub UpdateButtons(Optional ByVal blnStarting As Boolean = False)
            ' blnStarting lets ExecuteScript mark the run as running before IsRunning reports it.
            Dim blnRunning As Boolean = blnStarting OrElse (mobjRun IsNot Nothing AndAlso mobjRun.IsRunning)
            Dim blnProject As Boolean = mobjSession IsNot Nothing AndAlso mobjSession.Project IsNot Nothing
            btnPlay.Enabled = blnProject AndAlso Not blnRunning
            btnPlay.Text = If(IsHalted(), "Resume", "Play")
            btnPause.Enabled = blnRunning
            ' Stop stays enabled while halted so a paused run can be ended. Example: halted but
            ' not running, with a project loaded, Play shows Resume and is enabled, Pause is
            ' disabled and Stop is enabled.
            btnStop.Enabled = blnRunning OrElse IsHalted()
            btnStep.Enabled = blnProject AndAlso Not blnRunning
            btnRewind.Enabled = blnProject AndAlso Not blnRunning
        End Sub
#End Region

#Region "Control events"
        ''' <summary>Rewind: the next run starts at the top of the startup task (a paused run ends).</summary>
        Private Sub btnRewind_Click(sender As Object, e As EventArgs) Handles btnRewind.Click
            ' Rewind works by stopping the run, so it is ignored while the run is going; from a
            ' halt it ends the paused run.
            If mobjRun Is Nothing OrElse mobjRun.IsRunning Then Exit Sub
            mobjRun.StopRun()
            Call UpdateButtons()
        End Sub

        Private Sub btnPlay_Click(sender As Object, e As EventArgs) Handles btnPlay.Click
            Call ExecuteScript()
        End Sub

        Private Sub btnPause_Click(sender As Object, e As EventArgs) Handles btnPause.Click
            Call PauseScript()
        End Sub

        Private Sub btnStop_Click(sender As Object, e As EventArgs) Handles btnStop.Click
            Call StopScript()
        End Sub

        Private Sub btnStep_Click(sender As Object, e As EventArgs) Handles btnStep.Click
            Call ExecuteStep()
        End Sub

        Private Sub btnRunSettings_Click(sender As Object, e As EventArgs) Handles btnRunSettings.Click
            ' Each click alternates between the show and hide events, starting with show.
            mblnSettingsShown = Not mblnSettingsShown
            If mblnSettingsShown Then
                RaiseEvent ShowRunSettingsPanel()
            Else
                RaiseEvent HideRunSettingsPanel()
            End If
        End Sub

        Private Sub trkSpeed_ValueChanged(sender As Object, e As EventArgs) Handles trkSpeed.ValueChanged
            ' Fires for user drags and for changes made in code alike.
            If mobjRun IsNot Nothing Then mobjRun.RunSpeed = trkSpeed.Value
        End Sub

        Private Sub mobjRun_RunStateChanged(ByVal intRunState As FOXEnum.genmRunState) Handles mobjRun.RunStateChanged
            ' With Redraw off, state changes are not shown; setting Redraw back to True calls
            ' UpdateButtons to catch up.
            If mblnRedraw Then Call UpdateButtons()
        End Sub

        ''' <summary>
        ''' Opening and closing a database both raise the same refresh event.
        ''' </summary>
        Private Sub mobjDataEng_DataSourceChanged() Handles mobjDataEng.AfterOpenDatabase, mobjDataEng.AfterCloseDatabase
            RaiseEvent UpdateRunSettingsPanelAfterDatabaseChange()
        End Sub
#End Region

    End Class

End Namespace
