' Prepares parts of the main form's startup and diagnostics. It places the splash panel, decides
' what to open at startup before running the command line, tests file extensions, writes a header
' block into the diagnostic trace, loads the current project into the editor views, and shows or
' hides diagnostic toolbar items. The methods share the form's mobjDiag tracer, the mobjSession
' and mobjSessionStarter session objects, and the tbrDiag toolbar. Each method has a local On
' Error handler that reports through MyPrintErr and then uses Resume Next, so a failing statement
' is logged and execution carries on with the statement after it.
Imports FOXClientLicense.modClientLicense
Imports FOXCommonControls.CCClass
Imports FOXCommonControls.CCEnum
Imports FOXConstants.modConstants_ProductInfo
Imports FOXControls.CCEnum
Imports FOXControls.CCClass
Imports FOXCore.CCEnum
Imports FOXCore.CCClass
Imports FOXDiag.modDiag
Imports FOXEncryptionHelper
Imports FOXEnum
Imports FOXEnum.modEnum
Imports FOXLanguage
Imports FOXSession.CCClass
Imports FOXSession.CCEnum
Imports FOXTarget
Imports FOXTechRPABot.CCClass
Imports FOXTechRPABot.CCEnum
Imports FOXWin32.CCClass

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

	' •••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••
	' frmMain
	'
	' ••••• Declarations •••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••

	' ••••• Constants ••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••

	' ••••• Variables •••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••
	' Startup
	''' <summary>
	''' Set elsewhere; nothing in this file reads it.
	''' </summary>
	Private IsStartupComplete As Boolean

	' Visual Appearance

	' Controls

	' Session and Diagnostics

	Private Sub Init_Splash()
		' purpose: This routine is designed to ensure that the splash panel only covers the DOC PANE and NOT the TOOLBARS or other items that may be present around the DOC PANE.

		On Error GoTo ErrorHandler

		' The panel is only positioned and sized here; its contents are filled elsewhere.
		With pnlSplash

			' Keeps the panel out of the keyboard Tab order.
			.TabStop = False

			' Place splash window just below whatever is at the top of the Form
			' Or at 0,0 if no toolbars are docked to the top of the Form...
			If mblnDisplayTrialCountdownBar Then
				' The trial countdown bar takes precedence: when it is displayed, the splash goes
				' under it even if the diagnostic toolbar is also on.
				.Location = New Point(0, ucTrialCountdownBar1.Bottom)
			Else
				' A missing mobjDiag is treated the same as diagnostic tools being off, so the
				' panel starts at the top-left corner.
				If Not mobjDiag Is Nothing Then
					If Not mobjDiag.DiagToolsMode = genmDiagToolsMode.enumOff Then
						.Location = New Point(0, tbrDiag.Bottom)
					Else
						.Location = New Point(0, 0)
					End If
				Else
					.Location = New Point(0, 0)
				End If
			End If

			' Width and height come from the working area of the screen that contains point (0,0),
			' not from the form's client size, so the panel is at least as large as that screen's
			' usable area.
			.Size = New Size(Screen.GetWorkingArea(New Point(0, 0)).Width, Screen.GetWorkingArea(New Point(0, 0)).Height)
			' Puts the panel above the other controls in its container so it covers the document
			' pane.
			.BringToFront()

		End With

		On Error Resume Next
		Exit Sub

' Because of Resume Next, a failure in one step, such as setting Location, is reported and the
' following steps (Size, BringToFront) still run.
ErrorHandler:
		Dim lngErrNum As Integer = Err.Number
		Dim strErrDesc As String = Err.Description
		MyPrintErr(System.Reflection.MethodInfo.GetCurrentMethod(), lngErrNum, strErrDesc)
		Resume Next

	End Sub

	Private Sub Init_StartupPage_And_ProcessCommandLine()

		' purpose: This routine is used to first Eval the Command Line to see if it contains Standard FOX Commands
		' like /OPEN or /RUN which define which Project or Which Scriptlet / Function to run and under which Named Scope.

		Dim strProj As String = String.Empty

		On Error GoTo ErrorHandler

		' Add The Beginning of Routine Trace Item...
		If Not mobjDiag Is Nothing Then
			If mobjDiag.IsTraceOn Then mobjDiag.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod)
		End If

		' While the login screen is the current startup step, nothing is opened and the command
		' line is not executed; the routine only writes the trace exit.
		If mvenmStartupStep = menmStartupStep.enumLogIn Then
			If Not mobjDiag Is Nothing Then
				If mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "mvenmStartupStep = menmStartupStep.LogIn -> LogIn Screen is being Displayed -> Exit Function")
			End If
			GoTo ExitRoutine
		End If

		' Without a session there is nowhere to open a project or run commands, so the routine
		' leaves through ExitRoutine.
		If mobjSession Is Nothing Then
			If Not mobjDiag Is Nothing Then
				If mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "mobjSession Is Nothing -> Exit Function")
			End If
			GoTo ExitRoutine
		End If

		' The startup-view preference is only applied when the operating mode is enumNone. This
		' test reads the mode through mobjSessionStarter.Session rather than mobjSession.
		If mobjSessionStarter.Session.SessionSettings.OpMode = genmOpMode.enumNone Then

			' •••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••
			If InStr(1, Command.ToUpper, "/OPEN") > 0 OrElse mblnProcessDoubleClick Then

				' With /OPEN or a double-click, nothing is opened here; the project is left for
				' ExecuteCommandLine below.
				If Not mobjDiag Is Nothing Then
					If mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod,
																												 "The command line DOES contain an '/OPEN' command specifying a Project to Open" &
																												 " OR it has been determined in frmMian.Init_PreSplashScreen that this may be a double click ", 0, 0, False, genmTraceLineColor.enumPaleGreen)
				End If
			Else
				If Not mobjDiag Is Nothing Then
					If mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod,
																												 "The command line does NOT contain an '/OPEN' command specifying a Project to Open" &
																												 " AND it has been determined in frmMain.Init_PreSplashScreen that this is not a double click", 0, 0, False, genmTraceLineColor.enumPaleGreen)
				End If

				' Without a current user, no startup preference is applied and control goes
				' straight to command-line execution.
				If Not mobjSession.CurrentUser Is Nothing Then
					If mobjSession.CurrentUser.FTOPrefVal(genmFTO.enumFTO_StartupView) = genmStartupView.enumOpenMostRecentBotflow Then

						With mobjSession.CurrentUser

							' Recent documents are scanned from key 1 upward, and the first value
							' ending in .rpa (any letter case) wins. For example, entries
							' "C:\a.xlsx" then "C:\b.RPA" give strProj = "C:\b.RPA". If no entry
							' matches, strProj stays empty and nothing is opened.
							For N As Integer = 1 To .FTOPrefs.FTO_RecentDocs.Count
								If .FTOPrefs.FTO_RecentDocs.PrefByKey(N).Value.ToUpper.EndsWith(".rpa".ToUpper) Then
									strProj = .FTOPrefs.FTO_RecentDocs.PrefByKey(N).Value
									Exit For
								End If
							Next N

						End With

						If strProj <> "" Then

							' Fix any DB Saved Recent Doc Quote Pairs '
							If InStr(strProj, Chr(146)) > 0 Then
								' Character code 146 is turned into a plain apostrophe and the
								' result is trimmed, so the path matches the file name on disk.
								strProj = Trim(Replace(strProj, Chr(146), "'"))
							End If

							' A recent project is opened only if its file still exists; a missing
							' file is skipped without a message.
							If mobjSessionStarter.FTWin32Helper.FileExists(strProj, True, False) Then
								Call mobjSession.Project.OpenProject(IntPtr.Zero, strProj, False, False, True, True, True, False, False, False)
							End If
						End If

					ElseIf mobjSession.CurrentUser.FTOPrefVal(genmFTO.enumFTO_StartupView) = genmStartupView.enumOpenNewBotflow Then
						' A reader-level user gets a warning and leaves through ExitRoutine, which
						' also skips ExecuteCommandLine.
						If mobjSession.CurrentUser.UserAccessLevel = genmUserAccessLevel.UAL3_Reader Then
							MsgBox("Your account does not have permission to modify a botflow.", MsgBoxStyle.Exclamation, "Warning")
							GoTo ExitRoutine
						Else
							mobjSession.Project.StartNewProject(True, False)
						End If
					End If
				End If
			End If

		End If

		If Not mobjDiag Is Nothing Then
			If mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Bef -> call to mobjSession.CommandLine.ExecuteCommandLine(" & Command.ToString & ".Trim)")
		End If

		' Runs on every path that was not exited early, including after a recent project was
		' opened or a new one was started. The whole trimmed command line is passed on, so any
		' /OPEN or /RUN switches are handled there.
		mobjSession.CommandLine.ExecuteCommandLine(Command.Trim)

		If Not mobjDiag Is Nothing Then
			If mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "<<<< After call to mobjSession.CommandLine.ExecuteCommandLine(" & Command.ToString & ".Trim)")
		End If

' Reached by the early exits as well as by normal completion. Errors are ignored from here on so
' that writing the trace exit cannot re-enter the handler.
ExitRoutine:
		On Error Resume Next

		If Not mobjDiag Is Nothing Then
			If mobjDiag.IsTraceOn Then mobjDiag.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod)
		End If

		Exit Sub

' After reporting, Resume Next continues past the failing statement. For example, a failed
' recent-document lookup still falls through to ExecuteCommandLine.
ErrorHandler:
		Dim lngErrNum As Integer = Err.Number
		Dim strErrDesc As String = Err.Description

		If Not mobjDiag Is Nothing Then
			If mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErrNum, strErrDesc, 0)
		End If

		MyPrintErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErrNum, strErrDesc)
		Resume Next

	End Sub

	''' <summary>
	''' Returns True when the name ends with one of the listed extensions, comparing in upper case
	''' so letter case does not matter. Only the final suffix counts: "a.backup.csv" is True, while
	''' "csv" without a dot and an empty name are False.
	''' </summary>
	Private Function IsValidDatabaseFileExt(strFileName As String) As Boolean
		On Error GoTo ErrorHandler

		' Starts from False so that any name that matches no extension returns False.
		IsValidDatabaseFileExt = False

		If strFileName.ToUpper.EndsWith(".ACCDB") OrElse
			 strFileName.ToUpper.EndsWith(".MDB") OrElse
			 strFileName.ToUpper.EndsWith(".DBF") OrElse
			 strFileName.ToUpper.EndsWith(".XLSX") OrElse
			 strFileName.ToUpper.EndsWith(".XLS") OrElse
			 strFileName.ToUpper.EndsWith(".XLSM") OrElse
			 strFileName.ToUpper.EndsWith(".TXT") OrElse
			 strFileName.ToUpper.EndsWith(".PRN") OrElse
			 strFileName.ToUpper.EndsWith(".SDF") OrElse
			 strFileName.ToUpper.EndsWith(".CSV") OrElse
			 strFileName.ToUpper.EndsWith(".XML") Then
			IsValidDatabaseFileExt = True
		End If

		On Error Resume Next
		Exit Function

ErrorHandler:
		Dim lngErrNum As Integer = Err.Number
		Dim strErrDesc As String = Err.Description

		If Not mobjDiag Is Nothing Then
			If mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErrNum, strErrDesc, 0)
		End If

		MyPrintErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErrNum, strErrDesc)
		Resume Next

	End Function


	''' <summary>
	''' Same suffix test as IsValidDatabaseFileExt, using image extensions. "photo.JPG" and
	''' "scan.tif" are True, while "photo.jpe" is False.
	''' </summary>
	Private Function IsValidImageFileExt(strFileName As String) As Boolean
		On Error GoTo ErrorHandler

		' False unless a listed suffix matches below.
		IsValidImageFileExt = False

		If strFileName.ToUpper.EndsWith(".BMP") OrElse
			 strFileName.ToUpper.EndsWith(".GIF") OrElse
			 strFileName.ToUpper.EndsWith(".JPEG") OrElse
			 strFileName.ToUpper.EndsWith(".JPG") OrElse
			 strFileName.ToUpper.EndsWith(".PNG") OrElse
			 strFileName.ToUpper.EndsWith(".TIFF") OrElse
			 strFileName.ToUpper.EndsWith(".TIF") OrElse
			 strFileName.ToUpper.EndsWith(".WMF") Then
			IsValidImageFileExt = True
		End If

		On Error Resume Next
		Exit Function

ErrorHandler:
		Dim lngErrNum As Integer = Err.Number
		Dim strErrDesc As String = Err.Description

		If Not mobjDiag Is Nothing Then
			If mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErrNum, strErrDesc, 0)
		End If

		MyPrintErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErrNum, strErrDesc)
		Resume Next

	End Function

	''' <summary>
	''' Appends a block of name/value lines describing the product, machine, botflow and data to the
	''' trace. In virtual mode the values are read from the session, and edition, mode and line
	''' counts are included. Otherwise the method builds its own helper objects and omits those
	''' fields.
	''' </summary>
	Private Sub InsertDiagHeader()

		Dim objEnvironment As FOXCore.CGeneric_Environment
		Dim strName As String = String.Empty
		Dim strValue As String = String.Empty
		Dim lngLineTotal As Integer = 0
		Dim lngErrorTotal As Integer = 0
		Dim objWin32Helper As New FOXWin32.CWin32Helper

		On Error GoTo ErrorHandler

		With mobjDiag

			If .Virtual Then
				' The counting runs before any header line is added, so the totals describe only
				' the existing log. Header lines are excluded from the line total, but any item
				' flagged as an error is counted.
				For lngCtr As Integer = 1 To mobjDiag.TraceItems.Count
					With mobjDiag.TraceItems(lngCtr)
						If Not .IsHeaderLine Then
							lngLineTotal = lngLineTotal + 1
						End If
						If .IsError Then
							lngErrorTotal = lngErrorTotal + 1
						End If
					End With
				Next lngCtr
				.AddTraceHeaderLine("••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••")
				strName = "Product"
				strValue = gstrPRODUCT_NAME_FOXTROT & " " & mobjSession.SessionSettings.FoxtrotVersion
				' Each line pads the label with dots to a fixed column: a space plus 15 minus the
				' label's length in dots. "Product" (7 characters) gets 8 dots, giving "Product
				' ........ :  value". Labels must stay at 15 characters or fewer, since StrDup
				' rejects a negative count.
				.AddTraceHeaderLine(strName & " " & StrDup(15 - strName.Length, ".") & " :  " & strValue)
				strName = "Edition"
				strValue = mobjSession.LicenseActivationHelper.Edition.PublicName
				.AddTraceHeaderLine(strName & " " & StrDup(15 - strName.Length, ".") & " :  " & strValue)
				strName = "Mode"
				' Any experience level other than the three listed is shown as "Unknown".
				Select Case mobjSession.CurrentUser.FTOPrefVal(genmFTO.enumFTO_ExperienceLevel)
					Case genmExperienceLevel.enumBeginner
						strValue = "Beginner"
					Case genmExperienceLevel.enumProfessional
						strValue = "Professional"
					Case genmExperienceLevel.enumExpert
						strValue = "Expert"
					Case Else
						strValue = "Unknown"
				End Select
				.AddTraceHeaderLine(strName & " " & StrDup(15 - strName.Length, ".") & " :  " & strValue)
				strName = "OS Version"
				With mobjSession.Core.Generic_Environment
					strValue = .GetOSName
					' A bitness value other than 32 or 64 adds no suffix, leaving just the OS name
					' and version.
					Select Case mobjSession.FTWin32Helper.GetOperatingSystemBitness()
						Case genmOperatingSystemBitness.enum32BIt
							strValue = strValue & " (32-bit)"
						Case genmOperatingSystemBitness.enum64BIt
							strValue = strValue & " (64-bit)"
					End Select
					strValue = strValue & " " & .GetOSVersion
				End With
				.AddTraceHeaderLine(strName & " " & StrDup(15 - strName.Length, ".") & " :  " & strValue)
				strName = "IE Version"
				strValue = mobjSession.Core.Generic_Environment.GetIEVersion(False)
				.AddTraceHeaderLine(strName & " " & StrDup(15 - strName.Length, ".") & " :  " & strValue)
				strName = "PC Name"
				strValue = mobjSession.FTWin32Helper.GetComputerName & " on " & mobjSession.Core.Generic_Environment.GetDomainName
				.AddTraceHeaderLine(strName & " " & StrDup(15 - strName.Length, ".") & " :  " & strValue)
				strName = "PC Info"
				Dim strPCInfo As String = String.Empty
				strValue = String.Empty
				' The core and processor parts appear only when their query succeeds. With 4
				' cores, 1 processor and 2 monitors the value is "(4 cores) (1 processor) (2
				' monitors)"; a count of exactly 1 drops the "s".
				If mobjSession.FTWin32Helper.GetSystemManagementInfo(strPCInfo, genmSystemManagementInfo.NoOfCores) Then
					strValue = "(" & strPCInfo & " core" & IIf(CInt(strPCInfo) = 1, "", "s").ToString & ") "
				End If
				If mobjSession.FTWin32Helper.GetSystemManagementInfo(strPCInfo, genmSystemManagementInfo.noOfProcessors) Then
					strValue = strValue & "(" & strPCInfo & " processor" & IIf(CInt(strPCInfo) = 1, "", "s").ToString & ") "
				End If
				' The monitor count is always included, with no success check.
				strPCInfo = mobjSession.FTWin32Helper.GetMonitorCount
				strValue = strValue & "(" & strPCInfo & " monitor" & IIf(CInt(strPCInfo) = 1, "", "s").ToString & ")"
				strValue.Trim()
				.AddTraceHeaderLine(strName & " " & StrDup(15 - strName.Length, ".") & " :  " & strValue)
				strName = "Botflow"
				strValue = """" & mobjSession.Project.FullPath & """"
				.AddTraceHeaderLine(strName & " " & StrDup(15 - strName.Length, ".") & " :  " & strValue)
				strName = "Data"
				If mobjSession.DataEng.IsOpen Then
					' The path and the name are joined exactly as stored, with no separator added
					' between them.
					strValue = """" & mobjSession.DataEng.DatabasePath & mobjSession.DataEng.DatabaseName & """"
				Else
					strValue = "(None)"
				End If
				.AddTraceHeaderLine(strName & " " & StrDup(15 - strName.Length, ".") & " :  " & strValue)
				strName = "Log Date"
				' Only the date is logged, as month/day/two-digit year, from the local clock.
				strValue = Format(Now, "MM/dd/yy")
				.AddTraceHeaderLine(strName & " " & StrDup(15 - strName.Length, ".") & " :  " & strValue)
				strName = "Log Lines"
				strValue = lngLineTotal.ToString
				.AddTraceHeaderLine(strName & " " & StrDup(15 - strName.Length, ".") & " :  " & strValue)
				strName = "Log Errors"
				strValue = lngErrorTotal.ToString
				.AddTraceHeaderLine(strName & " " & StrDup(15 - strName.Length, ".") & " :  " & strValue)
				strName = "Main Thread"
				' Records the managed ID of the thread that calls this method.
				strValue = System.Threading.Thread.CurrentThread.ManagedThreadId.ToString()
				.AddTraceHeaderLine(strName & " " & StrDup(15 - strName.Length, ".") & " :  " & strValue)
				.AddTraceHeaderLine("••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••")
			Else

				' Non-virtual branch: lines are written as ordinary trace items, and session
				' values are guarded because mobjSession may be Nothing here.
				.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••")

				strName = "Product"
				' The version comes from the Win32 helper's application version with a "v" prefix,
				' whereas the virtual branch uses the session's FoxtrotVersion.
				strValue = gstrPRODUCT_NAME_FOXTROT & " v" & objWin32Helper.GetApplicationVersion
				.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, strName & " " & StrDup(15 - strName.Length, ".") & " :  " & strValue)

				strName = "OS Version"
				' A fresh environment object is created here because this branch does not rely on
				' the session's Core.
				objEnvironment = New FOXCore.CGeneric_Environment
				strValue = objEnvironment.GetOSName
				Select Case objWin32Helper.GetOperatingSystemBitness()
					Case genmOperatingSystemBitness.enum32BIt
						strValue = strValue & " (32-bit)"
					Case genmOperatingSystemBitness.enum64BIt
						strValue = strValue & " (64-bit)"
				End Select
				strValue = strValue & " " & objEnvironment.GetOSVersion

				.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, strName & " " & StrDup(15 - strName.Length, ".") & " :  " & strValue)

				strName = "IE Version"
				strValue = objEnvironment.GetIEVersion(False)
				.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, strName & " " & StrDup(15 - strName.Length, ".") & " :  " & strValue)

				strName = "PC Name"
				strValue = objWin32Helper.GetComputerName & " on " & objEnvironment.GetDomainName
				.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, strName & " " & StrDup(15 - strName.Length, ".") & " :  " & strValue)

				strName = "PC Info"
				Dim strPCInfo As String = String.Empty
				strValue = String.Empty
				If objWin32Helper.GetSystemManagementInfo(strPCInfo, genmSystemManagementInfo.NoOfCores) Then
					strValue = "(" & strPCInfo & " core" & IIf(CInt(strPCInfo) = 1, "", "s").ToString & ") "
				End If
				If objWin32Helper.GetSystemManagementInfo(strPCInfo, genmSystemManagementInfo.noOfProcessors) Then
					strValue = strValue & "(" & strPCInfo & " processor" & IIf(CInt(strPCInfo) = 1, "", "s").ToString & ") "
				End If
				strPCInfo = objWin32Helper.GetMonitorCount
				strValue = strValue & "(" & strPCInfo & " monitor" & IIf(CInt(strPCInfo) = 1, "", "s").ToString & ")"
				strValue.Trim()
				.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, strName & " " & StrDup(15 - strName.Length, ".") & " :  " & strValue)

				strName = "Botflow"
				' With no session, both Botflow and Data are reported as "(None)".
				If Not mobjSession Is Nothing Then
					strValue = """" & mobjSession.Project.FullPath & """"
				Else
					strValue = "(None)"
				End If
				.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, strName & " " & StrDup(15 - strName.Length, ".") & " :  " & strValue)

				strName = "Data"
				If Not mobjSession Is Nothing AndAlso mobjSession.DataEng.IsOpen Then
					strValue = """" & mobjSession.DataEng.DatabasePath & mobjSession.DataEng.DatabaseName & """"
				Else
					strValue = "(None)"
				End If
				.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, strName & " " & StrDup(15 - strName.Length, ".") & " :  " & strValue)

				strName = "Log Date"
				strValue = Format(Now, "MM/dd/yy")
				.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, strName & " " & StrDup(15 - strName.Length, ".") & " :  " & strValue)

				strName = "Main Thread"
				strValue = System.Threading.Thread.CurrentThread.ManagedThreadId.ToString()
				.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, strName & " " & StrDup(15 - strName.Length, ".") & " :  " & strValue)

				.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••")

			End If

		End With

		On Error Resume Next
		' Releases the locally created helpers. Errors are ignored here so that cleanup cannot
		' re-enter the handler.
		objEnvironment = Nothing
		objWin32Helper = Nothing
		Exit Sub

		' •••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••
		' Error Handling MUST be Performed Locally...
ErrorHandler:
		Dim lngErrNum As Integer = Err.Number
		Dim strErrDesc As String = Err.Description

		If Not mobjDiag Is Nothing Then
			If mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErrNum, strErrDesc, 0)
		End If

		MyPrintErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErrNum, strErrDesc)
		Resume Next

	End Sub

	''' <summary>
	''' The default of -1 means no view was requested, and it is mapped to enumNone before the
	''' project bar switches.
	''' </summary>
	Private Sub LoadProject(Optional ByVal venmViewCenterView As genmViewCenterView = -1)

		On Error GoTo ErrorHandler

		If Not mobjDiag Is Nothing Then
			If mobjDiag.IsTraceOn Then mobjDiag.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod)
		End If

		' The task editor receives the project's current task before the project bar switches
		' view.
		ucTaskEditor1.TaskToDisplay = mobjSession.Project.CurrentTask

		If venmViewCenterView = -1 Then
			ucProjectBar1.SwitchView(genmViewCenterView.enumNone, True)
		Else
			ucProjectBar1.SwitchView(venmViewCenterView, True)
		End If

		On Error Resume Next

		If Not mobjDiag Is Nothing Then
			If mobjDiag.IsTraceOn Then mobjDiag.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod)
		End If

		Exit Sub

ErrorHandler:
		Dim lngErrNum As Integer = Err.Number
		Dim strErrDesc As String = Err.Description

		If Not mobjDiag Is Nothing Then
			If mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErrNum, strErrDesc, 0)
		End If

		MyPrintErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErrNum, strErrDesc)
		Resume Next


	End Sub

	''' <summary>
	''' Shows or hides diagnostic toolbar items depending on whether session-dependent tools are
	''' locked. START, CANCEL, the log key, SESSIONID and CLOSE are always made visible and their
	''' Enabled state is not changed. Every other item is enabled and shown only when blnLocked is
	''' False.
	''' </summary>
	Private Sub LockSessionDependentDiagTools(ByVal blnLocked As Boolean)

		On Error GoTo ErrorHandler

		With tbrDiag

			For Each objToolBarMenuItem As FOXCommonControls.CToolbarItem In .MenuItems

				' Show or Lock These Toolbar Icons...
				With objToolBarMenuItem
					Select Case .Key
						Case "START", "CANCEL", mstrDIAGMENUKEY_LOG, "SESSIONID", "CLOSE"
							.Visible = True
						Case Else
							.Enabled = Not blnLocked
							.Visible = Not blnLocked
					End Select
				End With

			Next

			' Requests a repaint so the toolbar reflects the changed item states.
			.Invalidate()

		End With

		On Error Resume Next
		Exit Sub

' Reports the error; Resume Next then moves on to the next statement, so a failure on one item
' does not stop the remaining items from being updated.
ErrorHandler:
		Dim lngErrNum As Integer = Err.Number
		Dim strErrDesc As String = Err.Description
		MyPrintErr(System.Reflection.MethodInfo.GetCurrentMethod, lngErrNum, strErrDesc)
		Resume Next
	End Sub

End Class
