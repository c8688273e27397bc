#Region " Imports "

Imports System.Reflection
Imports System.Resources
Imports FOXDiag.modDiag
Imports FOXEnum
Imports FOXLanguage.modLanguage
Imports FOXSession.modSession
Imports FOXTechRPABot

#End Region

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "


#End Region


#Region " Fields "

#Region " Modular level field variables "

#End Region

#End Region


    Private Sub EnforceDividerLocRules(ByRef intDividerLeft As Integer)

        ' PURPOSE: To ensure divider is within pre-defined boundaries

        On Error GoTo ErrHandler

        ' First, check that there will be at least XXX pixels to the right of the divider
        ' Note: Reserve an extra 50 pixels for the border, etc
        If mblnShowSideBars Then
            ' The right limit is applied before the left one, so the left limit wins when the
            ' window is too narrow for both. For example, with a client width of 300, a project
            ' bar of 200 and a divider of 5, the right limit is 300 - 200 - 5 - 50 = 45. A
            ' collapsed builder bar of 30 then raises the left limit to 80, and the divider ends
            ' up at 80.
            intDividerLeft = Math.Min(intDividerLeft, Me.ClientSize.Width - ucProjectBar1.Width - pnlDivider.Width - 50)
        Else
            intDividerLeft = Math.Min(intDividerLeft, Me.ClientSize.Width - pnlDivider.Width - 50)
        End If

        ' Next, check that there will be at least XXX pixels to the left of the divider
        If mblnShowSideBars Then
            ' The left limit uses the builder bar's collapsed width, not its current width, so an
            ' expanded builder bar can still overlap the divider.
            intDividerLeft = Math.Max(intDividerLeft, ucBuilderBar1.CollapsedWidth + 50)
        Else
            intDividerLeft = Math.Max(intDividerLeft, 50)
        End If

        On Error Resume Next

        Exit Sub

ErrHandler:
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description
        MyPrintErr(MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription)
        ' Resume Next continues with the statement after the one that failed, so one clamp can
        ' fail while the other is still applied.
        Resume Next

    End Sub


    'START FT-804
    ''' <summary>
    ''' Developer can create a bot that places the Foxtrot main window anywhere on any attached number, or combination
    ''' of screens. 
    '''  First converts percentages, and prefernces to screen coordinates and height and width. 
    ''' 1. Verify if the point calculated from coordinates based on prefernces is within the working area of any screen.
    ''' 2. If the point is within any part of the available screen(s) then Foxtrot is placed in that spot.
    ''' 3. If the point is NOT available on any monitor then the primary screen is used and percentage calculation are used to place found point.
    '''    If page screen is NOT aligned at 0,0 then we have to compensate for the difference in working area.
    ''' </summary>
    ''' <param name="intLocationX">X coordinate of expected window</param>
    ''' <param name="intLocationY">Y coordinate of expected window</param>
    ''' <param name="intAppWidth">Width of expected window</param>
    ''' <param name="intAppHeight">Height of expected window</param>
    ''' <param name="blnWindowIsMax">Whether the window is maximized on start, taken from the bot configuration preferences.</param>
    ''' <remarks>AppCoordinate = XCoord, YCoord, Width, and, Height of expected window depending on the screens
    ''' it was last placed.</remarks>
    Private Function GetAppWindowPosition(ByRef intLocationX As Integer, ByRef intLocationY As Integer, ByRef intAppWidth As Integer, ByRef intAppHeight As Integer, ByRef blnWindowIsMax As Boolean) As Boolean
        Dim dblAppHeightPercentage As Double = 0 '' default options 
        Dim dblAppWidthPercentage As Double = 0  '' default options 
        Dim intCalWidth As Integer = 0           '' Bot override
        Dim intCalHeight As Integer = 0          '' Bot override
        Dim intCurrentAppLocatonX As Integer = 0    '' Bot override
        Dim intCurrentAppLocatonY As Integer = 0    '' Bot override
        Dim intBotMaxX As Integer = 0            'Max after bot configuration (or default if not saved in bot) 
        Dim intBotMaxY As Integer = 0
        Dim intBotMaxHeight As Integer = 0
        Dim intBotMaxWidth As Integer = 0
        Dim intOverrideWidth As Integer = 0      '' Bot override
        Dim intOverrideHeight As Integer = 0     '' Bot override
        Dim intTotalNonPrimaryScreens As Integer = 0
        Dim blnPrimaryAdded As Boolean = False
        Dim objScreen As Screen
        Dim objTheScreens() As Screen
        Dim blnLocationSetOK As Boolean = False
        Dim blnSizeSetOK As Boolean = False
        Dim blnBotOverrideMax As Boolean = False
        Dim intErrNumber As Integer
        Dim strErrDescription As String

        On Error GoTo ErrHandler

        GetAppWindowPosition = False

        ' The outputs are cleared first so that every False return hands back zeros.
        ' blnWindowIsMax is left alone and is only written on success.
        intLocationY = 0
        intLocationX = 0
        intAppHeight = 0
        intAppWidth = 0

        ''START FT-931
        'Now we want to treat the preference percentage settings as the main calculation which must be equal to or less than 100% 
        dblAppHeightPercentage = CType(mobjSession.CurrentUser.FTOPrefVal(genmFTO.Preference_Min_Application_Height_Percent), Double)  ''  UI percentages w.r.t primary screen
        dblAppWidthPercentage = CType(mobjSession.CurrentUser.FTOPrefVal(genmFTO.Preference_Min_Application_Width_Percent), Double)
        ''STOP FT-931 

        intBotMaxX = CType(mobjSession.CurrentUser.FTOPrefVal(genmFTO.Preference_Bot_Primary_X_Coordinate), Integer)
        intBotMaxY = CType(mobjSession.CurrentUser.FTOPrefVal(genmFTO.Preference_Bot_Primary_Y_Coordinate), Integer)
        intBotMaxHeight = CType(mobjSession.CurrentUser.FTOPrefVal(genmFTO.Preference_Bot_Primary_Height), Integer)
        intBotMaxWidth = CType(mobjSession.CurrentUser.FTOPrefVal(genmFTO.Preference_Bot_Primary_Width), Integer)
        intOverrideWidth = CType(mobjSession.CurrentUser.FTOPrefVal(genmFTO.Preference_Override_Width), Integer)
        intOverrideHeight = CType(mobjSession.CurrentUser.FTOPrefVal(genmFTO.Preference_Override_Height), Integer)
        blnBotOverrideMax = CType(mobjSession.CurrentUser.FTOPrefVal(genmFTO.Preference_Override_Maximize_On_Start), Boolean)
        'STOP FT-804


        'START BUG-919 
        If mblnBotMode And mblnStartedByService Then
            'Do NOT calculate windows placement. Done dynamically in frmMain_Move and frmMain_Resize
            GoTo ExitHere
        Else
            ' When nothing is saved, the function returns False with all four outputs left at
            ' zero, and blnWindowIsMax keeps the caller's value.
            If intBotMaxX = 0 And intBotMaxY = 0 And dblAppHeightPercentage = 0 And
               dblAppWidthPercentage = 0 And intBotMaxHeight = 0 And intBotMaxWidth = 0 And
               intOverrideWidth = 0 And intOverrideHeight = 0 Then
                GoTo ExitHere
            End If
        End If
        'STOP BUG-919 


        'Go through the window locations of each screen and try to find the override point
        objTheScreens = System.Windows.Forms.Screen.AllScreens

        ' Screens are tried in AllScreens order, and the first screen whose working area holds its
        ' scaled point wins.
        For Each objScreen In objTheScreens
            ' The saved X is scaled from the saved width to this screen's working width, using
            ' floating division rounded by CType. For example, X 960 with a saved width of 1920 on
            ' a 1600-wide screen gives 800. Because each screen scales the point by its own size,
            ' more than one screen can match.
            intCurrentAppLocatonX = Math.Abs(CType((intBotMaxX * objScreen.WorkingArea.Width) / intBotMaxWidth, Integer))

            ' The sign comes from the saved coordinate alone. A negative saved width does not flip
            ' the result, and a negative X places the point left of the primary origin.
            If intBotMaxX < 0 Then intCurrentAppLocatonX = (intCurrentAppLocatonX * -1)

            intCurrentAppLocatonY = Math.Abs(CType((intBotMaxY * objScreen.WorkingArea.Height) / intBotMaxHeight, Integer))

            If intBotMaxY < 0 Then intCurrentAppLocatonY = (intCurrentAppLocatonY * -1)

            'Preference is a legal point on an available screen
            If intCurrentAppLocatonX >= objScreen.WorkingArea.X Then
                ' Both bounds are inclusive, so a point exactly on the right or bottom edge of the
                ' working area is accepted.
                If intCurrentAppLocatonX <= (objScreen.WorkingArea.X + objScreen.WorkingArea.Width) Then
                    If intCurrentAppLocatonY >= objScreen.WorkingArea.Y Then
                        If intCurrentAppLocatonY <= (objScreen.WorkingArea.Y + objScreen.WorkingArea.Height) Then
                            If mobjDiag IsNot Nothing Then
                                If mobjDiag.IsTraceOn Then
                                    mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "Success!")
                                    mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "WorkAreaHeight -> " & CStr(objScreen.WorkingArea.Height))
                                    mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "intCurrentAppLocatonX [" & intCurrentAppLocatonX.ToString & "] is Greater Than Workarea.X position ->" & objScreen.WorkingArea.X.ToString)
                                    mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "intCurrentAppLocationX [" & intCurrentAppLocatonX.ToString & "] is Less than WorkingAreaWidth + Workarea.X position->" & (objScreen.WorkingArea.Width + objScreen.WorkingArea.X).ToString)
                                    mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "intCurrentAppLocatonY [" & intCurrentAppLocatonY.ToString & "] is Greater Than Workarea.Y position ->" & objScreen.WorkingArea.Y.ToString)
                                    mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "intCurrentAppLocatonY [" & intCurrentAppLocatonY.ToString & "] is Less Than WorkingAreaHeight + Workarea.Y position ->" & (objScreen.WorkingArea.Y + objScreen.WorkingArea.Height).ToString)
                                    mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "Primary = " & objScreen.Primary)
                                    mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "DeviceName = " & objScreen.DeviceName)
                                End If
                            End If

                            ' The size is a percentage of the matched screen's working area, not
                            ' of the primary. For example, 80 percent of a height of 1040 gives
                            ' 832. A percentage of 0 gives a size of 0 while still reporting
                            ' success.
                            intCalHeight = CType(objScreen.WorkingArea.Height * (dblAppHeightPercentage / 100), Integer)
                            intCalWidth = CType(objScreen.WorkingArea.Width * (dblAppWidthPercentage / 100), Integer)

                            blnSizeSetOK = True
                            blnLocationSetOK = True

                            Exit For
                        End If
                    End If
                End If
            End If
            ' This is only reached when the screen did not match, because a match leaves the loop
            ' before it.
            If mobjDiag IsNot Nothing Then
                If mobjDiag.IsTraceOn Then
                    mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "This screen does not have the Point(" & intCurrentAppLocatonX.ToString & ", " & intCurrentAppLocatonY.ToString & ")")
                    mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "WorkAreaHeight -> " & CStr(objScreen.WorkingArea.Height))
                    mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "intCurrentAppLocatonX [" & intCurrentAppLocatonX.ToString & "] is NOT Greater Than Workarea.X position ->" & objScreen.WorkingArea.X.ToString & " OR ")
                    mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "intCurrentAppLocationX [" & intCurrentAppLocatonX.ToString & "] is NOT Less than WorkingAreaWidth + Workarea.X position->" & (objScreen.WorkingArea.Width + objScreen.WorkingArea.X).ToString & " OR ")
                    mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "intCurrentAppLocatonY [" & intCurrentAppLocatonY.ToString & "] is NOT Greater Than Workarea.Y position ->" & objScreen.WorkingArea.Y.ToString & " OR ")
                    mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "intCurrentAppLocatonY [" & intCurrentAppLocatonY.ToString & "] is NOT  Less Than WorkingAreaHeight + Workarea.Y position ->" & (objScreen.WorkingArea.Y + objScreen.WorkingArea.Height).ToString)
                    mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "Primary = " & objScreen.Primary)
                    mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "DeviceName = " & objScreen.DeviceName)
                End If
            End If

            '' Used later if preference position is not found on any screen. 
            '' Place app on primary screen and compensate for working area
            If objScreen.Primary = False And blnPrimaryAdded = False Then
                intTotalNonPrimaryScreens = intTotalNonPrimaryScreens + 1
            Else
                If mobjDiag IsNot Nothing Then
                    If mobjDiag.IsTraceOn Then
                        mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "Found the Primary Screen")
                        mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "WorkAreaHeight -> " & CStr(objScreen.WorkingArea.Height))
                        mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "WorkingAreaWidth ->" & CStr(objScreen.WorkingArea.Width))
                        mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "WorkingArea.X -> " & CStr(objScreen.WorkingArea.X))
                        mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "WorkingArea.Y ->" & CStr(objScreen.WorkingArea.Y))
                        mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "Primary = " & objScreen.Primary)
                        mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "DeviceName = " & objScreen.DeviceName)
                    End If
                End If
                blnPrimaryAdded = True
            End If 'objscreen.primary = true
        Next 'objScreen

        '' if preference point was passed in but not available on any screen then 
        '' then do a calculated placement based on a percentage of the primary screen. 
        If blnLocationSetOK = False Then
            ' The fallback only runs after the loop has visited every screen. At that point
            ' intTotalNonPrimaryScreens counts the screens listed before the primary, which is the
            ' primary's index in AllScreens.
            Dim intCalculatedX As Integer = 0
            Dim intCalculatedY As Integer = 0

            '' Use the Primary screen information. 
            objScreen = objTheScreens(intTotalNonPrimaryScreens)

            If mobjDiag IsNot Nothing Then
                If mobjDiag.IsTraceOn Then
                    mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "NO SCREEN WAS A MATCH! Use the primary screen")
                End If
            End If

            '' Calculation based off of the primary screen. 
            intCalculatedX = Math.Abs(Math.Abs(intOverrideWidth) - Math.Abs(intBotMaxX))
            intCalculatedY = Math.Abs(Math.Abs(intOverrideHeight) - Math.Abs(intBotMaxY))

            ' The offset is the distance between the override size and the saved coordinate, with
            ' signs dropped, scaled from the saved width to the primary working area. For example,
            ' override width 1920, saved X 2400, saved width 1920 and a primary width of 1600 give
            ' |1920 - 2400| = 480, and 480 * 1600 / 1920 = 400.
            intCalculatedX = CType((intCalculatedX * objScreen.WorkingArea.Width) / intBotMaxWidth, Integer)
            intCalculatedY = CType((intCalculatedY * objScreen.WorkingArea.Height) / intBotMaxHeight, Integer)

            ' The offset is added to the primary working area origin, so a primary screen that is
            ' not at 0,0, or that has a taskbar on the left or top, still places the window inside
            ' its working area.
            intCurrentAppLocatonX = (objScreen.WorkingArea.X + intCalculatedX)
            intCurrentAppLocatonY = (objScreen.WorkingArea.Y + intCalculatedY)

            ' With a positive saved width and height the offsets are never negative, so only the
            ' right and bottom checks can fail here.
            If intCurrentAppLocatonX >= objScreen.WorkingArea.X Then
                If intCurrentAppLocatonX <= (objScreen.WorkingArea.X + objScreen.WorkingArea.Width) Then
                    If intCurrentAppLocatonY >= objScreen.WorkingArea.Y Then
                        If intCurrentAppLocatonY <= (objScreen.WorkingArea.Y + objScreen.WorkingArea.Height) Then
                            If mobjDiag IsNot Nothing Then
                                If mobjDiag.IsTraceOn Then
                                    mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "Success! The point is available on the primary screen.")
                                    mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "WorkAreaHeight -> " & CStr(objScreen.WorkingArea.Height))
                                    mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "intCurrentAppLocatonX [" & intCurrentAppLocatonX.ToString & "] is Greater Than Workarea.X position ->" & objScreen.WorkingArea.X.ToString)
                                    mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "intCurrentAppLocationX [" & intCurrentAppLocatonX.ToString & "] is Less than WorkingAreaWidth + Workarea.X position->" & (objScreen.WorkingArea.Width + objScreen.WorkingArea.X).ToString)
                                    mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "intCurrentAppLocatonY [" & intCurrentAppLocatonY.ToString & "] is Greater Than Workarea.Y position ->" & objScreen.WorkingArea.Y.ToString)
                                    mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "intCurrentAppLocatonY [" & intCurrentAppLocatonY.ToString & "] is Less Than WorkingAreaHeight + Workarea.Y position ->" & (objScreen.WorkingArea.Y + objScreen.WorkingArea.Height).ToString)
                                    mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "Primary = " & objScreen.Primary)
                                    mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "DeviceName = " & objScreen.DeviceName)
                                End If
                            End If

                            intCalHeight = CType(objScreen.WorkingArea.Height * (dblAppHeightPercentage / 100), Integer)
                            intCalWidth = CType(objScreen.WorkingArea.Width * (dblAppWidthPercentage / 100), Integer)
                            ' Only the size flag is set in this branch. The final step copies the
                            ' outputs on blnSizeSetOK, so a fallback placement is still returned.
                            blnSizeSetOK = True

                            ' The jump skips the failure trace below. When this check fails,
                            ' execution falls through to ExitHere with blnSizeSetOK still False.
                            GoTo ExitHere
                        End If
                    End If
                End If
            End If
            If mobjDiag IsNot Nothing Then
                If mobjDiag.IsTraceOn Then
                    mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "The Screen was not available and the calculation for coordinates and size on the primary screen FAILED.", 0, 0, False, FOXEnum.genmTraceLineColor.Red, True)
                    mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "WorkAreaHeight -> " & CStr(objScreen.WorkingArea.Height), 0, 0, False, FOXEnum.genmTraceLineColor.Red, True)
                    mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "intCurrentAppLocatonX [" & intCurrentAppLocatonX.ToString & "] is NOT Greater Than Workarea.X position ->" & objScreen.WorkingArea.X.ToString & " OR ", 0, 0, False, FOXEnum.genmTraceLineColor.Red, True)
                    mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "intCurrentAppLocationX [" & intCurrentAppLocatonX.ToString & "] is NOT Less than WorkingAreaWidth + Workarea.X position->" & (objScreen.WorkingArea.Width + objScreen.WorkingArea.X).ToString & " OR ", 0, 0, False, FOXEnum.genmTraceLineColor.Red, True)
                    mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "intCurrentAppLocatonY [" & intCurrentAppLocatonY.ToString & "] is NOT Greater Than Workarea.Y position ->" & objScreen.WorkingArea.Y.ToString & " OR ", 0, 0, False, FOXEnum.genmTraceLineColor.Red, True)
                    mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "intCurrentAppLocatonY [" & intCurrentAppLocatonY.ToString & "] is NOT  Less Than WorkingAreaHeight + Workarea.Y position ->" & (objScreen.WorkingArea.Y + objScreen.WorkingArea.Height).ToString, 0, 0, False, FOXEnum.genmTraceLineColor.Red, True)
                    mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "Primary = " & objScreen.Primary, 0, 0, False, FOXEnum.genmTraceLineColor.Red, True)
                    mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod, "DeviceName = " & objScreen.DeviceName, 0, 0, False, FOXEnum.genmTraceLineColor.Red, True)
                End If
            End If

        End If 'blnLocationSetOK = false

ExitHere:
        ' Errors in the final copy and trace are ignored here, so the handler cannot run again
        ' from within it.
        On Error Resume Next

        'Final check and sets. 
        If blnSizeSetOK = True Then
            intLocationY = intCurrentAppLocatonY
            intLocationX = intCurrentAppLocatonX
            intAppHeight = intCalHeight
            intAppWidth = intCalWidth
            blnWindowIsMax = blnBotOverrideMax
        End If
        ' True only when a size was computed, either on a matching screen or on the primary
        ' fallback.
        GetAppWindowPosition = blnSizeSetOK

        If mobjDiag IsNot Nothing Then
            If mobjDiag.IsTraceOn Then
                mobjDiag.AddTraceExit(MethodBase.GetCurrentMethod, , FOXEnum.genmTraceLineColor.SubExit)
            End If
        End If


        objScreen = Nothing
        objTheScreens = Nothing
        Exit Function

ErrHandler:
        intErrNumber = Err.Number
        strErrDescription = Err.Description
        If mobjDiag IsNot Nothing Then
            If mobjDiag.IsTraceOn Then
                mobjDiag.AddTraceErr(MethodBase.GetCurrentMethod, intErrNumber, strErrDescription)
            End If
        End If
        MyPrintErr(MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription)
        ' Resume Next continues with the statement after the one that failed, so later checks run
        ' on whatever values were set before the error.
        Resume Next
    End Function
    'STOP FT-804
End Class
