' Builds browser, FTP and terminal-emulator botflows, plays them and checks each run's state, last
' error, variables and outside effects such as files on the FTP server or the browser's page
' title. Botflow replaces the main task's actions, and the Ftp, OnElement and OnScreen helpers
' make actions pre-filled with their connection letter or matching settings. Connections are added
' by driving the items view's dialogs before the botflow runs. Each test reuses one BuilderFixture
' for several Play calls in a row, so each run starts from whatever the previous run left on the
' server, in the browser or on the screen.
Option Explicit On

Imports System.IO
Imports FTScriptProject
Imports GalvoTra
Imports Xunit

''' <summary>
''' Botflows of browser, FTP and terminal emulator actions, made as the builder bar makes them and
''' run through the run bar's Play: each action runs on its technology's target.
''' </summary>
Public Class RunTargetsTests

    ''' <summary>The main task holds these actions only (the task editor deletes the others and inserts them in order).</summary>
    Private Shared Sub Botflow(ByVal objFixture As BuilderFixture, ByVal ParamArray aryActions()() As CAction)
        With objFixture
            ' Deleting at position 1 until one action remains keeps the task's first action and
            ' drops the rest, so each call starts from the same base.
            Do While .MainTask.ActionCount > 1
                .TaskEditor.DoCmd_Delete(1)
            Loop
            For intIndex As Integer = 0 To aryActions.Length - 1
                ' Math.Max keeps every position at 1 or above, so nothing goes to position 0; the
                ' first two arrays both use position 1 and each later array i uses position i.
                .Insert(Math.Max(intIndex, 1), aryActions(intIndex))
            Next
        End With
    End Sub

    ''' <summary>An FTP connection added through the items view's Add FTP Connection dialog.</summary>
    Private Shared Sub AddFtpConnection(ByVal objFixture As BuilderFixture, ByVal ParamArray aryFields() As String)
        ' The driver is created before the command so that its callback is in place to fill and
        ' confirm the dialog that DoCmd_AddFTPConnection opens; leaving the Using block disposes
        ' it.
        Using objDriver As New DialogDriver(Of FOXControls.frmAskFields)(
                Sub(f)
                    ' Fields are filled in argument order: the first value goes to txtField1, the
                    ' second to txtField2, and so on.
                    For intIndex As Integer = 0 To aryFields.Length - 1
                        DialogDriver(Of FOXControls.frmAskFields).SetText(f, "txtField" & CStr(intIndex + 1), aryFields(intIndex))
                    Next
                    DialogDriver(Of FOXControls.frmAskFields).Click(f, "btnOK")
                End Sub)
            objFixture.ItemsView.DoCmd_AddFTPConnection()
        End Using
    End Sub

    ''' <summary>
    ''' Makes an FTP action on connection A; the caller's name/value pairs are appended after the
    ''' FTP_LETTER pair.
    ''' </summary>
    Private Shared Function Ftp(ByVal venmType As genmAction, ByVal ParamArray aryProperties() As Object) As CAction()
        Return BuilderFixture.NewActions(venmType, New Object() {"FTP_LETTER", "A"}.Concat(aryProperties).ToArray())
    End Function

    ''' <summary>
    ''' Connection A has the right password and B a wrong one; the same fixture then plays four
    ''' botflows against one FTP server, and each run sees the server as the run before it left it.
    ''' </summary>
    <Fact>
    Public Sub FtpBotflow_LogsOnWorksInAFolderAndLogsOff_WrongPasswordMissingFileAndLateCommandEndWithTheirMessages()
        Dim strLocal As String = BuilderFixture.TempFolder()
        File.WriteAllText(Path.Combine(strLocal, "one.txt"), "first")
        File.WriteAllText(Path.Combine(strLocal, "two.txt"), "second")
        ' The test never creates this folder, so the check on the downloaded file relies on the
        ' download writing into it.
        Dim strDown As String = Path.Combine(strLocal, "down")
        Using objServer As New FtpServerFixture, objFixture As New BuilderFixture
            With objFixture
                AddFtpConnection(objFixture, "A", "127.0.0.1", CStr(objServer.Port), FtpServerFixture.USER, FtpServerFixture.PASSWORD, "")
                AddFtpConnection(objFixture, "B", "127.0.0.1", CStr(objServer.Port), FtpServerFixture.USER, "wrong", "")

                ' B's wrong password makes the log-on fail, and the error names the host on its
                ' own line.
                Botflow(objFixture, BuilderFixture.NewActions(genmAction.actFtpLogOn, "FTP_LETTER", "B"))
                .Play()
                Assert.Equal(genmRunState.GenError, .Session.Run.RunState)
                Assert.Equal("Unable to log on to the FTP server:" & vbNewLine & "127.0.0.1", .Session.Run.LastError)

                Botflow(objFixture, Ftp(genmAction.actFtpLogOn), Ftp(genmAction.actFtpCreateFolder, "NEWFOLDERNAME", "inbox"),
                        Ftp(genmAction.actFtpUploadFile, "FILETOUPLOAD", Path.Combine(strLocal, "one.txt"), "OVERWRITEFILE", False),
                        Ftp(genmAction.actFtpUploadFile, "FILETOUPLOAD", Path.Combine(strLocal, "two.txt"), "OVERWRITEFILE", False),
                        Ftp(genmAction.actFtpRenameFile, "FILETORENAME", "one.txt", "NEWFILENAME", "uno.txt"),
                        Ftp(genmAction.actFtpDownloadFile, "FILETODOWNLOAD", "uno.txt", "TARGETFOLDER", strDown, "OVERWRITEFILE", False),
                        Ftp(genmAction.actFtpDeleteFile, "FILETODELETE", "two.txt"),
                        Ftp(genmAction.actFtpLogOff))
                ' With action 2 active, AddAction puts the Go to folder action into the botflow so
                ' that the checks below find the work done inside /inbox.
                .TaskEditor.ActiveAction = 2
                ' NAVTYPE is passed as the enum's number turned into a string.
                .AddAction(genmAction.actFtpGoToFolder, "Go to inbox", "FTP_LETTER", "A", "NAVTYPE", CStr(CInt(genmFtpGoToFolderNavType.SpecificFolder)), "FOLDERPATH", "/inbox")
                .Play()
                Assert.Equal("", .Session.Run.LastError)
                Assert.Equal(genmRunState.genRunStateFinished, .Session.Run.RunState)
                ' Only uno.txt may remain in inbox: one.txt was uploaded and renamed, and two.txt
                ' was uploaded and then deleted.
                Assert.Equal({"uno.txt"}, Directory.GetFiles(Path.Combine(objServer.Root, "inbox")).Select(Function(s) Path.GetFileName(s)).ToArray())
                Assert.Equal("first", File.ReadAllText(Path.Combine(strDown, "uno.txt")))

                ' two.txt was deleted in the previous run, so deleting it again fails with the
                ' plain delete message.
                Botflow(objFixture, Ftp(genmAction.actFtpLogOn), Ftp(genmAction.actFtpDeleteFile, "FILETODELETE", "two.txt"))
                .Play()
                Assert.Equal(genmRunState.GenError, .Session.Run.RunState)
                Assert.Equal("Unable to delete the file.", .Session.Run.LastError)

                ' The delete comes after the log-off, so it fails on the closed connection and the
                ' file on the server stays.
                Botflow(objFixture, Ftp(genmAction.actFtpLogOn), Ftp(genmAction.actFtpLogOff), Ftp(genmAction.actFtpDeleteFile, "FILETODELETE", "/inbox/uno.txt"))
                .Play()
                Assert.Equal("Unable to delete the file because the connection is closed.", .Session.Run.LastError)
                Assert.True(File.Exists(Path.Combine(objServer.Root, "inbox", "uno.txt")))
            End With
        End Using
    End Sub

    ''' <summary>An action recorded on a page element: what the targeting keeps of it, with the properties given.</summary>
    Private Shared Function OnElement(ByVal venmType As genmAction, ByVal strTagName As String, ByVal strID As String, ByVal strCaption As String,
                                      ByVal ParamArray aryProperties() As Object) As CAction()
        ' Every element action gets complete-match validation of ID, name and caption, no wait and
        ' stop-on-error, before the caller's own properties.
        Dim aryActions() As CAction = BuilderFixture.NewActions(venmType, New Object() {
            "ELEM_ID_VALIDATION", CInt(genmElemIDValidation.CompleteMatch), "ELEM_NAME_VALIDATION", CInt(genmElemNameValidation.CompleteMatch),
            "ELEM_CAPTION_VALIDATION", CInt(genmElemCaptionValidation.CompleteMatch), "TIMING", CInt(genmTiming.NoWait),
            "ERRORHANDLING", CInt(genmActionErrorHandlingOptions.Stop)}.Concat(aryProperties).ToArray())
        With aryActions(0)
            .TargetTechnology = genmTechnology.Browser
            .ElemTagName = strTagName
            .ElemID = strID
            ' The element's name is set to the same string as its ID, so the test page's ID and
            ' name attributes must match.
            .ElemName = strID
            .Caption = strCaption
        End With
        Return aryActions
    End Function

    ''' <summary>
    ''' Copies the element property named by strItem into the variable, written in the [%name] form;
    ''' text is neither trimmed nor re-cased.
    ''' </summary>
    Private Shared Function CopyTo(ByVal strTagName As String, ByVal strID As String, ByVal strCaption As String, ByVal strItem As String, ByVal strVariable As String) As CAction()
        Return OnElement(genmAction.actCopyData, strTagName, strID, strCaption, "ITEMTOCOPY", strItem, "DESTINATION", "[%" & strVariable & "]",
                         "TRIM", CInt(genmTrim.NoChange), "CAPITALIZE", CInt(genmCaseAdjustment.None))
    End Function

    ''' <summary>
    ''' Plays a form-filling botflow against an Internet Explorer the test opened itself, then
    ''' checks the variables, the page it ends on, Diagnostics, a failing click and quitting the
    ''' browser.
    ''' </summary>
    <Fact>
    Public Sub BrowserBotflow_NavigatesFillsTheFormCopiesFollowsALinkAndQuits_AMissingElementStopsWithTheCodesMessage()
        Dim strFolder As String = BuilderFixture.TempFolder()
        Dim strPage As String = Path.Combine(strFolder, "order.html")
        ' The element IDs in this page are the ones the OnElement and CopyTo actions below must
        ' match.
        File.WriteAllText(strPage, "<html><head><title>Order</title></head><body>" &
            "<a id='lnkNext' href='next.html'>Next page</a> <a id='lnkHelp' href='help.html'>Help</a>" &
            "<form id='frmOrder'><input type='text' id='txtName' name='txtName' value=''>" &
            "<select id='selCity' name='selCity'><option>Oslo</option><option>Paris</option><option>Rome</option></select>" &
            "<input type='button' id='btnSave' name='btnSave' value='Save'></form><div id='divNote'>Free delivery</div>" &
            "<table id='tblPeople'><tr><th>Name</th><th>City</th></tr><tr><td>Ann</td><td id='tdCity'>Oslo</td></tr></table></body></html>")
        File.WriteAllText(Path.Combine(strFolder, "next.html"), "<html><head><title>Next</title></head><body><p id='pDone'>Arrived</p></body></html>")
        Using objFixture As New BuilderFixture
            ' The browser a user has open, on its start page.
            Dim objIE As New SHDocVw.InternetExplorer With {.Visible = True}
            Try
                objIE.Navigate2("about:blank")
                ' The pump lets the blank page load before the botflow detects browsers.
                FoxtrotHarness.Pump(500)
                With objFixture
                    For Each strName In {"Name", "City", "Note", "Cell"}
                        .AddVariable(strName)
                    Next
                    ' The select action names Oslo as its caption, the item shown when it was
                    ' recorded, and picks Rome; the copies then read back Rome as the selected
                    ' item text.
                    Botflow(objFixture, BuilderFixture.NewActions(genmAction.actDetectBrowsers),
                            BuilderFixture.NewActions(genmAction.actNavigateWeb, "TYPE", CInt(genmNavigateWebType.SpecificURL), "URL", strPage),
                            OnElement(genmAction.actSendData, "INPUT", "txtName", "", "DATA", "Ann Smith", "ENCRYPTED", False, "TRIM", CInt(genmTrim.NoChange),
                                      "CAPITALIZE", CInt(genmCaseAdjustment.None), "BEHAVIOR", CInt(genmSendBehavior.Overwrite),
                                      "KEYBOARDOVERRIDE", CInt(genmSendKeyboardOverride.Auto), "KEYBOARD", CInt(genmSendKeyboard.Medium)),
                            OnElement(genmAction.actSelectItem, "SELECT", "selCity", "Oslo", "TYPE", CInt(genmSelectItem.SpecificItem), "SPECIFICITEM", "Rome", "SPECIFICITEMVALUE", ""),
                            CopyTo("INPUT", "txtName", "Ann Smith", "VALUE", "Name"),
                            CopyTo("SELECT", "selCity", "Rome", "SELECTED_ITEM_TEXT", "City"),
                            CopyTo("DIV", "divNote", "Free delivery", "TEXT", "Note"),
                            CopyTo("TD", "tdCity", "Oslo", "TEXT", "Cell"),
                            OnElement(genmAction.actClick, "A", "lnkNext", "Next page", "BYPASSMOUSE", False))
                    .Play()
                    Assert.Equal("", .Session.Run.LastError)
                    Assert.Equal(genmRunState.genRunStateFinished, .Session.Run.RunState)
                    Assert.Equal({"Ann Smith", "Rome", "Free delivery", "Oslo"}, {"Name", "City", "Note", "Cell"}.Select(Function(s) .VariableValue(s)).ToArray())
                    ' A title of Next shows that the link click navigated to next.html.
                    Assert.Equal("Next", CType(objIE.Document, mshtml.IHTMLDocument2).title)

                    ' Diagnostics > Browsers lists the open browser.
                    .Harness.ClickDiag("mnuTechnology_IE_ViewIEs")
                    Using frmView As FOXControls.frmDiag_View = .Member(Of FOXControls.frmDiag_View)("mobjViewBrowsersForm")
                        FoxtrotHarness.Pump(200)
                        ' The Diagnostics list shows each browser by its page title.
                        Assert.Equal({"Next"}, frmView.Rows.Items.Cast(Of Windows.Forms.ListViewItem)().Select(Function(r) r.Text).ToArray())
                    End Using

                    ' No element with the ID btnGone exists on next.html, and stop-on-error ends
                    ' the run with the not-found message.
                    Botflow(objFixture, OnElement(genmAction.actClick, "INPUT", "btnGone", "Gone", "BYPASSMOUSE", False))
                    .Play()
                    Assert.Equal(genmRunState.GenError, .Session.Run.RunState)
                    Assert.StartsWith("The script has been stopped.  The target was not found.", .Session.Run.LastError)

                    Dim aryQuit() As CAction = BuilderFixture.NewActions(genmAction.genmActionQuitBrowser)
                    aryQuit(0).TargetTechnology = genmTechnology.Browser
                    Botflow(objFixture, aryQuit, BuilderFixture.NewActions(genmAction.actDetectBrowsers))
                    .Play()
                    Assert.Equal(genmRunState.genRunStateFinished, .Session.Run.RunState)
                    ' After the quit and a new detection, neither the tracked browsers nor the
                    ' shell's window list has any entries.
                    Assert.Equal(0, .Session.Target.Target_Browser.Browsers.Count)
                    Assert.Equal(0, New SHDocVw.ShellWindows().Count)
                End With
            Finally
                ' Quit is called only while a shell window remains, since the botflow has normally
                ' closed the browser already.
                If New SHDocVw.ShellWindows().Count > 0 Then objIE.Quit()
            End Try
        End Using
    End Sub

    ''' <summary>An action recorded on the emulator's screen (connection A), with the properties given.</summary>
    Private Shared Function OnScreen(ByVal venmType As genmAction, ByVal ParamArray aryProperties() As Object) As CAction()
        ' Connection A is put first, and the technology is set to HLLAPI so that the action runs
        ' against the emulator.
        Dim aryActions() As CAction = BuilderFixture.NewActions(venmType, New Object() {"HLLAPI_LETTER", "A"}.Concat(aryProperties).ToArray())
        aryActions(0).TargetTechnology = genmTechnology.HLLAPI
        Return aryActions
    End Function

    ''' <summary>
    ''' Runs the emulator process on a screen file, plays a botflow that searches, types, presses
    ''' Enter and reads back a line, then checks the variables and the Diagnostics list.
    ''' </summary>
    <Fact>
    Public Sub EmulatorBotflow_DetectsConnectsSearchesTypesReadsBackAndDisconnects()
        Dim strScreens As String = BuilderFixture.TempFolder()
        ' Row 3 of the screen is " User  . . . . . .", which has 18 characters, so column 20 is
        ' past the label with one blank column in between.
        File.WriteAllLines(Path.Combine(strScreens, "A.txt"), {"SIGN ON                                   SYSTEM  FOX1", "", " User  . . . . . .", " Password  . . . ."})
        Environment.SetEnvironmentVariable("HLLAPI_SCREENS", strScreens)
        ' The emulator a user has running: the stand-in shows session A of the screen files.
        Dim objStart As New ProcessStartInfo(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "emulator", "WDDspPag.Bin")) With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True}
        ' The child process gets the screens folder through its own environment block; the
        ' variable set on the test process above is cleared in the Finally block.
        objStart.EnvironmentVariables("HLLAPI_SCREENS") = strScreens
        Using objEmulator As Process = Process.Start(objStart), objFixture As New BuilderFixture
            Try
                ' Reading the ready line first ensures the process is up before the botflow
                ' detects emulators.
                Assert.Equal("ready", objEmulator.StandardOutput.ReadLine())
                With objFixture
                    Using objDriver As New DialogDriver(Of FOXControls.frmAskFields)(
                            Sub(f)
                                DialogDriver(Of FOXControls.frmAskFields).SetText(f, "txtField1", "A")
                                DialogDriver(Of FOXControls.frmAskFields).Click(f, "btnOK")
                            End Sub)
                        .ItemsView.DoCmd_AddEmulatorConnection()
                    End Using
                    .AddVariable("Found")
                    .AddVariable("Line")
                    Botflow(objFixture, BuilderFixture.NewActions(genmAction.actDetectEmulators),
                            OnScreen(genmAction.actConnect),
                            OnScreen(genmAction.actSearchScreen, "SEARCHSTRING", "User", "MOVECURSOR", True, "SUCCESSDESTINATION", "[%Found]"),
                            OnScreen(genmAction.actSendData, "DATA", "FOXUSER", "HLLAPI_ADDRESS_TYPE", CInt(genmHllapiClickTargetAddressType.genmHllapiClickTargetAddressType_RowCol),
                                     "HLLAPI_ROW", "3", "HLLAPI_COL", "20"),
                            OnScreen(genmAction.actEmulatorKeys, "CTRLKEYTYPE", CInt(genmCtrlKeyType.ctkEnter)),
                            OnScreen(genmAction.actCopyData, "HLLAPI_ADDRESS_TYPE", CInt(genmHllapiClickTargetAddressType.genmHllapiClickTargetAddressType_RowCol),
                                     "HLLAPI_ROW", "3", "HLLAPI_COL", "1", "LENGTH", "30", "DESTINATION", "[%Line]", "TRIM", CInt(genmTrim.TrimAll)),
                            OnScreen(genmAction.actDisconnect))
                    .Play()
                    Assert.Equal("", .Session.Run.LastError)
                    Assert.Equal(genmRunState.genRunStateFinished, .Session.Run.RunState)
                    ' The search's success flag is stored as the text True.
                    Assert.Equal("True", .VariableValue("Found"))
                    Assert.Equal("User  . . . . . . FOXUSER", .VariableValue("Line"))

                    ' Diagnostics > Emulators lists the session.
                    .Harness.ClickDiag("mnuTechnology_Emulators_ViewEmulators")
                    Using frmView As FOXControls.frmDiag_View = .Member(Of FOXControls.frmDiag_View)("mobjViewEmulatorsForm")
                        FoxtrotHarness.Pump(200)
                        Assert.Equal({"Session A"}, frmView.Rows.Items.Cast(Of Windows.Forms.ListViewItem)().Select(Function(r) r.Text).ToArray())
                    End Using
                End With
            Finally
                ' Closing standard input and waiting up to five seconds lets the process end
                ' before the Using block disposes it.
                objEmulator.StandardInput.Close()
                objEmulator.WaitForExit(5000)
                Environment.SetEnvironmentVariable("HLLAPI_SCREENS", Nothing)
            End Try
        End Using
    End Sub

End Class
