Option Explicit On

Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports FTScriptProject
Imports GalvoTra
Imports Xunit

''' <summary>
''' The main window behind the licence check with a new botflow open, as the builder jobs start
''' from it: the session started for a user, the window's bars given the session (its SessionInit
''' step) and the window's own "new botflow" command run. Actions are made as the builder bar makes
''' them and put in through the task editor.
''' </summary>
Public Class BuilderFixture
    Implements IDisposable

    Public ReadOnly Harness As FoxtrotHarness

    Public Sub New(Optional ByVal venmLevel As genmUserAccessLevel = genmUserAccessLevel.AccessFull)
        Harness = New FoxtrotHarness
        Harness.AddUser("builder", "Builder#1", venmLevel)
        Harness.StartSessionBehindLicence("builder")
        Harness.Form.Show()
        FoxtrotHarness.Pump(300)
        Assert.Empty(Harness.Click("mnuProjectNewProject"))
    End Sub

    ''' <summary>The run bar's Play (a disabled Play fails the test).</summary>
    Public Sub Play()
        FoxtrotHarness.ClickButton(RunBar, "btnPlay")
        FoxtrotHarness.Pump(100)
    End Sub

    Public ReadOnly Property Session As FOXSession.CSession
        Get
            Return Harness.Session
        End Get
    End Property

    ''' <summary>A control or field of the main window (WithEvents fields included).</summary>
    Public Function Member(Of T)(ByVal strName As String) As T
        Dim objType As Type = GetType(Foxtrot.frmMain)
        Const enmFlags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
        Dim objField As FieldInfo = objType.GetField(strName, enmFlags)
        If objField Is Nothing Then objField = objType.GetField("_" & strName, enmFlags)
        If objField IsNot Nothing Then Return CType(objField.GetValue(Harness.Form), T)
        Return CType(objType.GetProperty(strName, enmFlags).GetValue(Harness.Form), T)
    End Function

    Public Sub SetMember(ByVal strName As String, ByVal objValue As Object)
        Dim objField As FieldInfo = GetType(Foxtrot.frmMain).GetField(strName, BindingFlags.Instance Or BindingFlags.NonPublic)
        objField.SetValue(Harness.Form, objValue)
    End Sub

    Public ReadOnly Property TaskEditor As FOXControls.ucTaskEditor
        Get
            Return Member(Of FOXControls.ucTaskEditor)("ucTaskEditor1")
        End Get
    End Property

    Public ReadOnly Property ItemsView As FOXControls.ucItemsView
        Get
            Return Member(Of FOXControls.ucItemsView)("ucItemsView1")
        End Get
    End Property

    Public ReadOnly Property RunBar As FOXControls.ucRunBar
        Get
            Return Member(Of FOXControls.ucRunBar)("ucRunBar1")
        End Get
    End Property

    Public ReadOnly Property MainTask As CTask
        Get
            Return Session.Project.CurrentTask
        End Get
    End Property

    ''' <summary>A new action of a kind as the builder bar makes it, with the properties given as name/value pairs.</summary>
    Public Shared Function NewActions(ByVal venmType As genmAction, ByVal ParamArray aryProperties() As Object) As CAction()
        Dim aryActions() As CAction = FOXControls.ucBuilderBar.NewActions(venmType)
        For intIndex As Integer = 0 To aryProperties.Length - 2 Step 2
            Dim strName As String = CStr(aryProperties(intIndex))
            If Not aryActions(0).ExtProp.PropertyExists(strName) Then
                ' Typed as the value is: a number (kinds are enums), a flag or a text.
                Dim venmDataType As genmPropertyDataType = genmPropertyDataType.genmStrType
                If TypeOf aryProperties(intIndex + 1) Is Integer Then venmDataType = genmPropertyDataType.genmEnmType
                If TypeOf aryProperties(intIndex + 1) Is Boolean Then venmDataType = genmPropertyDataType.dtypBool
                aryActions(0).ExtProp.CreateProperty(strName, venmDataType, genmPropertyType.genmPropTypeExternal)
            End If
            aryActions(0).ExtProp.SetValue(strName, aryProperties(intIndex + 1))
        Next
        Return aryActions
    End Function

    ''' <summary>Puts actions in after the editor's line (0: after its current action).</summary>
    Public Sub Insert(ByVal intAfterLine As Integer, ByVal aryActions() As CAction)
        If intAfterLine > 0 Then TaskEditor.ActiveAction = intAfterLine
        Assert.True(TaskEditor.InsertActions(aryActions))
    End Sub

    ''' <summary>Adds an action of a kind as the builder bar does (its list's double-click), captioned in the action's dialog, the properties given as name/value pairs: a property the dialog lists gets its value typed into its row, another is typed into a new row, its name then its value.</summary>
    Public Sub AddAction(ByVal venmType As genmAction, ByVal strCaption As String, ByVal ParamArray aryProperties() As String)
        Call EditNewAction(venmType, strCaption, False, aryProperties)
    End Sub

    ''' <summary>Adds an action as AddAction does, typing values only: each property named must have its row in the dialog already.</summary>
    Public Sub FillAction(ByVal venmType As genmAction, ByVal strCaption As String, ByVal ParamArray aryProperties() As String)
        Call EditNewAction(venmType, strCaption, True, aryProperties)
    End Sub

    Private Sub EditNewAction(ByVal venmType As genmAction, ByVal strCaption As String, ByVal blnValuesOnly As Boolean, ByVal aryProperties() As String)
        Using objDriver As New DialogDriver(Of FOXControls.frmActionProperties)(
                Sub(f)
                    DialogDriver(Of FOXControls.frmActionProperties).SetText(f, "txtCaption", strCaption)
                    Dim grdRows As DataGridView = DirectCast(f.Controls.Find("grdProperties", True)(0), DataGridView)
                    For intIndex As Integer = 0 To aryProperties.Length - 2 Step 2
                        Dim strName As String = aryProperties(intIndex)
                        Dim objRow As DataGridViewRow = grdRows.Rows.Cast(Of DataGridViewRow).FirstOrDefault(Function(r) Not r.IsNewRow AndAlso CStr(r.Cells(0).Value) = strName)
                        If blnValuesOnly Then Assert.True(objRow IsNot Nothing, strName & " has no row")
                        Dim intRow As Integer = If(objRow Is Nothing, grdRows.NewRowIndex, objRow.Index)
                        For intColumn As Integer = If(objRow Is Nothing, 0, 1) To 1
                            grdRows.CurrentCell = grdRows.Rows(intRow).Cells(intColumn)
                            grdRows.BeginEdit(True)
                            grdRows.EditingControl.Text = aryProperties(intIndex + intColumn)
                            grdRows.EndEdit()
                        Next
                    Next
                    DialogDriver(Of FOXControls.frmActionProperties).Click(f, "btnOK")
                End Sub)
            Assert.True(Member(Of FOXControls.ucBuilderBar)("ucBuilderBar1").AddAction(venmType))
        End Using
    End Sub

    ''' <summary>
    ''' A right-click at a point of a control, through the control's own mouse handling (the right
    ''' button down and up there); the message loop then paints the menu it opened. The window stays
    ''' open, says nothing, and the menu strMenu is shown.
    ''' </summary>
    Public Sub RightClick(ByVal objControl As Control, ByVal pntAt As Drawing.Point, ByVal strMenu As String)
        Using objMessages As New DialogDriver(Of FOXControls.frmAskFields)
            For Each strHandler As String In {"OnMouseDown", "OnMouseUp"}
                GetType(Control).GetMethod(strHandler, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(objControl, {New MouseEventArgs(MouseButtons.Right, 1, pntAt.X, pntAt.Y, 0)})
            Next
            FoxtrotHarness.Pump(300)
            Assert.Empty(objMessages.MessageCaptions)
        End Using
        Assert.True(Harness.Form.Visible AndAlso DirectCast(Harness.ToolbarItem(strMenu), ToolStripDropDownItem).DropDown.Visible, strMenu)
    End Sub

    ''' <summary>The captions of the task editor's task, End Task left out.</summary>
    Public Function Captions() As String()
        Dim objTask As CTask = TaskEditor.TaskToDisplay
        Return Enumerable.Range(1, objTask.ActionCount - 1).Select(Function(i) objTask.Action(i).Caption).ToArray()
    End Function

    ''' <summary>Selects a line of the task editor as a click does, then clicks a menu or toolbar item.</summary>
    Public Function ClickOnLine(ByVal intLine As Integer, ByVal strKey As String) As List(Of String)
        TaskEditor.ActionList.Focus()
        TaskEditor.ActiveAction = intLine
        Return Harness.Click(strKey)
    End Function

    ''' <summary>A variable of the botflow, made as a user does: Variables in the project bar, then the items view's Add.</summary>
    Public Sub AddVariable(ByVal strName As String, Optional ByVal strValue As String = "")
        SelectView(genmViewCenterView.Variables)
        ItemsView.Focus()
        Using objDriver As New DialogDriver(Of FOXControls.frmVariable)(
                Sub(f)
                    DialogDriver(Of FOXControls.frmVariable).SetText(f, "txtName", strName)
                    DialogDriver(Of FOXControls.frmVariable).SetText(f, "txtValue", strValue)
                    DialogDriver(Of FOXControls.frmVariable).Click(f, "btnOK")
                End Sub)
            Assert.Empty(Harness.Click("mnuPopupVariablesAdd"))
        End Using
        Assert.Equal(strValue, VariableValue(strName))
    End Sub

    ''' <summary>Picks a view in the project bar's list, as a user does.</summary>
    Public Sub SelectView(ByVal venmView As genmViewCenterView)
        Dim objList As ListBox = DirectCast(Member(Of Control)("ucProjectBar1").Controls.Find("lstViews", True)(0), ListBox)
        Assert.True(objList.Enabled AndAlso objList.Visible)
        objList.SelectedItem = venmView
        FoxtrotHarness.Pump(100)
        Assert.Equal(venmView, ItemsView.CurrentView)
    End Sub

    Public Function VariableValue(ByVal strName As String) As String
        Return CStr(Session.Project.Variables.RetrieveVariableValue(strName))
    End Function

    Public Sub SetVariableValue(ByVal strName As String, ByVal strValue As String)
        Session.Project.Variables.SetVariableValue(strName, strValue)
    End Sub

    Public Function Types() As genmAction()
        Return Enumerable.Range(1, MainTask.ActionCount).Select(Function(i) MainTask.Action(i).ActionType).ToArray()
    End Function

    ''' <summary>Clicks a button of a control as the user does.</summary>
    Public Shared Sub ClickButton(ByVal objParent As Control, ByVal strName As String)
        FoxtrotHarness.ClickButton(objParent, strName)
    End Sub

    Public Shared Function TempFolder() As String
        Dim strFolder As String = Path.Combine(Path.GetTempPath(), "FoxtrotBuilder_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(strFolder)
        Return strFolder
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Session.Run.StopRun()
        Catch
        End Try
        Harness.Dispose()
    End Sub

End Class
