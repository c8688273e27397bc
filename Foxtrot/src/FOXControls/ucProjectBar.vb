' A side bar that lists the genmViewCenterView values in the order of Views, each under its
' items-view title, and raises ViewChanged when the user picks one. SwitchView lets the host
' select a view in code. The mblnSwitching flag stops that selection from raising the user event,
' and the host decides whether ViewChanged then fires with blnProjectChanged True. The Import
' button raises ImportClicked and is hidden in bot mode. FullSpeedLock disables the list and
' BlackedOut disables the whole bar, while Session and Project are only stored.
Option Explicit On

Namespace Global.FOXControls

    ''' <summary>
    ''' The bar beside the task editor that picks what the items view shows (tasks, variables,
    ''' data, credentials, lists, logs, buttons, emails and the connections), with an Import button.
    ''' </summary>
    Public Class ucProjectBar
        Inherits UserControl

        Public Enum menmProjectBarType
            Normal = 0
            Bot = 1
        End Enum

        Public Event ImportClicked()
        Public Event StartBlackout()
        Public Event StopBlackOut()
        Public Event ViewChanged(ByVal venmNewView As genmViewCenterView, ByVal blnProjectChanged As Boolean)

        ''' <summary>The views the bar offers, in order.</summary>
        Public Shared ReadOnly Views As genmViewCenterView() = {
            genmViewCenterView.Tasks, genmViewCenterView.Variables, genmViewCenterView.Data, genmViewCenterView.Credentials,
            genmViewCenterView.LookupLists, genmViewCenterView.Logs, genmViewCenterView.Buttons, genmViewCenterView.Emails,
            genmViewCenterView.Emulators, genmViewCenterView.Excel, genmViewCenterView.FTP, genmViewCenterView.PDF,
            genmViewCenterView.SQL, genmViewCenterView.NWC, genmViewCenterView.Slack}

        Private ReadOnly mlstViews As ListBox
        Private ReadOnly mbtnImport As Button
        Private mobjSession As FOXSession.CSession
        Private mobjProject As Object
        Private mvenmProjectBarType As menmProjectBarType = menmProjectBarType.Normal
        Private mblnFullSpeedLock As Boolean
        Private mblnBotMode As Boolean
        Private mblnRedraw As Boolean = True
        Private mblnBlackedOut As Boolean
        ''' <summary>
        ''' True only inside SwitchView while it changes the selection, so the list's
        ''' SelectedIndexChanged handler stays silent.
        ''' </summary>
        Private mblnSwitching As Boolean

        Public Sub New()
            mlstViews = New ListBox With {.Name = "lstViews", .Dock = DockStyle.Fill, .IntegralHeight = False, .BorderStyle = BorderStyle.None, .FormattingEnabled = True}
            ' Each view is listed under the title the items view gives it.
            AddHandler mlstViews.Format, Sub(s, e) e.Value = ucItemsView.ViewTitle(CType(e.ListItem, genmViewCenterView))
            ' The items are the enum values themselves; the Format handler only changes the shown
            ' text, so SelectedItem casts straight back to genmViewCenterView.
            For Each venmView As genmViewCenterView In Views
                mlstViews.Items.Add(venmView)
            Next
            AddHandler mlstViews.SelectedIndexChanged, Sub(s, e)
                                                           ' A user pick raises ViewChanged with
                                                           ' blnProjectChanged False; a cleared selection
                                                           ' (SelectedItem Nothing) raises nothing.
                                                           If Not mblnSwitching AndAlso mlstViews.SelectedItem IsNot Nothing Then RaiseEvent ViewChanged(CType(mlstViews.SelectedItem, genmViewCenterView), False)
                                                       End Sub
            mbtnImport = New Button With {.Name = "btnImport", .Text = "Import...", .Dock = DockStyle.Bottom}
            AddHandler mbtnImport.Click, Sub(s, e) RaiseEvent ImportClicked()
            Me.Controls.Add(mlstViews)
            ' Added after the list, the button lies behind it in z-order and is docked first, so
            ' the Fill list takes only the space above it.
            Me.Controls.Add(mbtnImport)
        End Sub

        Public Property Session As FOXSession.CSession
            Get
                Return mobjSession
            End Get
            Set(value As FOXSession.CSession)
                mobjSession = value
            End Set
        End Property

        Public Property Project As Object
            Get
                Return mobjProject
            End Get
            Set(value As Object)
                mobjProject = value
            End Set
        End Property

        Public Property ProjectBarType As menmProjectBarType
            Get
                Return mvenmProjectBarType
            End Get
            Set(value As menmProjectBarType)
                mvenmProjectBarType = value
                ' Import shows only for a Normal bar outside bot mode; setting BotMode later
                ' overrides this, since its setter looks only at its own value.
                mbtnImport.Visible = (value = menmProjectBarType.Normal) AndAlso Not mblnBotMode
            End Set
        End Property

        ''' <summary>While a botflow runs at full speed the view cannot be changed.</summary>
        Public Property FullSpeedLock As Boolean
            Get
                Return mblnFullSpeedLock
            End Get
            Set(value As Boolean)
                mblnFullSpeedLock = value
                ' Only the list is disabled; Import stays usable.
                mlstViews.Enabled = Not value
            End Set
        End Property

        Public Property BotMode As Boolean
            Get
                Return mblnBotMode
            End Get
            Set(value As Boolean)
                mblnBotMode = value
                mbtnImport.Visible = Not value
            End Set
        End Property

        Public Property Redraw As Boolean
            Get
                Return mblnRedraw
            End Get
            Set(value As Boolean)
                mblnRedraw = value
                ' Invalidate(True) also repaints the child controls; setting False only stores the
                ' flag.
                If value Then Me.Invalidate(True)
            End Set
        End Property

        Public Property BlackedOut As Boolean
            Get
                Return mblnBlackedOut
            End Get
            Set(value As Boolean)
                mblnBlackedOut = value
                ' Disabling the UserControl also disables its list and button.
                Me.Enabled = Not value
            End Set
        End Property

        ''' <summary>The width the bar keeps when the side bars are collapsed.</summary>
        Public ReadOnly Property CollapsedWidth As Integer
            Get
                ' A constant 40, not measured from the content.
                Return 40
            End Get
        End Property

        ''' <summary>The view selected now (None when none is).</summary>
        Public ReadOnly Property CurrentView As genmViewCenterView
            Get
                ' Also None when the list has no selection, such as after SwitchView(None, ...).
                Return If(mlstViews.SelectedItem Is Nothing, genmViewCenterView.None, CType(mlstViews.SelectedItem, genmViewCenterView))
            End Get
        End Property

        ''' <summary>Selects a view (None clears the selection); blnRaiseEvent tells the listeners.</summary>
        Public Sub SwitchView(ByVal venmNewView As genmViewCenterView, ByVal blnRaiseEvent As Boolean)
            mblnSwitching = True
            ' A view that is not in Views also clears the selection instead of failing.
            If venmNewView = genmViewCenterView.None OrElse Not mlstViews.Items.Contains(venmNewView) Then
                mlstViews.ClearSelected()
            Else
                mlstViews.SelectedItem = venmNewView
            End If
            mblnSwitching = False
            ' The event carries the requested view even when it was not in the list. For example,
            ' SwitchView(Logs, True) selects Logs silently and then raises ViewChanged(Logs,
            ' True).
            If blnRaiseEvent Then RaiseEvent ViewChanged(venmNewView, True)
        End Sub

    End Class

End Namespace
