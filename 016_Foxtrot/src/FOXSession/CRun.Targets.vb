Option Explicit On

Imports System.Reflection

Namespace Global.FOXSession

    Partial Public Class CRun

        ''' <summary>Runs the actions of the browser, FTP and terminal emulator targets. Nothing when the kind is not one of them.</summary>
        Private Function DispatchTargetAction(ByVal objAction As FTScriptProject.CAction, ByVal objTask As FTScriptProject.CTask, ByVal intLine As Integer,
                                              ByRef intJumpTo As Integer, ByRef blnStackChanged As Boolean, ByRef strError As String) As Boolean?
            Dim objTarget As FTTarget.CTarget = mobjSession.Target
            Dim hwndFound As IntPtr = IntPtr.Zero

            Select Case TechnologyOf(objAction)
                Case FOXEnum.genmTechnology.Browser
                    If objTarget Is Nothing OrElse objTarget.Target_Browser Is Nothing Then Return NoExecutor(objAction, strError)
                    With objTarget.Target_Browser
                        Select Case objAction.ActionType
                            Case FOXEnum.genmAction.actClick, FOXEnum.genmAction.actDoubleClick, FOXEnum.genmAction.actRightClick,
                                 FOXEnum.genmAction.actSuperClick
                                Return .Execute_Click(objAction, FOXEnum.genmBringTopMostBehavior.enmBringTargetAppTopMostBeforeAction, hwndFound)
                            Case FOXEnum.genmAction.actNavigateWeb
                                Return .Execute_NavigateWeb(objAction)
                            Case FOXEnum.genmAction.actSendData
                                Return .Execute_SendData(objAction)
                            Case FOXEnum.genmAction.actCopyData
                                Return .Execute_CopyData(objAction) <> 0
                            Case FOXEnum.genmAction.genmActionGetTargetInfo
                                Return .Execute_GetTargetInfo(objAction)
                            Case FOXEnum.genmAction.genmActionSearchText
                                Return .Execute_Search(objAction)
                            Case FOXEnum.genmAction.actSelectItem
                                Return .Execute_SelectItem(objAction)
                            Case FOXEnum.genmAction.actMoveHighlight
                                Return .Execute_MoveHighlight(objAction)
                            Case FOXEnum.genmAction.actStartHighlight
                                Return .Execute_StartHighlight(objAction)
                            Case FOXEnum.genmAction.actClearHighlight
                                Return .Execute_ClearHighlight(objAction)
                            Case FOXEnum.genmAction.actZoomBrowser
                                Return .Execute_ZoomBrowser(objAction)
                            Case FOXEnum.genmAction.genmActionIfDetected
                                Return .Execute_PixelExists(objAction)
                        End Select
                    End With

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
