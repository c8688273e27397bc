Option Explicit On

Imports System.Reflection

Namespace Global.FOXSession

    Partial Public Class CRun

        ''' <summary>Runs the actions on windows, the mouse and keys, screenshots, images, PDF and Excel. Nothing when the kind is not one of them.</summary>
        Private Function DispatchWindowAction(ByVal objAction As FTScriptProject.CAction, ByVal objTask As FTScriptProject.CTask, ByVal intLine As Integer,
                                              ByRef intJumpTo As Integer, ByRef blnStackChanged As Boolean, ByRef strError As String) As Boolean?
            Dim objTarget As FTTarget.CTarget = mobjSession.Target

            Select Case TechnologyOf(objAction)
                Case FOXEnum.genmTechnology.Images
                    If objTarget Is Nothing OrElse objTarget.Target_Images Is Nothing Then Return NoExecutor(objAction, strError)
                    With objTarget.Target_Images
                        Select Case objAction.ActionType
                            Case FOXEnum.genmAction.genmActionOpenImage
                                Return .OpenImage(Translate(PropText(objAction, "IMAGEFILEPATH")), 0, strError)
                            Case FOXEnum.genmAction.genmActionSaveImage
                                Return .SaveImage(FOXEnum.genmTargetImageType.genmTargetImageType_CURRENT, "", Translate(PropText(objAction, "SAVETOFILEPATH")), strError)
                            Case FOXEnum.genmAction.genmActionCloseImage
                                Return .CloseImage(False, CBool(PropValue(objAction, "SAVEIMAGEBEFORECLOSING", False)), strError)
                        End Select
                    End With
            End Select
            Return Nothing
        End Function

    End Class

End Namespace
