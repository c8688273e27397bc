' A panel of radio choices that maps onto the Repeat, RepeatOption and RepeatLimit fields of the
' session run's CRunSettings, plus a breakpoint checkbox. UpdateRunSettingsPanel loads the
' settings into the controls with mblnFilling set, so the change handlers do not write them back.
' User changes go through ApplyChoices, which writes the settings and sends SettingsText to the
' run bar through UpdateRunSettingsText. The per-record choice is enabled only while the data
' engine has a source open. The Open data button asks the host to open one through the ByRef
' OpenData event.
Option Explicit On

Imports System.ComponentModel
Imports FOXSession

Namespace Global.FOXControls

    ''' <summary>
    ''' The run settings panel under the run bar: how often the botflow runs (once, a number of
    ''' times, forever, once per data record that is turned on) and whether breakpoints halt the run.
    ''' It writes the session's run settings and tells the run bar the text for its button.
    ''' </summary>
    Public Class ucRunSettingsPanel
        Inherits UserControl

        ''' <summary>
        ''' A handler sets blnResult True to report that data was opened; it starts False, so with
        ''' no handler nothing is switched on.
        ''' </summary>
        Public Event OpenData(ByRef blnResult As Boolean)
        Public Event UpdateRunSettingsText(ByVal strNewText As String)

        Private WithEvents optOnce As RadioButton
        Private WithEvents optTimes As RadioButton
        Private WithEvents optForever As RadioButton
        Private WithEvents optPerRecord As RadioButton
        Private WithEvents numTimes As NumericUpDown
        Private WithEvents chkIgnoreBreakpoints As CheckBox
        Private WithEvents btnOpenData As Button
        Private mobjSession As CSession
        ''' <summary>
        ''' True while UpdateRunSettingsPanel loads settings into the controls; every change handler
        ''' checks it and returns.
        ''' </summary>
        Private mblnFilling As Boolean

        Public Sub New()
            optOnce = New RadioButton With {.Name = "optOnce", .Text = "Run once", .Location = New Point(10, 8), .AutoSize = True}
            optTimes = New RadioButton With {.Name = "optTimes", .Text = "Run this many times:", .Location = New Point(10, 32), .AutoSize = True}
            ' Allows 1 to 100000; a stored limit outside that range is clamped when loaded.
            numTimes = New NumericUpDown With {.Name = "numTimes", .Minimum = 1, .Maximum = 100000, .Value = 1, .Location = New Point(180, 30), .Width = 70}
            optForever = New RadioButton With {.Name = "optForever", .Text = "Run until stopped", .Location = New Point(10, 56), .AutoSize = True}
            optPerRecord = New RadioButton With {.Name = "optPerRecord", .Text = "Run once per data record", .Location = New Point(10, 80), .AutoSize = True}
            btnOpenData = New Button With {.Name = "btnOpenData", .Text = "Open data...", .Location = New Point(200, 76), .Size = New Size(100, 24)}
            chkIgnoreBreakpoints = New CheckBox With {.Name = "chkIgnoreBreakpoints", .Text = "Ignore breakpoints", .Location = New Point(10, 110), .AutoSize = True}
            Me.Controls.AddRange(New Control() {optOnce, optTimes, numTimes, optForever, optPerRecord, btnOpenData, chkIgnoreBreakpoints})
            Me.Size = New Size(320, 140)
            Me.BorderStyle = BorderStyle.FixedSingle
            Me.BackColor = Color.White
        End Sub

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property Session As CSession
            Get
                Return mobjSession
            End Get
            Set(value As CSession)
                mobjSession = value
                Call UpdateRunSettingsPanel()
            End Set
        End Property

        Private ReadOnly Property RunSettings As JalriRel.CRunSettings
            Get
                ' Nothing when there is no session or no run; callers then exit, or SettingsText
                ' falls back to "Run once".
                If mobjSession Is Nothing OrElse mobjSession.Run Is Nothing Then Return Nothing
                Return mobjSession.Run.RunSettings
            End Get
        End Property

        ''' <summary>Shows the run's settings again (after a botflow or a data source was opened).</summary>
        Public Sub UpdateRunSettingsPanel()
            Dim objSettings As JalriRel.CRunSettings = RunSettings
            ' With no settings, the controls keep what they showed and no text is sent.
            If objSettings Is Nothing Then Exit Sub
            mblnFilling = True
            Try
                Dim blnData As Boolean = mobjSession.DataEng IsNot Nothing AndAlso mobjSession.DataEng.IsOpen
                optPerRecord.Enabled = blnData
                ' When Repeat is False the panel shows Run once, whatever RepeatOption holds.
                If Not objSettings.Repeat Then
                    optOnce.Checked = True
                Else
                    Select Case objSettings.RepeatOption
                        Case FOXEnum.genmRunRepeatOpt.Unlimited : optForever.Checked = True
                        Case FOXEnum.genmRunRepeatOpt.PerDatabaseRec
                            ' Without an open data source a per-record setting is shown as Run
                            ' once. The stored option stays per-record, because ApplyChoices is
                            ' blocked during filling, so SettingsText still reports per record.
                            If blnData Then optPerRecord.Checked = True Else optOnce.Checked = True
                        Case Else
                            ' Any other option, Limit included, shows the count choice.
                            optTimes.Checked = True
                    End Select
                End If
                ' Clamped because NumericUpDown.Value throws outside its range; for example, a
                ' stored limit of 0 shows as 1.
                numTimes.Value = Math.Max(numTimes.Minimum, Math.Min(numTimes.Maximum, objSettings.RepeatLimit))
                chkIgnoreBreakpoints.Checked = objSettings.IgnoreBreakpoints
            Finally
                ' Cleared in Finally so that a control that throws cannot leave the handlers
                ' blocked.
                mblnFilling = False
            End Try
            RaiseEvent UpdateRunSettingsText(SettingsText())
        End Sub

        ''' <summary>The run settings in a few words (the run bar's button shows them).</summary>
        Public Function SettingsText() As String
            Dim objSettings As JalriRel.CRunSettings = RunSettings
            If objSettings Is Nothing OrElse Not objSettings.Repeat Then Return "Run once"
            Select Case objSettings.RepeatOption
                Case FOXEnum.genmRunRepeatOpt.Unlimited : Return "Run until stopped"
                Case FOXEnum.genmRunRepeatOpt.PerDatabaseRec : Return "Run once per record"
                ' A limit below 1 is shown as 1: RepeatLimit 0 gives "Run 1 times", and 3 gives
                ' "Run 3 times".
                Case Else : Return "Run " & CStr(Math.Max(1, objSettings.RepeatLimit)) & " times"
            End Select
        End Function

        Public Sub CollapsePanel()
            ' Only hides the panel; the settings are kept.
            Me.Hide()
        End Sub

        ''' <summary>Writes the choices to the run settings.</summary>
        Private Sub ApplyChoices()
            Dim objSettings As JalriRel.CRunSettings = RunSettings
            If mblnFilling OrElse objSettings Is Nothing Then Exit Sub
            ' Radio buttons raise CheckedChanged for both the button turned off and the one turned
            ' on, so this runs twice per switch; the second call sees the final choice.
            If optOnce.Checked Then
                objSettings.Repeat = False
                objSettings.RepeatOption = FOXEnum.genmRunRepeatOpt.Limit
                ' Run once also resets the option to Limit with a limit of 1, so a count set
                ' earlier is lost.
                objSettings.RepeatLimit = 1
            ElseIf optTimes.Checked Then
                objSettings.Repeat = True
                objSettings.RepeatOption = FOXEnum.genmRunRepeatOpt.Limit
                objSettings.RepeatLimit = CInt(numTimes.Value)
            ElseIf optForever.Checked Then
                objSettings.Repeat = True
                ' Forever and per-record leave RepeatLimit as it was.
                objSettings.RepeatOption = FOXEnum.genmRunRepeatOpt.Unlimited
            ElseIf optPerRecord.Checked Then
                objSettings.Repeat = True
                objSettings.RepeatOption = FOXEnum.genmRunRepeatOpt.PerDatabaseRec
            End If
            RaiseEvent UpdateRunSettingsText(SettingsText())
        End Sub

        Private Sub Choice_Changed(sender As Object, e As EventArgs) Handles optOnce.CheckedChanged, optTimes.CheckedChanged,
                                                                             optForever.CheckedChanged, optPerRecord.CheckedChanged,
                                                                             numTimes.ValueChanged
            Call ApplyChoices()
        End Sub

        Private Sub chkIgnoreBreakpoints_CheckedChanged(sender As Object, e As EventArgs) Handles chkIgnoreBreakpoints.CheckedChanged
            If mblnFilling OrElse mobjSession Is Nothing OrElse mobjSession.Run Is Nothing Then Exit Sub
            ' The run offers a toggle rather than a setter, so it is called only when the stored
            ' flag differs from the box.
            If mobjSession.Run.RunSettings.IgnoreBreakpoints <> chkIgnoreBreakpoints.Checked Then mobjSession.Run.ToggleIgnoreBreakpoints()
        End Sub

        Private Sub btnOpenData_Click(sender As Object, e As EventArgs) Handles btnOpenData.Click
            Dim blnResult As Boolean = False
            RaiseEvent OpenData(blnResult)
            If blnResult Then
                ' Checking the choice writes per-record through ApplyChoices before the panel
                ' reloads.
                optPerRecord.Enabled = True
                optPerRecord.Checked = True
            End If
            ' The reload reads the data engine's state again. If no source is open after all,
            ' per-record is disabled and shown as Run once.
            Call UpdateRunSettingsPanel()
        End Sub

    End Class

End Namespace
