Option Explicit On
Option Strict Off

Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports GalvoTra

''' <summary>
''' The main window in this test process, shown and set up as its splash step sets it up before
''' the licence check, with the configuration files (users, globals, preferences, history) in a
''' temp folder. The licence stays refused: StartSession is never passed. A test goes on with the
''' main window's own steps that follow a granted licence (StartBehindLicence), or with the login,
''' whose next step is the licence check again.
''' </summary>
Public Class FoxtrotHarness
    Implements IDisposable

    Public ReadOnly Folder As String
    Public ReadOnly Form As Foxtrot.frmMain

    Public Sub New(Optional ByVal strFolder As String = Nothing)
        Folder = If(strFolder, Path.Combine(Path.GetTempPath(), "FoxtrotTests_" & Guid.NewGuid().ToString("N")))
        Directory.CreateDirectory(Folder)

        Form = New Foxtrot.frmMain
        ' The Load step (pre-splash: diagnostics, run state, theme, language, toolbars) runs as
        ' in the program; the Shown step that would start the splash (and take its paths from
        ' the program's folder) is given nothing to do.
        AddHandler Form.Load, Sub(s, e) SetField("mvenmStartupStep", menmStartupStep.DoNothingStep)
        Form.Show()
        Pump(300)
        PrepareSplashObjects()
    End Sub

    ''' <summary>
    ''' What the splash step (Init_App_DuringSplashScreen_InstantiateObjects_VerifyLicense) does
    ''' before the licence check: images, build definition, session and starter, paths.
    ''' </summary>
    Private Sub PrepareSplashObjects()
        Dim objImages As ImageList = Field(Of ImageList)("ilMain")
        objImages.Images.Clear()
        Dim objResourceSet As Resources.ResourceSet = New Resources.ResourceManager("Foxtrot.Resources", GetType(Foxtrot.frmMain).Assembly).GetResourceSet(Globalization.CultureInfo.CurrentCulture, True, True)
        For Each objEntry As DictionaryEntry In objResourceSet.OfType(Of Object)()
            If TypeOf objEntry.Value Is Drawing.Image Then objImages.Images.Add(objEntry.Key.ToString, CType(objEntry.Value, Drawing.Image))
        Next

        Dim objBuildDefs As New JalriRel.CBuildDefs
        Dim objBuildDef As JalriRel.CBuildDef = objBuildDefs(Field(Of genmFoxtrotBuildType)("mvenmBUILD_TYPE"))
        SetField("mobjBuildDef", objBuildDef)
        SetField("mblnPromptForDirtySave", True)
        SetField("mblnAutoSave", False)
        SetField("mstrCommandLine", String.Empty)

        Dim objDiag As EvlaRo.CDiag = Field(Of EvlaRo.CDiag)("mobjDiag")
        Dim objSession As New FOXSession.CSession(Nothing)
        objSession.MainForm = Form
        objSession.BotRunState = Field(Of FOXConstants.clsBotRunState)("mobjBotRunState")
        objSession.LanguageEngine = Field(Of FOXLanguage.CLang)("mobjLanguage")
        SetField("mobjSession", objSession)

        Dim objStarter As New FOXSession.CSessionStarter(objSession, objDiag, Field(Of FOXThemes.CTheme)("mobjTheme"), objImages)
        objSession.Engine_Encryption = objStarter.EncryptonEngine
        SetField("mobjSessionStarter", objStarter)
        With objStarter
            .SessionSettings.FoxtrotIsStarting = True
            .SilentMode = False
            .FoxtrotX = False
            .BotMode = False
            .HelpFilePath = "https://help.rpa-vendor.example/en-US/rpa/"
            .FTAppHandle = Form.Handle
            .BuildDef = objBuildDef
            .AppExeName = "Foxtrot.exe"
            .InitializePaths(Folder)
            .LicActivationHelper.CurrentProduct = genmProduct.FOXTROT
            .LicActivationHelper.LicensePath = .Workstation.LicenseSvrPath
            .StartSessionHistoryRecord()
        End With
    End Sub

    Public ReadOnly Property Session As FOXSession.CSession
        Get
            Return Field(Of FOXSession.CSession)("mobjSession")
        End Get
    End Property

    Public ReadOnly Property Starter As FOXSession.CSessionStarter
        Get
            Return Field(Of FOXSession.CSessionStarter)("mobjSessionStarter")
        End Get
    End Property

    Public ReadOnly Property StartupStep As menmStartupStep
        Get
            Return Field(Of menmStartupStep)("mvenmStartupStep")
        End Get
    End Property

    ''' <summary>Makes a user in the configuration database (as the administrator's user list does); full access unless a level is given.</summary>
    Public Sub AddUser(ByVal strUserName As String, ByVal strPassword As String,
                       Optional ByVal venmLevel As genmUserAccessLevel = genmUserAccessLevel.AccessFull)
        Dim blnExists As Boolean
        Dim blnAdded As Boolean = Starter.Core.AppSecurity.AddUser(genmProfileType.App_User, strUserName, strPassword,
                                                                     venmLevel, False, False, False, False, False, blnExists)
        If Not blnAdded Then Throw New InvalidOperationException("The user '" & strUserName & "' was not added (exists: " & blnExists & ").")
    End Sub

    ''' <summary>
    ''' The main window's login step (DoStartupStep_LogIn): with a login demanded, the login panel
    ''' is shown and the step waits for it.
    ''' </summary>
    Public Function ShowLogin() As FOXControls.ucStartupMsg_Login
        Starter.RequireLogin = True
        Invoke("DoStartupStep_LogIn")
        Pump(200)
        Return Field(Of FOXControls.ucStartupMsg_Login)("mobjStartupMsg_Login")
    End Function

    ''' <summary>Types a name and password into the login panel and presses its Log In button.</summary>
    Public Shared Sub LogIn(ByVal objLogin As FOXControls.ucStartupMsg_Login, ByVal strUserName As String, ByVal strPassword As String)
        CType(objLogin.Controls.Find("txtUsername", True)(0), TextBox).Text = strUserName
        CType(objLogin.Controls.Find("txtPassword", True)(0), TextBox).Text = strPassword
        CType(objLogin.Controls.Find("btnLogin", True)(0), Button).PerformClick()
        Pump(300)
    End Sub

    ''' <summary>
    ''' The start's steps that follow a granted licence, in the main window's order: the user
    ''' (no login demanded: the default user), then (instead of StartSession, whose licence check
    ''' refuses) the session's objects, then Init_App_AfterSessionStarted and the next step
    ''' (DoStartupStep_AfterSessionStarted: the final step, the home screen).
    ''' </summary>
    Public Sub StartBehindLicence(Optional ByVal objBeforeSession As Action = Nothing)
        Invoke("Init_App_DuringSplashScreen_Logon")
        If objBeforeSession IsNot Nothing Then objBeforeSession()
        ' The edition a granted licence gives: every feature enabled.
        Dim objEdition As New FOXClientLicense.CEdition(1, "Test edition")
        For Each venmFeature As genmFeatureID In [Enum].GetValues(GetType(genmFeatureID))
            objEdition.Features.Add(venmFeature, genmFeaturePermissionType2.Enabled)
        Next
        Starter.LicActivationHelper.Edition = objEdition
        Dim strMsg As String = String.Empty
        Dim venmStep As menmStartupStep = StartupStep
        If Not Starter.CreateSessionObjects(strMsg, venmStep) Then Throw New InvalidOperationException(strMsg)
        If Not CBool(Invoke("Init_App_AfterSessionStarted")) Then Throw New InvalidOperationException("Init_App_AfterSessionStarted failed.")
        Invoke("DoStartupStep_AfterSessionStarted", strMsg)
        Pump(300)
    End Sub

    ''' <summary>
    ''' StartBehindLicence with strUserName (a user of the configuration database) signed in, as
    ''' the login signs a user in: with a login demanded, the steps after the licence keep that user.
    ''' </summary>
    Public Sub StartSessionBehindLicence(ByVal strUserName As String)
        StartBehindLicence(Sub()
                               If Not Starter.Users.SetCurrentUser(strUserName) Then Throw New InvalidOperationException("No user '" & strUserName & "'.")
                               Starter.RequireLogin = True
                           End Sub)
    End Sub

    ''' <summary>The home screen of the main window.</summary>
    Public ReadOnly Property HomeScreen As FOXControls.ucHomeScreen
        Get
            Return Field(Of FOXControls.ucHomeScreen)("ucHomeScreen1")
        End Get
    End Property

    ''' <summary>The controls now in the splash screen's message panel.</summary>
    Public Function ActivationMessages() As List(Of Control)
        Return Field(Of Panel)("pnlActivationMessages").Controls.Cast(Of Control)().ToList()
    End Function

    ''' <summary>All the text shown by a control and its children.</summary>
    Public Shared Function AllText(ByVal objControl As Control) As String
        Dim strText As String = objControl.Text
        For Each objChild As Control In objControl.Controls
            strText &= vbLf & AllText(objChild)
        Next
        Return strText
    End Function

#Region "The window's own controls"
    ''' <summary>A toolbar item of the window (tbrMain, tbrDiag...) or an item of one of its menus, by its key.</summary>
    Public Function ToolbarItem(ByVal strKey As String, Optional ByVal strToolbar As String = "tbrMain") As ToolStripItem
        Dim objStrip As ToolStrip = Field(Of Control)(strToolbar).Controls.OfType(Of ToolStrip)().First()
        Dim objItem As ToolStripItem = FindItem(objStrip.Items, strKey)
        If objItem Is Nothing Then Throw New ArgumentException("No item '" & strKey & "' in " & strToolbar & ".")
        Return objItem
    End Function

    Private Shared Function FindItem(ByVal objItems As ToolStripItemCollection, ByVal strKey As String) As ToolStripItem
        For Each objItem As ToolStripItem In objItems
            If objItem.Name = strKey Then Return objItem
            ' HasDropDownItems, as DropDownItems would make an empty drop-down (a window) for every item.
            If TypeOf objItem Is ToolStripDropDownItem AndAlso DirectCast(objItem, ToolStripDropDownItem).HasDropDownItems Then
                Dim objFound As ToolStripItem = FindItem(DirectCast(objItem, ToolStripDropDownItem).DropDownItems, strKey)
                If objFound IsNot Nothing Then Return objFound
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Clicks a toolbar or menu item of the window as a user does (a disabled or hidden one fails).
    ''' The message boxes it shows are closed; their captions are returned.
    ''' </summary>
    Public Function Click(ByVal strKey As String, Optional ByVal strToolbar As String = "tbrMain") As List(Of String)
        Dim objItem As ToolStripItem = ToolbarItem(strKey, strToolbar)
        If Not objItem.Enabled OrElse Not objItem.Available Then Throw New InvalidOperationException("'" & strKey & "' is not enabled.")
        Using objMessages As New DialogDriver(Of NoDialog)
            objItem.PerformClick()
            Pump(100)
            Return objMessages.MessageCaptions
        End Using
    End Function

    ''' <summary>Clicks an item of the diagnostics toolbar, shown first with its keys (Ctrl+Alt+Shift+D) when hidden.</summary>
    Public Function ClickDiag(ByVal strKey As String) As List(Of String)
        If Not Field(Of Control)("tbrDiag").Visible Then
            GetType(Form).GetMethod("ProcessCmdKey", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Form, New Object() {New Message(), Keys.Control Or Keys.Alt Or Keys.Shift Or Keys.D})
            Pump(100)
        End If
        Return Click(strKey, "tbrDiag")
    End Function

    ''' <summary>Clicks a button of a control as a user does (a disabled or hidden one fails).</summary>
    Public Shared Sub ClickButton(ByVal objParent As Control, ByVal strName As String)
        Dim objButton As Button = DirectCast(objParent.Controls.Find(strName, True)(0), Button)
        If Not objButton.Enabled OrElse Not objButton.Visible Then Throw New InvalidOperationException("'" & strName & "' is not enabled.")
        objButton.PerformClick()
    End Sub

    ''' <summary>No dialog: a DialogDriver of it only closes message boxes.</summary>
    Private Class NoDialog
        Inherits Form
    End Class
#End Region

#Region "Modal windows"
    ''' <summary>
    ''' Runs objAction on the last open form of type T while a modal loop runs (a dialog the
    ''' step shows with ShowDialog), then closes it unless the action did.
    ''' </summary>
    Public Shared Function WhenShown(Of T As Form)(ByVal objAction As Action(Of T)) As Timer
        Dim objTimer As New Timer With {.Interval = 100}
        AddHandler objTimer.Tick, Sub(s, e)
                                      Dim objForm As T = Application.OpenForms.OfType(Of T)().LastOrDefault()
                                      If objForm Is Nothing OrElse Not objForm.Visible Then Exit Sub
                                      objTimer.Stop()
                                      objAction(objForm)
                                      If Not objForm.IsDisposed AndAlso objForm.Visible Then objForm.Close()
                                  End Sub
        objTimer.Start()
        Return objTimer
    End Function

    ''' <summary>
    ''' Fills the next file dialog (Open, Save As) with a path and presses its Open or Save button,
    ''' as a user does (the dialog is the platform's own: its file name box and its button).
    ''' </summary>
    Public Shared Function WhenFileDialogShown(ByVal strPath As String) As Timer
        Dim objTimer As New Timer With {.Interval = 150}
        AddHandler objTimer.Tick,
            Sub(s, e)
                Dim objDialog As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso f.GetType().FullName.Contains("CommonDialog"))
                If objDialog Is Nothing Then Exit Sub
                objTimer.Stop()
                Dim lstControls As List(Of Control) = Descendants(objDialog)
                lstControls.OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = strPath
                lstControls.OfType(Of Button)().First(Function(b) {"Open", "Save"}.Contains(b.Text.Replace("&", ""))).PerformClick()
            End Sub
        objTimer.Start()
        Return objTimer
    End Function

    Private Shared Function Descendants(ByVal objParent As Control) As List(Of Control)
        Dim lstControls As New List(Of Control)
        For Each objChild As Control In objParent.Controls
            lstControls.Add(objChild)
            lstControls.AddRange(Descendants(objChild))
        Next
        Return lstControls
    End Function
#End Region

#Region "Reflection on the form's private members"
    Private Shared Function FindMember(ByVal strName As String) As MemberInfo
        Dim objType As Type = GetType(Foxtrot.frmMain)
        Const FLAGS As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
        Dim objProperty As PropertyInfo = objType.GetProperty(strName, FLAGS)
        If objProperty IsNot Nothing Then Return objProperty ' WithEvents fields are properties
        Dim objField As FieldInfo = objType.GetField(strName, FLAGS)
        If objField IsNot Nothing Then Return objField
        Throw New MissingMemberException("frmMain", strName)
    End Function

    Public Function Field(Of T)(ByVal strName As String) As T
        Dim objMember As MemberInfo = FindMember(strName)
        Dim objValue As Object = If(TypeOf objMember Is PropertyInfo, DirectCast(objMember, PropertyInfo).GetValue(Form), DirectCast(objMember, FieldInfo).GetValue(Form))
        Return CType(objValue, T)
    End Function

    Public Sub SetField(ByVal strName As String, ByVal objValue As Object)
        Dim objMember As MemberInfo = FindMember(strName)
        If TypeOf objMember Is PropertyInfo Then
            DirectCast(objMember, PropertyInfo).SetValue(Form, objValue)
        Else
            DirectCast(objMember, FieldInfo).SetValue(Form, objValue)
        End If
    End Sub

    ''' <summary>Calls one of the main window's own (private) steps.</summary>
    Public Function Invoke(ByVal strMethod As String, ParamArray objArgs() As Object) As Object
        Dim objMethod As MethodInfo = GetType(Foxtrot.frmMain).GetMethod(strMethod, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
        If objMethod Is Nothing Then Throw New MissingMethodException("frmMain", strMethod)
        Try
            Return objMethod.Invoke(Form, objArgs)
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Function

    ''' <summary>Lets the message loop run for a moment.</summary>
    Public Shared Sub Pump(Optional ByVal intMilliseconds As Integer = 200)
        Dim datEnd As Date = Now.AddMilliseconds(intMilliseconds)
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop While Now < datEnd
    End Sub
#End Region

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Dim objSession As FOXSession.CSession = Session
            If objSession IsNot Nothing AndAlso objSession.Project IsNot Nothing Then objSession.Project.Dirty.Dirty = False
            SetField("mblnPromptForDirtySave", False)
        Catch
        End Try
        Try
            Form.Hide()
            Form.Dispose()
        Catch
        End Try
        Pump(100)
        Try
            Directory.Delete(Folder, True)
        Catch
        End Try
    End Sub

End Class
