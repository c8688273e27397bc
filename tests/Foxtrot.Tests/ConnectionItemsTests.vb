' Tests the items view's right-click menus, using helpers that click a menu entry as a user would.
' ShowView picks a view in the project bar and optionally a row. ClickWithFields and ClickDelete
' click an entry while a dialog driver or a timer answers what it opens. Rows and Names read back
' the grid and the session's collections for comparison. The tests add, edit, duplicate and delete
' connections and lists, and expect message boxes for empty or taken names. The SQL test starts
' its own MariaDB server through the nested MariaDbServer class, opens a query's records and loops
' over them in a run.
Option Explicit On

Imports System.Data.Odbc
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Windows.Forms
Imports GalvoTra
Imports Xunit

''' <summary>
''' The items view's right-click menus (and the task editor's), opened as a right-click opens them;
''' the session's SQL, NWC and Slack connections, made, edited and deleted through them (the project
''' bar picks the view); each kind the menus offer Duplicate for, copied; an SQL connection's
''' records opened with Data > Open SQL from a local MariaDB server and looped in a run.
''' </summary>
Public Class ConnectionItemsTests

    ''' <summary>Shows a view with the project bar, as the user picks it (and a row of it).</summary>
    Private Shared Sub ShowView(ByVal objFixture As BuilderFixture, ByVal venmView As genmViewCenterView, Optional ByVal strRow As String = "")
        Dim lstViews As ListBox = DirectCast(objFixture.Member(Of Control)("ucProjectBar1").Controls.Find("lstViews", True)(0), ListBox)
        ' Selects by the view's position in ucProjectBar.Views, so the list box entries must
        ' follow that array's order. The assertion then checks the items view switched at once.
        lstViews.SelectedIndex = Array.IndexOf(FOXControls.ucProjectBar.Views, venmView)
        Assert.Equal(venmView, objFixture.ItemsView.CurrentView)
        ' GetRowIndexByCellText returns a 1-based index, which ActiveRow takes as it is. RowPoint
        ' subtracts one from the same index for the grid's 0-based rows.
        If strRow <> "" Then objFixture.ItemsView.Grid.ActiveRow = objFixture.ItemsView.Grid.GetRowIndexByCellText(strRow, 1)
    End Sub

    ''' <summary>Clicks an item of the window's menus with the fields of the dialog it opens filled in (Nothing: no dialog); the message boxes' captions.</summary>
    Private Shared Function ClickWithFields(ByVal objFixture As BuilderFixture, ByVal strKey As String, ByVal ParamArray aryFields() As String) As List(Of String)
        Dim objItem As ToolStripItem = objFixture.Harness.ToolbarItem(strKey)
        ' A disabled entry would do nothing on PerformClick, so the test stops here with the key
        ' as its message.
        Assert.True(objItem.Enabled, strKey)
        ' The menu opens on a right-click in the grid, which has the focus then.
        objFixture.ItemsView.Grid.Focus()
        ' The fields go in order into txtField1, txtField2 and so on, then OK is pressed. For
        ' ("a", "Sales"), txtField1 gets "a" and txtField2 gets "Sales".
        Using objDriver As New DialogDriver(Of FOXControls.frmAskFields)(
                Sub(f)
                    For intIndex As Integer = 0 To aryFields.Length - 1
                        DialogDriver(Of FOXControls.frmAskFields).SetText(f, "txtField" & CStr(intIndex + 1), aryFields(intIndex))
                    Next
                    DialogDriver(Of FOXControls.frmAskFields).Click(f, "btnOK")
                End Sub)
            ' The driver already exists at this point, since the dialog it answers opens inside
            ' PerformClick.
            objItem.PerformClick()
            ' Pumping lets the dialog and any message box run their course before the captions are
            ' read.
            FoxtrotHarness.Pump(300)
            Return objDriver.MessageCaptions
        End Using
    End Function

    ''' <summary>Clicks Delete in the view's menu and answers Yes to its question.</summary>
    Private Shared Sub ClickDelete(ByVal objFixture As BuilderFixture, ByVal strKey As String)
        ' The question box is modal, so Yes has to come from a timer that ticks every 100 ms while
        ' PerformClick waits.
        Dim objTimer As New Timer With {.Interval = 100}
        AddHandler objTimer.Tick, Sub(s, e)
                                      ' ToList takes a snapshot of the open forms, since pressing
                                      ' Yes closes one of them during the loop.
                                      For Each objForm As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                          If Not objForm.Visible OrElse Not objForm.GetType().FullName.Contains("MessageBox") Then Continue For
                                          ' The timer stops before the click so a later tick
                                          ' cannot press a second box.
                                          objTimer.Stop()
                                          ' The mnemonic ampersand is stripped so "&Yes" matches.
                                          ' First throws if the box has no Yes button.
                                          objForm.Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "Yes").PerformClick()
                                          Exit For
                                      Next
                                  End Sub
        objTimer.Start()
        objFixture.ItemsView.Grid.Focus()
        objFixture.Harness.ToolbarItem(strKey).PerformClick()
        FoxtrotHarness.Pump(300)
        ' The timer is disposed whether or not a box appeared, so it cannot answer a later
        ' question.
        objTimer.Dispose()
    End Sub

    ''' <summary>A point in the items view's row whose key is strRow.</summary>
    Private Shared Function RowPoint(ByVal objFixture As BuilderFixture, ByVal strRow As String) As Drawing.Point
        Dim objGrid As FOXControls.ucItemsGrid = objFixture.ItemsView.Grid
        ' The index is 1-based, hence the minus one for column 0's display rectangle. The 5-pixel
        ' offset puts the point inside the cell rather than on its border.
        Return objGrid.GetCellDisplayRectangle(0, objGrid.GetRowIndexByCellText(strRow, 1) - 1, False).Location + New Drawing.Size(5, 5)
    End Function

    ''' <summary>The cells of the items view's rows, a row a line.</summary>
    Private Shared Function Rows(ByVal objFixture As BuilderFixture) As String()
        ' Each row becomes its cell values joined by "|", so cells "A" and "Sales" give "A|Sales".
        ' An empty cell gives an empty part, since CStr(Nothing) is "".
        Return objFixture.ItemsView.Grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) String.Join("|", r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) CStr(c.Value)))).ToArray()
    End Function

    Private Shared Function Names(ByVal objConnections As FTCollection.CGeneric_Collection) As String()
        ' Letter and Name are read late-bound with CallByName, so NWC and Slack items both work
        ' without their types. Each item becomes "Letter=Name", e.g. "A=Sales".
        Return objConnections.Cast(Of Object)().Select(Function(o) CStr(CallByName(o, "Letter", CallType.Get)) & "=" & CStr(CallByName(o, "Name", CallType.Get))).ToArray()
    End Function

    <Theory>
    <InlineData(genmViewCenterView.NWC, "mnuPopupNWC")>
    <InlineData(genmViewCenterView.Slack, "mnuPopupSlack")>
    Public Sub NwcAndSlackConnections_AddEditDelete_EmptyNameAndUsedLetterGetTheirMessages(ByVal venmView As genmViewCenterView, ByVal strMenu As String)
        Using objFixture As New BuilderFixture
            With objFixture
                ' Both kinds are handled through the shared collection type that Names reads.
                Dim objConnections As FTCollection.CGeneric_Collection = If(venmView = genmViewCenterView.NWC, CType(.Session.NWCConnections, FTCollection.CGeneric_Collection), .Session.Target.Target_Slack.SlackConnections)
                ShowView(objFixture, venmView)
                ' The letter is typed as "a" but stored as "A", as the expected names below show.
                Assert.Empty(ClickWithFields(objFixture, strMenu & "Add", "a", "Sales"))
                Assert.Empty(ClickWithFields(objFixture, strMenu & "Add", "B", "Support"))
                ' A name of a single space counts as empty. It gets one box captioned after the
                ' view's kind, and nothing is added.
                Assert.Equal({If(venmView = genmViewCenterView.NWC, "NWC connections", "Slack connections")}, ClickWithFields(objFixture, strMenu & "Add", "C", " "))
                ' Letter "A" already belongs to the first connection (typed "a"), so this Add is
                ' refused with exactly one box.
                Assert.Single(ClickWithFields(objFixture, strMenu & "Add", "A", "Again"))
                Assert.Equal({"A=Sales", "B=Support"}, Names(objConnections))
                Assert.Equal(2, .ItemsView.Grid.Rows.Count)

                ShowView(objFixture, venmView, "B")
                ' Edit's dialog has one field, the name, so the letter B stays.
                Assert.Empty(ClickWithFields(objFixture, strMenu & "Edit", "Help desk"))
                ' An empty name on Edit is refused with one box and leaves "Help desk" in place.
                Assert.Single(ClickWithFields(objFixture, strMenu & "Edit", ""))
                ShowView(objFixture, venmView, "A")
                ClickDelete(objFixture, strMenu & "Delete")
                Assert.Equal({"B=Help desk"}, Names(objConnections))
                ' Column 1 of the grid holds the name.
                Assert.Equal("Help desk", CStr(.ItemsView.Grid.Rows(0).Cells(1).Value))
            End With
        End Using
    End Sub

    <Fact>
    Public Sub RightClickMenus_OpenOnALineOnAnEmptyViewAndOnARow_TheirEntriesActOnTheRowClicked()
        Using objFixture As New BuilderFixture
            With objFixture
                ' The task editor's menu on the first of two lines: Disable disables that line.
                .AddAction(genmAction.actSetVariable, "one")
                .AddAction(genmAction.actSetVariable, "two")
                ' ActiveAction is 1-based, while GetItemRect takes the 0-based item 0, so both
                ' mean the first line.
                .TaskEditor.ActiveAction = 1
                .RightClick(.TaskEditor.ActionList, .TaskEditor.ActionList.GetItemRect(0).Location + New Drawing.Size(5, 5), "mnuEdit")
                Assert.Empty(.Harness.Click("mnuEditDisable"))
                Assert.Equal({True, False}, {.MainTask.Action(1).Disabled, .MainTask.Action(2).Disabled})

                ' The empty Lists view: below the header, then on it; the first list is added from there.
                ShowView(objFixture, genmViewCenterView.LookupLists)
                ' A point 10 pixels above the grid's bottom lies below any row of the empty view.
                .RightClick(.ItemsView.Grid, New Drawing.Point(20, .ItemsView.Grid.Height - 10), "mnuPopupLists")
                Assert.Empty(ClickWithFields(objFixture, "mnuPopupListsAdd", "Prices", ""))
                ' At y = 5 the point falls on the column header, which still opens the lists menu.
                .RightClick(.ItemsView.Grid, New Drawing.Point(20, 5), "mnuPopupLists")
                Assert.Empty(ClickWithFields(objFixture, "mnuPopupListsAdd", "Rates", ""))
                ' On the row of Prices while Rates is the current one: Delete deletes Prices.
                ShowView(objFixture, genmViewCenterView.LookupLists, "Rates")
                ' Delete then acts on the clicked Prices row, not on the active Rates row, as the
                ' remaining list shows.
                .RightClick(.ItemsView.Grid, RowPoint(objFixture, "Prices"), "mnuPopupLists")
                ClickDelete(objFixture, "mnuPopupListsDelete")
                Assert.Equal({"Rates"}, .Session.Project.LookupLists.Cast(Of JalriRel.CLookupList)().Select(Function(l) l.Name))

                ' The tasks' menu on the botflow's task; the email accounts' own menu on their empty view.
                ShowView(objFixture, genmViewCenterView.Tasks)
                .RightClick(.ItemsView.Grid, RowPoint(objFixture, .MainTask.TaskName), "mnuPopupTasks")
                ShowView(objFixture, genmViewCenterView.Emails)
                .RightClick(.ItemsView.Grid, New Drawing.Point(20, .ItemsView.Grid.Height - 10), "mnuPopupEmailAccount")
            End With
        End Using
    End Sub

    <Fact>
    Public Sub Duplicate_CopiesEachKindItIsOfferedForUnderAFreeName_AListNamedEmptyOrAsAnotherGetsAMessage()
        Using objFixture As New BuilderFixture
            ' Each kind: its view, its menu, the Add dialog's fields, the key of the copy.
            For Each aryKind As Object() In {
                    ({genmViewCenterView.LookupLists, "mnuPopupLists", New String() {"Prices", "Shop prices"}, "Prices (1)"}),
                    ({genmViewCenterView.Logs, "mnuPopupLogs", New String() {"Visits", "visits.txt", "Visits log", "[!Name]"}, "Visits (1)"}),
                    ({genmViewCenterView.FTP, "mnuPopupFTP", New String() {"F", "127.0.0.1", "2121", "ann", "pw", "Files"}, "A"}),
                    ({genmViewCenterView.PDF, "mnuPopupPDF", New String() {"P", "bill.pdf", "Bills"}, "A"}),
                    ({genmViewCenterView.Excel, "mnuPopupExcel", New String() {"X", "book.xlsx", "Books"}, "A"}),
                    ({genmViewCenterView.Emulators, "mnuPopupEmulators", New String() {"E", "B", "Host"}, "A"}),
                    ({genmViewCenterView.Emails, "mnuPopupEmailAccount", New String() {"Sales", "sales@example.com", "127.0.0.1", "1", "127.0.0.1", "1", "ann", "pw"}, "B"}),
                    ({genmViewCenterView.SQL, "mnuPopupSQL", New String() {"S", "Shop", "Driver={MariaDB Unicode};Server=127.0.0.1;Port=1"}, "A"}),
                    ({genmViewCenterView.NWC, "mnuPopupNWC", New String() {"N", "Sales"}, "A"}),
                    ({genmViewCenterView.Slack, "mnuPopupSlack", New String() {"K", "Support"}, "A"})}
                Dim strMenu As String = CStr(aryKind(1))
                ShowView(objFixture, CType(aryKind(0), genmViewCenterView))
                Assert.Empty(ClickWithFields(objFixture, strMenu & "Add", CType(aryKind(2), String())))
                ' Single requires each view to show only the item just added, so every kind must
                ' start from an empty view.
                Dim strRow As String = Rows(objFixture).Single()
                ' The row is found by its first cell, the key, and right-clicked there.
                objFixture.RightClick(objFixture.ItemsView.Grid, RowPoint(objFixture, strRow.Split("|"c)(0)), strMenu)
                Assert.Empty(objFixture.Harness.Click(strMenu & "Duplicate"))
                ' The copy keeps every cell but the first. For a row "Prices|Shop prices", the
                ' expected copy is "Prices (1)|Shop prices".
                Dim strCopy As String = CStr(aryKind(3)) & strRow.Substring(strRow.IndexOf("|"c))
                ' Both sides are sorted, so the check does not depend on where the grid places the
                ' copy.
                Assert.Equal({strRow, strCopy}.OrderBy(Function(r) r), Rows(objFixture).OrderBy(Function(r) r))
            Next

            ShowView(objFixture, genmViewCenterView.LookupLists)
            ' A blank name and a taken name each get one box captioned "Lists" and add nothing.
            ' The two lists left are Prices and its copy.
            Assert.Equal({"Lists"}, ClickWithFields(objFixture, "mnuPopupListsAdd", " ", "No name"))
            Assert.Equal({"Lists"}, ClickWithFields(objFixture, "mnuPopupListsAdd", "Prices", "Used name"))
            Assert.Equal(2, objFixture.Session.Project.LookupLists.Count)
        End Using
    End Sub

    <Fact>
    Public Sub SqlConnection_AddEditOpenSqlLoopRecordsDelete_BadSqlAndEmptyNameGetTheirMessages()
        ' Using disposes both in reverse order at the end, the fixture before the server.
        Using objServer As New MariaDbServer, objFixture As New BuilderFixture
            objServer.Execute("CREATE TABLE people (id INT PRIMARY KEY, name VARCHAR(40), city VARCHAR(40))")
            ' Cid's city is Nothing, which Execute sends as NULL.
            For Each aryRow In {({"1", "Ann", "Oslo"}), ({"2", "Bob", "Rome"}), ({"3", "Cid", Nothing})}
                objServer.Execute("INSERT INTO people VALUES (?, ?, ?)", aryRow)
            Next
            With objFixture
                ShowView(objFixture, genmViewCenterView.SQL)
                ' An empty name is refused with one box captioned "SQL connections".
                Assert.Equal({"SQL connections"}, ClickWithFields(objFixture, "mnuPopupSQLAdd", "S", "", objServer.ConnectionString))
                ' This first connection string differs from the server's, which reaches the
                ' connection only through Edit below.
                Assert.Empty(ClickWithFields(objFixture, "mnuPopupSQLAdd", "S", "Shop", "Driver={MariaDB Unicode};Server=127.0.0.1;Port=1"))
                ShowView(objFixture, genmViewCenterView.SQL, "S")
                ' Edit's fields are the name, then the connection string.
                Assert.Empty(ClickWithFields(objFixture, "mnuPopupSQLEdit", "Shop DB", objServer.ConnectionString))
                Assert.Equal({"S=Shop DB"}, Names(.Session.SQLConnections))

                ' Data > Open SQL (shown above the novice level): the connection's SQL (the only connection), then its records loop in a run.
                Assert.Empty(.Harness.Click("mnuHotkeysExpertMode"))
                ' The two lambdas answer the two Open SQL clicks in turn. The first enters a query
                ' naming a column the table lacks. The second checks the box still holds that
                ' text, then replaces it.
                Using objDriver As New DialogDriver(Of FOXControls.frmAskText)(
                        Sub(f)
                            DialogDriver(Of FOXControls.frmAskText).SetText(f, "txtValue", "SELECT nme FROM people")
                            DialogDriver(Of FOXControls.frmAskText).Click(f, "btnOK")
                        End Sub,
                        Sub(f)
                            Assert.Equal("SELECT nme FROM people", f.Controls.Find("txtValue", True)(0).Text)
                            DialogDriver(Of FOXControls.frmAskText).SetText(f, "txtValue", "SELECT name, city FROM people ORDER BY id")
                            DialogDriver(Of FOXControls.frmAskText).Click(f, "btnOK")
                        End Sub)
                    Dim objOpenSql As ToolStripItem = .Harness.ToolbarItem("mnuDataOpenSQL")
                    Assert.True(objOpenSql.Enabled AndAlso objOpenSql.Available)
                    objOpenSql.PerformClick()
                    FoxtrotHarness.Pump(300)
                    ' The bad query gives one "Open SQL" box and leaves no data open.
                    Assert.Equal({"Open SQL"}, objDriver.MessageCaptions)
                    Assert.False(.Session.DataEng.IsOpen)
                    objOpenSql.PerformClick()
                    FoxtrotHarness.Pump(300)
                End Using
                ' The good query switches the items view to Data with all three rows.
                Assert.Equal(genmViewCenterView.Data, .ItemsView.CurrentView)
                Assert.Equal(3, .Session.DataEng.RecordCount)

                .AddVariable("Seen")
                ' Every insert position below counts from the action count taken before any
                ' insert.
                Dim intLoop As Integer = .MainTask.ActionCount
                ' Two passes (a record read, the next gone to), then the last record read.
                .Insert(Math.Max(1, intLoop - 1), BuilderFixture.NewActions(genmAction.actLoop, "LOOPENDVALUE", "2"))
                .Insert(intLoop, BuilderFixture.NewActions(genmAction.actSetVariable, "VARIABLE", "Seen", "VALUE", "[%Seen][!name]/[!city];"))
                .Insert(intLoop + 1, BuilderFixture.NewActions(genmAction.actGoToRecord, "RECORD", CInt(genmGoToRecRecord.NextRec)))
                .Insert(intLoop + 3, BuilderFixture.NewActions(genmAction.actSetVariable, "VARIABLE", "Seen", "VALUE", "[%Seen][!name]/[!city];"))
                .Play()
                Assert.Equal("", .Session.Run.LastError)
                ' Pass one reads Ann/Oslo and moves to Bob. Pass two reads Bob/Rome and moves to
                ' Cid. The step after the loop adds Cid. The NULL city comes out as a single
                ' space, giving "Cid/ ;".
                Assert.Equal("Ann/Oslo;Bob/Rome;Cid/ ;", .VariableValue("Seen"))

                ShowView(objFixture, genmViewCenterView.SQL, "S")
                ClickDelete(objFixture, "mnuPopupSQLDelete")
                Assert.Equal(0, .Session.SQLConnections.Count)
            End With
        End Using
    End Sub

    ''' <summary>
    ''' A MariaDB server of its own (Debian's mariadb-server) in a temp folder on 127.0.0.1 and a
    ''' free port, with a database "shop", reached through unixODBC and the MariaDB ODBC driver.
    ''' </summary>
    Private Class MariaDbServer
        Implements IDisposable

        ''' <summary>
        ''' Each instance gets a fresh GUID-named folder, so two servers never share data, socket or
        ''' log.
        ''' </summary>
        Private ReadOnly mstrFolder As String = Path.Combine(Path.GetTempPath(), "FoxtrotMariaDb_" & Guid.NewGuid().ToString("N"))
        Private ReadOnly mobjServer As Process
        Public ReadOnly ConnectionString As String

        Public Sub New()
            ' Binding port 0 lets the system pick a free port. The listener stops right away so
            ' the server can bind the same port.
            Dim objListener As New TcpListener(IPAddress.Loopback, 0)
            objListener.Start()
            Dim intPort As Integer = CType(objListener.LocalEndpoint, IPEndPoint).Port
            objListener.Stop()
            Dim strData As String = Path.Combine(mstrFolder, "data")
            Dim strUser As String = " --user=" & Environment.UserName
            ' Standard output is read to its end before the wait, so a full pipe cannot stall the
            ' installer.
            Using objInstall As Process = Process.Start(New ProcessStartInfo("mariadb-install-db", "--no-defaults --auth-root-authentication-method=normal --skip-test-db --datadir=" & strData & strUser) With {.UseShellExecute = False, .RedirectStandardOutput = True})
                objInstall.StandardOutput.ReadToEnd()
                objInstall.WaitForExit()
            End Using
            ' The fixed path is used when it exists; otherwise the name is looked up on the search
            ' path.
            mobjServer = Process.Start(New ProcessStartInfo(If(File.Exists("/usr/sbin/mariadbd"), "/usr/sbin/mariadbd", "mariadbd"),
                                                            "--no-defaults --bind-address=127.0.0.1 --port=" & intPort & " --datadir=" & strData & " --socket=" & Path.Combine(mstrFolder, "sock") &
                                                            " --log-error=" & Path.Combine(mstrFolder, "server.log") & strUser) With {.UseShellExecute = False})
            ' No database is named yet, because shop does not exist until the loop below creates
            ' it.
            ConnectionString = "Driver={MariaDB Unicode};Server=127.0.0.1;Port=" & intPort & ";Uid=root;Pwd=;"
            ' The server needs time to accept connections, so CREATE DATABASE is retried every 300
            ' ms. Once 30 seconds pass, the When filter stops matching and the OdbcException
            ' propagates.
            Dim datEnd As Date = Now.AddSeconds(30)
            Do
                Try
                    Execute("CREATE DATABASE shop")
                    Exit Do
                Catch ex As OdbcException When Now < datEnd
                    Threading.Thread.Sleep(300)
                End Try
            Loop
            ' The database is appended only after it exists, so every later Execute and the
            ' builder's connection use shop.
            ConnectionString &= "Database=shop;"
        End Sub

        ''' <summary>Runs a statement, its values given as parameters.</summary>
        Public Sub Execute(ByVal strSQL As String, ByVal ParamArray aryValues() As String)
            Using objConnection As New OdbcConnection(ConnectionString), objCommand As OdbcCommand = objConnection.CreateCommand()
                objConnection.Open()
                objCommand.CommandText = strSQL
                For Each strValue As String In aryValues
                    ' ODBC binds parameters by position to the ? marks, so the names p0, p1 only
                    ' keep them distinct. A Nothing value goes as DBNull, which is SQL NULL.
                    objCommand.Parameters.AddWithValue("p" & objCommand.Parameters.Count, If(CObj(strValue), DBNull.Value))
                Next
                objCommand.ExecuteNonQuery()
            End Using
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Each cleanup step swallows its own errors, so a failed kill still lets the folder
            ' deletion run.
            Try
                mobjServer.Kill()
                mobjServer.WaitForExit(10000)
            Catch
            End Try
            Try
                Directory.Delete(mstrFolder, True)
            Catch
            End Try
        End Sub
    End Class

End Class
