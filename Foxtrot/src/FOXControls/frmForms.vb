' Holds several small forms the main program uses: a hidden message listener that runs command
' lines sent by other programs, the About box, the preferences dialog, and two notices hosted
' inside the splash screen. The listener stays a real top-level window with a known caption, but
' it is off screen and fully transparent. WndProc unpacks each WM_COPYDATA message and passes its
' text to the session's command-line handler. The About box and the two notices rebuild their
' whole text whenever an input property changes, so those setters can be called in any order. The
' preferences dialog loads the current user's values when Session is set, and on OK writes them
' back, applies the theme and notifies the session.
Option Explicit On

Namespace Global.FOXControls

    ''' <summary>
    ''' The window other programs find the running main program by: a top-level window with the
    ''' listener caption (the instance count of the bot manager looks for it). A command line sent
    ''' to it (WM_COPYDATA) is carried out by the session, as if given at start.
    ''' </summary>
    Public Class frmMessageListener
        Inherits Form

        ''' <summary>
        ''' Other programs locate the listener by this caption, so changing either string changes
        ''' what they must look for.
        ''' </summary>
        Public Const LISTENER_CAPTION As String = "Foxtrot RPA Message Listener"
        Public Const LISTENER_CAPTION_FOXTROTX As String = "FoxtrotOne (FoxtrotX) Message Listener"
        ''' <summary>
        ''' The Win32 message number for WM_COPYDATA.
        ''' </summary>
        Private Const WM_COPYDATA As Integer = &H4A

        Private mobjSession As FOXSession.CSession

        <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)>
        Private Structure COPYDATASTRUCT
            Public dwData As IntPtr
            Public cbData As Integer
            Public lpData As IntPtr
        End Structure

        Public Sub New()
            Me.Text = LISTENER_CAPTION
            Me.ShowInTaskbar = False
            Me.FormBorderStyle = FormBorderStyle.None
            Me.StartPosition = FormStartPosition.Manual
            Me.Size = New Size(1, 1)
            ' A borderless, 1 by 1 pixel, fully transparent window placed off screen and kept out
            ' of the taskbar. It exists and keeps its caption for lookup without being seen.
            Me.Location = New Point(-32000, -32000)
            Me.Opacity = 0
        End Sub

        Public Property Session As FOXSession.CSession
            Get
                Return mobjSession
            End Get
            Set(value As FOXSession.CSession)
                mobjSession = value
                ' The caption switches to LISTENER_CAPTION_FOXTROTX only when a session is set and
                ' gblnFoxtrotX is on. Nothing here ever switches it back.
                If value IsNot Nothing AndAlso Global.Foxtrot.modPCLicense.gblnFoxtrotX Then Me.Text = LISTENER_CAPTION_FOXTROTX
            End Set
        End Property

        ''' <summary>Carries out a command line received from another program. False when the session cannot.</summary>
        Public Function ReceiveCommand(ByVal strCommandLine As String) As Boolean
            ' A missing session, a missing command-line handler or blank input each return False
            ' without running anything.
            If mobjSession Is Nothing OrElse mobjSession.CommandLine Is Nothing OrElse String.IsNullOrWhiteSpace(strCommandLine) Then Return False
            ' Surrounding whitespace is removed before the line is passed on, and the handler's
            ' own result is returned.
            Return mobjSession.CommandLine.ExecuteCommandLine(strCommandLine.Trim())
        End Function

        Protected Overrides Sub WndProc(ByRef m As Message)
            ' Any other message, or a WM_COPYDATA whose LParam is zero, goes to the base handler.
            If m.Msg = WM_COPYDATA AndAlso m.LParam <> IntPtr.Zero Then
                Dim objData As COPYDATASTRUCT = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(m.LParam, GetType(COPYDATASTRUCT)), COPYDATASTRUCT)
                ' Data with a zero pointer or no bytes also falls through to the base handler
                ' instead of being answered here.
                If objData.lpData <> IntPtr.Zero AndAlso objData.cbData > 0 Then
                    ' The bytes are read as UTF-16, so the character count is cbData \ 2, and
                    ' trailing null characters are then removed. Example: "run x" sent with its
                    ' terminator is 12 bytes, read as 6 characters and trimmed to 5. The sender
                    ' gets 1 when the command ran and 0 when it did not.
                    m.Result = New IntPtr(If(ReceiveCommand(System.Runtime.InteropServices.Marshal.PtrToStringUni(objData.lpData, objData.cbData \ 2).TrimEnd(Chr(0))), 1, 0))
                    ' Returning here keeps the base handler from overwriting the result just set.
                    Exit Sub
                End If
            End If
            MyBase.WndProc(m)
        End Sub

    End Class

    ''' <summary>FOXControls.frmMsgListener: the message listener as the main form creates it.</summary>
    Public Class frmMsgListener
        Inherits frmMessageListener
    End Class

    ''' <summary>The About box: product, version, licence edition and the signed-in user.</summary>
    Public Class frmAbout
        Inherits Form

        Private ReadOnly mpicLogo As PictureBox
        Private ReadOnly mlblInfo As Label
        Private mobjSession As FOXSession.CSession
        ''' <summary>
        ''' Only adds " (Bot)" after the product name on the first line of the text.
        ''' </summary>
        Private mblnBotMode As Boolean

        Public Sub New()
            Me.Text = "About"
            Me.Size = New Size(480, 340)
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.StartPosition = FormStartPosition.CenterParent
            Me.BackColor = Color.FromArgb(0, 51, 102)
            Me.ForeColor = Color.White
            mpicLogo = New PictureBox With {.Dock = DockStyle.Top, .Height = 130, .SizeMode = PictureBoxSizeMode.Zoom}
            mlblInfo = New Label With {.Name = "lblInfo", .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.TopCenter, .Padding = New Padding(10)}
            Dim btnOk As New Button With {.Name = "btnOk", .Text = "OK", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK, .ForeColor = Color.Black, .BackColor = SystemColors.Control}
            ' Docked controls are laid out from the last added to the first. The button therefore
            ' takes the bottom, the logo the top, and the label, added first, fills whatever space
            ' remains.
            Me.Controls.Add(mlblInfo)
            Me.Controls.Add(mpicLogo)
            Me.Controls.Add(btnOk)
            Me.AcceptButton = btnOk
        End Sub

        Public Property FoxtrotLogo As Image
            Get
                Return mpicLogo.Image
            End Get
            Set(value As Image)
                mpicLogo.Image = value
            End Set
        End Property

        Public Property BotMode As Boolean
            Get
                Return mblnBotMode
            End Get
            Set(value As Boolean)
                mblnBotMode = value
                ' Both this setter and Session rebuild the whole text, so the order in which they
                ' are set does not matter.
                ShowInfo()
            End Set
        End Property

        Public Property Session As FOXSession.CSession
            Get
                Return mobjSession
            End Get
            Set(value As FOXSession.CSession)
                mobjSession = value
                ShowInfo()
            End Set
        End Property

        ''' <summary>The text the box shows.</summary>
        Public ReadOnly Property Info As String
            Get
                Return mlblInfo.Text
            End Get
        End Property

        Private Sub ShowInfo()
            ' These two lines are always shown, and the version is read from the running program.
            Dim objLines As New List(Of String) From {FOXConstants.modConstants_ProductInfo.gstrPRODUCT_NAME_FOXTROT & If(mblnBotMode, " (Bot)", String.Empty),
                                                      "Version " & FOXClientLicense.CVersionInfo.FromRunningProgram().ToString()}
            If mobjSession IsNot Nothing Then
                ' A missing activation helper is treated like a missing edition and gives the "No
                ' licence verified" line.
                Dim objEdition As FOXClientLicense.CEdition = If(mobjSession.LicenseActivationHelper Is Nothing, Nothing, mobjSession.LicenseActivationHelper.Edition)
                objLines.Add(If(objEdition Is Nothing, "No licence verified", "Edition: " & objEdition.PublicName))
                ' The user line appears only when a user is signed in. With no session at all,
                ' only the two product lines are shown.
                If mobjSession.CurrentUser IsNot Nothing Then objLines.Add("User: " & mobjSession.CurrentUser.UserName)
            End If
            mlblInfo.Text = String.Join(vbCrLf, objLines)
        End Sub

    End Class

    ''' <summary>
    ''' The user's preferences: theme, start view, experience level, stay on top and the
    ''' encryption folder. OK keeps them in the user's preferences (configuration database),
    ''' switches to the chosen theme and tells the session (PrefsSaved).
    ''' </summary>
    Public Class frmPreferences
        Inherits Form

        Private mobjSession As FOXSession.CSession
        ''' <summary>
        ''' Only used when OK is pressed. With no theme set, the chosen theme is still saved but not
        ''' applied.
        ''' </summary>
        Private mobjTheme As FOXThemes.CTheme
        Private ReadOnly mcboTheme As ComboBox
        Private ReadOnly mcboStartupView As ComboBox
        Private ReadOnly mcboExperience As ComboBox
        Private ReadOnly mchkStayOnTop As CheckBox
        Private ReadOnly mtxtEncryptionFolder As TextBox

        Public Sub New()
            Me.Text = "Preferences"
            Me.Size = New Size(480, 300)
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterParent
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Dim objTable As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .Padding = New Padding(10)}
            objTable.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 150))
            objTable.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
            ' Each combo holds the enum values themselves, so CInt of SelectedItem gives back the
            ' number that is stored.
            mcboTheme = NewCombo("cboTheme", {genmAppThemes.eAT_Blue, genmAppThemes.Dark, genmAppThemes.eThemeLight_Foxtrot, genmAppThemes.aptGrayOnGrayMono})
            mcboStartupView = NewCombo("cboStartupView", {genmStartupView.Options, genmStartupView.LastDoc, genmStartupView.OpenWindow, genmStartupView.enumOpenNewBotflow})
            mcboExperience = NewCombo("cboExperienceLevel", {genmExperienceLevel.Beginner, genmExperienceLevel.Intermediate, genmExperienceLevel.Advanced})
            mchkStayOnTop = New CheckBox With {.Name = "chkStayOnTop", .Text = "Keep the main window on top", .AutoSize = True}
            mtxtEncryptionFolder = New TextBox With {.Name = "txtEncryptionFolder", .Dock = DockStyle.Fill}
            AddRow(objTable, "Theme", mcboTheme)
            AddRow(objTable, "Start with", mcboStartupView)
            AddRow(objTable, "Experience level", mcboExperience)
            AddRow(objTable, "Window", mchkStayOnTop)
            AddRow(objTable, "Encryption folder", mtxtEncryptionFolder)
            ' Right-to-left flow puts Cancel, added first, at the right edge with OK to its left.
            Dim objButtons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 40, .FlowDirection = FlowDirection.RightToLeft}
            Dim btnCancel As New Button With {.Name = "btnCancel", .Text = "Cancel", .DialogResult = DialogResult.Cancel}
            Dim btnOk As New Button With {.Name = "btnOk", .Text = "OK"}
            ' OK has no DialogResult of its own, so the preferences are saved before the dialog
            ' reports OK.
            AddHandler btnOk.Click, Sub(s, e)
                                        SavePreferences()
                                        Me.DialogResult = DialogResult.OK
                                        Me.Close()
                                    End Sub
            objButtons.Controls.Add(btnCancel)
            objButtons.Controls.Add(btnOk)
            ' The table is added before the button strip, so the strip docks to the bottom first
            ' and the table fills the rest.
            Me.Controls.Add(objTable)
            Me.Controls.Add(objButtons)
            Me.AcceptButton = btnOk
            Me.CancelButton = btnCancel
        End Sub

        Private Shared Function NewCombo(ByVal strName As String, ByVal objValues As IEnumerable) As ComboBox
            Dim objCombo As New ComboBox With {.Name = strName, .DropDownStyle = ComboBoxStyle.DropDownList, .Dock = DockStyle.Fill, .FormattingEnabled = True}
            ' Only the displayed text changes, while each item itself stays an enum value.
            AddHandler objCombo.Format, Sub(s, e) e.Value = ucAccountSubPanel.ChoiceName(e.ListItem)
            For Each objValue As Object In objValues
                objCombo.Items.Add(objValue)
            Next
            Return objCombo
        End Function

        Private Shared Sub AddRow(ByVal objTable As TableLayoutPanel, ByVal strLabel As String, ByVal objControl As Control)
            objTable.Controls.Add(New Label With {.Text = strLabel, .AutoSize = True, .Anchor = AnchorStyles.Left})
            objTable.Controls.Add(objControl)
        End Sub

        Public Property Session As FOXSession.CSession
            Get
                Return mobjSession
            End Get
            Set(value As FOXSession.CSession)
                mobjSession = value
                ' Loading here shows the user's values as soon as the session is set. With no
                ' session or no user, the controls keep their defaults.
                LoadPreferences()
            End Set
        End Property

        ''' <summary>The theme switched to when the preferences are saved (the main form's).</summary>
        Public Property Theme As FOXThemes.CTheme
            Get
                Return mobjTheme
            End Get
            Set(value As FOXThemes.CTheme)
                mobjTheme = value
            End Set
        End Property

        Public ReadOnly Property ThemeCombo As ComboBox
            Get
                Return mcboTheme
            End Get
        End Property

        Public ReadOnly Property StartupViewCombo As ComboBox
            Get
                Return mcboStartupView
            End Get
        End Property

        Public ReadOnly Property ExperienceLevelCombo As ComboBox
            Get
                Return mcboExperience
            End Get
        End Property

        Public ReadOnly Property StayOnTopCheck As CheckBox
            Get
                Return mchkStayOnTop
            End Get
        End Property

        Public ReadOnly Property EncryptionFolderText As TextBox
            Get
                Return mtxtEncryptionFolder
            End Get
        End Property

        Private Sub LoadPreferences()
            If mobjSession Is Nothing OrElse mobjSession.CurrentUser Is Nothing Then Exit Sub
            With mobjSession.CurrentUser
                SelectValue(mcboTheme, .FTOPrefVal(genmFTO.Current_Theme))
                SelectValue(mcboStartupView, .FTOPrefVal(genmFTO.Startup_View_Mode))
                SelectValue(mcboExperience, .FTOPrefVal(genmFTO.Experience_Level))
                ' Appending "" turns a missing value into text before Val reads it. The box is
                ' ticked only when the stored number equals Yes.
                mchkStayOnTop.Checked = (CInt(Val(.FTOPrefVal(genmFTO.Stay_On_Top_Preference) & "")) = CInt(genmStayOnTopPreference.Yes))
                mtxtEncryptionFolder.Text = CStr(.FTOPrefVal(genmFTO.ftoGEN_ENCRYPTION_FOLDER) & "")
            End With
        End Sub

        Private Shared Sub SelectValue(ByVal objCombo As ComboBox, ByVal objValue As Object)
            For Each objItem As Object In objCombo.Items
                ' Items are compared by integer value, so a stored value that is not numeric never
                ' matches.
                If IsNumeric(objValue) AndAlso CInt(objItem) = CInt(objValue) Then
                    objCombo.SelectedItem = objItem
                    Exit Sub
                End If
            Next
            ' With no match the first item is chosen, for example eAT_Blue for the theme. After
            ' loading, every combo therefore has a selection for SavePreferences to convert.
            If objCombo.Items.Count > 0 Then objCombo.SelectedIndex = 0
        End Sub

        ''' <summary>Keeps the choices in the user's preferences and applies the theme.</summary>
        Public Sub SavePreferences()
            ' With no user nothing is saved, the theme is not switched and the session is not
            ' told, yet the dialog still closes with OK.
            If mobjSession Is Nothing OrElse mobjSession.CurrentUser Is Nothing Then Exit Sub
            With mobjSession.CurrentUser
                SaveValue(genmFTO.Current_Theme, CInt(mcboTheme.SelectedItem))
                SaveValue(genmFTO.Startup_View_Mode, CInt(mcboStartupView.SelectedItem))
                SaveValue(genmFTO.Experience_Level, CInt(mcboExperience.SelectedItem))
                ' The check box is stored as one of two enum values rather than as a Boolean.
                SaveValue(genmFTO.Stay_On_Top_Preference, CInt(If(mchkStayOnTop.Checked, genmStayOnTopPreference.Yes, genmStayOnTopPreference.Off)))
                SaveValue(genmFTO.ftoGEN_ENCRYPTION_FOLDER, mtxtEncryptionFolder.Text)
            End With
            mobjSession.StayOnTop = mchkStayOnTop.Checked
            If mobjTheme IsNot Nothing AndAlso mcboTheme.SelectedItem IsNot Nothing Then mobjTheme.SwitchTheme(CType(mcboTheme.SelectedItem, genmAppThemes), True)
            ' Called last, once every value is written, StayOnTop is set and the theme is
            ' switched, so the session sees the final state.
            mobjSession.OnPrefsSaved()
        End Sub

        Private Sub SaveValue(ByVal venmPref As genmFTO, ByVal objValue As Object)
            With mobjSession.CurrentUser
                ' A preference with no entry for the user is skipped silently. Each of the others
                ' is set and then written on its own.
                If .FTOPref(venmPref) Is Nothing Then Exit Sub
                .FTOPref(venmPref).SetValue(objValue, True)
                .WriteFTOPrefValue(venmPref)
            End With
        End Sub

    End Class

    ''' <summary>The notice that the licence server cannot be reached (shown in the splash screen).</summary>
    Public Class frmMsg_Offline
        Inherits Form

        Public Sub New()
            ' Not top-level, so it can sit inside another form as a child control that fills it.
            Me.TopLevel = False
            Me.FormBorderStyle = FormBorderStyle.None
            Me.Dock = DockStyle.Fill
            Me.BackColor = Color.FromArgb(0, 51, 102)
            Me.Controls.Add(New Label With {.Name = "lblMessage", .Dock = DockStyle.Fill, .ForeColor = Color.White, .TextAlign = ContentAlignment.MiddleCenter,
                                            .Text = "The licence server cannot be reached. " & FOXConstants.modConstants_ProductInfo.gstrPRODUCT_NAME_FOXTROT & " works offline until it can."})
        End Sub

    End Class

    ''' <summary>The notice that this version may not run under the licence (shown in the splash screen).</summary>
    Public Class frmMsg_UnauthorizedVersion
        Inherits Form

        Private ReadOnly mlblMessage As Label
        Private mobjCurrent As FOXClientLicense.CVersionInfo
        Private mobjLastAllowed As FOXClientLicense.CVersionInfo

        Public Sub New()
            Me.TopLevel = False
            Me.FormBorderStyle = FormBorderStyle.None
            Me.Dock = DockStyle.Fill
            Me.BackColor = Color.FromArgb(0, 51, 102)
            mlblMessage = New Label With {.Name = "lblMessage", .Dock = DockStyle.Fill, .ForeColor = Color.White, .TextAlign = ContentAlignment.MiddleCenter}
            Me.Controls.Add(mlblMessage)
        End Sub

        Public Property CurrentVersionInfo As FOXClientLicense.CVersionInfo
            Get
                Return mobjCurrent
            End Get
            Set(value As FOXClientLicense.CVersionInfo)
                mobjCurrent = value
                ' Each setter rebuilds the message, so the two versions can be set in either
                ' order.
                ShowMessage()
            End Set
        End Property

        Public Property LastAllowedOfficialVersionInfo As FOXClientLicense.CVersionInfo
            Get
                Return mobjLastAllowed
            End Get
            Set(value As FOXClientLicense.CVersionInfo)
                mobjLastAllowed = value
                ShowMessage()
            End Set
        End Property

        Private Sub ShowMessage()
            ' Either version may be Nothing. A missing current version shows as "?", and without a
            ' newest covered version the second sentence is left out.
            mlblMessage.Text = "Version " & If(mobjCurrent Is Nothing, "?", mobjCurrent.ToString()) & " is not covered by your licence." &
                               If(mobjLastAllowed Is Nothing, String.Empty, vbCrLf & "The newest version it covers is " & mobjLastAllowed.ToString() & ".")
        End Sub

    End Class

End Namespace
