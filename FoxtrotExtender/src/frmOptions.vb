Option Explicit On
Option Strict On

Imports FTCollection
Imports JalriRel
Imports EvlaRo
Imports GalvoTra
Imports FTScriptProject
Imports System.GC
Imports System.IO

''' <summary>
''' <para>Options Form (View).</para>
''' </summary>
Public Class frmOptions
    Inherits Form

#Region "Events Declarations"

    Public Event RefreshScriptProject()
    Public Event ShowLoadingNewProject()
    Public Event CanceledLoadingProject()

#End Region

#Region "Modular Variables"
    Private mobjIcons As ImageList = Nothing
    Private mobjDiagnostics As CDiag = Nothing
    Private mobjHelper As CHelper

    Private mobjTempScriptProject As CScriptProject
    Private mobjUser As CUser
    Private mobjRunSettings As CRunSettings

    Private mobjTempPkgButtons As CPackage_Buttons

    Public mobjSelectedPkgBtn As CPackage_Button

    Private mblnValidateTreeViewCheck As Boolean = True

    Private mstrOrigScriptProjectPath As String
    Private mstrOrigScriptProjectUpdatePath As String

    Private mblnMenuBtnVisibilityModified As Boolean = True

#End Region

#Region "Properties"

    Property Diagnostics() As CDiag
        Get
            Diagnostics = mobjDiagnostics
        End Get
        Set(ByVal Value As CDiag)
            ' Passes the diagnostics object on to the temporary project and button collection
            ' created in New.
            mobjDiagnostics = Value
            mobjTempScriptProject.Diagnostics = mobjDiagnostics
            mobjTempPkgButtons.Diagnostics = mobjDiagnostics
        End Set
    End Property

    Property Helper() As CHelper
        Get
            Helper = mobjHelper
        End Get
        Set(ByVal Value As CHelper)
            ' Helper must be set before the form loads, because loading, browsing for updates,
            ' saving and closing all call it.
            mobjHelper = Value
        End Set
    End Property

    Property Icons() As ImageList
        Get
            Icons = mobjIcons
        End Get
        Set(ByVal Value As ImageList)
            ' Used only when the selected menu button has a preset icon on some item.
            mobjIcons = Value
        End Set
    End Property

#End Region

#Region "Class Constructors/Destructors"

    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            mobjTempScriptProject = New CScriptProject()
            mobjTempPkgButtons = New CPackage_Buttons()
            mobjUser = New CUser()
            mobjRunSettings = New CRunSettings()

            mstrOrigScriptProjectPath = ""
            mstrOrigScriptProjectUpdatePath = ""

            ' This overrides the field's initial True, so only a user check in AfterCheck marks
            ' the visibility as modified.
            mblnMenuBtnVisibilityModified = False

        Catch ex As Exception

        End Try

    End Sub

#End Region

#Region "Class Events"

    Private Sub frmOptions_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing

        Try
            ' This runs after both OK and Cancel, since both close the form.
            mobjHelper.DeleteTempScriptProjectFile(mobjTempScriptProject.FullPath)

            mobjTempPkgButtons = Nothing
            mobjTempScriptProject = Nothing
            mobjUser = Nothing
            mobjRunSettings = Nothing

        Catch ex As Exception
            ' Likely the Temp ScriptProject file is already closed.
        End Try

    End Sub

    Private Sub frmOptions_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        Try

            Application.DoEvents()

            Icon = My.Resources.ICO_Options
            CancelButton = btnCancel
            AcceptButton = btnOK

            ' Remove the docking property of the tab control.
            tabOptions.Dock = DockStyle.None

            ' Ensure the Panel is not visible.
            pnlHotButton.Visible = False

            ' Ensure the MenuItems label is not visible.
            lblNoMenuItems.Visible = False

            ' Ensure the TreeView for MenuItems is visible.
            tvwMenuItems.Visible = True

            ' Populate various objects and set various values.
            InitializeForm()

            ' Ensure the Transact Options form's "General" tab is shown.
            tabOptions.SelectedIndex = 0

        Catch ex As Exception

        End Try

    End Sub

    Private Sub btnBrowseScriptProject_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBrowseScriptProject.Click
        Dim strDefaultFileDialogPath As String = String.Empty

        Try

            With OpenFileDialog1
                If Trim(txtScriptProjectPath.Text) <> "" Then
                    strDefaultFileDialogPath = Path.GetDirectoryName(Trim(txtScriptProjectPath.Text))

                    If Not Directory.Exists(strDefaultFileDialogPath) Then
                        strDefaultFileDialogPath = "C:\ProgramData\Foxtrot Suite"
                    End If
                Else
                    strDefaultFileDialogPath = "C:\ProgramData\Foxtrot Suite"
                End If

                .InitialDirectory = strDefaultFileDialogPath
                .Filter = "Script Project Files (*.fsp)|*.fsp|All files (*.*)|*.*"
                .FileName = String.Empty
                ' The dialog result is not read here; the FileOk handler loads the chosen file.
                .ShowDialog()
            End With

        Catch ex As Exception

        Finally
            strDefaultFileDialogPath = Nothing
        End Try

    End Sub

    Private Sub btnBrowseUpdatePath_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBrowseUpdatePath.Click
        Dim strDefaultFileDialogPath As String = String.Empty
        Dim objFTUpdateFolderBrowser As FolderBrowserDialog

        Try

            objFTUpdateFolderBrowser = FolderBrowserDialog1
            With objFTUpdateFolderBrowser
                If Trim(txtUpdatePath.Text) <> "" Then
                    strDefaultFileDialogPath = Trim(txtUpdatePath.Text)

                    If Not Directory.Exists(strDefaultFileDialogPath) Then
                        strDefaultFileDialogPath = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
                    End If
                Else
                    strDefaultFileDialogPath = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
                End If

                .SelectedPath = strDefaultFileDialogPath
                ' The box changes only when a folder is chosen.
                If .ShowDialog() = DialogResult.OK Then
                    txtUpdatePath.Text = objFTUpdateFolderBrowser.SelectedPath
                End If
            End With

        Catch ex As Exception

        End Try

    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Try
            ' Trigger the CanceledLoadingProject event.
            RaiseEvent CanceledLoadingProject()

            ' Unload the form.
            Me.Close()

        Catch ex As Exception

        End Try

    End Sub

    Private Sub btnCheckForUpdates_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCheckForUpdates.Click
        Dim strDefaultFileDialogPath As String = String.Empty
        Dim strNewScriptProjectPath As String = String.Empty
        Try

            If txtUpdatePath.Text.Trim = "" Then
                MsgBox("Please specify the path to check for Project updates", MsgBoxStyle.Information)
                txtUpdatePath.Focus()
                Exit Sub
            End If

            If Not Directory.Exists(txtUpdatePath.Text.Trim) Then
                MsgBox("The path does not exist. Please specify an existing path to check for Project updates.", MsgBoxStyle.Information)
                txtUpdatePath.Focus()
                Exit Sub
            End If

            ' An empty result leaves the current project shown. A new path only loads into the
            ' form; it is saved on OK, where its difference from the original path triggers a
            ' reload.
            strNewScriptProjectPath = mobjHelper.CheckForScriptProjectUpdates(txtScriptProjectPath.Text.Trim, txtUpdatePath.Text.Trim)

            If Not (strNewScriptProjectPath = "") Then
                txtScriptProjectPath.Text = strNewScriptProjectPath
                InitializeWithScriptProject(strNewScriptProjectPath)
            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnHelp.Click

        Try

            Help.ShowHelp(Me, gstrHelpFilePath, "Environment/Options.htm")

        Catch ex As Exception

        End Try

    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click

        Try
            ' The form stays open when no Script Project path is given.
            If (txtScriptProjectPath.Text = String.Empty Or txtScriptProjectPath.Text Is Nothing) Then
                MessageBox.Show("Please select a Script Project file (*.fsp). ", "Missing File Name", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' Set the const OK to TRUE.
            Me.DialogResult = DialogResult.OK
            ' The form is hidden rather than closed, so the saves and events below run while it
            ' still exists. Close at the end then runs FormClosing, which deletes the temporary
            ' project file.
            Me.Hide()

            ' Save the MenuItem's "Visible" property.
            If (mobjTempPkgButtons.Count > 0) And mblnMenuBtnVisibilityModified Then

                ' Add TraceLog
                If (mobjDiagnostics IsNot Nothing) Then

                    If mobjDiagnostics.IsTraceOn Then

                        mobjDiagnostics.AddTraceDivider("+", 0, 100, genmTraceLineColor.Black)

                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Menu Item's VISIBILITY was MODIFIED for a Menu Button -> mobjTempPkgButtons.Count = " & mobjTempPkgButtons.Count & " -> Save ScriptProject Changes", 2, 0, False, genmTraceLineColor.Black, True, False)

                        mobjDiagnostics.AddTraceDivider("+", 0, 100, genmTraceLineColor.Black)
                    End If

                End If

                mobjTempScriptProject.DiagnosticDump_ScriptProjectDetails(System.Reflection.MethodBase.GetCurrentMethod().ToString & " -> " & "mobjTempScriptProject" & " -> " & "Bef call to SaveMenuButtonSettings()", True, True, True, True, True, True, True, Nothing, Nothing, False, "", Me.Handle.ToInt32())

                ' Make the changes.
                SaveMenuButtonSettings()

                mobjTempScriptProject.DiagnosticDump_ScriptProjectDetails(System.Reflection.MethodBase.GetCurrentMethod().ToString & " -> " & "mobjTempScriptProject" & " -> " & "Aft call to SaveMenuButtonSettings()", True, True, True, True, True, True, True, Nothing, Nothing, False, "", Me.Handle.ToInt32())

                ' Write the Integration package.
                mobjTempScriptProject.WriteIntegrationPkg(False)
            End If

            ' Save the Options.
            SaveOptionSettings()

            ' If ScriptProject changed and/or if the MenuItem's "Visible" property was changed, then tell user more work is needed and trigger the "RefreshScriptProject" event.
            If (UCase(Trim(txtScriptProjectPath.Text)) <> UCase(mstrOrigScriptProjectPath)) Or ((mobjTempPkgButtons.Count > 0) And mblnMenuBtnVisibilityModified) Then

                If (mobjDiagnostics IsNot Nothing) Then

                    If mobjDiagnostics.IsTraceOn Then

                        ' The comparison trims the box text and ignores case, so changing Proj.fsp
                        ' to PROJ.FSP does not count as a new path.
                        If (UCase(Trim(txtScriptProjectPath.Text)) <> UCase(mstrOrigScriptProjectPath)) Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Script Project Path was MODIFIED! -> Trigger RefreshScriptProject()", 0, 0, False, genmTraceLineColor.Black, True, False)

                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Original Script Project Path = '" & mstrOrigScriptProjectPath & "'", 2, 0, False, genmTraceLineColor.Black, True, False)
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "     New Script Project Path = '" & txtScriptProjectPath.Text & "'", 2, 0, False, genmTraceLineColor.Black, True, False)
                        End If

                        If mobjTempPkgButtons.Count > 0 Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Menu Item's VISIBILITY was MODIFIED for a Menu Button -> mobjTempPkgButtons.Count = " & mobjTempPkgButtons.Count & " -> Trigger RefreshScriptProject()", 2, 0, False, genmTraceLineColor.Black, True, False)
                        End If

                    End If

                End If

                ' Tell user more work is needed and trigger the "RefreshScriptProject" event.
                RaiseEvent ShowLoadingNewProject()

                ' ShowLoadingNewProject is always raised just before this event, and neither is
                ' raised when nothing changed.
                RaiseEvent RefreshScriptProject()

            Else
                If (mobjDiagnostics IsNot Nothing) Then

                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Script Project Path was NOT modified -> NO Menu Item's VISIBILITY was modified -> Do NOT trigger RefreshScriptProject()", 0, 0, False, genmTraceLineColor.Black, True, False)
                    End If

                End If
            End If

            ' Unload the form.
            Me.Close()

        Catch ex As Exception

        End Try

    End Sub

    Private Sub btnReset_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnReset.Click

        Try
            mobjSelectedPkgBtn = Nothing
            mobjTempPkgButtons.Clear()
            mblnMenuBtnVisibilityModified = False

            lvwButtons.Clear()
            PopulateButtonsTab()

            tvwMenuItems.Nodes.Clear()

        Catch ex As Exception

        End Try

    End Sub

    Private Sub lvwButtons_ItemSelectionChanged(ByVal sender As Object, ByVal e As ListViewItemSelectionChangedEventArgs) Handles lvwButtons.ItemSelectionChanged
        Dim p_objTmpPkgButton As CPackage_Button = Nothing

        Try
            ' Depending on the button selected, show either the panel that provides hot button settings or the tree view used to provide menu items settings. Also, 
            ' clear the temporary tree view used to load the menu items per the button selected.
            If (tvwMenuItems.Nodes.Count > 0) Then
                ' ItemSelectionChanged fires for the item being deselected as well as the one
                ' selected. The tree is emptied on both and refilled only for the selected one.
                tvwMenuItems.Nodes.Clear()
            End If

            If e.IsSelected Then

                ' Get the reference to the selected Package Button.
                p_objTmpPkgButton = CType(e.Item.Tag, CPackage_Button)
                If p_objTmpPkgButton Is Nothing Then Exit Sub

                If p_objTmpPkgButton.ButtonType = genmPackageButtonType.HotButton Then
                    ' Hotbutton's don't have menu items.
                    tvwMenuItems.Visible = False
                    pnlHotButton.Visible = True
                    lblNoMenuItems.Visible = True

                ElseIf p_objTmpPkgButton.ButtonType = genmPackageButtonType.MenuButton Then
                    ' Menu Button's do have menu items.
                    With tvwMenuItems
                        pnlHotButton.Visible = False
                        lblNoMenuItems.Visible = False
                        .Visible = True
                        .CheckBoxes = True
                        .BeginUpdate()

                        ' Use the temporary Package_Buttons object to get a reference to the CPackage_Button object.
                        mobjSelectedPkgBtn = mobjTempPkgButtons.ItemByGUID(p_objTmpPkgButton.GUID)
                        If mobjSelectedPkgBtn Is Nothing Then
                            ' Couldn't find a reference to the selected Package Button GUID in the temporary Package_Buttons object.  Create one.
                            mobjSelectedPkgBtn = New CPackage_Button()
                            mobjSelectedPkgBtn.Copy(p_objTmpPkgButton, True)

                            ' Add it to the temporary Package_Buttons object.
                            mobjTempPkgButtons.AddButton(mobjSelectedPkgBtn, False)
                        End If

                        SetTreeViewImageList(mobjSelectedPkgBtn)

                        ' Start loading the Package Button's menu items.
                        LoadMenuButton(tvwMenuItems, Nothing, 1, 1)

                        ' Display the Package Menu Button's menu items.
                        .EndUpdate()
                        .ExpandAll()
                        .ShowRootLines = False
                        .ShowPlusMinus = False
                    End With
                End If
            End If

        Catch ex As Exception

        Finally
            p_objTmpPkgButton = Nothing

        End Try

    End Sub

    Private Sub OpenFileDialog1_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        Dim objFileDialog As OpenFileDialog
        Dim strNewScriptProjectPath As String = String.Empty
        Dim strDefaultFileDialogPath As String = String.Empty

        Try

            objFileDialog = OpenFileDialog1
            With objFileDialog
                If Not .FileName = String.Empty Or Not .FileName Is Nothing Then

                    ' Add TraceLog Item
                    If (mobjDiagnostics IsNot Nothing) Then

                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Selected Script Project Path = '" & .FileName & "'", 0, 0, False, genmTraceLineColor.Black, True, False)
                        End If

                    End If

                    txtScriptProjectPath.Text = .FileName

                    InitializeWithScriptProject(.FileName)

                End If
            End With

        Catch ex As Exception

        End Try

    End Sub

    Private Sub tvwMenuItems_AfterCheck(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles tvwMenuItems.AfterCheck
        Dim objTreeNode As TreeNode = Nothing
        Dim p_objMenuItem As CPackage_MenuItem = Nothing

        Try

            ' Figure out if the current CPackage_MenuItem object is hideable or not.
            If Not mblnValidateTreeViewCheck Then Exit Sub

            objTreeNode = e.Node

            ' Get the reference to the selected Package Menu Item for this node retreieved from the tree view.
            p_objMenuItem = CType(objTreeNode.Tag, CPackage_MenuItem)
            If p_objMenuItem Is Nothing Then Exit Sub

            ' Made it here.  Set it's visibility from the node's check box.
            p_objMenuItem.Visible = objTreeNode.Checked
            mblnMenuBtnVisibilityModified = True

            ' The following code will turn off the recursive trip on treeview checks which turns this on.
            mblnValidateTreeViewCheck = False

            ' I a node is checked or not checked, ensure all underneath nodes take the same checked state.
            Call SetTreeViewNodesCheckedState(objTreeNode.Checked, objTreeNode.Nodes)

            ' Turn the recursive checking for treeview checks back on.
            mblnValidateTreeViewCheck = True

        Catch ex As Exception

        Finally
            p_objMenuItem = Nothing
            objTreeNode = Nothing
        End Try

    End Sub

    Private Sub tvwMenuItems_BeforeCheck(ByVal sender As Object, ByVal e As TreeViewCancelEventArgs) Handles tvwMenuItems.BeforeCheck
        Dim p_objMenuItem As CPackage_MenuItem

        Try

            ' Figure out if the current CPackage_MenuItem object is hideable or not.
            If Not mblnValidateTreeViewCheck Then Exit Sub

            ' Get the reference to the selected Package Menu Item for this node retreieved from the tree view.
            p_objMenuItem = CType(e.Node.Tag, CPackage_MenuItem)
            If p_objMenuItem Is Nothing Then Exit Sub

            ' This runs only for user clicks, since the flag is off during cascades. An item that
            ' is not hideable therefore cannot be toggled directly, and AddTreeNode shows such
            ' items in grey.
            If Not p_objMenuItem.ItemHideable Then
                e.Cancel = True
            End If

        Catch ex As Exception

        Finally
            p_objMenuItem = Nothing
        End Try

    End Sub

#End Region

#Region "Class Code"

    Private Function AddTreeNode(ByVal objMainTreeView As TreeView, ByVal objParentTreeNode As TreeNode, ByVal objPkgMenuItem As CPackage_MenuItem) As TreeNode
        Dim p_objTreeNode As TreeNode = Nothing

        Try
            AddTreeNode = Nothing

            If objPkgMenuItem Is Nothing Then Exit Function

            ' Determine if we are vreating a regular node or a seperator node.
            With objPkgMenuItem
                Select Case .MenuItemType
                    Case genmPackageMenuItemType.RegularMenuItem, genmPackageMenuItemType.SubMenuItem
                        If .ItemPresetIcon <> genmPackagePresetIcons.None Then
                            ' The preset icon's enum value is used directly as an index into
                            ' Icons, and -1 means no image.
                            p_objTreeNode = New TreeNode(.ItemText, .ItemPresetIcon, .ItemPresetIcon)
                        Else
                            p_objTreeNode = New TreeNode(.ItemText, -1, -1)
                        End If

                        ' Checked is set before the node is added to a TreeView, so no check
                        ' events are raised while the tree is built.
                        If .Visible Then
                            p_objTreeNode.Checked = True
                        Else
                            p_objTreeNode.Checked = False
                        End If

                        If Not .ItemHideable Then
                            p_objTreeNode.ForeColor = Color.Gray
                        End If

                        p_objTreeNode.Tag = objPkgMenuItem
                        ' Level-1 items go to the root, and deeper items need a parent node.
                        If .ItemLevel = 1 Then
                            objMainTreeView.Nodes.Add(p_objTreeNode)
                        Else
                            objParentTreeNode.Nodes.Add(p_objTreeNode)
                        End If

                        If .MenuItemType = genmPackageMenuItemType.SubMenuItem Then
                            AddTreeNode = p_objTreeNode
                        End If

                    ' Other item types add no node and return Nothing.
                    Case Else

                End Select

            End With

        Catch ex As Exception
            AddTreeNode = Nothing

        Finally
            p_objTreeNode = Nothing
        End Try

    End Function

    Private Sub InitializeForm()

        Dim strScriptProjectPath As String = String.Empty

        Try

            ' Read the Project Pref's file.
            mobjHelper.InitalizeUserObject(mobjUser)
            mobjHelper.ReadFoxtrotExtenderPrefs(mobjUser, False)

            ' Start with Windows (Preference).
            If CBool(mobjUser.FTXPref(genmFTX.FTXPreferences).Value) Then
                chkStartWithWindows.Checked = True
            Else
                chkStartWithWindows.Checked = False
            End If

            ' ScriptProject Path (Preference).
            txtScriptProjectPath.Text = mobjUser.FTXPref(genmFTX.FTXIntegrationPackage).Value.ToString()
            ' This value is compared with the box text on OK. A different path raises
            ' RefreshScriptProject.
            mstrOrigScriptProjectPath = mobjUser.FTXPref(genmFTX.FTXIntegrationPackage).Value.ToString()

            ' ScriptProject update file path (Preference).
            txtUpdatePath.Text = mobjUser.FTXPref(genmFTX.FTXScriptProjectUpdatePath).Value.ToString()
            mstrOrigScriptProjectUpdatePath = mobjUser.FTXPref(genmFTX.FTXScriptProjectUpdatePath).Value.ToString()

            ' Assign the active user and RunSettings objects to the temporary scriptproject object.
            mobjTempScriptProject.CurrentUser = mobjUser
            mobjTempScriptProject.RunSettings = mobjRunSettings

            ' Initialize selected ScriptProject.
            InitializeWithScriptProject(mobjUser.FTXPref(genmFTX.FTXIntegrationPackage).Value.ToString())

        Catch ex As Exception

        End Try

    End Sub

    Private Sub InitializeWithScriptProject(ByVal strOrigScriptProjectPath As String)
        Dim strScriptProjectPath As String = String.Empty
        Dim blnScriptProjectRead As Boolean

        Try

            ' The temporary project read before is closed before another one is read into the same
            ' object.
            mobjHelper.CloseScriptProject(mobjTempScriptProject)

            ' Initialize the user's ScriptProject.
            strScriptProjectPath = mobjHelper.AdjustScriptProjectPath(strOrigScriptProjectPath)

            ' Add TraceLog Item
            If (mobjDiagnostics IsNot Nothing) Then

                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "modHelper.AdjustScriptProjectPath(strOrigScriptProjectPath = '" & strOrigScriptProjectPath & "') => strScriptProjectPath = '" & strScriptProjectPath & "'", 0, 0, False, genmTraceLineColor.Black, True, False)
                End If

            End If

            ' Read the Script Project and write the event record in the diagnostic trace file (if On).
            blnScriptProjectRead = mobjHelper.ReadScriptProject(strScriptProjectPath, mobjTempScriptProject)

            mobjTempScriptProject.DiagnosticDump_ScriptProjectDetails(System.Reflection.MethodBase.GetCurrentMethod().ToString & " -> " & "mobjTempScriptProject" & " -> " & "Aft call to -> ReadScriptProject('" & strScriptProjectPath & "')", True, True, True, True, True, True, True, Nothing, Nothing, False, "", Me.Handle.ToInt32())

            ' Dropping the previous project's button copies keeps SaveMenuButtonSettings from
            ' applying them by GUID to a newly loaded project.
            mobjSelectedPkgBtn = Nothing

            ' Clean up variables for the next package object member function call.
            mobjTempPkgButtons.Clear()

            ' Clear ListViews.
            lvwButtons.Clear()
            tvwMenuItems.Nodes.Clear()

            ' If the read fails, the ID and version boxes keep the previous project's values and
            ' the Buttons tab stays empty.
            If blnScriptProjectRead Then
                txtScriptProjectID.Text = mobjTempScriptProject.IntegrationPackage.GUID
                txtScriptProjectVersion.Text = mobjTempScriptProject.IntegrationPackage.DeploymentVersion.ToString

                ' Populate the Buttons tab.
                Call PopulateButtonsTab()
            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub LoadMenuButton(ByVal objMainTreeView As TreeView, Optional ByVal objParentTreeNode As TreeNode = Nothing, Optional ByRef intMenuItemPositionIndex As Integer = 1, Optional ByVal intIndentationLev As Integer = 1)
        Dim p_objTmpPkgMenuItem As CPackage_MenuItem = Nothing
        Dim p_objTmpTreeNode As TreeNode = Nothing

        Try
            p_objTmpTreeNode = objParentTreeNode

            p_objTmpPkgMenuItem = CType(mobjSelectedPkgBtn.MenuItems.ItemByIndex(intMenuItemPositionIndex), CPackage_MenuItem)

            ' Menu items form a flat, 1-based list in which ItemLevel gives the depth. The loop
            ' ends when ItemByIndex yields Nothing past the last item, or when an item is
            ' shallower than this call's level. In the second case the index is left on that item
            ' for the caller.
            Do While (Not p_objTmpPkgMenuItem Is Nothing) AndAlso (p_objTmpPkgMenuItem.ItemLevel >= intIndentationLev)
                With p_objTmpPkgMenuItem

                    If .ItemLevel = intIndentationLev Then

                        ' Only a SubMenuItem returns its node. Deeper items that follow are
                        ' attached under the node returned here.
                        p_objTmpTreeNode = AddTreeNode(objMainTreeView, objParentTreeNode, p_objTmpPkgMenuItem)

                    Else

                        ' The index is passed ByRef, so the recursive call consumes every deeper
                        ' item. It returns pointing at the first item that is not deeper than its
                        ' own level. Example with levels 1,2,2,1: at index 2 this recurses, adds
                        ' items 2 and 3, and returns with the index at 4.
                        Call LoadMenuButton(objMainTreeView, p_objTmpTreeNode, intMenuItemPositionIndex, .ItemLevel)

                        ' Cancels the increment below, so this loop reads again the item the
                        ' recursive call stopped on instead of skipping it. In the example the
                        ' index goes from 4 to 3 and back to 4.
                        intMenuItemPositionIndex -= 1

                    End If

                    intMenuItemPositionIndex += 1

                    p_objTmpPkgMenuItem = CType(mobjSelectedPkgBtn.MenuItems.ItemByIndex(intMenuItemPositionIndex), CPackage_MenuItem)

                End With
            Loop

        Catch ex As Exception

        Finally
            p_objTmpPkgMenuItem = Nothing
            p_objTmpTreeNode = Nothing

        End Try

    End Sub

    Private Sub PopulateButtonsTab()

        Dim p_olsvTmpListView As ListView
        Dim p_objEnumerator As IEnumerator
        Dim p_objPackageButton As CPackage_Button

        Try

            ' Load the Package Buttons in the listview.
            p_olsvTmpListView = lvwButtons
            With p_olsvTmpListView
                ' Add the list of buttons.
                .View = View.Details
                .HeaderStyle = ColumnHeaderStyle.Nonclickable
                .MultiSelect = False
                .BorderStyle = BorderStyle.Fixed3D
                .Scrollable = True

                ' Width -2 sizes the column to fit its header text.
                .Columns.Add("Buttons", -2, HorizontalAlignment.Left)

                p_objEnumerator = mobjTempScriptProject.IntegrationPackage.PackageButtons.GetEnumerator()
                Do While p_objEnumerator.MoveNext()
                    p_objPackageButton = CType(p_objEnumerator.Current, CPackage_Button)

                    ' Add the Button description item.
                    .Items.Add(p_objPackageButton.ButtonDescription).Tag = p_objPackageButton
                Loop

            End With

        Catch ex As Exception

        Finally
            p_olsvTmpListView = Nothing
        End Try

    End Sub

    Private Sub SaveMenuButtonSettings()
        Dim p_objTempPkgButton As CPackage_Button = Nothing
        Dim p_objEnumerator As IEnumerator
        Dim p_objPkgBtn As CPackage_Button

        Try

            ' Update the modular private object containing all the changes made in this instance of the Options form by
            ' copying the complete modular private temporary Package object into the modular Package object 
            ' that was opened from Transact when this session of the Options form opened.

            ' Save Package Button changes.
            p_objEnumerator = mobjTempPkgButtons.GetEnumerator()
            ' Only buttons selected during this session have copies, so only those are written
            ' back.
            Do While p_objEnumerator.MoveNext()
                p_objPkgBtn = CType(p_objEnumerator.Current, CPackage_Button)

                p_objTempPkgButton = mobjTempScriptProject.IntegrationPackage.PackageButtons.ItemByGUID(p_objPkgBtn.GUID)
                ' Copies with no matching GUID in the project are skipped.
                If Not p_objTempPkgButton Is Nothing Then
                    ' Changes in the temporary Package Buttons object map to a Package Button in the module Package Buttons object.
                    ' Also, since the Package Buttons object is aware of the Package object and has the Package Button undergo the 
                    ' "all visible menu buttons' path" check on the "Visible" property change of the Menu Item.
                    p_objTempPkgButton.Copy(p_objPkgBtn, True)
                End If
            Loop

        Catch ex As Exception

        Finally
            p_objTempPkgButton = Nothing
        End Try

    End Sub

    Private Sub SaveOptionSettings()
        Dim blnStartWithWindows As Boolean = False
        Try

            ' With no path, nothing is written, including the start-with-Windows and update path
            ' settings.
            If (txtScriptProjectPath.Text = String.Empty Or txtScriptProjectPath.Text Is Nothing) Then
                MessageBox.Show("Please select a Script Project file (*.fsp). ", "Missing File Name", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' Write the options to the user's Extender Prefs file.
            If chkStartWithWindows.Checked Then
                blnStartWithWindows = True
            End If

            mobjHelper.SaveFoxtrotExtenderPrefs(blnStartWithWindows, txtScriptProjectPath.Text.Trim, txtUpdatePath.Text.Trim)

        Catch ex As Exception

        Finally

        End Try

    End Sub

    Private Sub SetTreeViewImageList(objPkgBtn As CPackage_Button)
        Dim blnIconsAssigned As Boolean

        Try

            ' Check if any Menu Item icon is assigned.  If so, set the TreeView's imagelist to the image list that was passed in by the client.
            blnIconsAssigned = False
            For Each p_objPkgMenuItem As CPackage_MenuItem In objPkgBtn.MenuItems

                If p_objPkgMenuItem.ItemPresetIcon <> genmPackagePresetIcons.None Then
                    blnIconsAssigned = True
                    Exit For
                End If
            Next

            With tvwMenuItems
                ' With an ImageList attached, a node whose image index is -1 shows the TreeView's
                ' default image. The list is therefore attached only when at least one item has an
                ' icon.
                If blnIconsAssigned Then
                    .ImageList = mobjIcons
                Else
                    .ImageList = Nothing
                End If
            End With

        Catch ex As Exception

        End Try

    End Sub

    Private Sub SetTreeViewNodesCheckedState(ByVal blnCheckState As Boolean, ByVal objTreeNodes As TreeNodeCollection)
        Dim p_objMenuItem As CPackage_MenuItem

        Try

            For Each p_objTreeNode As TreeNode In objTreeNodes
                p_objMenuItem = CType(p_objTreeNode.Tag, CPackage_MenuItem)
                ' Unchecking reaches every descendant. Checking only forces the non-hideable
                ' descendants on, so hideable ones keep their own state.
                If Not blnCheckState Then
                    ' Set the node to be unchecked regardless if the Menu Item is hideable or not.
                    p_objTreeNode.Checked = False

                Else
                    ' Set the node to be checked if the Menu Item is not hideable.
                    If Not p_objMenuItem.ItemHideable Then p_objTreeNode.Checked = True

                End If

                ' Visible always ends up matching the node, including nodes whose state did not
                ' change. Every node must carry a CPackage_MenuItem in Tag, as AddTreeNode sets
                ' it.
                p_objMenuItem.Visible = p_objTreeNode.Checked

                ' If the current tree node has children nodes, call this procedure recursively to set their check states.
                If p_objTreeNode.Nodes.Count > 0 Then
                    Call SetTreeViewNodesCheckedState(blnCheckState, p_objTreeNode.Nodes)
                End If

            Next

        Catch ex As Exception

        Finally
            p_objMenuItem = Nothing
        End Try

    End Sub

#End Region

End Class
