Option Explicit On

Imports System.Reflection

Namespace Global.FOXSession

    Partial Public Class CRun

        ''' <summary>Runs the actions of the browser, FTP and terminal emulator targets. Nothing when the kind is not one of them.</summary>
        Private Function DispatchTargetAction(ByVal objAction As FTScriptProject.CAction, ByVal objTask As FTScriptProject.CTask, ByVal intLine As Integer,
                                              ByRef intJumpTo As Integer, ByRef blnStackChanged As Boolean, ByRef strError As String) As Boolean?
            Dim objTarget As FTTarget.CTarget = mobjSession.Target

            Select Case TechnologyOf(objAction)
                Case FOXEnum.genmTechnology.Browser
                    If objTarget Is Nothing OrElse objTarget.Target_Browser Is Nothing Then Return NoExecutor(objAction, strError)
                    Return RunOnBrowser(objAction, objTarget, strError)

                Case FOXEnum.genmTechnology.FTP
                    If objTarget Is Nothing OrElse objTarget.Target_FTP Is Nothing Then Return NoExecutor(objAction, strError)
                    With objTarget.Target_FTP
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
            End Select
            Return Nothing
        End Function

        ''' <summary>
        ''' Runs a browser action. The browser target reports a failure as the action's error
        ''' handling asks (SetSLI): a stop aborts the run with its message (FTError), so an action
        ''' fails when the target says so or the run was aborted; the message is the target's own.
        ''' </summary>
        Private Function RunOnBrowser(ByVal objAction As FTScriptProject.CAction, ByVal objTarget As FTTarget.CTarget, ByRef strError As String) As Boolean?
            Dim objAbort As New JalriRel.CAbort
            Dim strMessage As String = String.Empty
            Dim objOnError As FTTarget.CTarget.FTErrorEventHandler = Sub(strMsg, strTitle, intErr, intFlags) strMessage = strMsg
            Dim blnOk As Boolean
            Dim objBrowser As FTBrowser.CBrowser

            objTarget.Abort = objAbort
            AddHandler objTarget.FTError, objOnError
            Try
                With objTarget.Target_Browser
                    Select Case objAction.ActionType
                        Case FOXEnum.genmAction.actClick, FOXEnum.genmAction.actDoubleClick, FOXEnum.genmAction.actRightClick,
                             FOXEnum.genmAction.actSuperClick
                            blnOk = .Execute_Click(objAction, FOXEnum.genmBringTopMostBehavior.enmBringTargetAppTopMostBeforeAction, IntPtr.Zero)
                        Case FOXEnum.genmAction.actNavigateWeb
                            ' Navigate answers nothing: it reports a browser it could not find through SetSLI only.
                            Call .Execute_NavigateWeb(objAction)
                            blnOk = True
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
                            .RefreshBrowsers()
                            blnOk = True
                        Case FOXEnum.genmAction.genmActionQuitBrowser
                            ' The browser on top quits; none is reported as a missing target.
                            objBrowser = .Browsers.GetTopmostIETabsCBrowserObj(IntPtr.Zero)
                            blnOk = .SetSLI_Wnd(If(objBrowser Is Nothing, IntPtr.Zero, objBrowser.HwndMainIEFrame))
                            If objBrowser IsNot Nothing Then objBrowser.IEControl.Quit()
                        Case Else
                            Return Nothing
                    End Select
                End With
            Finally
                RemoveHandler objTarget.FTError, objOnError
            End Try
            If blnOk AndAlso Not objAbort.Aborted Then Return True
            strError = strMessage
            Return False
        End Function

        ''' <summary>
        ''' The technology an action works on: the one its kind belongs to (FTP, the browser's own
        ''' kinds, the emulator's own kinds, images), else the one its target was recorded on.
        ''' </summary>
        Private Function TechnologyOf(ByVal objAction As FTScriptProject.CAction) As FOXEnum.genmTechnology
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
            Select Case objAction.TargetTechnology
                Case FOXEnum.genmTechnology.Unknown, FOXEnum.genmTechnology.NoTarget, FOXEnum.genmTechnology.TechnologyDefault, FOXEnum.genmTechnology.None
                Case Else
                    Return objAction.TargetTechnology
            End Select
            ' A target recorded on a page carries the element it was recorded on.
            If objAction.ElemTagName <> "" OrElse objAction.HTMLDocURL <> "" Then Return FOXEnum.genmTechnology.Browser
            Return objAction.TargetTechnology
        End Function

    End Class

End Namespace
