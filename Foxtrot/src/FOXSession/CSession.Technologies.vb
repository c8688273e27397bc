Option Explicit On

Namespace Global.FOXSession

    ''' <summary>The session's targeting technologies: the running applications and the selector.</summary>
    Partial Public Class CSession

        Private mvenmSelectorIcon As genmSelectorIcon = genmSelectorIcon.sicCrosshair

        ''' <summary>
        ''' Finds the applications of the supported technologies that are already running as the
        ''' session starts: browsers, terminal emulators, Excel workbooks and PDF documents, each
        ''' through its target's own refresh (the same ones the diagnostics Refresh commands call).
        ''' A technology that fails is traced, and the others are still looked for.
        ''' </summary>
        Public Sub DetectRunningAppsForSupportedTechnologies()
            If mobjTarget Is Nothing Then Exit Sub
            Call DetectRunningApps("browsers", Sub() mobjTarget.Target_Browser.RefreshBrowsers())
            Call DetectRunningApps("emulators", Sub() mobjTarget.Target_HLLAPI.RefreshEmulatorCollection())
            Call DetectRunningApps("workbooks", Sub() mobjTarget.Target_Excel.RefreshExcelAppsAndWorkbooks())
            Call DetectRunningApps("PDFs", Sub() mobjTarget.Target_PDF.RefreshPdfDocs())
        End Sub

        Private Sub DetectRunningApps(ByVal strWhat As String, ByVal objRefresh As Action)
            Try
                objRefresh()
            Catch ex As Exception
                If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Running " & strWhat & " could not be detected: " & ex.Message, 0, 0, True)
            End Try
        End Sub

        ''' <summary>
        ''' The selector targeting uses: the design the user chose in the Targeting preferences (a
        ''' lettered one, Alpha to Zulu, or the crosshair), as UpdateSelectorIcon last took it. The
        ''' builder bar's selector image is the theme's (the main window's ApplyTheme sets it).
        ''' </summary>
        Public ReadOnly Property SelectorIcon As genmSelectorIcon
            Get
                Return mvenmSelectorIcon
            End Get
        End Property

        ''' <summary>
        ''' Takes the current user's selector preference (SelectorIcon) as the session's selector; a
        ''' stored value that names no design gives the crosshair, the preference's default.
        ''' </summary>
        Public Sub UpdateSelectorIcon()
            If mobjCurrentUser Is Nothing Then Exit Sub
            Dim venmIcon As genmSelectorIcon = CType(CInt(mobjCurrentUser.FTOPrefVal(genmFTO.fdcfgSelectorIcon)), genmSelectorIcon)
            If venmIcon < genmSelectorIcon.Alpha OrElse venmIcon > genmSelectorIcon.sicCrosshair Then venmIcon = genmSelectorIcon.sicCrosshair
            mvenmSelectorIcon = venmIcon
            If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Selector: " & venmIcon.ToString(), 0, 0, True)
        End Sub

    End Class

End Namespace
