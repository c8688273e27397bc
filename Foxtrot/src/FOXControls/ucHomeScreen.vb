' A WinForms control that lists the current user's recent botflow paths under a row of New, Open
' and Help buttons. It does not open botflows itself: clicks, double-clicks and right-clicks
' become events for the hosting form, which calls back into OpenRecentProject, GoToFolder or
' RemoveRecentProject. Those methods act on the selected item, whose Tag holds the full path.
' Setting Session captures the session and its user and fills the list, and the user's
' RefreshRecentDocs event fills it again. Item images are looked up by lowercased file extension
' in an image list that the three icon properties fill.
Option Explicit On

Imports System.IO

Namespace Global.FOXControls

    ''' <summary>
    ''' The home screen: new / open botflow and help buttons, and the signed-in user's recent
    ''' botflows (the FTO recent documents preference). A double-click opens a recent botflow; a
    ''' right-click asks the main form for the recent item or recent list menu.
    ''' </summary>
    Public Class ucHomeScreen
        Inherits UserControl

        Public Event HelpButtonClicked()
        Public Event NewProjectButtonClicked()
        Public Event OpenProject(ByVal strFullPath As String, ByVal blnOpenAsCopy As Boolean)
        Public Event OpenProjectButtonClicked()
        Public Event ShowRecentItemMenu(ByVal pntLoc As Point)
        Public Event ShowRecentListMenu(ByVal pntLoc As Point)

        Private WithEvents mobjSession As FOXSession.CSession
        ''' <summary>
        ''' Declared WithEvents so mobjUser_RefreshRecentDocs follows whichever user was captured
        ''' when Session was last set; the list itself is read from mobjSession.CurrentUser at each
        ''' refresh.
        ''' </summary>
        Private WithEvents mobjUser As JalriRel.CUser
        Private ReadOnly mlvwRecent As ListView
        ''' <summary>
        ''' Keys are extensions with the dot, such as ".rpa", so they match the ImageKey that
        ''' RefreshRecentList sets on each item.
        ''' </summary>
        Private ReadOnly mobjIcons As New ImageList With {.ImageSize = New Size(32, 32), .ColorDepth = ColorDepth.Depth32Bit}
        Private ReadOnly mbtnNew As Button
        Private ReadOnly mbtnOpen As Button
        Private ReadOnly mbtnHelp As Button
        Private mblnBotMode As Boolean
        ''' <summary>
        ''' Starts True; only turning it on triggers a repaint.
        ''' </summary>
        Private mblnRedraw As Boolean = True
        Private mblnBlackedOut As Boolean

        Public Sub New()
            Me.BackColor = Color.FromArgb(54, 169, 224)
            Dim objHeader As New Label With {.Name = "lblHeader", .Text = "Recent Botflows", .Dock = DockStyle.Top, .Height = 36, .ForeColor = Color.White,
                                             .Font = New Font("Segoe UI", 14, FontStyle.Bold), .TextAlign = ContentAlignment.MiddleLeft, .Padding = New Padding(12, 0, 0, 0)}
            Dim objButtons As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 48, .Padding = New Padding(8), .BackColor = Color.Transparent}
            ' The lambdas ignore sender and arguments and only raise the matching event for the
            ' host to act on.
            mbtnNew = NewButton("btnNewProject", "New Botflow", Sub(s, e) RaiseEvent NewProjectButtonClicked())
            mbtnOpen = NewButton("btnOpenProject", "Open Botflow", Sub(s, e) RaiseEvent OpenProjectButtonClicked())
            mbtnHelp = NewButton("btnHelp", "Help", Sub(s, e) RaiseEvent HelpButtonClicked())
            objButtons.Controls.AddRange({mbtnNew, mbtnOpen, mbtnHelp})
            mlvwRecent = New ListView With {.Name = "lvwRecent", .Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True,
                                            .MultiSelect = False, .HideSelection = False, .LargeImageList = mobjIcons, .SmallImageList = mobjIcons}
            mlvwRecent.Columns.Add("Botflow", 260)
            mlvwRecent.Columns.Add("Folder", 420)
            ' The double-click has already selected the row under the pointer, so
            ' OpenRecentProject reads that row through SelectedPath; a double-click never opens a
            ' copy.
            AddHandler mlvwRecent.DoubleClick, Sub(s, e) OpenRecentProject(False)
            AddHandler mlvwRecent.MouseUp, AddressOf mlvwRecent_MouseUp
            ' Docking is laid out from the last added control backwards, so the button row takes
            ' the top edge, the header sits beneath it and the list, added first, fills the rest;
            ' reordering these calls changes that layout.
            Me.Controls.Add(mlvwRecent)
            Me.Controls.Add(objHeader)
            Me.Controls.Add(objButtons)
        End Sub

        ''' <summary>
        ''' Shared so the constructor can build each button before any instance state is needed; the
        ''' click handler is attached before the button is returned.
        ''' </summary>
        Private Shared Function NewButton(ByVal strName As String, ByVal strText As String, ByVal objClick As EventHandler) As Button
            Dim objButton As New Button With {.Name = strName, .Text = strText, .AutoSize = True, .FlatStyle = FlatStyle.Flat,
                                              .ForeColor = Color.White, .BackColor = Color.FromArgb(0, 76, 140), .MinimumSize = New Size(110, 30)}
            AddHandler objButton.Click, objClick
            Return objButton
        End Function

        ''' <summary>The home screen takes the colour the theme gives its panel (frmMain.ApplyTheme).</summary>
        Protected Overrides Sub OnParentBackColorChanged(ByVal e As EventArgs)
            MyBase.OnParentBackColorChanged(e)
            Me.BackColor = Parent.BackColor
            ' Only the header adapts. A white panel (brightness 1.0) gives black text, while the
            ' default blue 54,169,224 has brightness about 0.55 and keeps white text.
            Me.Controls("lblHeader").ForeColor = If(Parent.BackColor.GetBrightness() > 0.6F, Color.Black, Color.White)
        End Sub

#Region "Properties"
        ''' <summary>The session whose user's recent botflows are listed.</summary>
        Public Property Session As FOXSession.CSession
            Get
                Return mobjSession
            End Get
            Set(value As FOXSession.CSession)
                mobjSession = value
                ' Reassigning the WithEvents field moves the RefreshRecentDocs handler to the new
                ' user, or detaches it when the session is Nothing.
                mobjUser = If(value Is Nothing, Nothing, value.CurrentUser)
                RefreshRecentList()
            End Set
        End Property

        ''' <summary>In bot mode botflows are not built here: New and Open are hidden.</summary>
        Public Property BotMode As Boolean
            Get
                Return mblnBotMode
            End Get
            Set(value As Boolean)
                mblnBotMode = value
                mbtnNew.Visible = Not value
                mbtnOpen.Visible = Not value
            End Set
        End Property

        Public Property Redraw As Boolean
            Get
                Return mblnRedraw
            End Get
            Set(value As Boolean)
                mblnRedraw = value
                ' Invalidate(True) repaints child controls as well; setting False changes nothing
                ' on screen.
                If value Then Me.Invalidate(True)
            End Set
        End Property

        Public Property BlackedOut As Boolean
            Get
                Return mblnBlackedOut
            End Get
            Set(value As Boolean)
                mblnBlackedOut = value
                ' Disabling the control blocks input to the buttons and the list along with it.
                Me.Enabled = Not value
            End Set
        End Property

        Public Property RPAFileIcon As Image
            Get
                ' Nothing when no image has been set for the extension.
                Return IconFor(".rpa")
            End Get
            Set(value As Image)
                SetIcon(".rpa", value)
            End Set
        End Property

        Public Property FOXFileIcon As Image
            Get
                Return IconFor(".fox")
            End Get
            Set(value As Image)
                SetIcon(".fox", value)
            End Set
        End Property

        Public Property FSPFileIcon As Image
            Get
                Return IconFor(".fsp")
            End Get
            Set(value As Image)
                SetIcon(".fsp", value)
            End Set
        End Property

        ''' <summary>The paths listed, in the order shown.</summary>
        Public ReadOnly Property RecentProjects As List(Of String)
            Get
                ' Entries with empty paths were skipped when the list was filled, so this can be
                ' shorter than the stored preference list.
                Return mlvwRecent.Items.Cast(Of ListViewItem)().Select(Function(i) CStr(i.Tag)).ToList()
            End Get
        End Property

        ''' <summary>
        ''' Hands out the ListView itself, so callers can change its items and selection directly.
        ''' </summary>
        Public ReadOnly Property RecentList As ListView
            Get
                Return mlvwRecent
            End Get
        End Property

        Private ReadOnly Property SelectedPath As String
            Get
                ' An empty string stands for no selection, and every caller tests against
                ' String.Empty before acting.
                If mlvwRecent.SelectedItems.Count = 0 Then Return String.Empty
                Return CStr(mlvwRecent.SelectedItems(0).Tag)
            End Get
        End Property
#End Region

#Region "Methods"
        ''' <summary>Lists the user's recent botflows again.</summary>
        Public Sub RefreshRecentList()
            ' BeginUpdate and EndUpdate bracket the clear and refill so the list repaints once
            ' rather than once per item.
            mlvwRecent.BeginUpdate()
            mlvwRecent.Items.Clear()
            If mobjSession IsNot Nothing AndAlso mobjSession.CurrentUser IsNot Nothing AndAlso mobjSession.CurrentUser.FTOPrefs IsNot Nothing Then
                With mobjSession.CurrentUser.FTOPrefs.FTO_RecentDocs
                    ' The recent documents collection is indexed from 1.
                    For intIndex As Integer = 1 To .Count
                        Dim strPath As String = CStr(.Item(intIndex).Value)
                        If String.IsNullOrEmpty(strPath) Then Continue For
                        Dim objItem As New ListViewItem(Path.GetFileNameWithoutExtension(strPath)) With {.Tag = strPath,
                                                        .ImageKey = Path.GetExtension(strPath).ToLower()}
                        objItem.SubItems.Add(Path.GetDirectoryName(strPath))
                        ' Missing files are greyed but still listed, and opening one still raises
                        ' OpenProject with that path.
                        If Not File.Exists(strPath) Then objItem.ForeColor = Color.Gray
                        mlvwRecent.Items.Add(objItem)
                    Next
                End With
            End If
            mlvwRecent.EndUpdate()
        End Sub

        ''' <summary>Asks the main form to open the selected recent botflow (as a copy when blnAsCopy).</summary>
        Public Sub OpenRecentProject(ByVal blnAsCopy As Boolean)
            Dim strPath As String = SelectedPath
            If strPath <> String.Empty Then RaiseEvent OpenProject(strPath, blnAsCopy)
        End Sub

        ''' <summary>Opens the folder of the selected recent botflow.</summary>
        Public Sub GoToFolder()
            Dim strPath As String = SelectedPath
            If strPath = String.Empty Then Exit Sub
            Dim strFolder As String = Path.GetDirectoryName(strPath)
            ' When the folder no longer exists nothing happens and no message is shown.
            If Directory.Exists(strFolder) Then
                Try
                    ' The folder path goes to the shell, which opens it in a file browser; a
                    ' failure is reported rather than thrown.
                    Process.Start(strFolder)
                Catch ex As Exception
                    MsgBox("The folder could not be opened: " & ex.Message, MsgBoxStyle.Exclamation)
                End Try
            End If
        End Sub

        ''' <summary>True when the selected recent item is an older .fsp project.</summary>
        Public Function IsFspFileSelected() As Boolean
            ' Case-insensitive, so ".FSP" also matches; with no selection the empty path gives
            ' False.
            Return SelectedPath.EndsWith(".fsp", StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>Takes the selected botflow off the user's recent list.</summary>
        Public Sub RemoveRecentProject()
            Dim strPath As String = SelectedPath
            ' Exits without changes when nothing is selected or there is no session or user.
            If strPath = String.Empty OrElse mobjSession Is Nothing OrElse mobjSession.CurrentUser Is Nothing Then Exit Sub
            With mobjSession.CurrentUser.FTOPrefs
                Dim intRemoved As Integer = 0
                ' The loop end is read once, so it runs once per original entry while the
                ' collection shrinks. Subtracting intRemoved keeps the index on the right item:
                ' for X, P, Y with P selected, X keeps index 1, P is removed at 2, and on pass 3
                ' item 2 is Y, renumbered to 2.
                For intIndex As Integer = 1 To .FTO_RecentDocs.Count
                    Dim objPref As JalriRel.CPref = .FTO_RecentDocs.Item(intIndex - intRemoved)
                    ' Every entry equal to the path ignoring case is removed, so duplicates go
                    ' too.
                    If String.Equals(CStr(objPref.Value), strPath, StringComparison.OrdinalIgnoreCase) Then
                        .FTO_RecentDocs.RemoveAt(intIndex - intRemoved)
                        intRemoved += 1
                    Else
                        objPref.PrefIndex = intIndex - intRemoved
                    End If
                Next
                ' The renumbered list is written back, then reloaded, and the view is refilled
                ' below.
                .FTO_WriteRecentDocs()
                .FTO_RefreshRecentDocs()
            End With
            RefreshRecentList()
        End Sub

        Private Sub mobjUser_RefreshRecentDocs() Handles mobjUser.RefreshRecentDocs
            RefreshRecentList()
        End Sub

        Private Sub mlvwRecent_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
            If e.Button <> MouseButtons.Right Then Exit Sub
            Dim objHit As ListViewItem = mlvwRecent.GetItemAt(e.X, e.Y)
            ' The point is converted from list coordinates to this control's coordinates, which
            ' the host uses to place its menu.
            Dim pntLoc As Point = Me.PointToClient(mlvwRecent.PointToScreen(e.Location))
            If objHit IsNot Nothing Then
                ' Selecting the hit row first makes the item menu's actions, which read
                ' SelectedPath, act on the row that was clicked; a click on empty space leaves the
                ' selection unchanged.
                objHit.Selected = True
                RaiseEvent ShowRecentItemMenu(pntLoc)
            Else
                RaiseEvent ShowRecentListMenu(pntLoc)
            End If
        End Sub

        Private Function IconFor(ByVal strExtension As String) As Image
            If mobjIcons.Images.ContainsKey(strExtension) Then Return mobjIcons.Images(strExtension)
            Return Nothing
        End Function

        Private Sub SetIcon(ByVal strExtension As String, ByVal objImage As Image)
            ' An existing image for the key is removed before adding, so each extension keeps one
            ' image; passing Nothing only removes it.
            If mobjIcons.Images.ContainsKey(strExtension) Then mobjIcons.Images.RemoveByKey(strExtension)
            If objImage IsNot Nothing Then mobjIcons.Images.Add(strExtension, objImage)
        End Sub
#End Region

    End Class

End Namespace
