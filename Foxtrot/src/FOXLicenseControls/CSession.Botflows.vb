Option Explicit On

Imports System.Reflection

Namespace Global.FOXSession

    ''' <summary>
    ''' Publishing under the botflow licence model: a botflow is declared to the licence once (the
    ''' declare form, botflow mode, gives it its ID), then published or unpublished through the
    ''' licence server (CLicense.UpdateBotflow). The project keeps the publish state
    ''' (Project.Publish) and saves it (SaveAfterPublishedChanged). A refusal of the licence
    ''' server is shown to the user (SessionError) and leaves the state as it was.
    ''' </summary>
    Partial Public Class CSession

        Private Const mstrPUBLISH_TITLE As String = "Publish Botflow"

        ''' <summary>Fills the open botflow's publish data with this computer, its domain and the project's path.</summary>
        Public Sub PrepBotflow()
            If mobjProject Is Nothing OrElse mobjProject.Publish Is Nothing Then Exit Sub
            With mobjProject.Publish
                .MachineName = Environment.MachineName
                .Domain = If(mobjLicenseActivationHelper Is Nothing, String.Empty, mobjLicenseActivationHelper.LicenseActivation.LocalDomainName)
                .ProjectPath = mobjProject.FullPath
                If Not .Published Then .RequiresPublishing = True
            End With
        End Sub

        ''' <summary>
        ''' Publishes the open botflow. A botflow not declared yet is declared first (ShowDeclareForm,
        ''' botflow mode). False when it is not declared or the licence server refuses.
        ''' </summary>
        Public Function Publish() As Boolean
            Return SetBotflowPublished(True)
        End Function

        ''' <summary>Unpublishes the open botflow. False when the licence server refuses.</summary>
        Public Function Unpublish() As Boolean
            Return SetBotflowPublished(False)
        End Function

        ''' <summary>The botflow's signature: the SHA-256 of its stored file ("" when it has none yet).</summary>
        Public Function GetBotflowSignature() As String
            If mobjProject Is Nothing OrElse String.IsNullOrEmpty(mobjProject.FullPath) OrElse Not System.IO.File.Exists(mobjProject.FullPath) Then Return String.Empty
            Using objSha As System.Security.Cryptography.SHA256 = System.Security.Cryptography.SHA256.Create()
                Return BitConverter.ToString(objSha.ComputeHash(System.IO.File.ReadAllBytes(mobjProject.FullPath))).Replace("-", String.Empty)
            End Using
        End Function

        Private Function SetBotflowPublished(ByVal blnPublish As Boolean) As Boolean
            Dim intErrNo As Integer = 0
            Dim strErrDesc As String = String.Empty
            Dim strTitle As String = mstrPUBLISH_TITLE
            Dim strSignature As String

            If mobjProject Is Nothing OrElse mobjProject.Publish Is Nothing OrElse mobjLicenseActivationHelper Is Nothing Then Return False
            If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceEnter(MethodBase.GetCurrentMethod(), "blnPublish(" & blnPublish & ")")

            PrepBotflow()
            strSignature = GetBotflowSignature()

            If mobjProject.Publish.CurrentBotflowID = 0 Then
                ' Nothing was published that could be unpublished.
                If Not blnPublish Then Return True
                RaiseEvent ShowDeclareForm(mobjProject.ProjectName, strSignature, False, True)
                If mobjProject.Publish.CurrentBotflowID = 0 Then
                    If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod(), "The botflow was not declared.", 0, 0, True)
                    Return False
                End If
            End If

            With mobjProject.Publish
                If Not mobjLicenseActivationHelper.LicenseActivation.UpdateBotflow(.CurrentBotflowID, .ProjectPath, Now.ToString("d", Globalization.CultureInfo.GetCultureInfo("en-US")),
                                                                                  strSignature, .MachineName, .Domain, blnPublish, intErrNo, strErrDesc) Then
                    If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod(), "UpdateBotflow refused: (" & intErrNo & ") " & strErrDesc, 0, 0, True)
                    SessionError("The botflow '" & mobjProject.ProjectName & "' could not be " & If(blnPublish, "published", "unpublished") & "." & vbCrLf & vbCrLf & strErrDesc, strTitle, intErrNo, 0)
                    Return False
                End If
                .Published = blnPublish
                .RequiresPublishing = Not blnPublish
            End With
            mobjProject.SaveAfterPublishedChanged()
            Return True
        End Function

    End Class

End Namespace
