' Shows one kind of botflow or session item at a time in grdItems and carries out the main
' window's commands on them. SwitchView sets menmView; RefreshView clears the grid, fills it
' through the routine for that view, and puts back the row that was current. For Data, Credentials
' and Emails it then also brings the data engine's record, the credential menu or the email panel
' in line. Commands find the selected item through CurrentKey (first column), change the project,
' session or data engine, mark the project changed, refill the grid and raise events for the main
' window. mblnFilling stays set during a refill so that selection handlers do not write back into
' the project or engine, and mblnRedraw False suspends refills.
Option Explicit On

Imports System.ComponentModel
Imports FTScriptProject
Imports FOXSession

Namespace Global.FOXControls

    ''' <summary>
    ''' The items view: the items of the botflow of one kind at a time (tasks, variables, the data
    ''' source's records, lists, logs, buttons, credentials, email accounts, and the emulator,
    ''' Excel, FTP, PDF, NWC, Slack and SQL connections) in one grid, with the commands the main
    ''' window's menus give for them (add, edit, delete, duplicate; the task flags; records turned
    ''' on and off; go to record; the data filter).
    ''' </summary>
    Partial Public Class ucItemsView
        Inherits UserControl

        ''' <summary>
        ''' Of these values, only PickerView changes behaviour here: a double-click then picks the
        ''' item instead of editing it.
        ''' </summary>
        Public Enum menmItemsViewType
            VariablesView = 0
            DataView = 1
            ''' <summary>A view to pick an item from (the expression builder's variables): a double-click picks, it does not edit.</summary>
            PickerView = 2
        End Enum

#Region "Events"
        ''' <summary>
        ''' Raised with the selected credential, or Nothing, after each refill of the Credentials
        ''' view and on each selection change in it.
        ''' </summary>
        Public Event ApplyCredentialSelectionToContextMenus(ByVal objCredential As JalriRel.CCredential)
        ''' <summary>
        ''' RaiseTaskSelection works out all seventeen flags from the selected task.
        ''' </summary>
        Public Event ApplyTaskSelectionToContextMenus(blnAddEnabled As Boolean, blnEditEnabled As Boolean, blnDeleteEnabled As Boolean, blnDuplicateEnabled As Boolean,
                                                      blnStartHereEnabled As Boolean, blnRunOnErrorVisible As Boolean, blnRunOnErrorEnabled As Boolean,
                                                      blnDontRunOnErrorVisible As Boolean, blnDontRunOnErrorEnabled As Boolean, blnRunBeforeVisible As Boolean,
                                                      blnRunBeforeEnabled As Boolean, blnDontRunBeforeVisible As Boolean, blnDontRunBeforeEnabled As Boolean,
                                                      blnRunAfterVisible As Boolean, blnRunAfterEnabled As Boolean, blnDontRunAfterVisible As Boolean,
                                                      blnDontRunAfterEnabled As Boolean)
        Public Event MenuButtonClicked()
        Public Event RefreshProjectView()
        ''' <summary>
        ''' Raised for this view's own failures, and also relayed from the CImport that opens data
        ''' sources; the title is passed ByRef as that event has it.
        ''' </summary>
        Public Event SessionError(ByVal strMsg As String, ByRef strMsgTitle As String, ByVal intErrNum As Integer, ByVal intFlags As Integer)
        Public Event SetMenuItemCheck(ByVal strMenuItemName As String, ByVal blnChecked As Boolean)
        Public Event SetMenuItemVisibility(ByVal strMenuItemName As String, ByVal blnVisible As Boolean, ByVal blnEnabled As Boolean)
        ''' <summary>
        ''' ShowContextMenu carries the current view so the main window can choose the menu;
        ''' ShowContextMenuByName names the menu directly instead.
        ''' </summary>
        Public Event ShowContextMenu(ByVal pntMouseLoc As System.Drawing.Point, ByVal venmCurrentView As FOXEnum.genmViewCenterView)
        Public Event ShowContextMenuByName(ByVal strMenuName As String, ByVal pntMouseLoc As Point)
        Public Event ShowFilterMenu(ByVal pntMouseLoc As Point, ByVal venmCurrentFilter As FOXEnum.genmNavPanelFilter)
        Public Event StartBlackout()
        Public Event StopBlackout()
        ''' <summary>
        ''' Raised only when SwitchView moves to another view, not when the same view is refilled.
        ''' </summary>
        Public Event ViewChanged(ByVal venmNewView As FOXEnum.genmViewCenterView)
        ''' <summary>An item was double-clicked in a picker view (its key).</summary>
        Public Event ItemPicked(ByVal strKey As String)
#End Region

#Region "Private members"
        ''' <summary>The project property that names the task run before (after) each pass of the startup task.</summary>
        Public Const PROJECT_PROPERTY_BEFORETASK As String = "PROJECTBEFORETASK"
        ''' <summary>
        ''' Both properties hold a task name, compared case-insensitively. DoCmd_EditTask rewrites
        ''' them when that task is renamed.
        ''' </summary>
        Public Const PROJECT_PROPERTY_AFTERTASK As String = "PROJECTAFTERTASK"
        ''' <summary>
        ''' Column names FillData gives; the record column is first, so it is the column searched
        ''' for the record number and read as the key.
        ''' </summary>
        Private Const mstrSTATUS_COLUMN As String = "colStatus"
        Private Const mstrRECORD_COLUMN As String = "colRecord"

        Private WithEvents grdItems As ucItemsGrid
        Private ReadOnly lblTitle As Label
        Private WithEvents btnMenu As Button
        ''' <summary>
        ''' Created with the control and docked under the grid; it is shown only in the Emails view.
        ''' </summary>
        Private WithEvents mobjEmailPanel As New CEmailPanel
        ''' <summary>
        ''' The session supplies the project and the data engine; the Session setter and SwitchView
        ''' copy them into mobjProject and mobjDataEng.
        ''' </summary>
        Private mobjSession As CSession
        Private WithEvents mobjProject As CScriptProject
        ''' <summary>
        ''' WithEvents: its open, close, marking and record-pointer events keep the Data view in
        ''' step with the engine.
        ''' </summary>
        Private WithEvents mobjDataEng As JalriRel.CEngine_Database
        Private mobjProjectBar As ucProjectBar
        ''' <summary>
        ''' None until the first SwitchView. Many commands branch on it, and message texts are built
        ''' from its title.
        ''' </summary>
        Private menmView As FOXEnum.genmViewCenterView = FOXEnum.genmViewCenterView.None
        Private mvenmItemsViewType As menmItemsViewType = menmItemsViewType.VariablesView
        ''' <summary>
        ''' Put back to All whenever a data source is opened.
        ''' </summary>
        Private menmDataFilter As FOXEnum.genmNavPanelFilter = FOXEnum.genmNavPanelFilter.All
        ''' <summary>
        ''' The last text searched for; it is offered again the next time the Find filter is chosen.
        ''' </summary>
        Private mstrDataFindText As String = String.Empty
        ''' <summary>
        ''' True while the grid is rebuilt or its selection is moved from code; the selection
        ''' handlers do nothing while it is set.
        ''' </summary>
        Private mblnFilling As Boolean
        ''' <summary>
        ''' While False, RefreshView returns at once; setting it back to True refills the grid
        ''' immediately.
        ''' </summary>
        Private mblnRedraw As Boolean = True
        Private mblnBlackedOut As Boolean
        Private mblnShowMenuButton As Boolean
#End Region

        Public Sub New()
            lblTitle = New Label With {.Dock = DockStyle.Top, .Height = 24, .TextAlign = ContentAlignment.MiddleLeft,
                                       .Font = New Font(Me.Font.FontFamily, 10, FontStyle.Bold), .Padding = New Padding(4, 0, 0, 0)}
            ' The grid is added first, so docking lays it out last and it fills the space the
            ' title label (top) and the email panel (bottom) leave.
            grdItems = New ucItemsGrid With {.Name = "grdItems", .Dock = DockStyle.Fill}
            ' Not docked. ShowMenuButton shows it and brings it in front of the grid.
            btnMenu = New Button With {.Text = "+", .Size = New Size(24, 24), .Visible = False}
            Me.Controls.Add(grdItems)
            Me.Controls.Add(lblTitle)
            Me.Controls.Add(btnMenu)
            Me.Controls.Add(mobjEmailPanel)
            Me.BackColor = Color.White
        End Sub

#Region "Properties"
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property Session As CSession
            Get
                Return mobjSession
            End Get
            Set(value As CSession)
                ' Setting Nothing keeps the previous project and engine; only a session that is
                ' set replaces them.
                mobjSession = value
                If value IsNot Nothing Then
                    mobjProject = value.Project
                    ' Assigning the WithEvents fields moves event handling to the new project and
                    ' engine.
                    mobjDataEng = value.DataEng
                End If
            End Set
        End Property

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property Project As CScriptProject
            Get
                Return mobjProject
            End Get
            Set(value As CScriptProject)
                ' SwitchView takes the project from the session whenever a session is set, so a
                ' project set here lasts only while there is no session.
                mobjProject = value
            End Set
        End Property

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property ProjectBar As ucProjectBar
            Get
                Return mobjProjectBar
            End Get
            Set(value As ucProjectBar)
                mobjProjectBar = value
            End Set
        End Property

        Public Property ItemsViewType As menmItemsViewType
            Get
                Return mvenmItemsViewType
            End Get
            Set(value As menmItemsViewType)
                mvenmItemsViewType = value
            End Set
        End Property

        ''' <summary>The grid the items are shown in.</summary>
        <Browsable(False)>
        Public ReadOnly Property Grid As ucItemsGrid
            Get
                Return grdItems
            End Get
        End Property

        <Browsable(False)>
        Public ReadOnly Property EmailPanel As CEmailPanel
            Get
                Return mobjEmailPanel
            End Get
        End Property

        ''' <summary>The view shown.</summary>
        <Browsable(False)>
        Public ReadOnly Property CurrentView As FOXEnum.genmViewCenterView
            Get
                Return menmView
            End Get
        End Property

        Public ReadOnly Property HasFocus As Boolean
            Get
                Return Me.ContainsFocus
            End Get
        End Property

        Public Property Redraw As Boolean
            Get
                Return mblnRedraw
            End Get
            Set(value As Boolean)
                mblnRedraw = value
                ' Turning redraw back on refills the grid at once, catching up on changes made
                ' while it was off.
                If value Then Call RefreshView()
            End Set
        End Property

        Public Property BlackedOut As Boolean
            Get
                Return mblnBlackedOut
            End Get
            Set(value As Boolean)
                mblnBlackedOut = value
                ' Only the grid is disabled; the email panel and the menu button are left as they
                ' were.
                grdItems.Enabled = Not value
            End Set
        End Property

        Public Property ShowMenuButton As Boolean
            Get
                Return mblnShowMenuButton
            End Get
            Set(value As Boolean)
                mblnShowMenuButton = value
                btnMenu.Visible = value
                ' Brought to the front so it is drawn over the docked grid.
                If value Then btnMenu.BringToFront()
            End Set
        End Property
#End Region

#Region "Views"
        ''' <summary>Shows a view (blnProjectChanged: the botflow changed, so every view is read again).</summary>
        Public Sub SwitchView(ByVal venmNewView As FOXEnum.genmViewCenterView, ByVal blnProjectChanged As Boolean)
            ' Worked out before menmView changes; it decides whether ViewChanged is raised.
            Dim blnChanged As Boolean = (venmNewView <> menmView)
            ' The session's current project and engine are taken again, so one replaced in the
            ' session is watched from now on.
            If mobjSession IsNot Nothing Then
                mobjProject = mobjSession.Project
                mobjDataEng = mobjSession.DataEng
            End If
            menmView = venmNewView
            ' The sort of the previous view would not fit the new rows.
            grdItems.ClearSort()
            Call RefreshView()
            If blnChanged Then RaiseEvent ViewChanged(venmNewView)
        End Sub

        Public Overrides Sub Refresh()
            Call RefreshView()
            MyBase.Refresh()
        End Sub

        ''' <summary>Reads the items of the view shown again.</summary>
        Public Sub RefreshView()
            If Not mblnRedraw Then Exit Sub
            mblnFilling = True
            Try
                ' The 1-based current row is remembered so the same position is current after the
                ' refill. For example, if row 3 was current it is made current again; if fewer
                ' rows come back, the ActiveRow setter ignores the value.
                Dim intRow As Integer = grdItems.ActiveRow
                grdItems.Rows.Clear()
                ' Columns are cleared as well, since each view adds its own.
                grdItems.Columns.Clear()
                lblTitle.Text = ViewTitle(menmView)
                ' The email panel is shown only for the Emails view and hidden for all others.
                mobjEmailPanel.Visible = (menmView = FOXEnum.genmViewCenterView.Emails)
                Select Case menmView
                    Case FOXEnum.genmViewCenterView.Tasks : Call FillTasks()
                    Case FOXEnum.genmViewCenterView.Variables : Call FillVariables()
                    Case FOXEnum.genmViewCenterView.Data : Call FillData()
                    ' Each FillObjects call pairs property names with headers by position; the
                    ' first property is the key the commands look items up by.
                    Case FOXEnum.genmViewCenterView.LookupLists : Call FillObjects(ProjectCollection("LookupLists"), {"Name", "Description", "RowCount"}, {"List", "Description", "Rows"})
                    ' Logs and FileTemplates are one view over the project's FileTemplates.
                    Case FOXEnum.genmViewCenterView.Logs, FOXEnum.genmViewCenterView.FileTemplates : Call FillObjects(ProjectCollection("FileTemplates"), {"Name", "Location", "Description"}, {"Log", "Location", "Description"})
                    Case FOXEnum.genmViewCenterView.FTP : Call FillObjects(ProjectCollection("FtpConnections"), {"Letter", "Host", "Username", "Note"}, {"Letter", "Host", "User", "Note"})
                    Case FOXEnum.genmViewCenterView.PDF : Call FillObjects(ProjectCollection("PdfConnections"), {"Letter", "PdfName", "Note"}, {"Letter", "PDF", "Note"})
                    Case FOXEnum.genmViewCenterView.Excel : Call FillObjects(ProjectCollection("ExcelConnections"), {"Letter", "WorkbookName", "Note"}, {"Letter", "Workbook", "Note"})
                    Case FOXEnum.genmViewCenterView.Emulators : Call FillObjects(ProjectCollection("EmulatorConnections"), {"Letter", "ShortName", "Note"}, {"Letter", "Session", "Note"})
                    Case FOXEnum.genmViewCenterView.Buttons : Call FillButtons()
                    Case FOXEnum.genmViewCenterView.Emails : Call FillEmailAccounts()
                    ' NWC, Slack and SQL connections come from the session, not the botflow, so
                    ' they are read from it.
                    Case FOXEnum.genmViewCenterView.NWC : Call FillObjects(SessionCollection("NWCConnections"), {"Letter", "Name"}, {"Letter", "Connection"})
                    Case FOXEnum.genmViewCenterView.Slack : Call FillObjects(SessionCollection("SlackConnections"), {"Letter", "Name"}, {"Letter", "Connection"})
                    Case FOXEnum.genmViewCenterView.SQL : Call FillObjects(SessionCollection("SQLConnections"), {"Letter", "Name"}, {"Letter", "Connection"})
                    Case FOXEnum.genmViewCenterView.Credentials : Call FillCredentials()
                    Case FOXEnum.genmViewCenterView.TipOfTheDay : Call FillObjects(New FTHelp.CTips().Cast(Of FTHelp.CTip)().Select(Function(t) New With {.TipText = System.Text.RegularExpressions.Regex.Replace(t.TipText, "</?[bi]>", "")}), {"TipText"}, {"Tip"})   ' the tips' text, without their bold and italic tags
                End Select
                ' DisplayedCells measures only the rows on screen, unlike the AllCells that
                ' ResetLayouts uses.
                grdItems.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells)
                ' A remembered 0 (no row) leaves the grid's own current row.
                If intRow > 0 Then grdItems.ActiveRow = intRow
            Finally
                mblnFilling = False
            End Try
            ' These run after mblnFilling is cleared, so the selection work they do is handled
            ' normally; ShowCurrentRecord sets the flag itself around its own change.
            If menmView = FOXEnum.genmViewCenterView.Data Then Call ShowCurrentRecord()
            If menmView = FOXEnum.genmViewCenterView.Credentials Then RaiseEvent ApplyCredentialSelectionToContextMenus(CurrentCredential())
            ' Refills the email panel for the account row that was just made current again.
            If menmView = FOXEnum.genmViewCenterView.Emails Then Call ShowEmailMessages()
        End Sub

        ''' <summary>
        ''' Shared, so titles can be had without an instance. Message texts drop its final "s" to
        ''' name one item, e.g. "SQL connections" gives "SQL connection".
        ''' </summary>
        Friend Shared Function ViewTitle(ByVal venmView As FOXEnum.genmViewCenterView) As String
            Select Case venmView
                Case FOXEnum.genmViewCenterView.Tasks : Return "Tasks"
                Case FOXEnum.genmViewCenterView.Variables : Return "Variables"
                Case FOXEnum.genmViewCenterView.Data : Return "Data"
                Case FOXEnum.genmViewCenterView.LookupLists : Return "Lists"
                Case FOXEnum.genmViewCenterView.Logs, FOXEnum.genmViewCenterView.FileTemplates : Return "Logs"
                Case FOXEnum.genmViewCenterView.FTP : Return "FTP connections"
                Case FOXEnum.genmViewCenterView.PDF : Return "PDF connections"
                Case FOXEnum.genmViewCenterView.Excel : Return "Excel connections"
                Case FOXEnum.genmViewCenterView.Emulators : Return "Emulator connections"
                Case FOXEnum.genmViewCenterView.Buttons : Return "Buttons"
                Case FOXEnum.genmViewCenterView.Emails : Return "Email accounts"
                Case FOXEnum.genmViewCenterView.NWC : Return "NWC connections"
                Case FOXEnum.genmViewCenterView.Slack : Return "Slack connections"
                Case FOXEnum.genmViewCenterView.SQL : Return "SQL connections"
                Case FOXEnum.genmViewCenterView.Credentials : Return "Credentials"
                Case FOXEnum.genmViewCenterView.TipOfTheDay : Return "Tip of the Day"
                Case Else : Return String.Empty
            End Select
        End Function

        Private Sub AddColumns(ByVal ParamArray aryHeaders() As String)
            For Each strHeader As String In aryHeaders
                ' The column name drops spaces, e.g. "User name" gives "colUsername".
                grdItems.Columns.Add("col" & strHeader.Replace(" ", ""), strHeader)
            Next
        End Sub

        Private Sub FillTasks()
            Call AddColumns("Task", "Kind", "Description", "Actions")
            If mobjProject Is Nothing Then Exit Sub
            For Each objGroup As CTaskGroup In mobjProject.TaskGroups
                For Each objTask As CTask In objGroup.Tasks
                    ' Hidden and temporary tasks are not listed, so they cannot be selected or
                    ' edited from here.
                    If objTask.Hidden OrElse objTask.TaskType = FOXEnum.genmTaskType.TemporaryTask Then Continue For
                    grdItems.Rows.Add(objTask.TaskName, TaskKind(objTask), objTask.TaskDescription, CStr(objTask.ActionCount))
                Next
            Next
        End Sub

        ''' <summary>What a task is for: startup, error task, run before / after each pass.</summary>
        Private Function TaskKind(ByVal objTask As CTask) As String
            ' The kinds are joined, e.g. a startup task that is also the before task shows
            ' "Startup, Before"; an ordinary task shows "".
            Dim lstKinds As New List(Of String)
            If objTask.TaskType = FOXEnum.genmTaskType.Startup Then lstKinds.Add("Startup")
            If objTask.IsErrorTask Then lstKinds.Add("On error")
            If String.Equals(ProjectText(PROJECT_PROPERTY_BEFORETASK), objTask.TaskName, StringComparison.OrdinalIgnoreCase) Then lstKinds.Add("Before")
            If String.Equals(ProjectText(PROJECT_PROPERTY_AFTERTASK), objTask.TaskName, StringComparison.OrdinalIgnoreCase) Then lstKinds.Add("After")
            Return String.Join(", ", lstKinds)
        End Function

        Private Sub FillVariables()
            Call AddColumns("Variable", "Kind", "Value", "Description")
            If mobjProject Is Nothing OrElse mobjProject.Variables Is Nothing Then Exit Sub
            For Each objVariable As JalriRel.CVariable In mobjProject.Variables
                Dim strValue As String = String.Empty
                Try
                    ' A value that cannot be turned into text shows empty instead of stopping the
                    ' fill.
                    strValue = CStr(objVariable.Value)
                Catch ex As Exception
                End Try
                grdItems.Rows.Add(objVariable.Name, frmVariable.TypeName(objVariable.DataType), strValue, objVariable.Description)
            Next
        End Sub

        ''' <summary>The credentials: name, user name (of an unlocked one) and the password masked.</summary>
        Private Sub FillCredentials()
            Call AddColumns("Credential", "User name", "Password", "Status")
            If mobjProject Is Nothing Then Exit Sub
            ' Credentials reads the list from the project seen as a CProject; the project is
            ' checked for Nothing first.
            For Each objCredential As JalriRel.CCredential In Credentials
                ' A locked credential shows no user name. The password column shows only whether a
                ' password is stored, never its text.
                grdItems.Rows.Add(objCredential.Name, If(objCredential.Unlocked, objCredential.UserName, ""),
                                  If(objCredential.EncryptedPassword = "", "", "********"), If(objCredential.Unlocked, "Unlocked", "Locked"))
            Next
        End Sub

        ''' <summary>The records of the open data source: record number, on/off, then the fields (the filter picks the rows).</summary>
        Private Sub FillData()
            ' With no open source, a single "Data" column and a note in the title are all that
            ' show.
            If mobjDataEng Is Nothing OrElse Not mobjDataEng.IsOpen Then
                Call AddColumns("Data")
                lblTitle.Text = "Data (no data source open)"
                Exit Sub
            End If
            lblTitle.Text = "Data: " & mobjDataEng.TableName & FilterText()
            ' The record number goes in the first column, so CurrentKey and the search by column 1
            ' both work with record numbers.
            grdItems.Columns.Add(mstrRECORD_COLUMN, "#")
            grdItems.Columns.Add(mstrSTATUS_COLUMN, "Status")
            Dim lstFields As New List(Of String)
            For intField As Integer = 0 To mobjDataEng.FieldCount - 1
                Dim strField As String = mobjDataEng.FieldName(intField)
                ' Bookkeeping fields are not shown or searched, though ADDED is still read for the
                ' status column.
                If IsBookkeepingField(strField) Then Continue For
                lstFields.Add(strField)
                ' The "fld" prefix lets CurrentField and SetSearchItemSelection turn a column back
                ' into its field name.
                grdItems.Columns.Add("fld" & strField, strField)
            Next
            ' Filling moves the engine through every record, so the current record is saved here
            ' and restored afterwards.
            Dim intCurrent As Integer = mobjDataEng.CurRecPtr
            For intRecord As Integer = 1 To mobjDataEng.RecordCount
                mobjDataEng.SetCurrentRec(intRecord)
                Dim blnOff As Boolean = RecordIsOff()
                ' Filtered-out records are skipped but still counted, so the numbers stay those of
                ' the records. For example, the Done filter with records 2 and 5 turned off shows
                ' rows "2" and "5".
                If Not RecordPassesFilter(blnOff, lstFields) Then Continue For
                Dim lstCells As New List(Of Object) From {CStr(intRecord), If(blnOff, "Off", "On")}
                For Each strField As String In lstFields
                    ' A null field shows as empty text.
                    lstCells.Add(If(mobjDataEng.FieldValIsNull(strField), String.Empty, CStr(mobjDataEng.FieldVal(strField))))
                Next
                grdItems.Rows.Add(lstCells.ToArray())
            Next
            If intCurrent > 0 Then mobjDataEng.SetCurrentRec(intCurrent)
        End Sub

        Private Function FilterText() As String
            Select Case menmDataFilter
                Case FOXEnum.genmNavPanelFilter.Pending : Return " (records turned on)"
                Case FOXEnum.genmNavPanelFilter.Done : Return " (records turned off)"
                Case FOXEnum.genmNavPanelFilter.Find : Return " (records with """ & mstrDataFindText & """)"
                Case Else : Return String.Empty
            End Select
        End Function

        ''' <summary>The fields the engine keeps for its own bookkeeping (turned off, log text, record number).</summary>
        Private Shared Function IsBookkeepingField(ByVal strField As String) As Boolean
            ' Upper-cased first, so the match ignores case.
            Select Case strField.ToUpper
                Case "ADDED", "LOGTEXT", "RECORDNMBR" : Return True
                Case Else : Return False
            End Select
        End Function

        ''' <summary>A record is turned off when the engine has marked it (ADDED = "A").</summary>
        Private Function RecordIsOff() As Boolean
            ' A source without the ADDED field, or with it null, counts every record as on.
            If Not mobjDataEng.FieldExists("ADDED") OrElse mobjDataEng.FieldValIsNull("ADDED") Then Return False
            ' Spaces and case are ignored, e.g. " a " counts as turned off.
            Return CStr(mobjDataEng.FieldVal("ADDED")).Trim.ToUpper = "A"
        End Function

        ''' <summary>
        ''' Tagged means LOGTEXT holds text other than spaces; MarkWhere uses this.
        ''' </summary>
        Private Function RecordIsTagged() As Boolean
            If Not mobjDataEng.FieldExists("LOGTEXT") OrElse mobjDataEng.FieldValIsNull("LOGTEXT") Then Return False
            Return CStr(mobjDataEng.FieldVal("LOGTEXT")).Trim <> ""
        End Function

        Private Function RecordPassesFilter(ByVal blnOff As Boolean, ByVal lstFields As List(Of String)) As Boolean
            Select Case menmDataFilter
                Case FOXEnum.genmNavPanelFilter.Pending : Return Not blnOff
                Case FOXEnum.genmNavPanelFilter.Done : Return blnOff
                ' A record passes when any shown field contains the text, ignoring case. An empty
                ' text matches every record that has at least one non-null shown field, since
                ' IndexOf of "" is 0.
                Case FOXEnum.genmNavPanelFilter.Find
                    For Each strField As String In lstFields
                        If Not mobjDataEng.FieldValIsNull(strField) AndAlso
                           CStr(mobjDataEng.FieldVal(strField)).IndexOf(mstrDataFindText, StringComparison.OrdinalIgnoreCase) >= 0 Then Return True
                    Next
                    Return False
                Case Else : Return True
            End Select
        End Function

        ''' <summary>Lists the items of a collection by the named properties (a missing property shows empty).</summary>
        Private Sub FillObjects(ByVal objItems As Object, ByVal aryProperties() As String, ByVal aryHeaders() As String)
            Call AddColumns(aryHeaders)
            ' Anything that is not a collection, including Nothing when the project or property is
            ' missing, leaves just the headers.
            Dim objEnumerable As IEnumerable = TryCast(objItems, IEnumerable)
            If objEnumerable Is Nothing Then Exit Sub
            For Each objItem As Object In objEnumerable
                Dim lstCells As New List(Of Object)
                For Each strProperty As String In aryProperties
                    lstCells.Add(PropertyText(objItem, strProperty))
                Next
                grdItems.Rows.Add(lstCells.ToArray())
            Next
        End Sub

        Private Shared Function PropertyText(ByVal objItem As Object, ByVal strProperty As String) As String
            Try
                ' The property is read late-bound by name. Any failure, such as an item without
                ' that property, shows empty rather than stopping the fill.
                Dim objValue As Object = CallByName(objItem, strProperty, CallType.Get)
                If objValue Is Nothing OrElse IsDBNull(objValue) Then Return String.Empty
                Return CStr(objValue)
            Catch ex As Exception
                Return String.Empty
            End Try
        End Function

        Private Function ProjectCollection(ByVal strName As String) As Object
            If mobjProject Is Nothing Then Return Nothing
            Try
                ' Looked up by name. A project without that property returns Nothing, which
                ' FillObjects shows as an empty list.
                Return CallByName(mobjProject, strName, CallType.Get)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Private Function SessionCollection(ByVal strName As String) As Object
            If mobjSession Is Nothing Then Return Nothing
            Try
                ' As ProjectCollection, but for the session's connection lists.
                Return CallByName(mobjSession, strName, CallType.Get)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>The integration package's buttons: text, the window they go on, their menu items.</summary>
        Private Sub FillButtons()
            Call AddColumns("Button", "Window", "Menu items")
            If mobjProject Is Nothing OrElse mobjProject.IntegrationPackage Is Nothing Then Exit Sub
            For Each objButton As CPackage_Button In mobjProject.IntegrationPackage.PackageButtons
                grdItems.Rows.Add(objButton.ButtonText, objButton.TargetAppInfo.Caption,
                                  String.Join(", ", objButton.MenuItems.Cast(Of CPackage_MenuItem)().Select(Function(m) m.ItemText)))
            Next
        End Sub

        ''' <summary>Puts the grid's selection on the data source's current record.</summary>
        Private Sub ShowCurrentRecord()
            ' Columns.Count 0 means the grid has not been filled for an open source yet, so there
            ' is nothing to select.
            If mobjDataEng Is Nothing OrElse Not mobjDataEng.IsOpen OrElse grdItems.Columns.Count = 0 Then Exit Sub
            ' Looks for the engine's record number in the first column, e.g. record 7 finds the
            ' row "7". A record the filter hides gives 0 and leaves the selection as it was.
            Dim intRow As Integer = grdItems.GetRowIndexByCellText(CStr(mobjDataEng.CurRecPtr), 1)
            If intRow > 0 AndAlso intRow <> grdItems.ActiveRow Then
                ' Set so grdItems_SelectionChanged does not send the same move back to the engine.
                mblnFilling = True
                grdItems.ActiveRow = intRow
                mblnFilling = False
            End If
        End Sub

        ''' <summary>Column widths back to fit the items.</summary>
        Public Sub ResetLayouts()
            ' AllCells measures every row, not just those on screen, so it can be slower on long
            ' lists.
            grdItems.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
        End Sub

        ''' <summary>Selects the item with the key (a search hit); for data, the field named by strKey in the current record.</summary>
        Public Sub SetSearchItemSelection(ByVal strKey As String, ByVal venmItemType As FOXEnum.genmSearchItemType)
            ' For a data hit, strKey names a field. The row is the engine's current record, and
            ' the cell is the one in column "fld" & strKey when that column exists.
            If venmItemType = FOXEnum.genmSearchItemType.DataTable Then
                Call ShowCurrentRecord()
                If grdItems.CurrentRow IsNot Nothing AndAlso grdItems.Columns.Contains("fld" & strKey) Then
                    grdItems.CurrentCell = grdItems.CurrentRow.Cells("fld" & strKey)
                End If
                Exit Sub
            End If
            ' Other hits are matched against the first column ignoring case. The selection is
            ' cleared first so that, with MultiSelect on, only the hit row is selected.
            Dim intRow As Integer = grdItems.GetRowIndexByCellText(strKey, 1)
            If intRow > 0 Then
                grdItems.ClearSelection()
                grdItems.ActiveRow = intRow
            End If
        End Sub

        Public Sub ClearTaskSelection(Optional ByVal blnRaiseEvents As Boolean = False)
            grdItems.ClearSelection()
            ' With blnRaiseEvents, the main window is told which task commands now fit.
            If blnRaiseEvents Then Call RaiseTaskSelection()
        End Sub

        ''' <summary>The key (first column) of the current row ("" when none).</summary>
        Private Function CurrentKey() As String
            If grdItems.CurrentRow Is Nothing Then Return String.Empty
            ' The first column is the key in every view; an empty cell gives "".
            Return CStr(grdItems.CurrentRow.Cells(0).Value)
        End Function
#End Region

#Region "Grid and engine events"
        Private Sub grdItems_SelectionChanged(sender As Object, e As EventArgs) Handles grdItems.SelectionChanged
            If mblnFilling OrElse grdItems.CurrentRow Is Nothing Then Exit Sub
            Select Case menmView
                Case FOXEnum.genmViewCenterView.Tasks
                    Dim strTask As String = CurrentKey()
                    ' The project's current task is changed only when it is a different task, so a
                    ' reselection of the same row does nothing in the project.
                    If mobjProject IsNot Nothing AndAlso mobjProject.TaskExists(strTask) AndAlso
                       (mobjProject.CurrentTask Is Nothing OrElse mobjProject.CurrentTask.TaskName <> strTask) Then
                        mobjProject.SetCurrentTask(strTask, True)
                    End If
                    Call RaiseTaskSelection()
                Case FOXEnum.genmViewCenterView.Data
                    ' The record number text goes through Val; the non-numeric text of an empty
                    ' data view gives 0, which is skipped.
                    Dim intRecord As Integer = CInt(Val(CurrentKey()))
                    If intRecord > 0 AndAlso mobjDataEng IsNot Nothing AndAlso mobjDataEng.IsOpen AndAlso intRecord <> mobjDataEng.CurRecPtr Then
                        ' The engine then raises RecPtrChangeCompleted; ShowCurrentRecord finds
                        ' that row already current and changes nothing, so no loop starts.
                        mobjDataEng.MoveTo(intRecord, True, False)
                    End If
                Case FOXEnum.genmViewCenterView.Credentials
                    RaiseEvent ApplyCredentialSelectionToContextMenus(CurrentCredential())
                Case FOXEnum.genmViewCenterView.Emails
                    Call ShowEmailMessages()
            End Select
        End Sub

        ''' <summary>Tells the main window which task commands fit the selected task.</summary>
        Private Sub RaiseTaskSelection()
            Dim objTask As CTask = Nothing
            Dim strTask As String = CurrentKey()
            ' A missing or empty key leaves objTask Nothing, and every task flag below comes out
            ' False.
            If mobjProject IsNot Nothing AndAlso strTask <> "" AndAlso mobjProject.TaskExists(strTask) Then objTask = mobjProject.Task(strTask)
            Dim blnTask As Boolean = objTask IsNot Nothing
            Dim blnStartup As Boolean = blnTask AndAlso objTask.TaskType = FOXEnum.genmTaskType.Startup
            Dim blnError As Boolean = blnTask AndAlso objTask.IsErrorTask
            Dim blnBefore As Boolean = blnTask AndAlso String.Equals(ProjectText(PROJECT_PROPERTY_BEFORETASK), strTask, StringComparison.OrdinalIgnoreCase)
            Dim blnAfter As Boolean = blnTask AndAlso String.Equals(ProjectText(PROJECT_PROPERTY_AFTERTASK), strTask, StringComparison.OrdinalIgnoreCase)
            ' The startup task cannot be deleted, started from, or given another kind, so those
            ' commands need a task that is not the startup task.
            Dim blnOther As Boolean = blnTask AndAlso Not blnStartup
            ' Add is always on, and Edit and Duplicate need a task. For each kind, the "run" item
            ' shows while the task is not yet of that kind and the "don't run" item once it is.
            ' For example, a secondary error task hides Run on error and shows Don't run on error.
            RaiseEvent ApplyTaskSelectionToContextMenus(True, blnTask, blnOther, blnTask, blnOther,
                                                        blnOther AndAlso Not blnError, blnOther AndAlso Not blnError, blnError, blnError,
                                                        blnOther AndAlso Not blnBefore, blnOther AndAlso Not blnBefore, blnBefore, blnBefore,
                                                        blnOther AndAlso Not blnAfter, blnOther AndAlso Not blnAfter, blnAfter, blnAfter)
        End Sub

        ''' <summary>A right-click on a row, on the header or below the rows (where an empty view has no cell) opens the view's menu.</summary>
        Private Sub grdItems_MouseUp(sender As Object, e As MouseEventArgs) Handles grdItems.MouseUp
            If e.Button <> MouseButtons.Right Then Exit Sub
            ' The menu's commands act on the view that has the focus: the right-click gives it.
            grdItems.Focus()
            Dim pntScreen As Point = Control.MousePosition
            ' The click point is in the grid's own coordinates, which HitTest expects; the screen
            ' point is kept for placing the menu.
            Dim objHit As DataGridView.HitTestInfo = grdItems.HitTest(e.X, e.Y)
            ' In the Data view, a click on the header or below the rows opens the record filter
            ' menu instead.
            If objHit.RowIndex < 0 AndAlso menmView = FOXEnum.genmViewCenterView.Data Then
                RaiseEvent ShowFilterMenu(pntScreen, menmDataFilter)
                Exit Sub
            End If
            ' The clicked row becomes current so the menu's commands act on it; column -1 becomes
            ' 0.
            If objHit.RowIndex >= 0 Then grdItems.CurrentCell = grdItems.Rows(objHit.RowIndex).Cells(Math.Max(0, objHit.ColumnIndex))
            If menmView = FOXEnum.genmViewCenterView.Emails Then
                ' The Emails view opens the account menu by name.
                RaiseEvent ShowContextMenuByName(mstrMENUKEY_EMAILACCOUNT, pntScreen)
                Exit Sub
            End If
            RaiseEvent ShowContextMenu(pntScreen, menmView)
        End Sub

        Private Sub grdItems_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles grdItems.CellDoubleClick
            ' A double-click on the header row does nothing.
            If e.RowIndex < 0 Then Exit Sub
            If mvenmItemsViewType = menmItemsViewType.PickerView Then
                ' A picker hands back the key and edits nothing.
                RaiseEvent ItemPicked(CurrentKey())
                Exit Sub
            End If
            Select Case menmView
                Case FOXEnum.genmViewCenterView.Data : Call DoCmd_DataEdit()
                Case FOXEnum.genmViewCenterView.Tasks : Call DoCmd_EditTask()
                ' "" asks for the account on the current row.
                Case FOXEnum.genmViewCenterView.Emails : Call DoCmd_EditEmailAccount("")
                Case Else : Call DoCmd_Edit()
            End Select
        End Sub

        Private Sub btnMenu_Click(sender As Object, e As EventArgs) Handles btnMenu.Click
            RaiseEvent MenuButtonClicked()
        End Sub

        ''' <summary>
        ''' Opening, closing or marking changes what the Data view shows; other views ignore these
        ''' events.
        ''' </summary>
        Private Sub mobjDataEng_DataChanged() Handles mobjDataEng.AfterOpenDatabase, mobjDataEng.AfterCloseDatabase,
                                                      mobjDataEng.AfterMarkingRecords, mobjDataEng.AfterUnmarkingRecords
            If menmView = FOXEnum.genmViewCenterView.Data Then Call RefreshView()
        End Sub

        Private Sub mobjDataEng_RecPtrChangeCompleted(ByVal intNewRecPtr As Integer) Handles mobjDataEng.RecPtrChangeCompleted
            ' Skipped during a fill, since FillData moves the engine through every record.
            If menmView = FOXEnum.genmViewCenterView.Data AndAlso Not mblnFilling Then Call ShowCurrentRecord()
        End Sub

        Private Sub mobjProject_TasksChanged() Handles mobjProject.AfterAddTask, mobjProject.AfterDeleteTask, mobjProject.AfterRenameTask,
                                                       mobjProject.AfterSetStartupTask, mobjProject.AfterSetErrorTask, mobjProject.AfterSetErrorTaskOff
            ' Skipped during a fill, so a project change made inside a refill does not start
            ' another refill.
            If menmView = FOXEnum.genmViewCenterView.Tasks AndAlso Not mblnFilling Then Call RefreshView()
        End Sub
#End Region

#Region "Data source"
        ''' <summary>
        ''' Opens a data source for the run (strFullPath "" asks for the file); the records show in the
        ''' data view. False when nothing was opened.
        ''' </summary>
        Public Function DoCmd_OpenData(Optional ByVal strFullPath As String = "") As Boolean
            ' Opening needs both the session and its data engine.
            If mobjSession Is Nothing OrElse mobjSession.DataEng Is Nothing Then Return False
            If strFullPath = "" Then
                Using dlgOpen As New OpenFileDialog
                    dlgOpen.Title = "Open data"
                    dlgOpen.Filter = "Data files (*.mdb;*.accdb)|*.mdb;*.accdb|All files (*.*)|*.*"
                    ' A cancelled file dialog opens nothing and returns False.
                    If dlgOpen.ShowDialog(Me.FindForm()) <> DialogResult.OK Then Return False
                    strFullPath = dlgOpen.FileName
                End Using
            End If
            ' CImport does the opening with the session's objects; its errors are relayed through
            ' Import_SessionError.
            Dim objImport As New CImport With {.Session = mobjSession, .DataEng = mobjSession.DataEng, .CurrentUser = mobjSession.CurrentUser,
                                              .Diag = mobjSession.Diag}
            ' The handler is removed in the Finally block, so it goes on every path, even when the
            ' open fails or throws.
            AddHandler objImport.SessionError, AddressOf Import_SessionError
            Try
                ' The session's demo mode is passed on when the session has settings; otherwise
                ' CImport keeps its own.
                If mobjSession.SessionSettings IsNot Nothing Then objImport.DemoMode = mobjSession.SessionSettings.DemoMode
                If Not objImport.OpenDatabase(strFullPath, Me.FindForm()) Then Return False
            Finally
                RemoveHandler objImport.SessionError, AddressOf Import_SessionError
            End Try
            ' Taken again from the session after opening, so the WithEvents handlers watch the
            ' engine the session now holds.
            mobjDataEng = mobjSession.DataEng
            ' A new source starts with all its records shown.
            menmDataFilter = FOXEnum.genmNavPanelFilter.All
            Call SwitchView(FOXEnum.genmViewCenterView.Data, False)
            Return True
        End Function

        Private Sub Import_SessionError(ByVal strMsg As String, ByRef strMsgTitle As String, ByVal intErrNum As Integer, ByVal intFlags As Integer)
            RaiseEvent SessionError(strMsg, strMsgTitle, intErrNum, intFlags)
        End Sub

        ''' <summary>
        ''' Data from a database server: the user picks one of the session's SQL connections and
        ''' writes (or keeps) its SQL; the rows it returns become the run's data source, opened as a
        ''' data file is. False when nothing was opened.
        ''' </summary>
        Public Function DoCmd_OpenSQL() As Boolean
            Dim strTitle As String = "Open SQL"
            If mobjSession Is Nothing OrElse mobjSession.DataEng Is Nothing Then Return False
            Dim lstConnections As New List(Of String)
            For Each objItem As FOXTechSQL.CSQLConnection In mobjSession.SQLConnections
                ' Each connection is offered as "Letter: Name", e.g. "B: Orders".
                lstConnections.Add(objItem.Letter & ": " & objItem.Name)
            Next
            ' The first one is the default; with only one connection it is used without asking.
            Dim strChosen As String = lstConnections.FirstOrDefault()
            If strChosen Is Nothing Then
                RaiseEvent SessionError("There is no SQL connection yet: add one in the SQL connections view.", strTitle, 0, 0)
                Return False
            End If
            If lstConnections.Count > 1 AndAlso Not ChooseFrom(Me.FindForm(), strTitle, "Which SQL connection?", lstConnections, strChosen) Then Return False
            ' The letter key is read back as the first character of the chosen text, e.g. "B:
            ' Orders" gives "B".
            Dim objConnection As FOXTechSQL.CSQLConnection = CType(mobjSession.SQLConnections.ItemByKey(strChosen.Substring(0, 1)), FOXTechSQL.CSQLConnection)
            Dim strSQL As String = objConnection.SQL
            ' A cancelled dialog or blank SQL stops here; otherwise the text is kept on the
            ' connection before it is run, so it is offered again next time.
            If Not AskText(Me.FindForm(), strTitle, "SQL to run on " & objConnection.Name & ":", strSQL, True) OrElse strSQL.Trim = "" Then Return False
            objConnection.SQL = strSQL
            ' The rows go into a new .mdb file with a unique name in the temp folder, which is
            ' then opened like a data file.
            Dim strFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "FoxtrotSQL_" & Guid.NewGuid().ToString("N") & ".mdb")
            Try
                objConnection.CopyRecords(strSQL, strFile, mobjSession.FTWin32Helper.LegalizeName(objConnection.Name))
            Catch ex As Exception
                RaiseEvent SessionError("The SQL could not be run on " & objConnection.Name & ":" & vbCrLf & ex.Message, strTitle, 0, 0)
                Return False
            End Try
            Return DoCmd_OpenData(strFile)
        End Function

        Public Sub CloseDatabase(ByVal blnAdjustRunMode As Boolean)
            ' Closes only an open source; the view is refilled either way.
            If mobjDataEng IsNot Nothing AndAlso mobjDataEng.IsOpen Then mobjDataEng.CloseDatabase(blnAdjustRunMode)
            Call RefreshView()
        End Sub

        Private Function DataOpen() As Boolean
            Return mobjDataEng IsNot Nothing AndAlso mobjDataEng.IsOpen
        End Function

        ''' <summary>Turns the current record off (the run passes it over).</summary>
        Public Sub MarkRecord()
            If Not DataOpen() Then Exit Sub
            ' Only the engine's current record, which a selected row has moved the engine to; the
            ' call without a number below marks every record.
            mobjDataEng.MarkRecords(mobjDataEng.CurRecPtr)
            Call RefreshView()
        End Sub

        Public Sub UnmarkRecord()
            If Not DataOpen() Then Exit Sub
            mobjDataEng.UnmarkRecords(mobjDataEng.CurRecPtr)
            Call RefreshView()
        End Sub

        Public Sub MarkAllRecords()
            If Not DataOpen() Then Exit Sub
            mobjDataEng.MarkRecords()
            Call RefreshView()
        End Sub

        Public Sub UnmarkAllRecords()
            If Not DataOpen() Then Exit Sub
            mobjDataEng.UnmarkRecords()
            Call RefreshView()
        End Sub

        Public Sub MarkAllTaggedRecords()
            Call MarkWhere(True, True)
        End Sub

        Public Sub MarkAllUntaggedRecords()
            Call MarkWhere(False, True)
        End Sub

        Public Sub UnmarkAllTaggedRecords()
            Call MarkWhere(True, False)
        End Sub

        Public Sub UnmarkAllUntaggedRecords()
            Call MarkWhere(False, False)
        End Sub

        ''' <summary>Turns off (blnMark) or on the records that are tagged (have log text) or untagged.</summary>
        Private Sub MarkWhere(ByVal blnTagged As Boolean, ByVal blnMark As Boolean)
            If Not DataOpen() Then Exit Sub
            Dim intCurrent As Integer = mobjDataEng.CurRecPtr
            ' Every record is visited, and the engine's pointer moves with it. Each tagged (or
            ' untagged) one is marked or unmarked by its number, then the starting record is
            ' restored.
            For intRecord As Integer = 1 To mobjDataEng.RecordCount
                mobjDataEng.SetCurrentRec(intRecord)
                If RecordIsTagged() = blnTagged Then
                    If blnMark Then mobjDataEng.MarkRecords(intRecord) Else mobjDataEng.UnmarkRecords(intRecord)
                End If
            Next
            If intCurrent > 0 Then mobjDataEng.SetCurrentRec(intCurrent)
            Call RefreshView()
        End Sub

        ''' <summary>Which records the data view shows: all, turned on, turned off, or those holding a text.</summary>
        Public Sub SetDataFilter(ByVal venmFilter As FOXEnum.genmNavPanelFilter)
            ' For Find the text is asked first; a cancel keeps the filter that was set.
            If venmFilter = FOXEnum.genmNavPanelFilter.Find Then
                Dim strText As String = mstrDataFindText
                ' The dialog starts with the last text searched for.
                If Not AskText(Me.FindForm(), "Find records", "Show the records holding:", strText) Then Exit Sub
                mstrDataFindText = strText
            End If
            menmDataFilter = venmFilter
            ' The filter is kept even outside the Data view and applies at its next fill.
            If menmView = FOXEnum.genmViewCenterView.Data Then Call RefreshView()
        End Sub

        Private Function CurrentField() As String
            If grdItems.CurrentCell Is Nothing Then Return String.Empty
            Dim strName As String = grdItems.Columns(grdItems.CurrentCell.ColumnIndex).Name
            ' Only field columns map to a field; "#" and "Status" give "".
            If Not strName.StartsWith("fld") Then Return String.Empty
            ' E.g. "fldCity" gives "City".
            Return strName.Substring(3)
        End Function

        Public Sub DoCmd_DataEdit()
            Dim strField As String = CurrentField()
            If Not DataOpen() OrElse strField = "" Then Exit Sub
            ' A null field is edited as empty text.
            Dim strValue As String = If(mobjDataEng.FieldValIsNull(strField), String.Empty, CStr(mobjDataEng.FieldVal(strField)))
            If Not AskText(Me.FindForm(), "Edit value", strField & ":", strValue) Then Exit Sub
            ' The value goes into the engine's current record, which the selected row has moved
            ' the engine to.
            mobjDataEng.SetFieldVal(strField, strValue, True)
            Call RefreshView()
        End Sub

        Public Sub DoCmd_DataCopy()
            Dim strField As String = CurrentField()
            If Not DataOpen() OrElse strField = "" Then Exit Sub
            ' Clipboard.SetText rejects an empty string, so a null field is copied as one space.
            Clipboard.SetText(If(mobjDataEng.FieldValIsNull(strField), " ", CStr(mobjDataEng.FieldVal(strField))))
        End Sub

        Public Sub DoCmd_DataPaste()
            Dim strField As String = CurrentField()
            If Not DataOpen() OrElse strField = "" OrElse Not Clipboard.ContainsText() Then Exit Sub
            mobjDataEng.SetFieldVal(strField, Clipboard.GetText(), True)
            Call RefreshView()
        End Sub

        Public Sub DoCmd_DataClear()
            Dim strField As String = CurrentField()
            If Not DataOpen() OrElse strField = "" Then Exit Sub
            mobjDataEng.SetFieldVal(strField, String.Empty, True)
            Call RefreshView()
        End Sub
#End Region

#Region "Tasks"
        Private Function ProjectText(ByVal strProperty As String) As String
            If mobjProject Is Nothing OrElse mobjProject.ProjectProperties Is Nothing Then Return String.Empty
            If Not mobjProject.ProjectProperties.PropertyExists(strProperty) Then Return String.Empty
            Dim objValue As Object = mobjProject.ProjectProperties.Value(strProperty)
            ' A missing, Nothing or DBNull value reads as "".
            Return If(objValue Is Nothing OrElse IsDBNull(objValue), String.Empty, CStr(objValue))
        End Function

        Private Sub SetProjectText(ByVal strProperty As String, ByVal strValue As String)
            With mobjProject.ProjectProperties
                ' The first time, the property is created as an external text property.
                If Not .PropertyExists(strProperty) Then .CreateProperty(strProperty, FOXEnum.genmPropertyDataType.genmStrType, FOXEnum.genmPropertyType.genmPropTypeExternal)
                .SetValue(strProperty, strValue, True)
            End With
        End Sub

        Public Sub DoCmd_AddTask()
            If mobjProject Is Nothing Then Exit Sub
            Dim strName As String = String.Empty
            ' A cancel or a blank name adds nothing; the name is trimmed before use.
            If Not AskText(Me.FindForm(), "New task", "Name of the new task:", strName) OrElse strName.Trim = "" Then Exit Sub
            strName = strName.Trim
            If mobjProject.TaskExists(strName) Then
                MsgBox("There is already a task named """ & strName & """.", MsgBoxStyle.Exclamation, "Tasks")
                Exit Sub
            End If
            ' The task goes into the current task group, or the group "" when there is none.
            Dim strGroup As String = If(mobjProject.CurrentTaskGroup Is Nothing, String.Empty, mobjProject.CurrentTaskGroup.TaskGroupName)
            If mobjProject.AddTask(strName, FOXEnum.genmTaskType.Secondary, String.Empty, strGroup, String.Empty, True, True) Then
                Call SwitchView(FOXEnum.genmViewCenterView.Tasks, False)
                ' Selects the new task's row; 0, when the task is not listed, is ignored by
                ' ActiveRow.
                grdItems.ActiveRow = grdItems.GetRowIndexByCellText(strName, 1)
                RaiseEvent RefreshProjectView()
            End If
        End Sub

        ''' <summary>Renames the selected task and changes its description.</summary>
        Public Sub DoCmd_EditTask()
            Dim strTask As String = CurrentKey()
            If mobjProject Is Nothing OrElse Not mobjProject.TaskExists(strTask) Then Exit Sub
            Dim objTask As CTask = mobjProject.Task(strTask)
            Dim aryValues() As String = {objTask.TaskName, objTask.TaskDescription}
            If Not AskFields(Me.FindForm(), "Task", {"Name", "Description"}, aryValues) Then Exit Sub
            Dim strNewName As String = aryValues(0).Trim
            ' A blank name keeps the old name, so only the description changes.
            If strNewName <> "" AndAlso strNewName <> objTask.TaskName Then
                If mobjProject.TaskExists(strNewName) Then
                    MsgBox("There is already a task named """ & strNewName & """.", MsgBoxStyle.Exclamation, "Tasks")
                    Exit Sub
                End If
                ' The new name is passed first, then the old one.
                mobjProject.RenameTask(strNewName, objTask.TaskName, True)
                ' The before and after tasks are stored by name, so they follow the rename.
                For Each strProperty As String In {PROJECT_PROPERTY_BEFORETASK, PROJECT_PROPERTY_AFTERTASK}
                    If String.Equals(ProjectText(strProperty), strTask, StringComparison.OrdinalIgnoreCase) Then Call SetProjectText(strProperty, strNewName)
                Next
            End If
            objTask.TaskDescription = aryValues(1)
            If mobjProject.Dirty IsNot Nothing Then mobjProject.Dirty.Dirty = True
            Call RefreshView()
            RaiseEvent RefreshProjectView()
        End Sub

        Public Sub DoCmd_Tasks_SetStartupTask()
            Dim strTask As String = CurrentKey()
            If mobjProject Is Nothing OrElse Not mobjProject.TaskExists(strTask) Then Exit Sub
            ' Afterwards the run is sent back to the top of the new startup task when the session
            ' has a run.
            mobjProject.SetStartupTask(strTask, True, False, True, True)
            If mobjSession IsNot Nothing AndAlso mobjSession.Run IsNot Nothing Then mobjSession.Run.ResetToTopOfStartupTask()
            Call RefreshView()
        End Sub

        ''' <summary>Makes the selected task the one that runs when an action fails (blnOn False: no longer).</summary>
        Public Sub DoCmd_Tasks_SetErrorTask(ByVal blnOn As Boolean)
            Dim strTask As String = CurrentKey()
            If mobjProject Is Nothing OrElse Not mobjProject.TaskExists(strTask) Then Exit Sub
            mobjProject.SetErrorTask(strTask, blnOn, True, True)
            Call RefreshView()
            ' The task menus are recomputed, since the selected task's kind just changed.
            Call RaiseTaskSelection()
        End Sub

        ''' <summary>Makes the selected task run before each pass of the startup task (blnOn False: no longer).</summary>
        Public Sub DoCmd_Tasks_SetBeforeTask(ByVal blnOn As Boolean)
            Call SetPassTask(PROJECT_PROPERTY_BEFORETASK, blnOn)
        End Sub

        ''' <summary>Makes the selected task run after each pass of the startup task (blnOn False: no longer).</summary>
        Public Sub DoCmd_Tasks_SetAfterTask(ByVal blnOn As Boolean)
            Call SetPassTask(PROJECT_PROPERTY_AFTERTASK, blnOn)
        End Sub

        ''' <summary>
        ''' Turning on replaces whichever task held the property, so there is at most one before
        ''' task and one after task. Turning off clears it only when the selected task is the one it
        ''' holds.
        ''' </summary>
        Private Sub SetPassTask(ByVal strProperty As String, ByVal blnOn As Boolean)
            Dim strTask As String = CurrentKey()
            If mobjProject Is Nothing OrElse Not mobjProject.TaskExists(strTask) Then Exit Sub
            If blnOn Then
                Call SetProjectText(strProperty, strTask)
            ElseIf String.Equals(ProjectText(strProperty), strTask, StringComparison.OrdinalIgnoreCase) Then
                Call SetProjectText(strProperty, String.Empty)
            End If
            Call RefreshView()
            Call RaiseTaskSelection()
        End Sub
#End Region

#Region "Variables"
        Private Function VariableNames() As List(Of String)
            Dim lstNames As New List(Of String)
            If mobjProject IsNot Nothing AndAlso mobjProject.Variables IsNot Nothing Then
                For Each objVariable As JalriRel.CVariable In mobjProject.Variables
                    lstNames.Add(objVariable.Name)
                Next
            End If
            Return lstNames
        End Function

        ''' <summary>Adds a variable (name, kind, value) to the botflow; actions use it as [%Name].</summary>
        Public Sub DoCmd_AddVariable()
            If mobjProject Is Nothing Then Exit Sub
            ' A project without a variables list gets an empty one first.
            If mobjProject.Variables Is Nothing Then mobjProject.Variables = New JalriRel.CVariables
            Using frmAdd As New frmVariable
                frmAdd.Text = "New variable"
                ' The dialog is given the names in use so it can refuse a duplicate.
                frmAdd.SetExistingNames(VariableNames())
                If frmAdd.ShowDialog(Me.FindForm()) <> DialogResult.OK Then Exit Sub
                With mobjProject.Variables
                    ' When the add fails, nothing is marked changed and the view stays as it was.
                    If Not .AddVariableByName(frmAdd.VariableName, frmAdd.VariableType, frmAdd.VariableValue) Then Exit Sub
                    .Variable(frmAdd.VariableName).Description = frmAdd.VariableDescription
                End With
                If mobjProject.Dirty IsNot Nothing Then mobjProject.Dirty.Dirty = True
                Call SwitchView(FOXEnum.genmViewCenterView.Variables, False)
                grdItems.ActiveRow = grdItems.GetRowIndexByCellText(frmAdd.VariableName, 1)
            End Using
        End Sub

        Public Sub DoCmd_Variable_Edit()
            Dim strName As String = CurrentKey()
            If mobjProject Is Nothing OrElse mobjProject.Variables Is Nothing OrElse Not mobjProject.Variables.VariableExists(strName) Then Exit Sub
            Dim objVariable As JalriRel.CVariable = mobjProject.Variables.Variable(strName)
            Using frmEdit As New frmVariable
                frmEdit.Text = "Variable"
                ' The variable's own name is left out, so keeping its name is allowed.
                frmEdit.SetExistingNames(VariableNames().Where(Function(s) Not String.Equals(s, strName, StringComparison.OrdinalIgnoreCase)))
                frmEdit.VariableName = objVariable.Name
                frmEdit.VariableType = objVariable.DataType
                frmEdit.VariableValue = CStr(objVariable.Value)
                frmEdit.VariableDescription = objVariable.Description
                If frmEdit.ShowDialog(Me.FindForm()) <> DialogResult.OK Then Exit Sub
                ' Looked up by its old name; its note is kept as it was.
                mobjProject.Variables.UpdateVariable(strName, frmEdit.VariableName, frmEdit.VariableType, frmEdit.VariableValue, frmEdit.VariableDescription, objVariable.Note)
            End Using
            Call RefreshView()
        End Sub

        Public Sub DoCmd_Variable_ClearValue()
            Dim strName As String = CurrentKey()
            If mobjProject Is Nothing OrElse Not mobjProject.Variables.VariableExists(strName) Then Exit Sub
            mobjProject.Variables.ClearVariable(strName)
            Call RefreshView()
        End Sub

        Public Sub DoCmd_Variable_CopyValue()
            Dim strName As String = CurrentKey()
            If mobjProject Is Nothing OrElse Not mobjProject.Variables.VariableExists(strName) Then Exit Sub
            Dim strValue As String = CStr(mobjProject.Variables.RetrieveVariableValue(strName))
            ' An empty value is copied as one space, which Clipboard.SetText accepts.
            Clipboard.SetText(If(strValue = "", " ", strValue))
        End Sub

        Public Sub DoCmd_Variable_PasteValue()
            Dim strName As String = CurrentKey()
            If mobjProject Is Nothing OrElse Not mobjProject.Variables.VariableExists(strName) OrElse Not Clipboard.ContainsText() Then Exit Sub
            mobjProject.Variables.SetVariableValue(strName, Clipboard.GetText())
            Call RefreshView()
        End Sub
#End Region

#Region "Add, edit, delete, duplicate"
        Public Sub DoCmd_AddLookupList()
            If mobjProject Is Nothing OrElse mobjProject.LookupLists Is Nothing Then Exit Sub
            Dim aryValues() As String = {"", ""}
            If Not AskFields(Me.FindForm(), "New list", {"Name", "Description"}, aryValues) Then Exit Sub
            Dim strName As String = aryValues(0).Trim
            ' A blank name or a name in use is refused with a message.
            If strName = "" OrElse mobjProject.LookupLists.LookupListExists(strName) Then
                MsgBox(If(strName = "", "A list needs a name.", "There is already a list named """ & strName & """."), MsgBoxStyle.Exclamation, "Lists")
                Exit Sub
            End If
            mobjProject.LookupLists.AddLookupListByName(strName, aryValues(1), FOXEnum.genmListType.Custom)
            Call SwitchView(FOXEnum.genmViewCenterView.LookupLists, False)
        End Sub

        ''' <summary>Adds a log (a file template the botflow writes lines to: its fields, as tokens joined by ||, make each line).</summary>
        Public Sub DoCmd_AddFileTemplate()
            If mobjProject Is Nothing OrElse mobjProject.FileTemplates Is Nothing Then Exit Sub
            Dim aryValues() As String = {"", "", "", ""}
            ' A cancel or a blank name adds nothing, without a message.
            If Not AskFields(Me.FindForm(), "New log", {"Name", "File", "Description", "Fields (a||b)"}, aryValues) OrElse aryValues(0).Trim = "" Then Exit Sub
            Dim objTemplate As New JalriRel.CFileTemplate
            With objTemplate
                .Name = aryValues(0).Trim
                .Location = aryValues(1)
                .Description = aryValues(2)
                ' The fields are stored as typed, e.g. "Name||City".
                .LogItems = aryValues(3)
            End With
            mobjProject.FileTemplates.AddFileTemplateByObject(objTemplate)
            Call SwitchView(FOXEnum.genmViewCenterView.Logs, False)
        End Sub

        Public Sub DoCmd_AddFTPConnection()
            If mobjProject Is Nothing OrElse mobjProject.FtpConnections Is Nothing Then Exit Sub
            ' The port starts at "21", the usual FTP port.
            Dim aryValues() As String = {"", "", "21", "", "", ""}
            If Not AskFields(Me.FindForm(), "New FTP connection", {"Letter", "Host", "Port", "User", "Password", "Note"}, aryValues) Then Exit Sub
            ' No user name means an anonymous login.
            Dim venmLogin As FOXEnum.genmFtpLoginType = If(aryValues(3) = "", FOXEnum.genmFtpLoginType.Anonymous, FOXEnum.genmFtpLoginType.UsernameAndPassword)
            ' The collection checks the letter; a refusal is reported, and the view is shown
            ' either way.
            If Not mobjProject.FtpConnections.AddFtpConnection(aryValues(0).Trim, aryValues(1).Trim, aryValues(2).Trim, venmLogin, aryValues(3), aryValues(4), aryValues(5)) Then
                MsgBox("The FTP connection could not be added (a letter A-Z not used yet is needed).", MsgBoxStyle.Exclamation, "FTP connections")
            End If
            Call SwitchView(FOXEnum.genmViewCenterView.FTP, False)
        End Sub

        Public Sub DoCmd_AddPDFConnection()
            If mobjProject Is Nothing OrElse mobjProject.PdfConnections Is Nothing Then Exit Sub
            Dim aryValues() As String = {"", "", ""}
            If Not AskFields(Me.FindForm(), "New PDF connection", {"Letter", "PDF", "Note"}, aryValues) Then Exit Sub
            If Not mobjProject.PdfConnections.AddPdfConnection(aryValues(0).Trim, aryValues(1).Trim, aryValues(2)) Then
                MsgBox("The PDF connection could not be added (a letter A-Z not used yet is needed).", MsgBoxStyle.Exclamation, "PDF connections")
            End If
            Call SwitchView(FOXEnum.genmViewCenterView.PDF, False)
        End Sub

        Public Sub DoCmd_AddExcelConnection()
            If mobjProject Is Nothing OrElse mobjProject.ExcelConnections Is Nothing Then Exit Sub
            Dim aryValues() As String = {"", "", ""}
            If Not AskFields(Me.FindForm(), "New Excel connection", {"Letter", "Workbook", "Note"}, aryValues) Then Exit Sub
            If Not mobjProject.ExcelConnections.AddExcelConnection(aryValues(0).Trim, aryValues(1).Trim, aryValues(2)) Then
                MsgBox("The Excel connection could not be added (a letter A-Z not used yet is needed).", MsgBoxStyle.Exclamation, "Excel connections")
            End If
            Call SwitchView(FOXEnum.genmViewCenterView.Excel, False)
        End Sub

        Public Sub DoCmd_AddEmulatorConnection()
            If mobjProject Is Nothing OrElse mobjProject.EmulatorConnections Is Nothing Then Exit Sub
            ' The session field starts at "A".
            Dim aryValues() As String = {"", "A", ""}
            If Not AskFields(Me.FindForm(), "New emulator connection", {"Letter", "Session", "Note"}, aryValues) Then Exit Sub
            If Not mobjProject.EmulatorConnections.AddEmulatorConnection(aryValues(0).Trim, FOXEnum.genmEmulatorType.All, FOXEnum.genmHostType.Unknown, aryValues(1).Trim, aryValues(2)) Then
                MsgBox("The emulator connection could not be added (a letter A-Z not used yet is needed).", MsgBoxStyle.Exclamation, "Emulator connections")
            End If
            Call SwitchView(FOXEnum.genmViewCenterView.Emulators, False)
        End Sub

        ''' <summary>The credentials of the botflow (the main window's project keeps them).</summary>
        Private ReadOnly Property Credentials As JalriRel.CCredentials
            Get
                ' The list is read from the project seen as a CProject.
                Return DirectCast(mobjProject, CProject).Credentials
            End Get
        End Property

        ''' <summary>The credential of the selected row (Nothing when none).</summary>
        Private Function CurrentCredential() As JalriRel.CCredential
            Dim strKey As String = CurrentKey()
            ' Nothing when there is no project, no row, or no credential under the key.
            If mobjProject Is Nothing OrElse strKey = "" OrElse Not Credentials.ItemExists(strKey) Then Return Nothing
            Return DirectCast(Credentials.ItemByKey(strKey), JalriRel.CCredential)
        End Function

        Private Function CredentialNames() As List(Of String)
            Return Credentials.Cast(Of JalriRel.CCredential)().Select(Function(c) c.Name).ToList()
        End Function

        ''' <summary>Adds a credential (name, user name, password); its password is kept encrypted.</summary>
        Public Sub DoCmd_AddCredential()
            If mobjProject Is Nothing Then Exit Sub
            Using frmAdd As New frmCredential
                frmAdd.Text = "New credential"
                frmAdd.SetExistingNames(CredentialNames())
                If frmAdd.ShowDialog(Me.FindForm()) <> DialogResult.OK Then Exit Sub
                ' A new credential starts unlocked, with its user name and password as entered.
                Dim objCredential As New JalriRel.CCredential With {.Name = frmAdd.CredentialName, .UserName = frmAdd.UserName, .Password = frmAdd.Password, .Unlocked = True}
                ' Credentials are keyed by their name.
                Credentials.Add(objCredential, objCredential.Name)
                If mobjProject.Dirty IsNot Nothing Then mobjProject.Dirty.Dirty = True
                Call SwitchView(FOXEnum.genmViewCenterView.Credentials, False)
                grdItems.ActiveRow = grdItems.GetRowIndexByCellText(objCredential.Name, 1)
            End Using
        End Sub

        ''' <summary>Locks the selected credential: its user name and password are no longer shown or changed.</summary>
        Public Sub DoCmd_Credential_Lock()
            Dim objCredential As JalriRel.CCredential = CurrentCredential()
            ' Only an unlocked credential can be locked.
            If objCredential Is Nothing OrElse Not objCredential.Unlocked Then Exit Sub
            objCredential.Unlocked = False
            If mobjProject.Dirty IsNot Nothing Then mobjProject.Dirty.Dirty = True
            Call RefreshView()
        End Sub

        ''' <summary>Unlocks the selected credential once the signed-in user's password is given.</summary>
        Public Sub DoCmd_Credential_Unlock()
            Dim objCredential As JalriRel.CCredential = CurrentCredential()
            If objCredential Is Nothing OrElse objCredential.Unlocked OrElse mobjSession Is Nothing Then Exit Sub
            Dim aryValues() As String = {""}
            If Not AskFields(Me.FindForm(), "Unlock " & objCredential.Name, {"Your password"}, aryValues) Then Exit Sub
            ' The password entered must be the signed-in user's, as checked by the session's
            ' encryption engine.
            If mobjSession.Engine_Encryption Is Nothing OrElse Not mobjSession.Engine_Encryption.VerifyUserPassword(aryValues(0)) Then
                MsgBox("The password is not correct.", MsgBoxStyle.Exclamation, "Credential")
                Exit Sub
            End If
            objCredential.Unlocked = True
            If mobjProject.Dirty IsNot Nothing Then mobjProject.Dirty.Dirty = True
            Call RefreshView()
        End Sub

        ''' <summary>The button of the selected row (Nothing when none).</summary>
        Private Function CurrentButton() As CPackage_Button
            If mobjProject Is Nothing OrElse mobjProject.IntegrationPackage Is Nothing OrElse grdItems.CurrentRow Is Nothing Then Return Nothing
            ' PackageButtons counts from 1, so grid row index 0 is button 1. This holds because
            ' FillButtons lists every button in order, with none filtered out.
            Return mobjProject.IntegrationPackage.PackageButtons(grdItems.CurrentRow.Index + 1)
        End Function

        ''' <summary>Adds a button for Foxtrot Extender to put on a program's window.</summary>
        Public Sub DoCmd_AddButton()
            If mobjProject Is Nothing OrElse mobjProject.IntegrationPackage Is Nothing Then Exit Sub
            Dim objButton As New CPackage_Button With {.ButtonStyle = FOXEnum.genmPackageButtonStyle.BtnStyle_IconAndText}
            If Not EditButton(objButton) Then Exit Sub
            mobjProject.IntegrationPackage.PackageButtons.AddButton(objButton)
            If mobjProject.Dirty IsNot Nothing Then mobjProject.Dirty.Dirty = True
            Call SwitchView(FOXEnum.genmViewCenterView.Buttons, False)
        End Sub

        ''' <summary>
        ''' Asks for a button's text, window, menu item and task; the window chosen gives the target
        ''' the Extender looks for (its class and its program), the task is run by the button's menu
        ''' item, or by the button itself when it has no menu. False when cancelled.
        ''' </summary>
        Private Function EditButton(ByVal objButton As CPackage_Button) As Boolean
            ' Caption to window handle, for the open windows the dialog offers.
            Dim dicWindows As New Dictionary(Of String, IntPtr)
            With mobjSession.FTWin32Helper
                ' Walks the desktop's child windows: the first child, then each next sibling until
                ' the handle is zero.
                Dim hwndWindow As IntPtr = .GetWindow(.GetDesktopWindowHandle(), FenreBex.genmGetWindowRelationship.GW_ChildFirst)
                Do While hwndWindow <> IntPtr.Zero
                    Dim strCaption As String = .GetWndCaption(hwndWindow)
                    ' Only visible windows with a caption are kept; for a caption used twice, the
                    ' first window found keeps it.
                    If .IsWindowVisible(hwndWindow) AndAlso strCaption <> "" AndAlso Not dicWindows.ContainsKey(strCaption) Then dicWindows.Add(strCaption, hwndWindow)
                    hwndWindow = .GetWindow(hwndWindow, FenreBex.genmGetWindowRelationship.GW_HwndNext)
                Loop
            End With
            Dim lstWindows As New List(Of String)(dicWindows.Keys)
            ' The button's saved caption is offered first even when that window is not open now.
            If objButton.TargetAppInfo.Caption <> "" AndAlso Not lstWindows.Contains(objButton.TargetAppInfo.Caption) Then lstWindows.Insert(0, objButton.TargetAppInfo.Caption)
            Dim lstTasks As New List(Of String)
            For Each objGroup As CTaskGroup In mobjProject.TaskGroups
                lstTasks.AddRange(objGroup.Tasks.Cast(Of CTask)().Where(Function(t) Not t.Hidden).Select(Function(t) t.TaskName))
            Next
            ' MenuItems counts from 1; only the first menu item is edited here.
            Dim objMenuItem As CPackage_MenuItem = If(objButton.MenuItems.Count > 0, objButton.MenuItems(1), Nothing)
            ' The task is run by the menu item's actions when there is one, otherwise by the
            ' button's own.
            Dim colActions As CPackage_Actions = If(objMenuItem Is Nothing, objButton.PackageActions, objMenuItem.PackageActions)
            Using frmEdit As New frmPackageButton(lstWindows, lstTasks)
                frmEdit.ButtonText = objButton.ButtonText
                frmEdit.WindowCaption = objButton.TargetAppInfo.Caption
                frmEdit.MenuItemText = If(objMenuItem Is Nothing, "", objMenuItem.ItemText)
                For Each objAction As CPackage_Action In colActions
                    ' When more than one action runs a task, the last one's task is shown. The ?.
                    ' gives Nothing when no task has that GUID.
                    If objAction.PackageActionType = FOXEnum.genmPackageActionTypes.RunTask Then frmEdit.TaskName = mobjProject.TaskByGUID(CStr(objAction.ExtProp.Value("TASKGUID")))?.TaskName
                Next
                If frmEdit.ShowDialog(Me.FindForm()) <> DialogResult.OK Then Return False
                objButton.ButtonText = frmEdit.ButtonText
                objButton.ButtonName = frmEdit.ButtonText
                ' The target is updated only when the chosen caption is an open window; otherwise
                ' the saved target information stays.
                If dicWindows.ContainsKey(frmEdit.WindowCaption) Then
                    Dim hwndTarget As IntPtr = dicWindows(frmEdit.WindowCaption)
                    Dim strFolder As String = "", strFile As String = "", strDescription As String = ""
                    ' The folder, file and description come back through the ByRef arguments.
                    mobjSession.FTWin32Helper.GetExeInfoFromHwnd(hwndTarget, strFolder, strFile, strDescription)
                    With objButton.TargetAppInfo
                        .Caption = frmEdit.WindowCaption
                        .ClassName = mobjSession.FTWin32Helper.GetWndClassName(hwndTarget)
                        SetExtProp(.ExtProp, "APPNAME", FOXEnum.genmPropertyDataType.Str, strDescription)
                        SetExtProp(.ExtProp, "EXEPATH", FOXEnum.genmPropertyDataType.Str, IO.Path.Combine(strFolder, strFile))
                        SetExtProp(.ExtProp, "USE_CAPTION_VALIDATION", FOXEnum.genmPropertyDataType.Bln, False)
                        SetExtProp(.ExtProp, "CAPTION_VALIDATION", FOXEnum.genmPropertyDataType.Lng, FOXEnum.genmCaptionValidation.genmCaptionValidationBestMatch)
                    End With
                End If
                ' With no menu text, the menu items are removed and the button runs the task
                ' itself.
                If frmEdit.MenuItemText = "" Then
                    objButton.MenuItems.Clear()
                    colActions = objButton.PackageActions
                Else
                    If objMenuItem Is Nothing Then
                        objMenuItem = New CPackage_MenuItem With {.MenuItemType = FOXEnum.genmPackageMenuItemType.MenuItemType_MenuItem}
                        objButton.MenuItems.AddMenuItem(objMenuItem, True)
                    End If
                    objMenuItem.ItemText = frmEdit.MenuItemText
                    colActions = objMenuItem.PackageActions
                    ' With a menu, the button's own actions are cleared, so the task is run by the
                    ' menu item only.
                    objButton.PackageActions.Clear()
                End If
                ' Any menu item makes it a menu button; otherwise it is a hot button.
                objButton.ButtonType = If(objButton.MenuItems.Count > 0, FOXEnum.genmPackageButtonType.MenuButton, FOXEnum.genmPackageButtonType.HotButton)
                ' The old actions are replaced by at most one RunTask action for the task chosen.
                colActions.Clear()
                If frmEdit.TaskName <> "" Then
                    Dim objAction As New CPackage_Action With {.PackageActionType = FOXEnum.genmPackageActionTypes.RunTask, .Order = 1}
                    ' The task is stored by its GUID, looked up from the name chosen.
                    SetExtProp(objAction.ExtProp, "TASKGUID", FOXEnum.genmPropertyDataType.Str, mobjProject.Task(frmEdit.TaskName).TaskGUID)
                    SetExtProp(objAction.ExtProp, "SAVESCRIPTPROJECT", FOXEnum.genmPropertyDataType.Str, "0")
                    colActions.AddPackageAction(objAction)
                End If
            End Using
            Return True
        End Function

        Private Shared Sub SetExtProp(ByVal objProperties As JalriRel.CProperties, ByVal strName As String, ByVal venmType As FOXEnum.genmPropertyDataType, ByVal objValue As Object)
            ' Missing properties are created as external ones of the given type before the value
            ' is set.
            If Not objProperties.PropertyExists(strName) Then objProperties.CreateProperty(strName, venmType, FOXEnum.genmPropertyType.genmPropTypeExternal)
            objProperties.SetValue(strName, objValue)
        End Sub

        Public Sub DoCmd_AddNWCConnection()
            Call AddSessionConnection(FOXEnum.genmViewCenterView.NWC, New FOXTechNWC.CNWCConnection)
        End Sub

        Public Sub DoCmd_AddSlackConnection()
            Call AddSessionConnection(FOXEnum.genmViewCenterView.Slack, New FOXTechSlack.CSlackConnection)
        End Sub

        Public Sub DoCmd_AddSQLConnection()
            Call AddSessionConnection(FOXEnum.genmViewCenterView.SQL, New FOXTechSQL.CSQLConnection)
        End Sub

        ''' <summary>The session's list of the connections a view shows (SQL, NWC, Slack); Nothing for the other views.</summary>
        Private Function SessionConnections(ByVal venmView As FOXEnum.genmViewCenterView) As FTCollection.CGeneric_Collection
            If mobjSession Is Nothing Then Return Nothing
            Select Case venmView
                Case FOXEnum.genmViewCenterView.SQL : Return mobjSession.SQLConnections
                Case FOXEnum.genmViewCenterView.NWC : Return mobjSession.NWCConnections
                Case FOXEnum.genmViewCenterView.Slack : Return mobjSession.SlackConnections
                Case Else : Return Nothing
            End Select
        End Function

        ''' <summary>The properties a session connection's dialog asks for, the letter (its key) first.</summary>
        Private Shared Function ConnectionProperties(ByVal venmView As FOXEnum.genmViewCenterView) As String()
            ' The letter, which is the collection key, is always first; SQL connections also ask
            ' for a connection string.
            Return If(venmView = FOXEnum.genmViewCenterView.SQL, {"Letter", "Name", "ConnectionString"}, {"Letter", "Name"})
        End Function

        ''' <summary>Asks for a session connection's fields from the one at intFirst on; False when cancelled or the name is left empty (said so).</summary>
        Private Function AskConnection(ByVal venmView As FOXEnum.genmViewCenterView, ByVal strTitle As String, ByVal intFirst As Integer, ByVal aryValues() As String) As Boolean
            ' Skip(intFirst) leaves the letter out when editing (intFirst 1), so the shown fields
            ' match aryValues.
            Dim aryProperties() As String = ConnectionProperties(venmView).Skip(intFirst).ToArray()
            If Not AskFields(Me.FindForm(), strTitle, aryProperties, aryValues) Then Return False
            ' Name is found by its place in the shown fields: index 1 when adding, 0 when editing.
            If aryValues(Array.IndexOf(aryProperties, "Name")).Trim <> "" Then Return True
            ' E.g. "SQL connections" gives "A SQL connection needs a name."
            MsgBox("A " & ViewTitle(venmView).TrimEnd("s"c) & " needs a name.", MsgBoxStyle.Exclamation, ViewTitle(venmView))
            Return False
        End Function

        ''' <summary>Adds a connection to the session's list the view shows, under a letter A-Z not used yet.</summary>
        Private Sub AddSessionConnection(ByVal venmView As FOXEnum.genmViewCenterView, ByVal objConnection As Object)
            Dim objConnections As FTCollection.CGeneric_Collection = SessionConnections(venmView)
            If objConnections Is Nothing Then Exit Sub
            Dim aryProperties() As String = ConnectionProperties(venmView)
            Dim aryValues(aryProperties.Length - 1) As String
            If Not AskConnection(venmView, "New " & ViewTitle(venmView).TrimEnd("s"c), 0, aryValues) Then Exit Sub
            ' The letter is trimmed and upper-cased, e.g. " b " gives "B".
            aryValues(0) = aryValues(0).Trim.ToUpper
            ' Like "[A-Z]" accepts exactly one letter A to Z, so "AB" or "1" is refused, as is a
            ' letter already in use.
            If Not aryValues(0) Like "[A-Z]" OrElse objConnections.ItemExists(aryValues(0)) Then
                MsgBox("The " & ViewTitle(venmView).TrimEnd("s"c) & " could not be added (a letter A-Z not used yet is needed).", MsgBoxStyle.Exclamation, ViewTitle(venmView))
                Exit Sub
            End If
            ' Every property, the letter included, is set by name.
            Call SetProperties(objConnection, aryProperties, aryValues)
            objConnections.Add(objConnection, aryValues(0))
            Call SwitchView(venmView, False)
        End Sub

        ''' <summary>Edits the session connection under the letter (all but its letter).</summary>
        Private Sub EditSessionConnection(ByVal strLetter As String)
            Dim objConnections As FTCollection.CGeneric_Collection = SessionConnections(menmView)
            If objConnections Is Nothing OrElse Not objConnections.ItemExists(strLetter) Then Exit Sub
            Dim objConnection As Object = objConnections.ItemByKey(strLetter)
            Dim aryProperties() As String = ConnectionProperties(menmView).Skip(1).ToArray()
            ' The current values are read by name, in the order the dialog shows them.
            Dim aryValues() As String = aryProperties.Select(Function(s) PropertyText(objConnection, s)).ToArray()
            If Not AskConnection(menmView, ViewTitle(menmView).TrimEnd("s"c) & " " & strLetter, 1, aryValues) Then Exit Sub
            Call SetProperties(objConnection, aryProperties, aryValues)
            Call RefreshView()
        End Sub

        Private Shared Sub SetProperties(ByVal objItem As Object, ByVal aryProperties() As String, ByVal aryValues() As String)
            For intIndex As Integer = 0 To aryProperties.Length - 1
                ' CallType.Let sets the property late-bound by name, with the text as its value.
                CallByName(objItem, aryProperties(intIndex), CallType.Let, aryValues(intIndex))
            Next
        End Sub

        ''' <summary>A kind of item this program holds no model for: said so, nothing changes.</summary>
        Private Sub NotHeld(ByVal strKind As String)
            ' Reported through SessionError, so the main window shows it.
            RaiseEvent SessionError(strKind & " are not available in this version of Foxtrot.", "Foxtrot", 0, 0)
        End Sub

        ''' <summary>Edits the selected item of the view shown.</summary>
        Public Sub DoCmd_Edit()
            Dim strKey As String = CurrentKey()
            If mobjProject Is Nothing OrElse strKey = "" Then Exit Sub
            Select Case menmView
                Case FOXEnum.genmViewCenterView.Tasks : Call DoCmd_EditTask()
                Case FOXEnum.genmViewCenterView.Variables : Call DoCmd_Variable_Edit()
                Case FOXEnum.genmViewCenterView.Data : Call DoCmd_DataEdit()
                Case FOXEnum.genmViewCenterView.FTP
                    ' Matched by letter ignoring case; if several match, the last one is used.
                    Dim objConnection As ZenviZa.CFtpConnection = Nothing
                    For Each objItem As ZenviZa.CFtpConnection In mobjProject.FtpConnections
                        If String.Equals(objItem.Letter, strKey, StringComparison.OrdinalIgnoreCase) Then objConnection = objItem
                    Next
                    If objConnection Is Nothing Then Exit Sub
                    ' Port is held as text here, unlike the email accounts' numeric ports.
                    Dim aryValues() As String = {objConnection.Host, objConnection.Port, objConnection.Username, objConnection.Password, objConnection.Note}
                    If Not AskFields(Me.FindForm(), "FTP connection " & strKey, {"Host", "Port", "User", "Password", "Note"}, aryValues) Then Exit Sub
                    With objConnection
                        .Host = aryValues(0)
                        .Port = aryValues(1)
                        .Username = aryValues(2)
                        .Password = aryValues(3)
                        .Note = aryValues(4)
                        ' The login type follows the user name, as it does when adding.
                        .LoginType = If(aryValues(2) = "", FOXEnum.genmFtpLoginType.Anonymous, FOXEnum.genmFtpLoginType.UsernameAndPassword)
                    End With
                Case FOXEnum.genmViewCenterView.LookupLists, FOXEnum.genmViewCenterView.Logs, FOXEnum.genmViewCenterView.FileTemplates,
                     FOXEnum.genmViewCenterView.PDF, FOXEnum.genmViewCenterView.Excel, FOXEnum.genmViewCenterView.Emulators
                    ' These keep a description or a note the user writes; the rest of them is set where they are made.
                    Dim objItem As Object = FindItem(strKey)
                    If objItem Is Nothing Then Exit Sub
                    ' Lists and logs keep a Description; PDF, Excel and emulator connections keep
                    ' a Note.
                    Dim strProperty As String = If(menmView = FOXEnum.genmViewCenterView.LookupLists OrElse menmView = FOXEnum.genmViewCenterView.Logs OrElse
                                                   menmView = FOXEnum.genmViewCenterView.FileTemplates, "Description", "Note")
                    Dim strValue As String = PropertyText(objItem, strProperty)
                    If Not AskText(Me.FindForm(), strKey, strProperty & ":", strValue) Then Exit Sub
                    CallByName(objItem, strProperty, CallType.Let, strValue)
                Case FOXEnum.genmViewCenterView.SQL, FOXEnum.genmViewCenterView.NWC, FOXEnum.genmViewCenterView.Slack
                    ' The session keeps these, not the botflow.
                    Call EditSessionConnection(strKey)
                    ' Returns before the project is marked changed, since the change is to the
                    ' session.
                    Exit Sub
                Case FOXEnum.genmViewCenterView.Buttons
                    Dim objButton As CPackage_Button = CurrentButton()
                    If objButton Is Nothing OrElse Not EditButton(objButton) Then Exit Sub
                Case FOXEnum.genmViewCenterView.Credentials
                    Dim objCredential As JalriRel.CCredential = CurrentCredential()
                    If objCredential Is Nothing Then Exit Sub
                    Using frmEdit As New frmCredential
                        ' The credential's own name is left out, so keeping its name is allowed.
                        frmEdit.SetExistingNames(CredentialNames().Where(Function(n) Not String.Equals(n, strKey, StringComparison.OrdinalIgnoreCase)))
                        frmEdit.CredentialName = objCredential.Name
                        frmEdit.Locked = Not objCredential.Unlocked
                        ' A locked credential shows no user name or password and takes none back,
                        ' whatever the dialog returns.
                        If objCredential.Unlocked Then
                            frmEdit.UserName = objCredential.UserName
                            frmEdit.Password = objCredential.Password
                        End If
                        If frmEdit.ShowDialog(Me.FindForm()) <> DialogResult.OK Then Exit Sub
                        If objCredential.Unlocked Then
                            objCredential.UserName = frmEdit.UserName
                            objCredential.Password = frmEdit.Password
                        End If
                        ' The list is keyed by name, so a rename removes the credential under its
                        ' old key and adds it back under the new one.
                        If frmEdit.CredentialName <> objCredential.Name Then
                            Credentials.Remove(objCredential.Name)
                            objCredential.Name = frmEdit.CredentialName
                            Credentials.Add(objCredential, objCredential.Name)
                        End If
                    End Using
                Case Else
                    Call NotHeld(ViewTitle(menmView))
                    Exit Sub
            End Select
            ' Every case that reaches here changed the botflow; the others returned earlier.
            If mobjProject.Dirty IsNot Nothing Then mobjProject.Dirty.Dirty = True
            Call RefreshView()
        End Sub

        ''' <summary>The item of the view shown whose key (first column) is strKey.</summary>
        Private Function FindItem(ByVal strKey As String) As Object
            Dim objCollection As Object = Nothing
            ' Items are keyed by Letter unless the view's items are named: lists and logs use
            ' Name.
            Dim strKeyProperty As String = "Letter"
            Select Case menmView
                Case FOXEnum.genmViewCenterView.LookupLists : objCollection = ProjectCollection("LookupLists") : strKeyProperty = "Name"
                Case FOXEnum.genmViewCenterView.Logs, FOXEnum.genmViewCenterView.FileTemplates : objCollection = ProjectCollection("FileTemplates") : strKeyProperty = "Name"
                Case FOXEnum.genmViewCenterView.PDF : objCollection = ProjectCollection("PdfConnections")
                Case FOXEnum.genmViewCenterView.Excel : objCollection = ProjectCollection("ExcelConnections")
                Case FOXEnum.genmViewCenterView.Emulators : objCollection = ProjectCollection("EmulatorConnections")
                Case FOXEnum.genmViewCenterView.FTP : objCollection = ProjectCollection("FtpConnections")
            End Select
            Dim objEnumerable As IEnumerable = TryCast(objCollection, IEnumerable)
            If objEnumerable Is Nothing Then Return Nothing
            For Each objItem As Object In objEnumerable
                ' Compared as text, ignoring case; a view with no collection returns Nothing.
                If String.Equals(PropertyText(objItem, strKeyProperty), strKey, StringComparison.OrdinalIgnoreCase) Then Return objItem
            Next
            Return Nothing
        End Function

        ''' <summary>Deletes the selected item of the view shown (after asking).</summary>
        Public Sub DoCmd_Delete()
            Dim strKey As String = CurrentKey()
            If mobjProject Is Nothing OrElse strKey = "" Then Exit Sub
            ' In the Data view, delete clears the selected field, without asking.
            If menmView = FOXEnum.genmViewCenterView.Data Then
                Call DoCmd_DataClear()
                Exit Sub
            End If
            ' One Yes/No question covers every view below.
            If MsgBox("Delete """ & strKey & """?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, ViewTitle(menmView)) <> MsgBoxResult.Yes Then Exit Sub
            Select Case menmView
                Case FOXEnum.genmViewCenterView.Tasks
                    Dim objTask As CTask = If(mobjProject.TaskExists(strKey), mobjProject.Task(strKey), Nothing)
                    If objTask Is Nothing Then Exit Sub
                    ' The startup task is refused with a message and stays.
                    If objTask.TaskType = FOXEnum.genmTaskType.Startup Then
                        MsgBox("The startup task cannot be deleted.", MsgBoxStyle.Exclamation, "Tasks")
                        Exit Sub
                    End If
                    mobjProject.DeleteTask(strKey, False, True)
                Case FOXEnum.genmViewCenterView.Variables : mobjProject.Variables.DeleteVariable(strKey)
                Case FOXEnum.genmViewCenterView.LookupLists : mobjProject.LookupLists.DeleteLookupList(strKey)
                Case FOXEnum.genmViewCenterView.Logs, FOXEnum.genmViewCenterView.FileTemplates : mobjProject.FileTemplates.DeleteFileTemplate(strKey)
                Case FOXEnum.genmViewCenterView.FTP : mobjProject.FtpConnections.DeleteFtpConnection(strKey)
                Case FOXEnum.genmViewCenterView.PDF : mobjProject.PdfConnections.DeletePDFConnection(strKey)
                Case FOXEnum.genmViewCenterView.Excel : mobjProject.ExcelConnections.DeleteExcelConnection(strKey)
                Case FOXEnum.genmViewCenterView.Emulators : mobjProject.EmulatorConnections.DeleteEmulatorConnection(strKey)
                Case FOXEnum.genmViewCenterView.SQL, FOXEnum.genmViewCenterView.NWC, FOXEnum.genmViewCenterView.Slack
                    ' The session keeps these, not the botflow.
                    SessionConnections(menmView).Remove(strKey)
                    Call RefreshView()
                    Exit Sub
                Case FOXEnum.genmViewCenterView.Credentials : Credentials.Remove(strKey)
                ' Same row-to-button numbering as CurrentButton.
                Case FOXEnum.genmViewCenterView.Buttons : mobjProject.IntegrationPackage.PackageButtons.DeleteItemByIndex(grdItems.CurrentRow.Index + 1)
                Case Else
                    Call NotHeld(ViewTitle(menmView))
                    Exit Sub
            End Select
            If mobjProject.Dirty IsNot Nothing Then mobjProject.Dirty.Dirty = True
            Call RefreshView()
            RaiseEvent RefreshProjectView()
        End Sub

        ''' <summary>Copies the selected item under a name not used yet (the connections and email accounts: a letter).</summary>
        Public Sub DoCmd_Duplicate()
            Dim strKey As String = CurrentKey()
            If mobjProject Is Nothing OrElse strKey = "" Then Exit Sub
            Select Case menmView
                Case FOXEnum.genmViewCenterView.Tasks
                    If Not mobjProject.TaskExists(strKey) Then Exit Sub
                    ' NewName adds a counter, e.g. "Login" gives "Login (1)", or "Login (2)" when
                    ' that is taken.
                    Dim strName As String = NewName(strKey, Function(s) mobjProject.TaskExists(s))
                    mobjProject.CopyTask(mobjProject.Task(strKey), strName, FOXEnum.genmTaskType.Secondary, mobjProject.Task(strKey).TaskDescription, True)
                Case FOXEnum.genmViewCenterView.Variables
                    If Not mobjProject.Variables.VariableExists(strKey) Then Exit Sub
                    Dim objVariable As JalriRel.CVariable = mobjProject.Variables.Variable(strKey)
                    Dim strName As String = NewName(strKey, Function(s) mobjProject.Variables.VariableExists(s))
                    ' The copy gets the variable's type and value under the new name.
                    mobjProject.Variables.AddVariableByName(strName, objVariable.DataType, objVariable.Value)
                Case FOXEnum.genmViewCenterView.LookupLists
                    Dim objList As New JalriRel.CLookupList
                    objList.CopyFromLookupList(mobjProject.LookupLists.LookupList(strKey))
                    objList.Name = NewName(strKey, Function(s) mobjProject.LookupLists.LookupListExists(s))
                    ' A new upper-case GUID, so the copy is not the same list by GUID.
                    objList.GUID = Guid.NewGuid.ToString.ToUpper
                    mobjProject.LookupLists.AddLookupListByObject(objList)
                Case FOXEnum.genmViewCenterView.Logs, FOXEnum.genmViewCenterView.FileTemplates
                    Dim objTemplate As JalriRel.CFileTemplate = mobjProject.FileTemplates.Duplicate(strKey)
                    objTemplate.Name = NewName(strKey, Function(s) mobjProject.FileTemplates.Exists(s))
                    mobjProject.FileTemplates.AddFileTemplateByObject(objTemplate)
                Case FOXEnum.genmViewCenterView.FTP
                    Dim objConnection As New ZenviZa.CFtpConnection
                    objConnection.CopyFromFtpConnectionObject(mobjProject.FtpConnections.ItemByStrKey(strKey))
                    ' LetterIsAvailable says which letters are free; its negation gives FreeLetter
                    ' the letters in use.
                    objConnection.Letter = FreeLetter(Function(s) Not mobjProject.FtpConnections.LetterIsAvailable(s))
                    If Not mobjProject.FtpConnections.AddFtpConnectionByObject(objConnection) Then Exit Sub
                Case FOXEnum.genmViewCenterView.PDF
                    Dim objConnection As New ZallaVel.CPdfConnection
                    objConnection.CopyFromPdfConnectionObject(mobjProject.PdfConnections.ItemByStrKey(strKey))
                    objConnection.Letter = FreeLetter(Function(s) Not mobjProject.PdfConnections.LetterIsAvailable(s))
                    If Not mobjProject.PdfConnections.AddPdfConnectionByObject(objConnection) Then Exit Sub
                Case FOXEnum.genmViewCenterView.Excel
                    Dim objConnection As New ZenveRel.CExcelConnection
                    objConnection.CopyFromExcelConnectionObject(mobjProject.ExcelConnections.ItemByStrKey(strKey))
                    objConnection.Letter = FreeLetter(Function(s) Not mobjProject.ExcelConnections.LetterIsAvailable(s))
                    If Not mobjProject.ExcelConnections.AddExcelConnectionByObject(objConnection) Then Exit Sub
                Case FOXEnum.genmViewCenterView.Emulators
                    Dim objConnection As New LansaVik.CEmulatorConnection
                    objConnection.CopyFromEmulatorConnectionObject(mobjProject.EmulatorConnections.EmulatorConnection(strKey))
                    objConnection.Letter = FreeLetter(Function(s) Not mobjProject.EmulatorConnections.LetterIsAvailable(s))
                    If Not mobjProject.EmulatorConnections.AddEmulatorConnectionByObject(objConnection) Then Exit Sub
                Case FOXEnum.genmViewCenterView.Emails
                    ' The clone gets the first free letter; "" means all 26 are taken, which
                    ' FreeLetter has already reported.
                    Dim objAccount As FOXTechEmail.CEmailAccount = EmailAccountOf(strKey).Clone()
                    objAccount.Letter = FreeLetter(Function(s) EmailAccounts().ItemByLetter(s) IsNot Nothing)
                    If objAccount.Letter = "" Then Exit Sub
                    EmailAccounts().Add(objAccount)
                Case FOXEnum.genmViewCenterView.SQL, FOXEnum.genmViewCenterView.NWC, FOXEnum.genmViewCenterView.Slack
                    ' The session keeps these, not the botflow.
                    Dim objConnections As FTCollection.CGeneric_Collection = SessionConnections(menmView)
                    Dim objSource As Object = objConnections.ItemByKey(strKey)
                    Dim aryProperties() As String = ConnectionProperties(menmView)
                    Dim aryValues() As String = aryProperties.Select(Function(s) PropertyText(objSource, s)).ToArray()
                    ' The copy takes the source's values, with the first free letter in place of
                    ' its own.
                    aryValues(0) = FreeLetter(Function(s) objConnections.ItemExists(s))
                    If aryValues(0) = "" Then Exit Sub
                    ' A new object of the source's type, whose properties are then set by name.
                    Dim objConnection As Object = Activator.CreateInstance(objSource.GetType())
                    Call SetProperties(objConnection, aryProperties, aryValues)
                    objConnections.Add(objConnection, aryValues(0))
                    Call RefreshView()
                    Exit Sub
                Case Else
                    Call NotHeld(ViewTitle(menmView))
                    Exit Sub
            End Select
            If mobjProject.Dirty IsNot Nothing Then mobjProject.Dirty.Dirty = True
            Call RefreshView()
            RaiseEvent RefreshProjectView()
        End Sub

        ''' <summary>The first letter A-Z fnUsed does not hold; "" when all are held (said so).</summary>
        Private Function FreeLetter(ByVal fnUsed As Func(Of String, Boolean)) As String
            ' Letters are tried in order A to Z, e.g. with A and B taken it gives "C".
            For intLetter As Integer = Asc("A") To Asc("Z")
                If Not fnUsed(Chr(intLetter)) Then Return Chr(intLetter)
            Next
            ' The message speaks of duplicating, since DoCmd_Duplicate is the only caller.
            MsgBox("The " & ViewTitle(menmView).TrimEnd("s"c) & " could not be duplicated (a letter A-Z not used yet is needed).", MsgBoxStyle.Exclamation, ViewTitle(menmView))
            Return String.Empty
        End Function

        Private Shared Function NewName(ByVal strName As String, ByVal fnExists As Func(Of String, Boolean)) As String
            ' Counting starts at 1 and goes up until fnExists says a name is free.
            Dim intCopy As Integer = 1
            Do
                Dim strCandidate As String = strName & " (" & CStr(intCopy) & ")"
                If Not fnExists(strCandidate) Then Return strCandidate
                intCopy += 1
            Loop
        End Function
#End Region

    End Class

End Namespace
