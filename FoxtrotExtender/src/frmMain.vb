Imports EvlaRo
Imports FTScriptProject
Imports GalvoTra
Imports JalriRel

''' <summary>
''' The hidden listener window of Foxtrot Extender (the application's main form). It holds the
''' tray icon and its menu, reads the user's prefs and the script project through CHelper, hands
''' every new top-level window (shell hook) to CNewWindowQueueThread, puts a panel on each window
''' the queue matches to a package button, and removes that panel when its window is destroyed.
''' </summary>
Public Class frmMain
    Inherits Form

#Region "Global Class Objects"

    Private Const HSHELL_WINDOWCREATED As Integer = 1
    Private Const HSHELL_WINDOWDESTROYED As Integer = 2

    Private mobjDiagnostics As CDiag = Nothing
    Private mobjHelper As CHelper = Nothing
    Private mobjFTWin32 As FTWin32.CWin32Helper = Nothing
    Private mobjUser As CUser = Nothing
    Private mobjScriptProject As CScriptProject = Nothing
    Private mobjPanels As CPanels = Nothing
    Private mobjIcons As ImageList = Nothing
    Private WithEvents mobjNewWindowQueueThread As CNewWindowQueueThread = Nothing
    Private WithEvents mobjNotifyIcon As NotifyIcon = Nothing
    Private WithEvents mfrmOptions As frmOptions = Nothing

    Private mintShellHookMsg As Integer = 0
    Private mblnScriptProjectLoaded As Boolean = False

#End Region

#Region "Constructor"

    Public Sub New()
        Me.Text = gstrMSG_LISTENER_FORM_TITLE
        Me.ShowInTaskbar = False
        Me.FormBorderStyle = FormBorderStyle.FixedToolWindow
        Me.WindowState = FormWindowState.Minimized
    End Sub

#End Region

#Region "Form Events"

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim blnPrefsEmpty As Boolean = False

        Try
            mobjDiagnostics = New CDiag
            mobjFTWin32 = New FTWin32.CWin32Helper
            mobjFTWin32.Diagnostics = mobjDiagnostics

            'Tray icon and its menu
            mobjHelper = New CHelper
            mobjHelper.Diagnostics = mobjDiagnostics
            mobjNotifyIcon = New NotifyIcon
            mobjHelper.NotifyIcon = mobjNotifyIcon
            With mobjNotifyIcon
                .Text = mobjHelper.GetProductName()
                .Icon = mobjHelper.GetIcon(If(gblnALVITRO_BRINOVO_BUILD, CEnums.enum_IconType.enmIconType_Alvitro, CEnums.enum_IconType.enmIconType_FoxtrotX))
                .ContextMenuStrip = New ContextMenuStrip
                .ContextMenuStrip.Items.Add("Options...", My.Resources.PNG_Options, AddressOf mnuOptions_Click)
                .ContextMenuStrip.Items.Add("Diagnostics...", Nothing, AddressOf mnuDiagnostics_Click)
                .ContextMenuStrip.Items.Add("About...", My.Resources.PNG_Help, AddressOf mnuAbout_Click)
                .ContextMenuStrip.Items.Add(New ToolStripSeparator)
                .ContextMenuStrip.Items.Add("Exit", Nothing, AddressOf mnuExit_Click)
                .Visible = True
            End With
            gstrHelpFilePath = mobjHelper.GetLocalExePath & "\" & gstrHELP_FILENAME

            'Images of the package buttons' preset icons, by icon number
            mobjIcons = New ImageList
            For intIcon As Integer = 0 To [Enum].GetValues(GetType(genmPackagePresetIcons)).Cast(Of Integer).Max()
                mobjIcons.Images.Add(New Bitmap(16, 16))
            Next

            'User and prefs
            mobjUser = New CUser
            mobjHelper.InitalizeUserObject(mobjUser)
            mobjHelper.SetUserRunSettingsPrefs(mobjUser)
            mobjHelper.User = mobjUser
            mobjHelper.ReadFoxtrotExtenderPrefs(mobjUser, blnPrefsEmpty)

            'Panels and the queue of new windows
            mobjPanels = New CPanels
            mobjNewWindowQueueThread = New CNewWindowQueueThread(mobjDiagnostics, mobjScriptProject)
            LoadScriptProject()

            'New top-level windows arrive as shell hook messages
            mintShellHookMsg = RegisterWindowMessage("SHELLHOOK")
            RegisterShellHookWindow(Me.Handle)

            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Listener started -> mintShellHookMsg = " & mintShellHookMsg & ", Script Project loaded = " & mblnScriptProjectLoaded)
            End If

            'No prefs yet: let the user choose the script project
            If blnPrefsEmpty Then BeginInvoke(New MethodInvoker(AddressOf ShowOptions))

        Catch ex As Exception
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & ex.ToString & "'")
            End If
        End Try
    End Sub

    Private Sub frmMain_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Me.Visible = False
    End Sub

    Private Sub frmMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        On Error Resume Next
        DeregisterShellHookWindow(Me.Handle)
        mobjNewWindowQueueThread.ProcessWindowHandles = False
        mobjPanels.Clear()
        mobjHelper.CloseScriptProject(mobjScriptProject)
        mobjNotifyIcon.Visible = False
        mobjNotifyIcon.Dispose()
    End Sub

    ''' <summary>
    ''' Shell hook messages: a created window goes to the queue (while a project is loaded), a
    ''' destroyed one loses its panel.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        If mintShellHookMsg <> 0 AndAlso m.Msg = mintShellHookMsg Then
            Select Case m.WParam.ToInt32()
                Case HSHELL_WINDOWCREATED
                    If mblnScriptProjectLoaded Then mobjNewWindowQueueThread.AddWindowHandle(m.LParam)
                Case HSHELL_WINDOWDESTROYED
                    BeginInvoke(New Action(Of Integer)(AddressOf RemovePanel), m.LParam.ToInt32())
            End Select
        End If
        MyBase.WndProc(m)
    End Sub

#End Region

#Region "Script Project"

    ''' <summary>
    ''' Reads the script project named in the user's prefs and hands it to the helper and the
    ''' queue; windows are matched only while one is loaded.
    ''' </summary>
    Private Sub LoadScriptProject()
        Dim strScriptProjectPath As String

        mblnScriptProjectLoaded = False
        mobjScriptProject = New CScriptProject
        mobjScriptProject.Diagnostics = mobjDiagnostics
        mobjScriptProject.CurrentUser = mobjUser
        mobjScriptProject.RunSettings = New CRunSettings

        strScriptProjectPath = mobjHelper.AdjustScriptProjectPath(CStr(mobjUser.FTXPref(genmFTX.enmFTX_ScriptProjectPath).Value))
        mblnScriptProjectLoaded = mobjHelper.ReadScriptProject(strScriptProjectPath, mobjScriptProject)

        mobjHelper.ScriptProject = mobjScriptProject
        mobjNewWindowQueueThread.ScriptProject = mobjScriptProject
        mobjNewWindowQueueThread.ProcessWindowHandles = True
    End Sub

    ''' <summary>
    ''' Options saved a new project path or new menu settings: drop the panels and read the project
    ''' again.
    ''' </summary>
    Private Sub mfrmOptions_RefreshScriptProject() Handles mfrmOptions.RefreshScriptProject
        mblnScriptProjectLoaded = False
        mobjNewWindowQueueThread.ProcessWindowHandles = False
        mobjPanels.Clear()
        mobjHelper.CloseScriptProject(mobjScriptProject)
        LoadScriptProject()
    End Sub

#End Region

#Region "Panels"

    ''' <summary>
    ''' Raised on the queue's worker thread; the panel is made on this form's thread.
    ''' </summary>
    Private Sub mobjNewWindowQueueThread_DetectedNewWindow(ByVal hwndNewAppWindow As IntPtr, ByRef objPkgBtn As CPackage_Button) Handles mobjNewWindowQueueThread.DetectedNewWindow
        BeginInvoke(New Action(Of IntPtr, CPackage_Button)(AddressOf AddPanel), hwndNewAppWindow, objPkgBtn)
    End Sub

    Private Sub AddPanel(ByVal hwndTargetApp As IntPtr, ByVal objPkgBtn As CPackage_Button)
        Dim strKey As String = hwndTargetApp.ToInt32().ToString()
        Dim frmNewPanel As frmPanel
        Dim objPanel As CPanel

        Try
            If mobjPanels.ItemExists(strKey) Then Exit Sub

            frmNewPanel = New frmPanel
            With frmNewPanel
                .Diagnostics = mobjDiagnostics
                .Helper = mobjHelper
                .Panels = mobjPanels
                .FTX_ScriptProject = mobjScriptProject
                .FTX_PkgBtn = objPkgBtn
                .FTX_ImageList = mobjIcons
                .FTX_TargetAppHandle = hwndTargetApp.ToInt32()
                .InitializeForm()
            End With

            objPanel = New CPanel
            With objPanel
                .PanelForm = frmNewPanel
                .FTXButtonFormHandle = frmNewPanel.Handle
                .FTX_Form_CreatedTime = Now
                .FTX_PkgBtn = objPkgBtn
                .FTX_TargetAppHandle = hwndTargetApp.ToInt32()
                .FTX_TargetAppTopParentHandle = mobjFTWin32.GetTopAppWindow(hwndTargetApp).ToInt32()
            End With
            mobjPanels.Add(strKey, objPanel)

            frmNewPanel.Show()

            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Panel for Window (" & Hex(hwndTargetApp.ToInt32()) & ") -> Button Desc='" & objPkgBtn.ButtonDescription & "' -> Position " & objPanel.PanelPosition)
            End If
        Catch ex As Exception
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & ex.ToString & "'")
            End If
        End Try
    End Sub

    Private Sub RemovePanel(ByVal intWindowHandle As Integer)
        Dim objPanel As CPanel = mobjPanels(intWindowHandle.ToString())

        Try
            If objPanel Is Nothing Then objPanel = mobjPanels.ItemByTargetAppTopParentHandle(intWindowHandle)
            If objPanel Is Nothing Then Exit Sub

            mobjPanels.Remove(objPanel.FTX_TargetAppHandle.ToString())
            objPanel.PanelForm.AnimatedHide(True)

            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Window (" & Hex(intWindowHandle) & ") closed -> Panel removed")
            End If
        Catch ex As Exception
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & ex.ToString & "'")
            End If
        End Try
    End Sub

#End Region

#Region "Tray Menu"

    ''' <summary>
    ''' Options is shown modeless: its OK hides it before saving and closes it afterwards, which a
    ''' modal dialog under Mono would already close (and clear) at the Hide.
    ''' </summary>
    Private Sub ShowOptions()
        If mfrmOptions IsNot Nothing Then
            mfrmOptions.Activate()
            Exit Sub
        End If
        mfrmOptions = New frmOptions
        mfrmOptions.Helper = mobjHelper
        mfrmOptions.Diagnostics = mobjDiagnostics
        mfrmOptions.Icons = mobjIcons
        mfrmOptions.Show()
    End Sub

    Private Sub mfrmOptions_FormClosed(sender As Object, e As FormClosedEventArgs) Handles mfrmOptions.FormClosed
        mfrmOptions = Nothing
    End Sub

    Private Sub mnuOptions_Click(sender As Object, e As EventArgs)
        ShowOptions()
    End Sub

    Private Sub mnuDiagnostics_Click(sender As Object, e As EventArgs)
        Dim frmDiag As New frmDiagnostics
        frmDiag.Diagnostics = mobjDiagnostics
        frmDiag.FoxtrotXButtons = mobjPanels
        frmDiag.NotifyIcon = mobjNotifyIcon
        frmDiag.Show()
    End Sub

    Private Sub mnuAbout_Click(sender As Object, e As EventArgs)
        Using frmAbout As New frmAbout_CVAppEnabler
            frmAbout.ShowDialog()
        End Using
    End Sub

    Private Sub mnuExit_Click(sender As Object, e As EventArgs)
        Me.Close()
    End Sub

#End Region

End Class
