' Defines the diagnostic windows the main form opens and the interfaces through which it holds
' them. Most windows derive from frmDiag_Base, which fills a ListView from the overridable
' GetRows: the first row returned becomes the column headers and the remaining rows become items.
' RefreshRows runs GetRows when the window is first shown and each time Refresh is clicked. Most
' subclasses read their rows from the Session property, so it should be set before Show; without
' it they list only headers. frmDiag_View and frmDiag_Stack each stand behind several marker
' interfaces and switch on DisplayType or StackType. frmDiag_Settings stands apart and edits the
' session's Diag object in a PropertyGrid.
Option Explicit On

Imports DAO

Namespace Global.FOXControls

#Region "The diagnostic windows as the main form holds them"
    ''' <summary>A diagnostic window of the main form (one open at a time per kind).</summary>
    Public Interface IDiagWindow
        Property Session As FOXSession.CSession
        Property WindowState As FormWindowState
        ReadOnly Property Handle As IntPtr
        ReadOnly Property IsDisposed As Boolean
        Sub Show()
        Sub Close()
        Sub Dispose()
        Function Focus() As Boolean
    End Interface

    ''' <summary>A diagnostic window that views one kind of target (browsers, emulators, workbooks, PDFs, SAP, UI Automation).</summary>
    Public Interface IDiagViewWindow
        Inherits IDiagWindow
        Property DisplayType As genmDiagnosticViewDisplayType
        Property DiagnosticView As genmDiagnosticViewDisplayType
        Sub DoCmd_Refresh_DelayUIA()
    End Interface

    ''' <summary>A diagnostic window that shows a run stack.</summary>
    Public Interface IDiagStackWindow
        Inherits IDiagWindow
        Property StackType As genmStackType
    End Interface

    ''' <summary>
    ''' Empty marker interfaces, one per window kind, so the main form can hold each window by its
    ''' kind while one class serves several kinds.
    ''' </summary>
    Public Interface frmShowBrowsers : Inherits IDiagViewWindow : End Interface
    Public Interface frmShowEmulators : Inherits IDiagViewWindow : End Interface
    Public Interface frmShowWorkbooks : Inherits IDiagViewWindow : End Interface
    Public Interface frmShowPdfs : Inherits IDiagViewWindow : End Interface
    Public Interface frmSAPInspector : Inherits IDiagViewWindow : End Interface
    Public Interface frmUIAInspector : Inherits IDiagViewWindow : End Interface
    Public Interface frmRunStack : Inherits IDiagStackWindow : End Interface
    Public Interface frmTestStack : Inherits IDiagStackWindow : End Interface
    Public Interface frmUnlockerStatus : Inherits IDiagWindow : End Interface
    Public Interface frmEmulatorDictionary : Inherits IDiagWindow : End Interface
    Public Interface frmHistory : Inherits IDiagWindow : End Interface
    Public Interface frmLoopTrackers : Inherits IDiagWindow : End Interface
#End Region

    ''' <summary>
    ''' The base of the diagnostic windows: a session, a list of rows with a Refresh button, and
    ''' the IDiagWindow members the main form calls.
    ''' </summary>
    Public Class frmDiag_Base
        Inherits Form
        Implements IDiagWindow

        ''' <summary>
        ''' Protected so that subclasses can read the list and add buttons to the panel, as the log
        ''' viewer does.
        ''' </summary>
        Protected ReadOnly mlvwRows As ListView
        Protected ReadOnly mpnlButtons As FlowLayoutPanel
        Private mobjSession As FOXSession.CSession

        Public Sub New()
            Me.Size = New Size(760, 480)
            Me.StartPosition = FormStartPosition.CenterParent
            Me.ShowInTaskbar = False
            mlvwRows = New ListView With {.Name = "lvwRows", .Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True, .GridLines = True}
            ' RightToLeft flow puts the first added button, Close, at the right edge, with each
            ' later button to the left of the one before.
            mpnlButtons = New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 40, .FlowDirection = FlowDirection.RightToLeft}
            Dim btnClose As New Button With {.Name = "btnClose", .Text = "Close", .DialogResult = DialogResult.Cancel}
            ' Close is also the CancelButton, so Escape closes the window. The handler closes it
            ' explicitly, which also covers a window opened with Show rather than ShowDialog.
            AddHandler btnClose.Click, Sub(s, e) Me.Close()
            Dim btnRefresh As New Button With {.Name = "btnRefresh", .Text = "Refresh"}
            AddHandler btnRefresh.Click, Sub(s, e) RefreshRows()
            mpnlButtons.Controls.Add(btnClose)
            mpnlButtons.Controls.Add(btnRefresh)
            Me.Controls.Add(mlvwRows)
            Me.Controls.Add(mpnlButtons)
            Me.CancelButton = btnClose
        End Sub

        Public Property Session As FOXSession.CSession Implements IDiagWindow.Session
            Get
                Return mobjSession
            End Get
            Set(value As FOXSession.CSession)
                mobjSession = value
            End Set
        End Property

        ''' <summary>The rows the window shows (column headers first), filled by each kind.</summary>
        Protected Overridable Function GetRows() As List(Of String())
            ' The base returns no rows, so RefreshRows leaves the list with no columns and no
            ' items.
            Return New List(Of String())
        End Function

        ''' <summary>Fills the list again.</summary>
        Public Sub RefreshRows()
            Dim objRows As List(Of String())
            Try
                ' An exception from a subclass becomes a one-column table with the header Error
                ' and the message as its only row, so a failing target does not stop the window
                ' from opening or refreshing.
                objRows = GetRows()
            Catch ex As Exception
                objRows = New List(Of String()) From {New String() {"Error"}, New String() {ex.Message}}
            End Try
            ' BeginUpdate and EndUpdate hold off drawing while the columns and items are rebuilt.
            mlvwRows.BeginUpdate()
            ' Columns are cleared as well as items, because each call may bring different headers.
            mlvwRows.Columns.Clear()
            mlvwRows.Items.Clear()
            If objRows.Count > 0 Then
                For Each strHeader As String In objRows(0)
                    ' Each column gets an equal share of the list's client width less 20, but at
                    ' least 80. For example, a width of 740 with 2 headers gives (740-20)\2 = 360
                    ' each, while 12 headers would give 60, which is raised to 80. Math.Max(1,
                    ' ...) guards against a header row of length zero.
                    mlvwRows.Columns.Add(strHeader, Math.Max(80, (mlvwRows.ClientSize.Width - 20) \ Math.Max(1, objRows(0).Length)))
                Next
                For intRow As Integer = 1 To objRows.Count - 1
                    ' The first string of each later row is the item text and the rest fill its
                    ' sub-items. Cells beyond the number of headers have no column to show in.
                    mlvwRows.Items.Add(New ListViewItem(objRows(intRow)))
                Next
            End If
            mlvwRows.EndUpdate()
        End Sub

        ''' <summary>The rows shown now (for reading the window).</summary>
        Public ReadOnly Property Rows As ListView
            Get
                Return mlvwRows
            End Get
        End Property

        Protected Overrides Sub OnShown(ByVal e As EventArgs)
            MyBase.OnShown(e)
            ' Rows are first loaded on Shown, after the caller has set Session and the list has
            ' its real width for sizing the columns.
            RefreshRows()
        End Sub

        ''' <summary>
        ''' These private members implement IDiagWindow by forwarding to the Form members of the
        ''' same names, so the interface is met without hiding those members.
        ''' </summary>
        Private Property WindowStateDW As FormWindowState Implements IDiagWindow.WindowState
            Get
                Return Me.WindowState
            End Get
            Set(value As FormWindowState)
                Me.WindowState = value
            End Set
        End Property

        Private ReadOnly Property HandleDW As IntPtr Implements IDiagWindow.Handle
            Get
                Return Me.Handle
            End Get
        End Property

        Private ReadOnly Property IsDisposedDW As Boolean Implements IDiagWindow.IsDisposed
            Get
                Return Me.IsDisposed
            End Get
        End Property

        Private Sub ShowDW() Implements IDiagWindow.Show
            Me.Show()
        End Sub

        Private Sub CloseDW() Implements IDiagWindow.Close
            Me.Close()
        End Sub

        Private Sub DisposeDW() Implements IDiagWindow.Dispose
            Me.Dispose()
        End Sub

        Private Function FocusDW() As Boolean Implements IDiagWindow.Focus
            Return Me.Focus()
        End Function

    End Class

    ''' <summary>Views the targets of one kind the session knows (browsers, emulators, workbooks, PDFs...).</summary>
    Public Class frmDiag_View
        Inherits frmDiag_Base
        Implements frmShowBrowsers, frmShowEmulators, frmShowWorkbooks, frmShowPdfs, frmSAPInspector, frmUIAInspector

        ''' <summary>
        ''' Browsers is the default until the main form sets DisplayType.
        ''' </summary>
        Private mvenmDisplayType As genmDiagnosticViewDisplayType = genmDiagnosticViewDisplayType.Browsers
        Private mvenmDiagnosticView As genmDiagnosticViewDisplayType

        Public Property DisplayType As genmDiagnosticViewDisplayType Implements IDiagViewWindow.DisplayType
            Get
                Return mvenmDisplayType
            End Get
            Set(value As genmDiagnosticViewDisplayType)
                mvenmDisplayType = value
                ' The title follows the display type each time it is set.
                Me.Text = "Diagnostics - " & DisplayTypeName(value)
            End Set
        End Property

        ''' <summary>The display type as the main form's commands name it (DoCmd_DiagViewBrowsers, DoCmd_DiagOpenSapInspector...).</summary>
        Private Shared Function DisplayTypeName(ByVal venmDisplayType As genmDiagnosticViewDisplayType) As String
            Select Case venmDisplayType
                Case genmDiagnosticViewDisplayType.Browsers : Return "Browsers"
                Case genmDiagnosticViewDisplayType.Emulators : Return "Emulators"
                Case genmDiagnosticViewDisplayType.Workbooks : Return "Workbooks"
                Case genmDiagnosticViewDisplayType.Pdfs : Return "PDFs"
                Case genmDiagnosticViewDisplayType.ftdvSAP_File : Return "SAP File"
                Case genmDiagnosticViewDisplayType.ftdvSAP_Inspector : Return "SAP Inspector"
                Case genmDiagnosticViewDisplayType.ftdvUIA_File : Return "UIA File"
                Case genmDiagnosticViewDisplayType.ftdvUIA_DelayInspector : Return "UIA Delay Inspector"
                ' Any display type not listed above is titled UIA Inspector.
                Case Else : Return "UIA Inspector"
            End Select
        End Function

        Public Property DiagnosticView As genmDiagnosticViewDisplayType Implements IDiagViewWindow.DiagnosticView
            Get
                Return mvenmDiagnosticView
            End Get
            Set(value As genmDiagnosticViewDisplayType)
                ' Only stored; nothing in this class reads it, and it does not change the rows.
                mvenmDiagnosticView = value
            End Set
        End Property

        ''' <summary>Refreshes the view after the UI Automation inspector's delay (the diag setting UIA_Delay_Inspect, seconds).</summary>
        Public Sub DoCmd_Refresh_DelayUIA() Implements IDiagViewWindow.DoCmd_Refresh_DelayUIA
            Dim intDelay As Integer = 5
            ' The delay is 5 seconds unless the session's UIA_Delay_Inspect setting is numeric.
            If Session IsNot Nothing AndAlso Session.Diag IsNot Nothing AndAlso IsNumeric(Session.Diag.UIA_Delay_Inspect) Then intDelay = CInt(Session.Diag.UIA_Delay_Inspect)
            ' Math.Max keeps the interval at one second or more, so a setting of zero or below
            ' still waits 1000 ms.
            Dim objTimer As New Timer With {.Interval = Math.Max(1, intDelay) * 1000}
            ' The timer fires once: the tick stops and disposes it before refreshing. Each call
            ' starts its own timer, so two quick calls give two refreshes.
            AddHandler objTimer.Tick, Sub(s, e)
                                          objTimer.Stop()
                                          objTimer.Dispose()
                                          RefreshRows()
                                      End Sub
            objTimer.Start()
        End Sub

        ''' <summary>The windows the session's target holds for the display type: title and handle.</summary>
        Protected Overrides Function GetRows() As List(Of String())
            Dim objRows As New List(Of String()) From {New String() {"Item", "Window"}}
            ' With no session or no target, only the header row is returned.
            Dim objTarget As Object = If(Session Is Nothing, Nothing, Session.Target)
            Dim objItems As Object = Nothing
            If objTarget IsNot Nothing Then
                ' Browsers and emulators come from sub-collections, and workbooks and PDFs come
                ' from the target's Excel and PDF members directly. Any other display type reads
                ' Target_SAP.
                Select Case mvenmDisplayType
                    ' objTarget is an Object, so these member reads are late bound. A missing
                    ' member fails at run time and appears through RefreshRows as the Error table.
                    Case genmDiagnosticViewDisplayType.Browsers : objItems = objTarget.Target_Browser.Browsers
                    Case genmDiagnosticViewDisplayType.Emulators : objItems = objTarget.Target_HLLAPI.Emulators
                    Case genmDiagnosticViewDisplayType.Workbooks : objItems = objTarget.Target_Excel
                    Case genmDiagnosticViewDisplayType.PDFs : objItems = objTarget.Target_PDF
                    Case Else : objItems = objTarget.Target_SAP
                End Select
            End If
            ' A source that is not a collection adds no rows beyond the headers.
            If TypeOf objItems Is IEnumerable Then
                For Each objItem As Object In DirectCast(objItems, IEnumerable)
                    ' Each item is matched by its type to get a title and a window handle, and the
                    ' handle is shown in hexadecimal.
                    If TypeOf objItem Is FTBrowser.CBrowser Then
                        With DirectCast(objItem, FTBrowser.CBrowser)
                            objRows.Add(New String() {.IEControl.LocationName, Hex(.HwndMainIEFrame.ToInt64)})
                        End With
                    ElseIf TypeOf objItem Is LansaVik.CEmulator Then
                        With DirectCast(objItem, LansaVik.CEmulator)
                            objRows.Add(New String() {"Session " & .HllapiConnection.ShortName, Hex(.WindowHandle.ToInt64)})
                        End With
                    ElseIf TypeOf objItem Is ZenveRel.CExcelApp Then
                        ' An Excel application adds one row for each of its workbooks rather than
                        ' a row for itself.
                        For Each objBook As ZenveRel.CExcelWorkbook In DirectCast(objItem, ZenveRel.CExcelApp).ExcelWorkbooks
                            objRows.Add(New String() {objBook.WorkbookName, Hex(objBook.WorkbookHwnd)})
                        Next
                    ElseIf TypeOf objItem Is ZallaVel.CPdfDoc Then
                        With DirectCast(objItem, ZallaVel.CPdfDoc)
                            objRows.Add(New String() {.GetFileName(True), Hex(.AVPageViewHwnd.ToInt64)})
                        End With
                    Else
                        ' Any other item shows its ToString text with an empty handle; a Nothing
                        ' item gives Nothing as its text.
                        objRows.Add(New String() {objItem?.ToString(), String.Empty})
                    End If
                Next
            End If
            Return objRows
        End Function

    End Class

    ''' <summary>Shows the run stack or the test stack of the session (task, action) from the top.</summary>
    Public Class frmDiag_Stack
        Inherits frmDiag_Base
        Implements frmRunStack, frmTestStack

        Private mvenmStackType As genmStackType

        Public Property StackType As genmStackType Implements IDiagStackWindow.StackType
            Get
                Return mvenmStackType
            End Get
            Set(value As genmStackType)
                mvenmStackType = value
                ' Any stack type other than Test is titled Run Stack.
                Me.Text = "Diagnostics - " & If(value = genmStackType.Test, "Test", "Run") & " Stack"
            End Set
        End Property

        Protected Overrides Function GetRows() As List(Of String())
            Dim objRows As New List(Of String()) From {New String() {"#", "Task", "Action"}}
            If Session Is Nothing OrElse Session.Project Is Nothing Then Return objRows
            ' Test reads the project's TestStack; any other stack type reads its Stack.
            Dim objStack As FTScriptProject.CStack = If(mvenmStackType = genmStackType.Test, Session.Project.TestStack, Session.Project.Stack)
            If objStack Is Nothing Then Return objRows
            ' StackItems is indexed from 1 here, and the # column shows that index.
            For intIndex As Integer = 1 To objStack.StackItems.Count
                objRows.Add(New String() {intIndex.ToString(), objStack.StackItems(intIndex).TaskName, objStack.StackItems(intIndex).ActionPointer.ToString()})
            Next
            Return objRows
        End Function

    End Class

    ''' <summary>The history log of this start (table History of the system database).</summary>
    Public Class frmDiag_History
        Inherits frmDiag_Base
        Implements frmHistory

        Public Sub New()
            Me.Text = "Diagnostics - History"
        End Sub

        Protected Overrides Function GetRows() As List(Of String())
            ' The [prmSessionHistoryID] parameter is filled in HistoryRows, which limits the rows
            ' to this start's history ID, ordered by Timestamp.
            Return HistoryRows("SELECT * FROM History WHERE SessionHistoryID = [prmSessionHistoryID] ORDER BY Timestamp",
                               New String() {"Timestamp", "EventID", "EventDescription", "EventDetail1", "EventDetail2"})
        End Function

        ''' <summary>Rows of a query on the history database (its one parameter is this start's history ID).</summary>
        Friend Function HistoryRows(ByVal strSQL As String, ByVal strFields As String()) As List(Of String())
            ' The field names serve both as the header row and as the columns read from each
            ' record, in the same order.
            Dim objRows As New List(Of String()) From {strFields}
            If Session Is Nothing OrElse Session.Core Is Nothing Then Return objRows
            Dim objLogger As JalriRel.CHistoryLogger = Session.Core.HistoryLogger
            Dim objDatabase As Database = New JalriRel.CGeneric_AccessDatabase().OpenAccessDatabase(objLogger.HistoryLogPath, False, True, JalriRel.gstrCORE_DB_PASSWORD, True)
            ' If the database cannot be opened, only the header row is returned.
            If objDatabase Is Nothing Then Return objRows
            Try
                Dim objQuery As QueryDef = objDatabase.CreateQueryDef("", strSQL)
                ' The parameter is set only when the SQL names it, so a query without it, such as
                ' the run count's, runs unfiltered.
                If strSQL.Contains("[prmSessionHistoryID]") Then objQuery.Parameters("prmSessionHistoryID").Value = objLogger.SessionHistoryID
                Dim objRecordset As Recordset = objQuery.OpenRecordset()
                While objRecordset IsNot Nothing AndAlso Not objRecordset.EOF
                    ' Appending "" turns a Null field into an empty string before CStr.
                    objRows.Add(strFields.Select(Function(f) CStr(objRecordset.Fields(f).Value & "")).ToArray())
                    objRecordset.MoveNext()
                End While
            Finally
                ' Finally closes the database even when the query or a field read throws; the
                ' exception still reaches RefreshRows, which shows it.
                objDatabase.Close()
            End Try
            Return objRows
        End Function

    End Class

    ''' <summary>Audit: how many botflow runs the history log holds, by day.</summary>
    Public Class frmDiag_RunCount
        Inherits frmDiag_History

        Public Sub New()
            Me.Text = "Diagnostics - Run Count"
        End Sub

        Protected Overrides Function GetRows() As List(Of String())
            ' Reuses HistoryRows with a query that has no history-ID parameter, so it counts every
            ' event of this ID in the log, across all starts, and reads only Timestamp.
            Dim objEvents As List(Of String()) = HistoryRows("SELECT * FROM History WHERE EventID = " & CInt(genmHistoryEventID.RunStateChanged_Running), New String() {"Timestamp"})
            Dim objRows As New List(Of String()) From {New String() {"Day", "Runs"}}
            ' Skip(1) drops the header row. A timestamp that parses as a date is grouped by its
            ' day as yyyy-MM-dd, and any other text forms its own group. For example, events at
            ' 09:00 and 17:30 on the same day give one row with the count 2.
            Dim objByDay = objEvents.Skip(1).GroupBy(Function(r) If(IsDate(r(0)), CDate(r(0)).ToString("yyyy-MM-dd"), r(0)))
            ' Keys sort as strings, and the yyyy-MM-dd form sorts in date order.
            For Each objDay In objByDay.OrderBy(Function(g) g.Key)
                objRows.Add(New String() {objDay.Key, objDay.Count().ToString()})
            Next
            ' The total is the number of event rows less the header row.
            objRows.Add(New String() {"Total", (objEvents.Count - 1).ToString()})
            Return objRows
        End Function

    End Class

    ''' <summary>The loop trackers of the open botflow (loop, position).</summary>
    Public Class frmDiag_LoopTrackers
        Inherits frmDiag_Base
        Implements frmLoopTrackers

        Public Sub New()
            Me.Text = "Diagnostics - Loop Trackers"
        End Sub

        Protected Overrides Function GetRows() As List(Of String())
            Dim objRows As New List(Of String()) From {New String() {"#", "Pass", "Passes", "Stack level"}}
            If Session Is Nothing OrElse Session.Project Is Nothing OrElse Session.Project.LoopTrackers Is Nothing Then Return objRows
            Dim intIndex As Integer = 0
            For Each objTracker As FTScriptProject.CLoopTracker In Session.Project.LoopTrackers
                intIndex += 1
                ' An infinite tracker shows - instead of its total number of passes.
                objRows.Add(New String() {intIndex.ToString(), objTracker.Iteration.ToString(), If(objTracker.IsInfinite, "-", objTracker.TotalIterations.ToString()), objTracker.StackLevel.ToString()})
            Next
            Return objRows
        End Function

    End Class

    ''' <summary>The workstation unlocker's settings (is unlocking allowed, is the workstation locked).</summary>
    Public Class frmDiag_UnlockerStatus
        Inherits frmDiag_Base
        Implements frmUnlockerStatus

        Public Sub New()
            Me.Text = "Diagnostics - Unlocker Status"
        End Sub

        Protected Overrides Function GetRows() As List(Of String())
            Dim objRows As New List(Of String()) From {New String() {"Setting", "Value"}}
            ' A new workstation object is built on each refresh; these rows do not use Session at
            ' all.
            Dim objWorkstation As New JalriRel.CWorkstation
            objRows.Add(New String() {"Unlock action enabled", objWorkstation.UnlockActionEnabled.ToString()})
            objRows.Add(New String() {"Interactive session", Environment.UserInteractive.ToString()})
            objRows.Add(New String() {"User", Environment.UserName})
            Return objRows
        End Function

    End Class

    ''' <summary>The emulator key dictionary of the signed-in user (key name, value).</summary>
    Public Class frmDiag_EmulatorDictionary
        Inherits frmDiag_Base
        Implements frmEmulatorDictionary

        Public Sub New()
            Me.Text = "Diagnostics - Emulator Dictionary"
        End Sub

        Protected Overrides Function GetRows() As List(Of String())
            Dim objRows As New List(Of String()) From {New String() {"Key", "Value"}}
            If Session Is Nothing OrElse Session.CurrentUser Is Nothing OrElse Session.CurrentUser.FTOPrefs Is Nothing Then Return objRows
            Dim objKeys As Object = Session.CurrentUser.FTOPrefs.LE_EmulatorKeys
            If TypeOf objKeys Is IEnumerable Then
                For Each objKey As Object In DirectCast(objKeys, IEnumerable)
                    ' Only each key's text is shown; the Value column is left empty.
                    objRows.Add(New String() {objKey?.ToString(), String.Empty})
                Next
            End If
            Return objRows
        End Function

    End Class

    ''' <summary>
    ''' The diagnostic log of a stopped trace: its lines (header lines first) and Save, which
    ''' writes the log to a text file.
    ''' </summary>
    Public Class frmDiag_LogViewer
        Inherits frmDiag_Base

        Public Sub New()
            Me.Text = "Diagnostics - Log"
            Dim btnSave As New Button With {.Name = "btnSave", .Text = "Save..."}
            AddHandler btnSave.Click, Sub(s, e) SaveAs()
            ' Added after Close and Refresh, so the right-to-left panel places Save to the left of
            ' Refresh.
            mpnlButtons.Controls.Add(btnSave)
        End Sub

        Protected Overrides Function GetRows() As List(Of String())
            Dim objRows As New List(Of String()) From {New String() {"Line", "Time", "Module", "Procedure", "Detail"}}
            If Session Is Nothing OrElse Session.Diag Is Nothing Then Return objRows
            For Each objItem As CDiagTraceItem In Session.Diag.TraceItems
                ' Header lines leave the Line column empty.
                objRows.Add(New String() {If(objItem.IsHeaderLine, String.Empty, objItem.LineNumber.ToString()), objItem.TimeStampString,
                                          objItem.ModuleName, objItem.ProcedureName, objItem.Detail})
            Next
            Return objRows
        End Function

        ''' <summary>Writes the log to strPath (".txt" is added when missing). False when it could not.</summary>
        Public Function SaveLog(ByVal strPath As String) As Boolean
            If Session Is Nothing OrElse Session.Diag Is Nothing OrElse String.IsNullOrEmpty(strPath) Then Return False
            Session.Diag.WriteDiagnosticTrace(strPath, True, True, True, True)
            ' Success is judged only by whether a file exists afterwards at the path, with .txt
            ' added when it is missing.
            If Not strPath.EndsWith(".txt", StringComparison.OrdinalIgnoreCase) Then strPath &= ".txt"
            Return System.IO.File.Exists(strPath)
        End Function

        Private Sub SaveAs()
            Using objDialog As New SaveFileDialog With {.Title = "Save Log As", .Filter = "Text files (*.txt)|*.txt|All files (*.*)|*.*"}
                ' Cancelling the dialog writes nothing, and SaveLog's result is not reported.
                If objDialog.ShowDialog(Me) = DialogResult.OK Then SaveLog(objDialog.FileName)
            End Using
        End Sub

    End Class

    ''' <summary>The diagnostic settings of the trace (what it records), edited in place.</summary>
    Public Class frmDiag_Settings
        Inherits Form

        Private ReadOnly mobjGrid As PropertyGrid
        Private mobjSession As FOXSession.CSession

        Public Sub New()
            Me.Text = "Diagnostics - Settings"
            Me.Size = New Size(520, 560)
            Me.StartPosition = FormStartPosition.CenterParent
            mobjGrid = New PropertyGrid With {.Name = "grdSettings", .Dock = DockStyle.Fill, .ToolbarVisible = False}
            ' Close returns OK and is the AcceptButton. The grid edits the Diag object's
            ' properties directly, so there is nothing to apply or undo on closing.
            Dim btnClose As New Button With {.Name = "btnClose", .Text = "Close", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}
            Me.Controls.Add(mobjGrid)
            Me.Controls.Add(btnClose)
            Me.AcceptButton = btnClose
        End Sub

        Public Property Session As FOXSession.CSession
            Get
                Return mobjSession
            End Get
            Set(value As FOXSession.CSession)
                mobjSession = value
                ' Setting Session points the grid at the session's Diag object, or clears the grid
                ' when the value is Nothing.
                mobjGrid.SelectedObject = If(value Is Nothing, Nothing, value.Diag)
            End Set
        End Property

    End Class

End Namespace
