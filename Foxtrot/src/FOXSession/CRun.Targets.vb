' Carries out actions that drive an outside target: a web browser, an FTP connection or a terminal
' emulator session. DispatchTargetAction picks the technology through TechnologyOf, from the
' action kind when that fixes it and otherwise from how the target was recorded. It then hands the
' action to the matching target object, returning Nothing when the technology or kind is not
' handled here. Browser actions run with a new abort object and a temporary FTError handler that
' captures the target's message. Emulator actions first resolve their connection letter to a live
' session through EmulatorOf. TargetKinds is a separate shared lookup.
Option Explicit On

Imports System.Reflection

Namespace Global.FOXSession

    Partial Public Class CRun

        ''' <summary>Runs the actions of the browser, FTP and terminal emulator targets. Nothing when the kind is not one of them.</summary>
        Private Function DispatchTargetAction(ByVal objAction As FTScriptProject.CAction, ByVal objTask As FTScriptProject.CTask, ByVal intLine As Integer,
                                              ByRef intJumpTo As Integer, ByRef blnStackChanged As Boolean, ByRef strError As String) As Boolean?
            ' Read once; each technology branch checks both the target and its own sub-target
            ' before use.
            Dim objTarget As FTTarget.CTarget = mobjSession.Target

            ' The Images technology, and any other value TechnologyOf gives besides these three,
            ' falls out to Nothing.
            Select Case TechnologyOf(objAction)
                Case FOXEnum.genmTechnology.Browser
                    ' A missing target or browser sub-target is reported through NoExecutor before
                    ' any browser call.
                    If objTarget Is Nothing OrElse objTarget.Target_Browser Is Nothing Then Return NoExecutor(objAction, strError)
                    Return RunOnBrowser(objAction, objTarget, strError)

                Case FOXEnum.genmTechnology.FTP
                    If objTarget Is Nothing OrElse objTarget.Target_FTP Is Nothing Then Return NoExecutor(objAction, strError)
                    With objTarget.Target_FTP
                        ' The kinds matched here are the genmActionFtp* values; an FTP action of
                        ' any other kind leaves the With block and gets Nothing.
                        Select Case objAction.ActionType
                            Case FOXEnum.genmAction.genmActionFtpLogon
                                Return .Execute_FtpLogOn(objAction, strError)
                            Case FOXEnum.genmAction.genmActionFtpLogoff
                                Return .Execute_FtpLogOff(objAction, strError)
                            Case FOXEnum.genmAction.genmActionFtpGoToFolder
                                Return .Execute_FtpGoToFolder(objAction, strError)
                            Case FOXEnum.genmAction.genmActionFtpCreateFolder
                                Return .Execute_FtpCreateFolder(objAction, strError)
                            Case FOXEnum.genmAction.genmActionFtpDeleteFile
                                Return .Execute_FtpDelete(objAction, strError)
                            Case FOXEnum.genmAction.genmActionFtpDownloadFile
                                Return .Execute_FtpDownload(objAction, strError)
                            Case FOXEnum.genmAction.genmActionFtpRenameFile
                                Return .Execute_FtpRename(objAction, strError)
                            Case FOXEnum.genmAction.genmActionFtpUploadFile
                                Return .Execute_FtpUpload(objAction, strError)
                        End Select
                    End With

                Case FOXEnum.genmTechnology.HLLAPI
                    If objTarget Is Nothing OrElse objTarget.Target_HLLAPI Is Nothing Then Return NoExecutor(objAction, strError)
                    ' Only the HLLAPI sub-target is passed on; the emulator session itself is
                    ' found later from the action's connection letter.
                    Return RunOnEmulator(objAction, objTarget.Target_HLLAPI, strError)
            End Select
            Return Nothing
        End Function

        ''' <summary>
        ''' Runs a browser action. The browser target reports a failure as the action's error
        ''' handling asks (SetSLI): a stop aborts the run with its message (FTError), so an action
        ''' fails when the target says so or the run was aborted; the message is the target's own.
        ''' </summary>
        Private Function RunOnBrowser(ByVal objAction As FTScriptProject.CAction, ByVal objTarget As FTTarget.CTarget, ByRef strError As String) As Boolean?
            ' A new abort object for each action, so Aborted reflects only this action's run.
            Dim objAbort As New JalriRel.CAbort
            Dim strMessage As String = String.Empty
            ' The lambda writes the captured local, so the last message the target raises during
            ' the action is the one reported.
            Dim objOnError As FTTarget.CTarget.FTErrorEventHandler = Sub(strMsg, strTitle, intErr, intFlags) strMessage = strMsg
            Dim blnOk As Boolean
            Dim objBrowser As FTBrowser.CBrowser

            ' The abort object and the handler are attached before any Execute_* call, so a stop
            ' raised inside it is both seen and explained.
            objTarget.Abort = objAbort
            AddHandler objTarget.FTError, objOnError
            Try
                With objTarget.Target_Browser
                    Select Case objAction.ActionType
                        Case FOXEnum.genmAction.actClick, FOXEnum.genmAction.actDoubleClick, FOXEnum.genmAction.actRightClick,
                             FOXEnum.genmAction.actSuperClick
                            ' All four click kinds share Execute_Click; the target application is
                            ' brought topmost first, and no window handle is passed.
                            blnOk = .Execute_Click(objAction, FOXEnum.genmBringTopMostBehavior.enmBringTargetAppTopMostBeforeAction, IntPtr.Zero)
                        Case FOXEnum.genmAction.actNavigateWeb
                            blnOk = .Execute_NavigateWeb(objAction)
                        Case FOXEnum.genmAction.actSendData
                            blnOk = .Execute_SendData(objAction)
                        Case FOXEnum.genmAction.actCopyData
                            ' 1 when the item was copied, -1000 otherwise.
                            blnOk = .Execute_CopyData(objAction) = 1
                        Case FOXEnum.genmAction.genmActionGetTargetInfo
                            blnOk = .Execute_GetTargetInfo(objAction)
                        Case FOXEnum.genmAction.genmActionSearchText
                            blnOk = .Execute_Search(objAction)
                        Case FOXEnum.genmAction.actSelectItem
                            blnOk = .Execute_SelectItem(objAction)
                        Case FOXEnum.genmAction.actMoveHighlight
                            blnOk = .Execute_MoveHighlight(objAction)
                        Case FOXEnum.genmAction.actStartHighlight
                            blnOk = .Execute_StartHighlight(objAction)
                        Case FOXEnum.genmAction.actClearHighlight
                            blnOk = .Execute_ClearHighlight(objAction)
                        Case FOXEnum.genmAction.actZoomBrowser
                            blnOk = .Execute_ZoomBrowser(objAction)
                        Case FOXEnum.genmAction.genmActionIfDetected
                            blnOk = .Execute_PixelExists(objAction)
                        Case FOXEnum.genmAction.actDetectBrowsers
                            ' The browser list is refreshed and True is set outright, so detection
                            ' fails only if the run was aborted.
                            .RefreshBrowsers()
                            blnOk = True
                        Case FOXEnum.genmAction.genmActionQuitBrowser
                            ' The browser on top quits; none is reported as a missing target.
                            objBrowser = .Browsers.GetTopmostIETabsCBrowserObj(IntPtr.Zero)
                            blnOk = .SetSLI_Wnd(If(objBrowser Is Nothing, IntPtr.Zero, objBrowser.HwndMainIEFrame))
                            ' Quit is called only on a found browser, after SetSLI_Wnd has judged
                            ' the handle.
                            If objBrowser IsNot Nothing Then objBrowser.IEControl.Quit()
                        Case Else
                            ' Kinds the browser target does not run return Nothing from inside
                            ' Try; Finally still removes the handler.
                            Return Nothing
                    End Select
                End With
            Finally
                ' Removed in Finally so that handlers never pile up across actions, even when an
                ' Execute_* call throws.
                RemoveHandler objTarget.FTError, objOnError
            End Try
            ' Success needs both the target's True and no abort; strMessage stays empty when the
            ' target failed without raising FTError.
            If blnOk AndAlso Not objAbort.Aborted Then Return True
            strError = strMessage
            Return False
        End Function

        ''' <summary>
        ''' Runs a terminal emulator action on the session of its emulator connection (HLLAPI_LETTER).
        ''' Each Execute_* of the session's HLLAPI connection answers with its own message.
        ''' </summary>
        Private Function RunOnEmulator(ByVal objAction As FTScriptProject.CAction, ByVal objHllapi As LansaVik.CTarget_Hllapi, ByRef strError As String) As Boolean?
            ' PropNumber's last argument is the value used when the property gives none:
            ' input-inhibit handling defaults to waiting for the unlock state, and row and column
            ' default to 0.
            Dim venmInhibit As FOXEnum.genmClearInputInhibitSettings = CType(PropNumber(objAction, "CLEARINPUTINHIBIT", FOXEnum.genmClearInputInhibitSettings.WaitForUnlockState), FOXEnum.genmClearInputInhibitSettings)
            Dim intRow As Integer = PropNumber(objAction, "HLLAPI_ROW", 0)
            Dim intCol As Integer = PropNumber(objAction, "HLLAPI_COL", 0)
            ' A target recorded at a row and column moves the cursor there first.
            Dim blnAtRowCol As Boolean = PropNumber(objAction, "HLLAPI_ADDRESS_TYPE", 0) = FOXEnum.genmHllapiClickTargetAddressType.genmHllapiClickTargetAddressType_RowCol
            Dim strData As String = String.Empty
            Dim blnFound As Boolean
            Dim objEmulator As LansaVik.CEmulator

            ' Detection needs no emulator session, so it is handled before the connection lookup.
            If objAction.ActionType = FOXEnum.genmAction.actDetectEmulators Then
                objHllapi.RefreshEmulatorCollection()
                Return True
            End If
            objEmulator = EmulatorOf(objAction, objHllapi, strError)
            ' EmulatorOf has already set strError for a missing connection or a closed session, so
            ' Nothing ends the action at once.
            If objEmulator Is Nothing Then Return False

            With objEmulator.HllapiConnection
                Select Case objAction.ActionType
                    Case FOXEnum.genmAction.actConnect
                        ' The first argument is left out and the connection's short name is
                        ' passed; a False result gets a fixed message.
                        If .FUNCT_ConnectPS_1(, .ShortName) Then Return True
                        strError = "Unable to connect to the emulator session."
                        Return False
                    Case FOXEnum.genmAction.actDisconnect
                        If .FUNCT_DisconnectPS_2(, .ShortName) Then Return True
                        strError = "Unable to disconnect from the emulator session."
                        Return False
                    Case FOXEnum.genmAction.actSearchScreen
                        ' Search direction and start point default to forward from the top-left
                        ' corner. A failed call returns with the call's own strError, while
                        ' finding nothing is not a failure.
                        If Not .Execute_SearchScreen(venmInhibit, Translate(PropText(objAction, "SEARCHSTRING")),
                                                     CType(PropNumber(objAction, "SEARCHDIRECTION", FOXEnum.genmSearchScreenSearchDirection.Forward), FOXEnum.genmSearchScreenSearchDirection),
                                                     CType(PropNumber(objAction, "STARTFROM", FOXEnum.genmSearchScreenStartFrom.TopLeftCornerOfScreen), FOXEnum.genmSearchScreenStartFrom),
                                                     PropFlag(objAction, "MATCHCASE"), PropFlag(objAction, "MOVECURSOR"), blnFound, strError) Then Return False
                        ' CStr of the Boolean stores "True" or "False" in SUCCESSDESTINATION.
                        Call StoreIn(PropText(objAction, "SUCCESSDESTINATION"), CStr(blnFound))
                        Return True
                    Case FOXEnum.genmAction.actEmulatorKeys
                        Return .Execute_SendCtrlKey(CType(PropNumber(objAction, "CTRLKEYTYPE", 0), FOXEnum.genmCtrlKeyType), strError)
                    Case FOXEnum.genmAction.actMnemonicKey
                        Return .Execute_MnemonicKey(venmInhibit, PropText(objAction, "MNEMONIC"), blnAtRowCol, intRow, intCol, strError)
                    Case FOXEnum.genmAction.actAsciiGoldKey
                        Return .Execute_AsciiGoldKey(venmInhibit, PropNumber(objAction, "ASCIICODE", 0), blnAtRowCol, intRow, intCol, strError)
                    Case FOXEnum.genmAction.actUnlockScreen
                        Return .Execute_UnlockScreen(strError)
                    Case FOXEnum.genmAction.actEnterKey
                        Return .Execute_Enter(strError)
                    Case FOXEnum.genmAction.actSendData
                        ' BEHAVIOR defaults to Overwrite; only that value passes True for
                        ' overwriting, and any other value passes False.
                        Return .Execute_SendData(venmInhibit, Translate(PropText(objAction, "DATA")),
                                                 PropNumber(objAction, "BEHAVIOR", FOXEnum.genmSendBehavior.Overwrite) = FOXEnum.genmSendBehavior.Overwrite,
                                                 blnAtRowCol, intRow, intCol, PropFlag(objAction, "TAB_OUT_AFTER_SEND"), strError)
                    Case FOXEnum.genmAction.actCopyData
                        ' A target at a row and column passes 0 as the address type, any other
                        ' target passes Relative; LENGTH defaults to 0.
                        If Not .Execute_CopyData(venmInhibit, If(blnAtRowCol, 0, FOXEnum.genmEmulatorAddressType.Relative), intRow, intCol,
                                                 PropNumber(objAction, "LENGTH", 0), strData, strError) Then Return False
                        ' The copied text is trimmed and case-adjusted by FormatText, as TRIM and
                        ' CAPITALIZE say, before it is stored.
                        Call StoreIn(PropText(objAction, "DESTINATION"), mobjSession.FTWin32Helper.FormatText(strData,
                                     CType(PropNumber(objAction, "TRIM", 0), FOXEnum.genmTrim), CType(PropNumber(objAction, "CAPITALIZE", 0), FOXEnum.genmCaseAdjustment)))
                        Return True
                    Case FOXEnum.genmAction.actMoveCursor
                        ' The move type defaults to moving to the target; the direction and count
                        ' properties default to 0.
                        Return .Execute_MoveCursor(venmInhibit, blnAtRowCol, intRow, intCol,
                                                   CType(PropNumber(objAction, "MOVETYPE", FOXEnum.genmMoveCursorMoveType.MoveToTarget), FOXEnum.genmMoveCursorMoveType),
                                                   CType(PropNumber(objAction, "VERTICALCHANGE", 0), FOXEnum.genmMoveCursorVerticalChange),
                                                   CType(PropNumber(objAction, "HORIZCHANGE", 0), FOXEnum.genmMoveCursorHorizontalChange),
                                                   PropNumber(objAction, "VERTICALROWS", 0), PropNumber(objAction, "HORIZCOLS", 0), strError)
                End Select
            End With
            ' Emulator kinds not listed above, such as kinds routed here by their recorded
            ' technology, return Nothing.
            Return Nothing
        End Function

        ''' <summary>
        ''' The emulator an action drives: the detected session (Target_HLLAPI.Emulators) that its
        ''' emulator connection names by short name and emulator type; the connection keeps it.
        ''' </summary>
        Private Function EmulatorOf(ByVal objAction As FTScriptProject.CAction, ByVal objHllapi As LansaVik.CTarget_Hllapi, ByRef strError As String) As LansaVik.CEmulator
            ' The letter is translated, trimmed and upper-cased, so " b " finds connection B.
            Dim strLetter As String = Translate(PropText(objAction, "HLLAPI_LETTER")).Trim.ToUpper
            Dim objConnection As LansaVik.CEmulatorConnection = objHllapi.EmulatorConnections.EmulatorConnection(strLetter)
            If objConnection Is Nothing Then
                strError = "Emulator connection " & strLetter & " does not exist."
                Return Nothing
            End If
            ' A kept emulator is reused only while its window handle, as an Int32 string key, is
            ' still among the detected emulators. Otherwise the kept emulator is cleared and
            ' searched for again.
            If objConnection.Emulator Is Nothing OrElse Not objHllapi.Emulators.ItemExistsByKey(objConnection.Emulator.WindowHandle.ToInt32.ToString) Then
                objConnection.Emulator = Nothing
                For Each objEmulator As LansaVik.CEmulator In objHllapi.Emulators
                    ' A match needs the same short name, compared without case, and either an
                    ' EmulatorType of All or the emulator's own type. The first match is kept on
                    ' the connection for later actions.
                    If String.Equals(objEmulator.HllapiConnection.ShortName, objConnection.ShortName.Trim, StringComparison.OrdinalIgnoreCase) AndAlso
                       (objConnection.EmulatorType = FOXEnum.genmEmulatorType.All OrElse objConnection.EmulatorType = objEmulator.HllapiConnection.EmulatorDef.EmulatorType) Then
                        objConnection.Emulator = objEmulator
                        Exit For
                    End If
                Next
            End If
            ' The connection's Emulator is returned either way; strError is set only when it is
            ' still Nothing.
            If objConnection.Emulator Is Nothing Then strError = "The emulator session of connection " & strLetter & " is not open."
            Return objConnection.Emulator
        End Function

        ''' <summary>
        ''' The technology an action works on: the one its kind belongs to (FTP, the browser's own
        ''' kinds, the emulator's own kinds, images), else the one its target was recorded on.
        ''' </summary>
        Private Function TechnologyOf(ByVal objAction As FTScriptProject.CAction) As FOXEnum.genmTechnology
            ' The action kind decides first, whatever the target was recorded on; a Navigate Web
            ' action, for example, is always Browser.
            Select Case objAction.ActionType
                Case FOXEnum.genmAction.actFtpLogOn, FOXEnum.genmAction.actFtpLogOff, FOXEnum.genmAction.actFtpGoToFolder,
                     FOXEnum.genmAction.actFtpCreateFolder, FOXEnum.genmAction.actFtpDeleteFile, FOXEnum.genmAction.actFtpDownloadFile,
                     FOXEnum.genmAction.actFtpRenameFile, FOXEnum.genmAction.actFtpUploadFile
                    Return FOXEnum.genmTechnology.FTP
                Case FOXEnum.genmAction.genmActionOpenImage, FOXEnum.genmAction.genmActionSaveImage, FOXEnum.genmAction.genmActionCloseImage
                    Return FOXEnum.genmTechnology.Images
                Case FOXEnum.genmAction.actNavigateWeb, FOXEnum.genmAction.actZoomBrowser, FOXEnum.genmAction.actDetectBrowsers
                    Return FOXEnum.genmTechnology.Browser
                Case FOXEnum.genmAction.actConnect, FOXEnum.genmAction.actDisconnect, FOXEnum.genmAction.actEmulatorKeys,
                     FOXEnum.genmAction.actSearchScreen, FOXEnum.genmAction.actDetectEmulators, FOXEnum.genmAction.actMnemonicKey,
                     FOXEnum.genmAction.actAsciiGoldKey, FOXEnum.genmAction.actUnlockScreen
                    Return FOXEnum.genmTechnology.HLLAPI
            End Select
            ' The four placeholder values fall through to the element check; any other recorded
            ' technology is returned as it stands.
            Select Case objAction.TargetTechnology
                Case FOXEnum.genmTechnology.Unknown, FOXEnum.genmTechnology.NoTarget, FOXEnum.genmTechnology.TechnologyDefault, FOXEnum.genmTechnology.None
                Case Else
                    Return objAction.TargetTechnology
            End Select
            ' A target recorded on a page carries the element it was recorded on.
            If objAction.ElemTagName <> "" OrElse objAction.HTMLDocURL <> "" Then Return FOXEnum.genmTechnology.Browser
            ' Here the recorded value is one of the four placeholders, which DispatchTargetAction
            ' does not handle, so the action gets Nothing there.
            Return objAction.TargetTechnology
        End Function

        ''' <summary>
        ''' The kinds of action the run carries out on a target of a technology, as the dispatch hands
        ''' them on (the builder offers them for a target the selector took).
        ''' </summary>
        Public Shared Function TargetKinds(ByVal venmTechnology As FOXEnum.genmTechnology) As FOXEnum.genmAction()
            ' Shared, so the lists can be read without a CRun instance.
            Select Case venmTechnology
                Case FOXEnum.genmTechnology.Browser
                    Return {FOXEnum.genmAction.actClick, FOXEnum.genmAction.actDoubleClick, FOXEnum.genmAction.actRightClick, FOXEnum.genmAction.actSendData,
                            FOXEnum.genmAction.actSelectItem, FOXEnum.genmAction.actCopyData, FOXEnum.genmAction.actGetTargetInfo, FOXEnum.genmAction.actScreenshot,
                            FOXEnum.genmAction.actNavigateWeb, FOXEnum.genmAction.actZoomBrowser, FOXEnum.genmAction.genmActionQuitBrowser}
                Case FOXEnum.genmTechnology.HLLAPI
                    Return {FOXEnum.genmAction.actConnect, FOXEnum.genmAction.actDisconnect, FOXEnum.genmAction.actSearchScreen, FOXEnum.genmAction.actSendData,
                            FOXEnum.genmAction.actCopyData, FOXEnum.genmAction.actMoveCursor, FOXEnum.genmAction.actEmulatorKeys}
                Case FOXEnum.genmTechnology.PDFDocument
                    Return {FOXEnum.genmAction.actOpenPdf, FOXEnum.genmAction.actCopyData, FOXEnum.genmAction.actSavePdf, FOXEnum.genmAction.actPrintPdf,
                            FOXEnum.genmAction.actClosePdf}
                ' This list serves every technology not named above, including Unknown and the
                ' other placeholder values.
                Case Else
                    Return {FOXEnum.genmAction.actClick, FOXEnum.genmAction.actDoubleClick, FOXEnum.genmAction.actRightClick, FOXEnum.genmAction.actSuperClick,
                            FOXEnum.genmAction.actHoverMouse, FOXEnum.genmAction.actSendData, FOXEnum.genmAction.actScreenshot}
            End Select
        End Function

    End Class

End Namespace
