' Lays out the main window's panels and the run bar. Init_Main_Panels shows the notification bar
' or hides it. It then stacks the home and project panels, the unpublished bar and the other side
' controls below it or directly below the toolbar. Controls placed later read the Top, Bottom or
' Left of ones placed earlier, so the order of the blocks matters. Both methods log any error and
' carry on with the next statement.
Imports FOXControls.ucBuilderBar
Imports System.Reflection

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private Sub Init_Main_Panels()

        ' Because the handler ends in Resume Next, one failing step is logged and skipped, and
        ' layout continues with the statement after it.
        On Error GoTo ErrHandler

        ShowSidebars(mobjSession.CurrentUser.FTOPref(FOXEnum.genmFTO.genmFTOShowSidePanels).Value)

        ' The notification bar is sized before the branch in both cases, because its Height and
        ' Bottom are read below even when it is hidden.
        With ucNotificationBar1
            .Session = mobjSessionStarter.Session
            .TabStop = False
            .SetBounds(0, 0, pnlMain.Width, tbrMain.StandardHeight)
        End With

        ' When the bar is shown, the home panel, unpublished bar and project panel start one
        ' notification-bar height lower than in the Else branch, where they sit directly under the
        ' toolbar.
        If mblnDisplayNotificationBar Then
            With ucNotificationBar1
                .Visible = True
                .Enabled = True
            End With
            pnlHome.SetBounds(0, tbrMain.Top + tbrMain.Height + ucNotificationBar1.Height, pnlMain.Width, pnlMain.Height - ucNotificationBar1.Bottom)

            With UcUnpublishedBar1
                .Session = mobjSessionStarter.Session
                .Visible = False
                .Enabled = False
                .SetBounds(0, tbrMain.Top + tbrMain.Height + ucNotificationBar1.Height, pnlMain.Width, .StandardHeight)
            End With

            UcUnpublishedBar1.ShowUnPublished("WARNING_LIGHT", mobjSession.Lang("UNPUBLISHBAR_UNPUBLISHED"), mobjSession.Lang("UNPUBLISHBAR_PUBLISH"))

            pnlProject.SetBounds(0, tbrMain.Top + tbrMain.Height + ucNotificationBar1.Height, pnlMain.Width, pnlMain.Height - ucNotificationBar1.Bottom)

            ucNotificationBar1.ShowNotification(mvenmProductVersionUpdate, mstrNotificationBarIconKey, mstrNotificationBarText, mstrNotificationBarLinkText)
        Else

            With ucNotificationBar1
                .Visible = False
                .Enabled = False
            End With

            pnlHome.SetBounds(0, tbrMain.Top + tbrMain.Height, pnlMain.Width, pnlMain.Height - tbrMain.Bottom)

            With UcUnpublishedBar1
                .Session = mobjSessionStarter.Session
                .Visible = False
                .Enabled = False
                .SetBounds(0, tbrMain.Top + tbrMain.Height, pnlMain.Width, UcUnpublishedBar1.StandardHeight)
            End With

            UcUnpublishedBar1.ShowUnPublished("WARNING_LIGHT", mobjSession.Lang("UNPUBLISHBAR_UNPUBLISHED"), mobjSession.Lang("UNPUBLISHBAR_PUBLISH"))

            pnlProject.SetBounds(0, tbrMain.Top + tbrMain.Height, pnlMain.Width, pnlMain.Height - tbrMain.Bottom)

        End If

        ' The divider's Top must be set here, before the project bar and builder bar copy it.
        With pnlDivider
            .Cursor = Cursors.SizeWE
            .TabStop = False

            If mblnDisplayNotificationBar Then
                .Top = ucNotificationBar1.Bottom
            Else
                .Top = 0
            End If

            .Width = 5
            .BringToFront()
        End With

        ' The unpublished bar was placed in both branches, so its Bottom is valid here.
        With ucItemsView1
            .Session = mobjSessionStarter.Session
            .TabStop = False
            .Top = UcUnpublishedBar1.Bottom
        End With

        With ucProjectBar1
            .BotMode = mblnBotMode
            .Session = mobjSessionStarter.Session
            .TabStop = False
            .Top = pnlDivider.Top
            .BringToFront()
        End With

        ' The builder bar is placed before the task editor, which reads its Left.
        With ucBuilderBar1
            .Style = menmBuilderBarStyle.menmBB_TaskEditor
            .Session = mobjSessionStarter.Session
            .TabStop = False
            .Location = New Point(0, pnlDivider.Top)
            .BringToFront()
        End With

        With ucTaskEditor1
            .Session = mobjSessionStarter.Session
            .BookmarkIcon = My.Resources.BOOKMARK
            ' The editor starts just past the builder bar's collapsed width: with Left 0 and
            ' CollapsedWidth 24, its X is 24.
            .Location = New Point((ucBuilderBar1.Left + ucBuilderBar1.CollapsedWidth), UcUnpublishedBar1.Bottom)
            .TabStop = True
            .Focus()
        End With

        SwitchViewCenterView(FOXEnum.genmViewCenterView.genmVCV_Default)

        Exit Sub

ErrHandler:

        ' Logs the failing method with the error number and text, and then resumes.
        FOXDiag.MyPrintErr(MethodInfo.GetCurrentMethod(), Err.Number, Err.Description)

        Resume Next

    End Sub

    Private Sub Init_Main_RunBar()

        On Error GoTo ErrHandler

        ' The run bar is pinned to the left edge, and its height comes from a form field.
        With ucRunBar1
            .TabStop = False
            .Left = 0

            .Height = mintCYTEMEX_FOXTROT_LOGO_LEFT_ADJUST
        End With

        Exit Sub

ErrHandler:

        FOXDiag.MyPrintErr(MethodInfo.GetCurrentMethod(), Err.Number, Err.Description)

        Resume Next

    End Sub

End Class
