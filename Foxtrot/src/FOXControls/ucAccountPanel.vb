' Builds two dark drop-down panels out of clickable labels and turns clicks and hovers into events
' or direct changes to the session. ucAccountPanel stacks fixed 30-pixel rows and records where
' each sub-menu row sits, so the host can place a sub panel beside it. It raises one event per
' command for the host to handle. ucAccountSubPanel rebuilds its rows whenever Session,
' SessionStarter or MenuType is set and checks the current choice. A click then applies the
' choice: an event for an experience level, the language engine for a language, or saving and
' switching for a theme.
Option Explicit On

Namespace Global.FOXControls

    ''' <summary>
    ''' The account drop-down of the main toolbar: who is signed in, the sub menus (experience
    ''' level, language, theme: hovering one asks the main form to open its sub panel), and the
    ''' account commands (preferences, change password, my websites, switch user, sign out).
    ''' </summary>
    Public Class ucAccountPanel
        Inherits UserControl

        Public Event ChangePassword()
        Public Event ExperienceLevelChanged(ByVal venmNewExperienceLevel As genmExperienceLevel)
        Public Event MenuHovered(ByVal venmMenuType As genmAccountPanelMenuType)
        Public Event RequestEditPhotoEvent()
        Public Event ShowMyWebsitesForm()
        Public Event ShowPreferencesForm()
        Public Event SignOutClicked()
        Public Event SwitchUserClicked()

        ''' <summary>
        ''' Every row is this tall. The panel's height is rows × 30 + 2, so its ten rows give 302.
        ''' </summary>
        Private Const mintROW_HEIGHT As Integer = 30
        Private mobjSession As FOXSession.CSession
        Private mobjSessionStarter As FOXSession.CSessionStarter
        Private mobjCurrentUser As JalriRel.CUser
        Private ReadOnly mlblUser As Label
        Private ReadOnly mlblAccess As Label
        ''' <summary>
        ''' The top of each sub-menu row, filled by AddMenuRow and read by the *Top properties.
        ''' </summary>
        Private ReadOnly mobjMenuTops As New Dictionary(Of genmAccountPanelMenuType, Integer)

        Public Sub New()
            ' Starts 0 high, and the real height is set once all rows are added. The width, 260,
            ' is the width every row takes.
            Me.Size = New Size(260, 0)
            Me.BackColor = Color.FromArgb(45, 45, 48)
            Me.ForeColor = Color.White
            Me.BorderStyle = BorderStyle.FixedSingle
            Dim intTop As Integer = 0
            ' intTop is passed ByRef through AddRow and AddMenuRow. Each call places its row at
            ' the current top and then advances intTop by one row.
            mlblUser = AddRow("lblUser", "", Nothing, intTop)
            mlblUser.Font = New Font(Me.Font, FontStyle.Bold)
            ' Double-clicking the user name raises RequestEditPhotoEvent. The row has no click
            ' action, so it gets no hand cursor or hover highlight.
            AddHandler mlblUser.DoubleClick, Sub(s, e) RaiseEvent RequestEditPhotoEvent()
            mlblAccess = AddRow("lblAccess", "", Nothing, intTop)
            mlblAccess.ForeColor = Color.Gray
            AddMenuRow(genmAccountPanelMenuType.ExperienceLevel, "Experience Level  >", intTop)
            AddMenuRow(genmAccountPanelMenuType.Languages, "Language  >", intTop)
            AddMenuRow(genmAccountPanelMenuType.Theme, "Theme  >", intTop)
            AddRow("lnkPreferences", "Preferences...", Sub(s, e) RaiseEvent ShowPreferencesForm(), intTop)
            AddRow("lnkChangePassword", "Change Password...", Sub(s, e) RaiseEvent ChangePassword(), intTop)
            AddRow("lnkMyWebsites", "My Websites...", Sub(s, e) RaiseEvent ShowMyWebsitesForm(), intTop)
            AddRow("lnkSwitchUser", "Switch User", Sub(s, e) RaiseEvent SwitchUserClicked(), intTop)
            AddRow("lnkSignOut", "Sign Out", Sub(s, e) RaiseEvent SignOutClicked(), intTop)
            ' After the ten rows intTop is 300; the extra 2 keeps the last row clear of the single
            ' border.
            Me.Height = intTop + 2
        End Sub

        Private Function AddRow(ByVal strName As String, ByVal strText As String, ByVal objClick As EventHandler, ByRef intTop As Integer) As Label
            ' Each row takes the panel's width at this moment and is anchored left and right, so
            ' it stretches if the panel is later resized.
            Dim objLabel As New Label With {.Name = strName, .Text = strText, .Location = New Point(0, intTop), .Size = New Size(Me.Width, mintROW_HEIGHT),
                                            .TextAlign = ContentAlignment.MiddleLeft, .Padding = New Padding(10, 0, 0, 0), .Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top}
            ' Only rows with a click action get the hand cursor and hover highlight, so the two
            ' information rows stay plain.
            If objClick IsNot Nothing Then
                objLabel.Cursor = Cursors.Hand
                AddHandler objLabel.Click, objClick
                AddHandler objLabel.MouseEnter, Sub(s, e) objLabel.BackColor = Color.FromArgb(62, 62, 66)
                ' Transparent lets the panel's own dark back color show through again, undoing the
                ' highlight.
                AddHandler objLabel.MouseLeave, Sub(s, e) objLabel.BackColor = Color.Transparent
            End If
            Me.Controls.Add(objLabel)
            intTop += mintROW_HEIGHT
            Return objLabel
        End Function

        Private Sub AddMenuRow(ByVal venmMenuType As genmAccountPanelMenuType, ByVal strText As String, ByRef intTop As Integer)
            ' Recorded before AddRow advances intTop, so it is the row's own top: 60, 90 and 120
            ' for the three menus.
            mobjMenuTops(venmMenuType) = intTop
            ' The click action also raises MenuHovered, so clicking the row has the same effect as
            ' hovering over it.
            Dim objLabel As Label = AddRow("mnu" & venmMenuType.ToString(), strText, Sub(s, e) RaiseEvent MenuHovered(venmMenuType), intTop)
            ' Added alongside the highlight handler from AddRow, so entering the row both
            ' highlights it and raises MenuHovered.
            AddHandler objLabel.MouseEnter, Sub(s, e) RaiseEvent MenuHovered(venmMenuType)
        End Sub

        Public Property Session As FOXSession.CSession
            Get
                Return mobjSession
            End Get
            Set(value As FOXSession.CSession)
                mobjSession = value
                ' Setting the session also refreshes the shown user and access level from the
                ' session's CurrentUser.
                CurrentUser = If(value Is Nothing, Nothing, value.CurrentUser)
            End Set
        End Property

        Public Property SessionStarter As FOXSession.CSessionStarter
            Get
                Return mobjSessionStarter
            End Get
            Set(value As FOXSession.CSessionStarter)
                mobjSessionStarter = value
            End Set
        End Property

        ''' <summary>The user shown at the top of the panel.</summary>
        Public Property CurrentUser As JalriRel.CUser
            Get
                Return mobjCurrentUser
            End Get
            Set(value As JalriRel.CUser)
                mobjCurrentUser = value
                mlblUser.Text = If(value Is Nothing, String.Empty, value.UserName)
                ' The access level's name comes through the session's Core.AppSecurity. Session
                ' must therefore be set before a non-null user is assigned directly.
                mlblAccess.Text = If(value Is Nothing, String.Empty, mobjSession.Core.AppSecurity.UserAccessLevelNameFromType(value.UserAccessLevel))
            End Set
        End Property

        ''' <summary>Top of the experience level row (its sub panel opens beside it).</summary>
        Public ReadOnly Property ExperienceLevelTop As Integer
            Get
                ' Reads the top recorded in the constructor, for example 60 for the experience
                ' level row.
                Return mobjMenuTops(genmAccountPanelMenuType.ExperienceLevel)
            End Get
        End Property

        Public ReadOnly Property LanguageTop As Integer
            Get
                Return mobjMenuTops(genmAccountPanelMenuType.Languages)
            End Get
        End Property

        Public ReadOnly Property ThemeTop As Integer
            Get
                Return mobjMenuTops(genmAccountPanelMenuType.Theme)
            End Get
        End Property

        ''' <summary>Lets a sub panel report a new experience level through the account panel.</summary>
        Public Sub RaiseExperienceLevelChanged(ByVal venmNewExperienceLevel As genmExperienceLevel)
            ' Re-raises a new experience level from this panel, so that listeners of the account
            ' panel receive it.
            RaiseEvent ExperienceLevelChanged(venmNewExperienceLevel)
        End Sub

    End Class

    ''' <summary>
    ''' A sub panel of the account panel: the experience levels, the languages or the themes. A
    ''' click applies the choice: a theme is kept in the user's preferences and switched to, a
    ''' language is loaded, an experience level is handed to the main form.
    ''' </summary>
    Public Class ucAccountSubPanel
        Inherits UserControl

        Public Event ExperienceLevelChanged(ByVal venmNewExperienceLevel As genmExperienceLevel)

        Private Const mintROW_HEIGHT As Integer = 28
        Private mobjSession As FOXSession.CSession
        Private mobjSessionStarter As FOXSession.CSessionStarter
        ''' <summary>
        ''' Defaults to Theme, so a sub panel lists the themes until MenuType is set.
        ''' </summary>
        Private mvenmMenuType As genmAccountPanelMenuType = genmAccountPanelMenuType.Theme

        Public Sub New()
            ' Starts one row high; BuildRows resizes it to fit its rows.
            Me.Size = New Size(200, mintROW_HEIGHT)
            Me.BackColor = Color.FromArgb(45, 45, 48)
            Me.ForeColor = Color.White
            Me.BorderStyle = BorderStyle.FixedSingle
        End Sub

        Public Property Session As FOXSession.CSession
            Get
                Return mobjSession
            End Get
            Set(value As FOXSession.CSession)
                mobjSession = value
                ' Each of the three setters rebuilds the rows, so the order they are set in
                ' doesn't matter: the last one set sees all three.
                BuildRows()
            End Set
        End Property

        Public Property SessionStarter As FOXSession.CSessionStarter
            Get
                Return mobjSessionStarter
            End Get
            Set(value As FOXSession.CSessionStarter)
                mobjSessionStarter = value
                BuildRows()
            End Set
        End Property

        Public Property MenuType As genmAccountPanelMenuType
            Get
                Return mvenmMenuType
            End Get
            Set(value As genmAccountPanelMenuType)
                mvenmMenuType = value
                BuildRows()
            End Set
        End Property

        ''' <summary>The choices shown (text, value), with the current one checked.</summary>
        Private Sub BuildRows()
            ' Old rows are removed before new ones are added, so a rebuild never stacks rows
            ' twice.
            Me.Controls.Clear()
            ' Each choice pairs its display text with the value Choose receives. objCurrent holds
            ' the value to check and stays Nothing when it can't be found.
            Dim objChoices As New List(Of KeyValuePair(Of String, Object))
            Dim objCurrent As Object = Nothing
            Select Case mvenmMenuType
                Case genmAccountPanelMenuType.ExperienceLevel
                    For Each venm As genmExperienceLevel In {genmExperienceLevel.Beginner, genmExperienceLevel.Intermediate, genmExperienceLevel.Advanced}
                        objChoices.Add(New KeyValuePair(Of String, Object)(ChoiceName(venm), venm))
                    Next
                    ' The current level comes from the user's stored preference value, which
                    ' IsCurrent compares as a number.
                    If mobjSession IsNot Nothing AndAlso mobjSession.CurrentUser IsNot Nothing Then objCurrent = mobjSession.CurrentUser.FTOPrefVal(genmFTO.Experience_Level)
                Case genmAccountPanelMenuType.Languages
                    If mobjSession IsNot Nothing AndAlso mobjSession.LanguageEngine IsNot Nothing Then
                        For Each objDef As FOXLanguage.CLanguageDef In mobjSession.LanguageEngine.LanguageDefs
                            ' Only enabled languages are offered. Each one is shown and chosen by
                            ' its name.
                            If objDef.Enabled Then objChoices.Add(New KeyValuePair(Of String, Object)(objDef.Name, objDef.Name))
                        Next
                        objCurrent = mobjSession.LanguageEngine.CurrentLanguage
                    End If
                Case Else
                    For Each venm As genmAppThemes In {genmAppThemes.eAT_Blue, genmAppThemes.Dark, genmAppThemes.eThemeLight_Foxtrot, genmAppThemes.aptGrayOnGrayMono}
                        objChoices.Add(New KeyValuePair(Of String, Object)(ChoiceName(venm), venm))
                    Next
                    ' The current theme is taken from the session starter's live theme, not from
                    ' the user's saved preference.
                    If mobjSessionStarter IsNot Nothing AndAlso mobjSessionStarter.Theme IsNot Nothing Then objCurrent = mobjSessionStarter.Theme.ThemeType
            End Select
            Dim intTop As Integer = 0
            For Each objChoice As KeyValuePair(Of String, Object) In objChoices
                Dim objValue As Object = objChoice.Value
                Dim blnCurrent As Boolean = IsCurrent(objValue, objCurrent)
                ' The name drops spaces, for example optBeginner. The current choice is prefixed
                ' with a check and the others with spaces, so the texts line up.
                Dim objLabel As New Label With {.Name = "opt" & objChoice.Key.Replace(" ", ""), .Text = If(blnCurrent, "✓ ", "   ") & objChoice.Key, .Location = New Point(0, intTop),
                                                .Size = New Size(Me.Width, mintROW_HEIGHT), .TextAlign = ContentAlignment.MiddleLeft, .Cursor = Cursors.Hand, .Tag = objValue}
                ' objValue is declared inside the loop, so each lambda captures its own row's
                ' value.
                AddHandler objLabel.Click, Sub(s, e) Choose(objValue)
                Me.Controls.Add(objLabel)
                intTop += mintROW_HEIGHT
            Next
            ' With no choices (such as when no language engine is present), the panel still keeps
            ' one row's height: Math.Max(0, 28) + 2 = 30. Three choices give 84 + 2 = 86.
            Me.Height = Math.Max(intTop, mintROW_HEIGHT) + 2
        End Sub

        ''' <summary>Applies one choice of the panel.</summary>
        Public Sub Choose(ByVal objValue As Object)
            Select Case mvenmMenuType
                Case genmAccountPanelMenuType.ExperienceLevel
                    ' The experience level is not applied here; it is only handed on through the
                    ' event.
                    RaiseEvent ExperienceLevelChanged(CType(objValue, genmExperienceLevel))
                Case genmAccountPanelMenuType.Languages
                    If mobjSession IsNot Nothing AndAlso mobjSession.LanguageEngine IsNot Nothing Then mobjSession.LanguageEngine.SetLanguage(CStr(objValue), False)
                Case Else
                    Dim venmTheme As genmAppThemes = CType(objValue, genmAppThemes)
                    If mobjSession IsNot Nothing AndAlso mobjSession.CurrentUser IsNot Nothing Then
                        ' Saves the theme as its integer value in the user's preference and writes
                        ' that preference, then switches the running theme. Each part is skipped
                        ' on its own if its object is missing.
                        mobjSession.CurrentUser.FTOPref(genmFTO.Current_Theme).SetValue(CInt(venmTheme), True)
                        mobjSession.CurrentUser.WriteFTOPrefValue(genmFTO.Current_Theme)
                    End If
                    If mobjSessionStarter IsNot Nothing AndAlso mobjSessionStarter.Theme IsNot Nothing Then mobjSessionStarter.Theme.SwitchTheme(venmTheme, True)
            End Select
            ' Rebuilds so the check mark moves to the new current choice. For an experience level
            ' it moves only once the stored preference has changed.
            BuildRows()
        End Sub

        Private Shared Function IsCurrent(ByVal objValue As Object, ByVal objCurrent As Object) As Boolean
            ' No current value (Nothing or a database null) means no row is checked.
            If objCurrent Is Nothing OrElse TypeOf objCurrent Is DBNull Then Return False
            ' String values, which are the languages, match ignoring case.
            If TypeOf objValue Is String Then Return String.Equals(CStr(objValue), CStr(objCurrent), StringComparison.OrdinalIgnoreCase)
            ' Enum values compare as integers, and a non-numeric current value matches nothing.
            Return IsNumeric(objCurrent) AndAlso CInt(objValue) = CInt(objCurrent)
        End Function

        ''' <summary>
        ''' The name a theme, an experience level (as the welcome page offers them) or a start view
        ''' is shown under in the account panel and the preferences.
        ''' </summary>
        Friend Shared Function ChoiceName(ByVal objChoice As Object) As String
            If TypeOf objChoice Is genmExperienceLevel Then
                Select Case CType(objChoice, genmExperienceLevel)
                    Case genmExperienceLevel.Beginner : Return "Beginner"
                    Case genmExperienceLevel.Intermediate : Return "Intermediate"
                    Case genmExperienceLevel.Advanced : Return "Advanced"
                End Select
            ElseIf TypeOf objChoice Is genmStartupView Then
                Select Case CType(objChoice, genmStartupView)
                    Case genmStartupView.Options : Return "Home screen"
                    Case genmStartupView.LastDoc : Return "Last botflow"
                    Case genmStartupView.OpenWindow : Return "Open botflow dialog"
                    Case genmStartupView.enumOpenNewBotflow : Return "New botflow"
                End Select
            ElseIf TypeOf objChoice Is genmAppThemes Then
                Select Case CType(objChoice, genmAppThemes)
                    Case genmAppThemes.Dark : Return "Dark"
                    Case genmAppThemes.eThemeLight_Foxtrot : Return "Light"
                    Case genmAppThemes.aptGrayOnGrayMono : Return "Gray"
                    ' Blue, and any theme not listed here, shows as Blue.
                    Case Else : Return "Blue"
                End Select
            End If
            ' Anything else, including a level or start view not listed above, falls through to
            ' CStr, which gives an enum value's number.
            Return CStr(objChoice)
        End Function

    End Class

End Namespace
