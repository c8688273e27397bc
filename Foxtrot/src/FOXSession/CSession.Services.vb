Option Explicit On

Namespace Global.FOXSession

    ''' <summary>The session's connection lists, help, error messages and notices from the main window.</summary>
    Partial Public Class CSession

        Private mobjEmailAccounts As New FOXTechEmail.CEmailAccounts
        Private mobjSQLConnections As New FOXTechSQL.CSQLConnections
        Private mobjNWCConnections As New FOXTechNWC.CNWCConnections
        Private mstrHelpFilePath As String = String.Empty

        ''' <summary>The emulator connections of the open project.</summary>
        Public ReadOnly Property EmulatorConnections As LansaVik.CEmulatorConnections
            Get
                Return If(mobjProject Is Nothing, Nothing, mobjProject.EmulatorConnections)
            End Get
        End Property

        ''' <summary>The PDF connections of the open project.</summary>
        Public ReadOnly Property PdfConnections As ZallaVel.CPdfConnections
            Get
                Return If(mobjProject Is Nothing, Nothing, mobjProject.PdfConnections)
            End Get
        End Property

        Public ReadOnly Property EmailAccounts As FOXTechEmail.CEmailAccounts
            Get
                Return mobjEmailAccounts
            End Get
        End Property

        Public ReadOnly Property SQLConnections As FOXTechSQL.CSQLConnections
            Get
                Return mobjSQLConnections
            End Get
        End Property

        Public ReadOnly Property NWCConnections As FOXTechNWC.CNWCConnections
            Get
                Return mobjNWCConnections
            End Get
        End Property

        ''' <summary>The Slack connections: the Slack target's (Target.Target_Slack.SlackConnections).</summary>
        Public ReadOnly Property SlackConnections As FOXTechSlack.CSlackConnections
            Get
                Return If(mobjTarget Is Nothing, Nothing, mobjTarget.Target_Slack.SlackConnections)
            End Get
        End Property

        ''' <summary>The address of the help pages (the starter sets it).</summary>
        Public Property HelpFilePath As String
            Get
                Return mstrHelpFilePath
            End Get
            Set(value As String)
                mstrHelpFilePath = If(value, String.Empty)
            End Set
        End Property

        ''' <summary>Opens a help page (a path below HelpFilePath, or a full address as it is) in the browser.</summary>
        Public Sub ShowHelp(ByVal strTopic As String)
            Dim blnFullUrl As Boolean = Uri.IsWellFormedUriString(strTopic, UriKind.Absolute)
            If mstrHelpFilePath = String.Empty AndAlso Not blnFullUrl Then Exit Sub
            Dim strUrl As String = If(blnFullUrl, strTopic, mstrHelpFilePath.TrimEnd("/"c) & "/" & If(strTopic, String.Empty).TrimStart("/"c))
            Try
                Process.Start(strUrl)
            Catch ex As Exception
                If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Help '" & strUrl & "' could not be opened: " & ex.Message, 0, 0, True)
            End Try
        End Sub

        ''' <summary>The user changed the experience level: the user's changed preferences are written.</summary>
        Public Sub UserExperienceLevelChanged()
            If mobjCurrentUser IsNot Nothing AndAlso mobjCurrentUser.FTOPrefs IsNot Nothing Then mobjCurrentUser.FTOPrefs.WriteAllPrefs()
        End Sub

        ''' <summary>
        ''' Targeting with the selector starts: the targets look for what lies under the pointer (a
        ''' page's element under it becomes CurrentTargetElem) and the main window steps aside
        ''' (SelectorTargetingStartedEvent).
        ''' </summary>
        Public Sub SelectorTargetingStarted()
            mobjSessionSettings.CurrentTargetElem = Nothing
            mobjSessionSettings.Targeting = True
            mobjTarget.StartTargeting()
            RaiseEvent SelectorTargetingStartedEvent()
        End Sub

        ''' <summary>Targeting with the selector ended: the targets stop looking and the main window comes back (SelectorTargetingStoppedEvent).</summary>
        Public Sub SelectorTargetingStopped(ByVal blnAnimateBuilderBar As Boolean)
            If mobjSessionSettings IsNot Nothing AndAlso mobjSessionSettings.Targeting Then
                mobjSessionSettings.Targeting = False
                mobjTarget.StopTargeting()
            End If
            RaiseEvent SelectorTargetingStoppedEvent(blnAnimateBuilderBar)
        End Sub

        ''' <summary>Recording mouse clicks starts: the main window steps aside as for targeting (StartRecordingEvent).</summary>
        Public Sub StartRecording()
            RaiseEvent StartRecordingEvent()
        End Sub

        ''' <summary>Recording ended (or was cancelled): the main window comes back (StopRecordingEvent).</summary>
        Public Sub StopRecording(ByVal blnCancelRecording As Boolean)
            RaiseEvent StopRecordingEvent(blnCancelRecording)
        End Sub

        ''' <summary>Tells the user of an error (traced only in silent mode).</summary>
        Public Sub SessionError(ByVal strMsg As String, ByRef strMsgTitle As String, ByVal intErrNum As Integer, ByVal intFlags As Integer)
            If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), strMsgTitle & ": " & strMsg & " (" & intErrNum & ")", 0, 0, True)
            If mobjSessionSettings IsNot Nothing AndAlso mobjSessionSettings.SilentMode Then Exit Sub
            MsgBox(strMsg, MsgBoxStyle.Exclamation, If(String.IsNullOrEmpty(strMsgTitle), FOXConstants.modConstants_ProductInfo.gstrPRODUCT_NAME_FOXTROT, strMsgTitle))
        End Sub

    End Class

End Namespace
