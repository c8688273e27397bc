' Builds the main form's startup state before the splash screen appears. It turns the process
' command line into session flags (bot mode, extender mode, silent, DDE, double-click), and those
' flags decide whether the form is shown and whether startup messages are suppressed. It then
' creates the shared theme and language objects, and styles the splash panels with them. Finally
' it builds the hidden diagnostics toolbar and its nested menus. The form fields set here
' (mobjDiag, mobjTheme, mobjLanguage and the mode flags) are what the rest of the partial class
' reads later.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Init and Exit Functions.."
    ''' <summary>
    ''' Runs once, before the splash screen. Each step depends on an earlier one: the diagnostics
    ''' object is created before any tracing, the theme and language objects before the splash
    ''' controls use them, and the toolbar items before their menus and before the two
    ''' diagnostics-tool calls at the end. The handler at L0 logs each runtime error and resumes at
    ''' the next statement, so one failing step does not stop the rest of initialization.
    ''' </summary>
    Private Sub Init_PreSplashScreen()

        ' For Initial Sub used code..

        Dim objCommandLine As FOXSession.CCommandLine = Nothing
        ' Created only in the extender branch and released during cleanup at the end.
        Dim objWin32Helper As FOXWin32.CWin32Helper = Nothing

        ' Holds the trimmed command line, and later the same text with its quote wrapping removed.
        Dim strInput As String = String.Empty
        ' Receives the command token found in the input; an empty value is what selects
        ' double-click mode below.
        Dim strToken As String = String.Empty

        Dim intErrNumber As Integer
        Dim strErrDescription As String

        ' Every error from here until the On Error Resume Next near the end jumps to L0, is logged
        ' there, and execution continues with the statement after the one that failed.
        On Error GoTo L0

        'Session Initialization:
        'The filestream writing call should occur immediately in order to ensure ALL history Is written. 
        'However, it cannot occur until FoxtrotX has been localized, as this determines whether the program will run as a 'child' process of FoxtrotX.

        '...start off our debugger/error logging engine...
        'Do NOT delete the next line of code.....
        mobjDiag = New FOXDiag.CDiag

        'Fix for Bug #4859: AUTOMATION Status stays at "In Progress" even after finishing the automation task 
        mobjBotRunState = New FOXTechRPABot.CBotRunState
        ' The run state is given the diagnostics object and starts at Unknown for both the state
        ' and its detail, so the run state has a defined value before any bot work begins.
        With mobjBotRunState
            .Diag = mobjDiag
            .BotRunState = FOXEnum.genmBotRunState.eBRS_Unknown
            .BotRunState_Detail = FOXEnum.genmBotRunState_Detail.ebrsd_Unknown

        End With


        'ID364:FT10 Foxtrot title in execution log and status message
        If Not My.Application.Info.Title = "Foxtrot" Then FOXDiag.modDiag.MyPrintMsg(System.Reflection.MethodBase.GetCurrentMethod, "The Application Title of the Foxtrot botflow has been changed to '" & My.Application.Info.Title & "'." & vbNewLine & "Please change it to 'Foxtrot' to provide full support for DDE.Cytemex internal notification")

        ' Not a bot unless /BOT says so (the branches below trace "will NOT be initialize in Bot
        ' Mode" for the other switches).
        mblnBotMode = False

        '.NET Best Practice Guidelines do NOT permit case-sensitivity in comparisons...
        If InStr(1, UCase(Command), "/BOT") > 0 Then
            ' InStr on the upper-cased command line finds the switch anywhere, in any case. For
            ' example, "flow.fsp /bot" becomes "FLOW.FSP /BOT" and matches. Because the extender
            ' check is an ElseIf, a command line that holds both switches takes this branch only.
            mblnBotMode = True
            'Add Trace info here
            If Not (mobjDiag Is Nothing) Then
                ' mobjDiag can still be Nothing here: if its constructor failed, the L0 handler
                ' resumed past the assignment. The Nothing check prevents a second error, and
                ' IsTraceOn keeps tracing off unless it has been enabled.
                If (mobjDiag.IsTraceOn = True) Then
                    mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The  current session will be initialize in Bot Mode, the mblnBotMode flag is set to " & mblnBotMode.ToString & ".")
                End If
            End If

        ElseIf InStr(1, Command.ToUpper, "/FOXTROTX") > 0 Then
            ' mblnBotMode is still False at this point, so the trace records False.
            If Not (mobjDiag Is Nothing) Then
                If (mobjDiag.IsTraceOn = True) Then
                    mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The current session will NOT be initialize in Bot Mode, the mblnFoxBot flag is set to " & mblnBotMode.ToString & ".")
                End If
            End If

            objWin32Helper = New FOXWin32.CWin32Helper
            ' This flag is set only in this branch. The plain branch below clears it, and the bot
            ' branch leaves it untouched.
            mblnFoxtrotX = True


            'Add Trace info here
            If Not (mobjDiag Is Nothing) Then
                If (mobjDiag.IsTraceOn = True) Then
                    mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The current session will be initialize as Foxtrot Extender, the mblnFoxtrotX flag is set to " & mblnFoxtrotX.ToString & ".")
                End If
            End If

            ' Reading Me.Handle makes WinForms create the window handle if it does not exist yet,
            ' so the title can be set before the form is shown. Success and failure are only
            ' traced; initialization continues either way.
            If objWin32Helper.SetWindowText(Me.Handle, "FoxtrotX") Then

                If Not (mobjDiag Is Nothing) Then
                    If (mobjDiag.IsTraceOn = True) Then
                        mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The call to mobjSessionStarter.FTWin32Helper.SetWindowText (" & Hex(Me.Handle.ToInt32) & ", FoxtrotX) WAS SUCCESSFUL.", , , , , True)
                    End If
                End If
            Else
                If Not (mobjDiag Is Nothing) Then
                    If (mobjDiag.IsTraceOn = True) Then
                        mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The call to mobjSessionStarter.FTWin32Helper.SetWindowText (" & Hex(Me.Handle.ToInt32) & ", FoxtrotX) FAILED.", , , , FOXEnum.genmTraceLineColor.eTLC_Failure, True)
                    End If
                End If

            End If

        Else
            ' Plain startup with neither switch: the extender flag is cleared, and the bot flag
            ' keeps the False it was given above.
            mblnFoxtrotX = False
            'Add Trace info here
            If Not (mobjDiag Is Nothing) Then
                If (mobjDiag.IsTraceOn = True) Then
                    mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The  current session will NOT be initialize in Bot Mode, the mblnFoxBot flag is set to " & mblnBotMode.ToString & ".")
                End If
            End If
            'Add Trace info here
            If Not (mobjDiag Is Nothing) Then
                If (mobjDiag.IsTraceOn = True) Then
                    mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The  current session will NOT be initialize as Foxtrot Extender, the mblnFoxtrotX flag is set to " & mblnFoxtrotX.ToString & ".")
                End If
            End If
        End If


        'check for a silent startup request...
        If InStr(1, Command.ToUpper, "/SILENT") > 0 Then
            ' Silent startup runs in background mode with messages suppressed, and hides the form
            ' before it is ever shown.
            mblnSilentMode = True
            mvenmStartUpOpMode = FOXEnum.genmOpMode.eOM_Background
            mblnSuppressStartupMsgs = True
            Me.Visible = False
        Else
            mblnSilentMode = False
        End If

        'check for a /dde request...
        If InStr(1, Command.ToUpper, "/DDE") > 0 Then
            ' This check runs after the silent check and replaces its op mode. For example,
            ' "/SILENT /DDE" ends with eOM_DDE, while mblnSilentMode stays True.
            mvenmStartUpOpMode = FOXEnum.genmOpMode.eOM_DDE
            mblnSuppressStartupMsgs = True
            Me.Visible = False
        End If

        ' With no arguments there is nothing to parse, so the op mode and message flags stay as
        ' they are.
        If Not Command() = "" Then

            ' Argument parsing happens only while the op mode is still eOM_Default. A /SILENT or
            ' /DDE switch would already have replaced that mode.
            If mvenmStartUpOpMode = FOXEnum.genmOpMode.eOM_Default Then

                ' Bot and extender sessions skip parsing, so their arguments are never treated as
                ' a file to open.
                If Not mblnFoxtrotX AndAlso Not mblnBotMode Then

                    If Not (mobjDiag Is Nothing) Then
                        If (mobjDiag.IsTraceOn = True) Then
                            mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Foxtrot is in interactive Mode and there is a command line argument.")
                        End If
                    End If

                    objCommandLine = New FOXSession.CCommandLine
                    ' Trimming first keeps surrounding spaces from affecting token detection. The
                    ' token is read from the trimmed text before the quote wrapping is stripped
                    ' from that same text.
                    strInput = Trim(Command)
                    strToken = objCommandLine.GetCommandToken(strInput)
                    strInput = objCommandLine.StripQuoteWrap(strInput)

                    'if there is only a single command - assume it's a project file and go to double-click mode...
                    If strToken = "" And strInput <> "" Then
                        ' No token but some remaining input means a bare argument. That argument
                        ' is treated as a file to open, as if it had been double-clicked. Every
                        ' other combination goes to the Else branch, including the case where the
                        ' token and the input are both empty, and only suppresses startup
                        ' messages.
                        mblnProcessDoubleClick = True
                        If Not (mobjDiag Is Nothing) Then
                            If (mobjDiag.IsTraceOn = True) Then
                                mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "'Did NOT detect a valid command line token BUT there is an inbound command. It's possible that the user double-clicked on an .fsp file")
                            End If
                        End If
                    Else
                        'we have a startup command...
                        mblnSuppressStartupMsgs = True
                    End If

                End If

            End If

        End If

        ' The theme must exist before the splash panel and status label take their colors from it
        ' below.
        mobjTheme = New FOXThemes.CTheme

        ' Both branches request the same theme with the same flag, so bot mode does not change the
        ' outcome here.
        If mblnBotMode Then
            mobjTheme.SwitchTheme(FOXEnum.genmAppThemes.eAT_Blue, True)
        Else
            mobjTheme.SwitchTheme(FOXEnum.genmAppThemes.eAT_Blue, True)
        End If


        ' The shared product name is assigned before the window title below is built from it.
        FOXConstants.modConstants_ProductInfo.gstrPRODUCT_NAME_FOXTROT = "Foxtrot RPA"


        ' The language object receives the diagnostics object, and the splash status text below is
        ' looked up through it.
        mobjLanguage = New FOXLanguage.CLanguage
        mobjLanguage.Diag = mobjDiag


        Me.Icon = My.Resources.CytemexFoxtrotRPA
        Me.Text = "Cytemex " & FOXConstants.modConstants_ProductInfo.gstrPRODUCT_NAME_FOXTROT
        ' The form cannot be resized below 500 by 500 pixels.
        Me.MinimumSize = New Size(500, 500)

        Me.BackColor = Color.White

        With Me.pnlSplash
            .BackColor = mobjTheme.AboutBoxBackcolor
        End With

        With Me.picFoxtrotLogo
            .BackColor = Color.Transparent
            .BackgroundImage = My.Resources.CYTEMEX_FOXTROT_RPA_LOGO
            .SizeMode = PictureBoxSizeMode.AutoSize
            .TabStop = False
            .Size = My.Resources.CYTEMEX_FOXTROT_RPA_LOGO.Size
        End With

        With Me.lblStartupStatus
            .Font = New Font("Segoe UI", 13, FontStyle.Regular)
            .ForeColor = mobjTheme.AboutBoxSecondaryForecolor
            .BackColor = Color.Transparent
            .TextAlign = ContentAlignment.MiddleCenter
            ' The status label shows the localized starting text with "..." appended.
            .Text = mobjLanguage.Lang("MAINFORM_SPLASH_STARTING") & "..."
        End With

        With Me.pnlActivationMessages
            ' The activation panel copies the splash panel's color, so it depends on the pnlSplash
            ' block above running first.
            .BackColor = Me.pnlSplash.BackColor
            .TabStop = False
            .Visible = False
            .Enabled = False
            ' The AnchorStyles values are separate bit flags, so adding them gives the same result
            ' as Or. Anchoring all four edges makes the panel stretch with the form.
            .Anchor = System.Windows.Forms.AnchorStyles.Top + _
                      System.Windows.Forms.AnchorStyles.Right + _
                      System.Windows.Forms.AnchorStyles.Bottom + _
                      System.Windows.Forms.AnchorStyles.Left
        End With

        ' The toolbar starts hidden and disabled. The later block keeps it hidden and does not
        ' re-enable it, so it leaves this method disabled.
        With Me.tbrDiag
            .Visible = False
            .Enabled = False
        End With

        ' The countdown bar is hidden and disabled.
        With Me.ucTrialCountdownBar1
            'don't use this control for foxtrot
            .Visible = False
            .Enabled = False
        End With

        With Me.pnlMain
            .TabStop = False
            .BackColor = Color.Transparent
        End With

        With Me.pnlHome
            .TabStop = False
        End With

        With Me.pnlProject
            .TabStop = False
            .BackColor = Color.Transparent
        End With

        ' The toolbar theme is applied before any items are added.
        ApplyDiagToolbarTheme()
        With Me.tbrDiag
            .TabStop = False
            .Location = New Point(0, 0)
            .MainImageList = ilMain
            .Height = 43
            .Visible = False
            ' Painting is suspended while the items are added, and switched back on once the last
            ' item is in.
            .Redraw = False
            ' The first argument is the key that .Item looks up later. For example, "mnuTools" is
            ' added here and then fetched to fill the Tools menu, so the keys in both places must
            ' match exactly.
            .AddItem("SETTINGS", FOXCommonControls.ccToolbar.genmToolbarItemType.eTIT_Image, "DIAG_OPTIONS")
            .AddItem("DIV1", FOXCommonControls.ccToolbar.genmToolbarItemType.eTIT_Divider)
            .AddItem("START", FOXCommonControls.ccToolbar.genmToolbarItemType.eTIT_Image, "LOG_LIGHT")
            .AddItem("CANCEL", FOXCommonControls.ccToolbar.genmToolbarItemType.eTIT_Image, "DELETE_LIGHT", , , , False)
            'ID322: Option to also see bot log when using FT10
            .AddItem(mstrDIAGMENUKEY_LOG, FOXCommonControls.ccToolbar.genmToolbarItemType.eTIT_Menu, , "Log", , , , , , , -2)

            ' The menu items after this divider are filled in below, through the same keys they
            ' are added with here.
            .AddItem("DIV2", FOXCommonControls.ccToolbar.genmToolbarItemType.eTIT_Divider)
            .AddItem(mstrDIAGMENUKEY_TECHNOLOGY, FOXCommonControls.ccToolbar.genmToolbarItemType.eTIT_Menu, , "Technology")
            .AddItem("mnuTools", FOXCommonControls.ccToolbar.genmToolbarItemType.eTIT_Menu, , "Tools")
            .AddItem("CLOSE", FOXCommonControls.ccToolbar.genmToolbarItemType.eTIT_Image, "CLOSE_LIGHT", , , True)
            ' SESSIONID and CURCULTURE are hidden options added with no image or caption.
            .AddItem("SESSIONID", FOXCommonControls.ccToolbar.genmToolbarItemType.eTIT_HiddenOption, , , , True)
            .AddItem("CURCULTURE", FOXCommonControls.ccToolbar.genmToolbarItemType.eTIT_HiddenOption, , , , True)
            .Redraw = True


            ' Submenus are filled after Redraw is back on, through each menu item's Menu
            ' collection.
            With .Item(mstrDIAGMENUKEY_LOG).Menu

                .AddMenuItem(mstrDIAGMENUKEY_LOG_STARTTOFILE, FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "Start (to file)", "DIAG_STARTLOGTOFILE")
                .AddMenuItem(mstrDIAGMENUKEY_LOG_DIV1, FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Divider)

                .AddMenuItem(mstrDIAGMENUKEY_LOG_START, FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "Start", "LOG_LIGHT")
                .AddMenuItem(mstrDIAGMENUKEY_LOG_STOP, FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "Stop", "DIAG_STOPLOG")
                .AddMenuItem(mstrDIAGMENUKEY_LOG_CANCEL, FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "Cancel", "DELETE_LIGHT")
            End With


            With .Item(mstrDIAGMENUKEY_TECHNOLOGY).Menu
                .AddMenuItem(mstrDIAGMENUKEY_TECHNOLOGY_REFRESHALL, FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "Refresh All", "REFRESH_LIGHT")
                .AddMenuItem(mstrDIAGMENUKEY_TECHNOLOGY_DIV1, _
                    FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Divider)

                ' The Chrome item and its single Unavailable child are both added with a trailing
                ' False, unlike most other entries.
                .AddMenuItem(mstrDIAGMENUKEY_TECHNOLOGY_CHROME, _
                    FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "Chrome", , False)

                With .Item(mstrDIAGMENUKEY_TECHNOLOGY_CHROME).Menu
                    .AddMenuItem(mstrDIAGMENUKEY_TECHNOLOGY_CHROME_UNAVAILABLE, _
                        FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "Unavailable", , False)
                End With


                .AddMenuItem(mstrDIAGMENUKEY_TECHNOLOGY_EMULATORS, FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "Emulators")
                With .Item(mstrDIAGMENUKEY_TECHNOLOGY_EMULATORS).Menu
                    .AddMenuItem(mstrDIAGMENUKEY_TECHNOLOGY_EMULATORS_REFRESH, _
                        FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "Refresh", "REFRESH_LIGHT")
                    .AddMenuItem(mstrDIAGMENUKEY_TECHNOLOGY_EMULATORS_VIEWEMULATORS, _
                        FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "View Emulators...")
                    .AddMenuItem(mstrDIAGMENUKEY_TECHNOLOGY_EMULATORS_DIV1, _
                        FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Divider)
                    .AddMenuItem(mstrDIAGMENUKEY_TECHNOLOGY_EMULATORS_DICTIONARY, _
                        FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "Dictionary...")
                    .AddMenuItem(mstrDIAGMENUKEY_TECHNOLOGY_EMULATORS_DIV2, _
                        FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Divider)
                    .AddMenuItem(mstrDIAGMENUKEY_TECHNOLOGY_EMULATORS_CONNECTIONDETAILS, _
                        FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "Connection Details")
                    ' This is a third level of nesting: Technology, then Emulators, then
                    ' Connection Details, which holds a single No Connections entry.
                    With .Item(mstrDIAGMENUKEY_TECHNOLOGY_EMULATORS_CONNECTIONDETAILS).Menu
                        .AddMenuItem(mstrDIAGMENUKEY_TECHNOLOGY_EMULATORS_CONNECTIONDETAILS_NOCONNECTIONS, _
                            FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "No Connections", , False)

                    End With
                End With
                .AddMenuItem(mstrDIAGMENUKEY_TECHNOLOGY_EXCEL, FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "Excel")
                With .Item(mstrDIAGMENUKEY_TECHNOLOGY_EXCEL).Menu
                    .AddMenuItem(mstrDIAGMENUKEY_TECHNOLOGY_EXCEL_REFRESH, _
                        FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "Refresh", "REFRESH_LIGHT")
                    .AddMenuItem(mstrDIAGMENUKEY_TECHNOLOGY_EXCEL_VIEWWORKBOOKS, _
                        FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "View Workbooks...")

                End With
                '=====================================================================================================
                'Display IE menu

                .AddMenuItem(mstrDIAGMENUKEY_TECHNOLOGY_IE, _
                        FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "IE")
                With .Item(mstrDIAGMENUKEY_TECHNOLOGY_IE).Menu
                    .AddMenuItem(mstrDIAGMENUKEY_TECHNOLOGY_IE_REFRESH, _
                        FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "Refresh", "REFRESH_LIGHT")
                    .AddMenuItem(mstrDIAGMENUKEY_TECHNOLOGY_IE_VIEWIES, _
                        FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "View IEs...")
                    .AddMenuItem(mstrDIAGMENUKEY_TECHNOLOGY_IE_DIV1, FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Divider)
                    .AddMenuItem(mstrDIAGMENUKEY_TECHNOLOGY_IE_OPENIEDETAILS, _
                        FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "Open IE Details...")
                    .AddMenuItem(mstrDIAGMENUKEY_TECHNOLOGY_IE_SAVEHTMLSOURCE, _
                        FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "Save HTML Source...")
                End With


                '=====================================================================================================
                .AddMenuItem(mstrDIAGMENUKEY_TECHNOLOGY_PDF, FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "PDF")
                With .Item(mstrDIAGMENUKEY_TECHNOLOGY_PDF).Menu
                    .AddMenuItem(mstrDIAGMENUKEY_TECHNOLOGY_PDF_REFRESH, _
                        FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "Refresh", "REFRESH_LIGHT")
                    .AddMenuItem(mstrDIAGMENUKEY_TECHNOLOGY_PDF_VIEWPDFS, _
                        FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "View PDFs...")

                End With


                'Display SAP menu
                .AddMenuItem(mstrDIAGMENUKEY_TECHNOLOGY_SAP, FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "SAP")
                With .Item(mstrDIAGMENUKEY_TECHNOLOGY_SAP).Menu
                    .AddMenuItem(mstrDIAGMENUKEY_TECHNOLOGY_SAP_INSPECT, _
                        FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "Inspect...")
                    .AddMenuItem(mstrDIAGMENUKEY_TECHNOLOGY_SAP_OPENFILE, _
                        FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "Open File...")
                    .AddMenuItem(mstrDIAGMENUKEY_TECHNOLOGY_SAP_DIV1, _
                        FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Divider)
                    .AddMenuItem(mstrDIAGMENUKEY_TECHNOLOGY_SAP_DISABLEONCE, _
                                FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "Disable Once")
                End With
                'integrate Windows UIA technology

                .AddMenuItem(mstrDIAGMENUKEY_TECHNOLOGY_UIA, _
                    FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "UIA")

                With .Item(mstrDIAGMENUKEY_TECHNOLOGY_UIA).Menu
                    .AddMenuItem(mstrDIAGMENUKEY_TECHNOLOGY_UIA_INSPECT, _
                        FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "Inspect...")
                    .AddMenuItem(mstrDIAGMENUKEY_TECHNOLOGY_UIA_INSPECTDELAYED, _
                        FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "Inspect (delayed)...")
                    .AddMenuItem(mstrDIAGMENUKEY_TECHNOLOGY_UIA_DIV1, _
                        FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Divider)

                    .AddMenuItem(mstrDIAGMENUKEY_TECHNOLOGY_UIA_OPENFILE, _
                        FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "Open File...")
                End With


            End With

            'add tools menu
            With .Item("mnuTools").Menu

                .AddMenuItem(mstrDIAGMENUKEY_TOOLS_STACK, FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "Stack...")
                .AddMenuItem(mstrDIAGMENUKEY_TOOLS_LOOPTRACKERS, FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "Loop Trackers...")
                .AddMenuItem(mstrDIAGMENUKEY_TOOLS_HISTORY, FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "History...")
                .AddMenuItem(mstrDIAGMENUKEY_TOOLS_UNLOCKERSTATUS, FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "Unlocker Status...")
                .AddMenuItem(mstrDIAGMENUKEY_TOOLS_DIV1, FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Divider)
                .AddMenuItem(mstrDIAGMENUKEY_TOOLS_DISSECTLAYOUT, FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "Dissect Layout")

                .AddMenuItem(mstrDIAGMENUKEY_TOOLS_SAVEPROJECTDETAILS, FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "Save Botflow Details...")
                .AddMenuItem(mstrDIAGMENUKEY_TOOLS_DIV2, FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Divider)



                '=========================================================================================
                'Expose nextgen targeting engine...
                .AddMenuItem(mstrDIAGMENUKEY_TOOLS_POWERTARGETING, FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "Power Targeting")
                With .Item(mstrDIAGMENUKEY_TOOLS_POWERTARGETING).Menu
                    .AddMenuItem(mstrDIAGMENUKEY_TOOLS_POWERTARGETING_OFF, FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "Off")
                    ' At build time Off is the only power-targeting option checked; Simple and
                    ' Robust start unchecked.
                    .Item(mstrDIAGMENUKEY_TOOLS_POWERTARGETING_OFF).Checked = True
                    .AddMenuItem(mstrDIAGMENUKEY_TOOLS_POWERTARGETING_SIMPLE, FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "Simple")
                    .AddMenuItem(mstrDIAGMENUKEY_TOOLS_POWERTARGETIN_ROBUST, FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "Robust")
                End With
                '=========================================================================================


                .AddMenuItem(mstrDIAGMENUKEY_TOOLS_SHOWFUTUREFEATURES, FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "Show Future Features")

                .AddMenuItem(mstrDIAGMENUKEY_TOOLS_DIV3, FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Divider)

                .AddMenuItem(mstrDIAGMENUKEY_TOOLS_CLEAREXPERIENCELEVEL, FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "Clear Experience Level")

                .AddMenuItem(mstrDIAGMENUKEY_TOOLS_DIV4, FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Divider)

                ' These two entries differ only in caption and key; both captions carry a star
                ' prefix.
                .AddMenuItem(mstrDIAGMENUKEY_TOOLS_TESTLANGUAGEENGINE, FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "★ Language Markers")
                .AddMenuItem(mstrDIAGMENUKEY_TOOLS_TESTLANGUAGENUMBERED, FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "★ Language Markers (Numbered)")

                'ID514: add options for decrypting file/folder
                .AddMenuItem(mstrDIAGMENUKEY_TOOLS_DIV5, FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Divider)
                .AddMenuItem(mstrDIAGMENUKEY_TOOLS_DECRYPTER, FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "Decrypt")
                ' The Decrypt submenu holds two entries, File and Folder.
                With .Item(mstrDIAGMENUKEY_TOOLS_DECRYPTER).Menu
                    .AddMenuItem(mstrDIAGMENUKEY_TOOLS_DECRYPTER_FILE, FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "File...")
                    .AddMenuItem(mstrDIAGMENUKEY_TOOLS_DECRYPTER_FOLDER, FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "Folder...")
                End With

                'ID445: add audit menu (Audit > RunCout... in tools menu)
                .AddMenuItem(mstrDIAGMENUKEY_TOOLS_DIV6, FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Divider)
                .AddMenuItem(mstrDIAGMENUKEY_TOOLS_AUDIT, FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "Audit")
                ' The Audit submenu holds a single Run Count entry.
                With .Item(mstrDIAGMENUKEY_TOOLS_AUDIT).Menu
                    .AddMenuItem(mstrDIAGMENUKEY_TOOLS_AUDIT_RUNCOUNT, FOXCommonControls.ccToolbar.genmMenuItemType.eTMT_Item, "Run Count...")
                End With

            End With
        End With

        ' These two calls come after the whole toolbar and menu tree is built. Moving them above
        ' the build would run them against a toolbar with no items.
        AdjustDiagTools()

        LockSessionDependentDiagTools(True)

        ' From here on, errors are ignored rather than sent to L0, so cleanup always reaches Exit
        ' Sub.
        On Error Resume Next

        'clean up
        objCommandLine = Nothing
        ' Releases the helper whether or not the extender branch created it.
        objWin32Helper = Nothing

        ' Exit Sub stops normal flow from falling into the error handler below.
        Exit Sub
L0:
        ' The error number and description are copied before the logging call, which could
        ' otherwise change the Err object.
        intErrNumber = Err.Number
        strErrDescription = Err.Description
        FOXDiag.modDiag.MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, intErrNumber, strErrDescription)
        ' Resume Next continues after the failing statement. This is why later steps guard against
        ' objects that were never created.
        Resume Next
    End Sub

#End Region

End Class
