' Thin message bars: a base user control docks an icon, a text label and a link label along its
' left edge, and each subclass recolours it or wires the link to its own event. Callers set
' MainImageList before showing a message, because ShowMessage looks up the icon there by key and
' leaves the icon empty when the list or key is missing. The notification bar remembers which
' version-update kind it last showed and hides itself when its close button is pressed. The
' unpublished bar raises a Publish event from its link and records that it has been shown.
Option Explicit On

Namespace Global.FOXControls

    ''' <summary>
    ''' The base of the thin message bars across the main window: an icon, a text and a link.
    ''' </summary>
    Public Class CMessageBar
        Inherits UserControl

        ''' <summary>
        ''' The three parts are made once in the constructor and only their content changes
        ''' afterwards; subclasses recolour them or hook their events directly.
        ''' </summary>
        Protected ReadOnly mpicIcon As PictureBox
        Protected ReadOnly mlblText As Label
        Protected ReadOnly mlnkLink As LinkLabel
        Private mobjMainImageList As ImageList
        Private mblnRedraw As Boolean = True
        Private mobjSession As FOXSession.CSession

        Public Sub New()
            ' The pale yellow background is the base look; the trial bar replaces it in its own
            ' constructor, which runs after this one.
            Me.BackColor = Color.FromArgb(255, 244, 206)
            mpicIcon = New PictureBox With {.Dock = DockStyle.Left, .Width = 28, .SizeMode = PictureBoxSizeMode.CenterImage}
            mlnkLink = New LinkLabel With {.Dock = DockStyle.Left, .AutoSize = True, .TextAlign = ContentAlignment.MiddleLeft, .Name = "lnkLink"}
            mlblText = New Label With {.Dock = DockStyle.Left, .AutoSize = True, .TextAlign = ContentAlignment.MiddleLeft, .Name = "lblText"}
            ' Docked controls are laid out starting from the one added last, so the icon takes the
            ' left edge, the text follows it and the link follows the text. Changing the order of
            ' these Add calls reorders the bar.
            Me.Controls.Add(mlnkLink)
            Me.Controls.Add(mlblText)
            Me.Controls.Add(mpicIcon)
            ' StandardHeight is always 30, so every bar starts 30 pixels high.
            Me.Height = StandardHeight
        End Sub

        Public ReadOnly Property StandardHeight As Integer
            Get
                Return 30
            End Get
        End Property

        Public Property MainImageList As ImageList
            Get
                Return mobjMainImageList
            End Get
            Set(value As ImageList)
                mobjMainImageList = value
            End Set
        End Property

        Public Property Session As FOXSession.CSession
            Get
                Return mobjSession
            End Get
            Set(value As FOXSession.CSession)
                mobjSession = value
            End Set
        End Property

        Public Property Redraw As Boolean
            Get
                Return mblnRedraw
            End Get
            Set(value As Boolean)
                mblnRedraw = value
                ' Only turning redraw back on does anything visible: Invalidate(True) repaints the
                ' bar and its child controls; setting False just records the flag.
                If value Then Me.Invalidate(True)
            End Set
        End Property

        ''' <summary>The bar's text.</summary>
        Public Property DisplayText As String
            Get
                Return mlblText.Text
            End Get
            Set(value As String)
                mlblText.Text = value
            End Set
        End Property

        Protected Sub ShowMessage(ByVal strIconKey As String, ByVal strText As String, ByVal strLinkText As String)
            mlblText.Text = strText
            mlnkLink.Text = strLinkText
            ' A null or empty link text hides the link, so a message without a link leaves no
            ' blank clickable gap.
            mlnkLink.Visible = Not String.IsNullOrEmpty(strLinkText)
            ' The old icon is cleared first, so a missing list, empty key or unknown key shows no
            ' icon rather than the previous message's icon.
            mpicIcon.Image = Nothing
            If mobjMainImageList IsNot Nothing AndAlso Not String.IsNullOrEmpty(strIconKey) AndAlso mobjMainImageList.Images.ContainsKey(strIconKey) Then
                mpicIcon.Image = mobjMainImageList.Images(strIconKey)
            End If
        End Sub

    End Class

    ''' <summary>The trial countdown across the top of the main window.</summary>
    Public Class ucTrialCountdownBar
        Inherits CMessageBar

        Public Sub New()
            ' Orange with white text; the link is hidden because this bar raises no link event.
            Me.BackColor = Color.FromArgb(255, 140, 0)
            mlblText.ForeColor = Color.White
            mlnkLink.Visible = False
        End Sub

    End Class

    ''' <summary>Tells of a newer product version (or another notice); can be closed.</summary>
    Public Class ucNotificationBar
        Inherits CMessageBar

        Public Event ClickedMoreInfoLink()
        Public Event NotificationBarClosed()

        ''' <summary>
        ''' Starts as None and changes only through ShowNotification, so handlers of
        ''' ClickedMoreInfoLink can read which notice was clicked.
        ''' </summary>
        Private mvenmProductVersionUpdate As genmProductVersionUpdate = genmProductVersionUpdate.None

        Public Sub New()
            ' Docked right, it stays at the far edge apart from the left-docked icon, text and
            ' link; flat with no border so it looks like a small glyph.
            Dim btnClose As New Button With {.Name = "btnClose", .Text = "x", .Dock = DockStyle.Right, .Width = 26, .FlatStyle = FlatStyle.Flat}
            btnClose.FlatAppearance.BorderSize = 0
            AddHandler btnClose.Click, Sub(s, e)
                                           ' The bar hides itself before raising the event, so
                                           ' handlers already see it hidden.
                                           Me.Visible = False
                                           RaiseEvent NotificationBarClosed()
                                       End Sub
            Me.Controls.Add(btnClose)
            AddHandler mlnkLink.LinkClicked, Sub(s, e) RaiseEvent ClickedMoreInfoLink()
        End Sub

        Public ReadOnly Property ProductVersionUpdate As genmProductVersionUpdate
            Get
                Return mvenmProductVersionUpdate
            End Get
        End Property

        Public Sub ShowNotification(ByVal venmProductVersionUpdate As genmProductVersionUpdate, ByVal strIconKey As String, ByVal strText As String, ByVal strLinkText As String)
            ' The kind is stored before the message is shown, so it always matches the text on
            ' screen.
            mvenmProductVersionUpdate = venmProductVersionUpdate
            ShowMessage(strIconKey, strText, strLinkText)
        End Sub

    End Class

    ''' <summary>Tells that the open botflow has unpublished changes, with a Publish link.</summary>
    Public Class ucUnpublishedBar
        Inherits CMessageBar

        Public Event ClickedPublishLink()

        Public Sub New()
            AddHandler mlnkLink.LinkClicked, Sub(s, e) RaiseEvent ClickedPublishLink()
        End Sub

        ''' <summary>True while the bar shows the unpublished notice.</summary>
        Public Property PublishBarVisible As Boolean

        Public Sub ShowUnPublished(ByVal strIconKey As String, ByVal strText As String, ByVal strLinkText As String)
            ShowMessage(strIconKey, strText, strLinkText)
            ' This class sets the flag only here and never clears it; the property is public, so
            ' whoever hides the bar clears it.
            PublishBarVisible = True
        End Sub

    End Class

End Namespace
