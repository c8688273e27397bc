' Shows a status line with an optional icon and busy bar, and below it a table of seven run
' figures that the status line toggles in and out. Each figure is a caption and value label pair
' kept by key, and the public figure properties read and write the value labels through that key.
' Expanding goes through SetExpanded, which raises ExpandedStateChanged only on a real change so
' the host can read RequiredHeight and lay out again. Expansion is refused while blacked out or
' for a user whose experience level preference is Beginner, and setting Session collapses the
' panel for such a user.
Option Explicit On

Namespace Global.FOXCommonControls

    ''' <summary>
    ''' The strip above the run bar: the session's status line ("Ready.", "Saving botflow..."; busy
    ''' shows a moving bar) and, expanded, the run's figures (runs completed and remaining, runs per
    ''' minute, average speed, time elapsed and remaining, completion time). A click on the status
    ''' line expands or collapses it; beginners see the status line only.
    ''' </summary>
    Public Class ccInfoPanel
        Inherits UserControl

        ''' <summary>Raised when the panel expands or collapses (the main window lays itself out again).</summary>
        Public Event ExpandedStateChanged()

        ''' <summary>
        ''' Also used as the width of the icon slot, which keeps the icon square.
        ''' </summary>
        Private Const mintSTATUS_HEIGHT As Integer = 27
        ''' <summary>
        ''' RequiredHeight allows two of these rows for the figure table.
        ''' </summary>
        Private Const mintSTATS_ROW_HEIGHT As Integer = 22

        Private ReadOnly mlblStatus As Label
        Private ReadOnly mpicIcon As PictureBox
        Private ReadOnly mprgBusy As ProgressBar
        Private ReadOnly mtblStats As TableLayoutPanel
        ''' <summary>
        ''' Keyed by the stat key passed to AddStat; a key not added there raises
        ''' KeyNotFoundException in StatValue and SetStat.
        ''' </summary>
        Private ReadOnly mobjStatLabels As New Dictionary(Of String, Label)
        Private mobjSession As FOXSession.CSession
        Private mblnExpanded As Boolean
        Private mblnBlackedOut As Boolean
        Private mblnRedraw As Boolean = True

        Public Sub New()
            Me.DoubleBuffered = True
            Me.BackColor = Color.FromArgb(0, 51, 102)
            ' Eight equal columns of 12.5% hold the 14 labels of seven stats row by row: row one
            ' takes RunsCompleted to AverageSpeed, row two TimeElapsed to CompletionTime, with the
            ' last two cells left empty.
            mtblStats = New TableLayoutPanel With {.Name = "tblStats", .Dock = DockStyle.Fill, .ColumnCount = 8, .RowCount = 2, .Visible = False, .BackColor = Color.Transparent}
            For intColumn As Integer = 1 To 8
                mtblStats.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 12.5!))
            Next
            AddStat("RunsCompleted", "Runs completed")
            AddStat("RunsRemaining", "Runs remaining")
            AddStat("PerMinute", "Per minute")
            AddStat("AverageSpeed", "Average speed")
            AddStat("TimeElapsed", "Time elapsed")
            AddStat("TimeRemaining", "Time remaining")
            AddStat("CompletionTime", "Completion time")

            ' The hand cursor marks the panel, but only the status label handles the click.
            Dim pnlStatus As New Panel With {.Name = "pnlStatus", .Dock = DockStyle.Top, .Height = mintSTATUS_HEIGHT, .BackColor = Color.Transparent, .Cursor = Cursors.Hand}
            mpicIcon = New PictureBox With {.Name = "picIcon", .Dock = DockStyle.Left, .Width = 0, .SizeMode = PictureBoxSizeMode.CenterImage}
            mprgBusy = New ProgressBar With {.Name = "prgBusy", .Dock = DockStyle.Right, .Width = 120, .Style = ProgressBarStyle.Marquee, .Visible = False}
            mlblStatus = New Label With {.Name = "lblStatus", .Dock = DockStyle.Fill, .ForeColor = Color.White, .TextAlign = ContentAlignment.MiddleLeft, .AutoEllipsis = True}
            pnlStatus.Controls.Add(mlblStatus)
            pnlStatus.Controls.Add(mprgBusy)
            pnlStatus.Controls.Add(mpicIcon)
            AddHandler mlblStatus.Click, Sub(s, e) ToggleExpanded()
            ' The table is added before the status panel so the Top-docked panel takes its height
            ' first and the table fills what is left; inside pnlStatus the Fill label goes first
            ' for the same reason.
            Me.Controls.Add(mtblStats)
            Me.Controls.Add(pnlStatus)
            ' All figures start as "-".
            InitializeStats()
        End Sub

        Private Sub AddStat(ByVal strKey As String, ByVal strCaption As String)
            Dim lblCaption As New Label With {.Text = strCaption & ":", .ForeColor = Color.Silver, .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleRight}
            Dim lblValue As New Label With {.Name = "lbl" & strKey, .Text = "-", .ForeColor = Color.White, .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleLeft}
            mtblStats.Controls.Add(lblCaption)
            mtblStats.Controls.Add(lblValue)
            mobjStatLabels(strKey) = lblValue
        End Sub

#Region "Properties"
        Public Property Session As FOXSession.CSession
            Get
                Return mobjSession
            End Get
            Set(value As FOXSession.CSession)
                mobjSession = value
                ApplyExperienceLevel()
            End Set
        End Property

        ''' <summary>The height the panel needs: the status line, plus the figures when expanded.</summary>
        Public ReadOnly Property RequiredHeight As Integer
            Get
                ' E.g. collapsed 27, expanded 27 + 2 * 22 = 71.
                Return mintSTATUS_HEIGHT + If(mblnExpanded, 2 * mintSTATS_ROW_HEIGHT, 0)
            End Get
        End Property

        Public ReadOnly Property Expanded As Boolean
            Get
                Return mblnExpanded
            End Get
        End Property

        Public ReadOnly Property StatusText As String
            Get
                Return mlblStatus.Text
            End Get
        End Property

        ''' <summary>Greys the panel out (and makes it unclickable) while a blackout covers the window.</summary>
        Public Property BlackedOut As Boolean
            Get
                Return mblnBlackedOut
            End Get
            Set(value As Boolean)
                mblnBlackedOut = value
                ' A disabled panel passes no click to the status label, so it cannot be toggled
                ' while blacked out.
                Me.Enabled = Not value
                mlblStatus.ForeColor = If(value, Color.Gray, Color.White)
            End Set
        End Property

        ''' <summary>False holds the panel's painting (while the main window lays itself out).</summary>
        Public Property Redraw As Boolean
            Get
                Return mblnRedraw
            End Get
            Set(value As Boolean)
                mblnRedraw = value
                ' True resumes layout and repaints the panel and all its children; False only
                ' suspends layout.
                If value Then
                    Me.ResumeLayout(True)
                    Me.Invalidate(True)
                Else
                    Me.SuspendLayout()
                End If
            End Set
        End Property

        Public Property RunsCompleted As String
            Get
                Return StatValue("RunsCompleted")
            End Get
            Set(value As String)
                SetStat("RunsCompleted", value)
            End Set
        End Property

        Public Property RunsRemaining As String
            Get
                Return StatValue("RunsRemaining")
            End Get
            Set(value As String)
                SetStat("RunsRemaining", value)
            End Set
        End Property

        Public Property PerMinute As String
            Get
                Return StatValue("PerMinute")
            End Get
            Set(value As String)
                SetStat("PerMinute", value)
            End Set
        End Property

        Public Property AverageSpeed As String
            Get
                Return StatValue("AverageSpeed")
            End Get
            Set(value As String)
                SetStat("AverageSpeed", value)
            End Set
        End Property

        Public Property TimeElapsed As String
            Get
                Return StatValue("TimeElapsed")
            End Get
            Set(value As String)
                SetStat("TimeElapsed", value)
            End Set
        End Property

        Public Property TimeRemaining As String
            Get
                Return StatValue("TimeRemaining")
            End Get
            Set(value As String)
                SetStat("TimeRemaining", value)
            End Set
        End Property

        Public Property CompletionTime As String
            Get
                Return StatValue("CompletionTime")
            End Get
            Set(value As String)
                SetStat("CompletionTime", value)
            End Set
        End Property

        Private Function StatValue(ByVal strKey As String) As String
            Return mobjStatLabels(strKey).Text
        End Function

        Private Sub SetStat(ByVal strKey As String, ByVal strValue As String)
            ' Nothing or "" is shown as "-", so reading the figure back then gives "-".
            mobjStatLabels(strKey).Text = If(String.IsNullOrEmpty(strValue), "-", strValue)
        End Sub
#End Region

#Region "Methods"
        ''' <summary>
        ''' Shows a status line ("" clears it); blnBusy shows the moving bar until the next status;
        ''' objIcon is shown before the text (Nothing: none).
        ''' </summary>
        Public Sub UpdateStatusText(Optional ByVal strText As String = "", Optional ByVal blnBusy As Boolean = False, Optional ByVal objIcon As Image = Nothing)
            ' Nothing is treated as an empty status.
            mlblStatus.Text = If(strText, String.Empty)
            ' The busy bar stays as set until the next call, whose default hides it.
            mprgBusy.Visible = blnBusy
            mpicIcon.Image = objIcon
            ' Width 0 hides the icon slot, so the text starts at the left edge.
            mpicIcon.Width = If(objIcon Is Nothing, 0, mintSTATUS_HEIGHT)
            ' Refresh paints at once, so the new status shows even if the caller keeps the UI
            ' thread busy afterwards.
            If mblnRedraw Then mlblStatus.Refresh()
        End Sub

        ''' <summary>Puts every run figure back to "-" (a new run starts).</summary>
        Public Sub InitializeStats()
            For Each lblValue As Label In mobjStatLabels.Values
                lblValue.Text = "-"
            Next
        End Sub

        ''' <summary>Shows the status line only.</summary>
        Public Sub Collapse()
            SetExpanded(False)
        End Sub

        ''' <summary>Beginners get the status line only; the others may expand the run figures.</summary>
        Public Sub ApplyExperienceLevel()
            ' Only collapses; non-beginners keep their current state.
            If IsBeginner() Then SetExpanded(False)
        End Sub

        Private Function IsBeginner() As Boolean
            ' With no session or user, or a level that is not numeric, the user is not treated as
            ' a beginner.
            If mobjSession Is Nothing OrElse mobjSession.CurrentUser Is Nothing Then Return False
            Dim objLevel As Object = mobjSession.CurrentUser.FTOPrefVal(genmFTO.Experience_Level)
            Return IsNumeric(objLevel) AndAlso CInt(objLevel) = CInt(genmExperienceLevel.Beginner)
        End Function

        Private Sub ToggleExpanded()
            If mblnBlackedOut Then Exit Sub
            ' A beginner is stopped only from expanding; an expanded panel can still be collapsed.
            If Not mblnExpanded AndAlso IsBeginner() Then Exit Sub
            SetExpanded(Not mblnExpanded)
        End Sub

        Private Sub SetExpanded(ByVal blnExpanded As Boolean)
            ' Same-state calls return early, so ExpandedStateChanged fires only when the state
            ' really changes.
            If mblnExpanded = blnExpanded Then Exit Sub
            mblnExpanded = blnExpanded
            mtblStats.Visible = blnExpanded
            RaiseEvent ExpandedStateChanged()
        End Sub
#End Region

    End Class

End Namespace
