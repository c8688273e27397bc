' Holds a collection of emulator definitions: the process, window class, HLLAPI library and
' screen-coordinate settings for each supported terminal emulator type. The constructor fills it
' with built-in defaults through SetupEmulatorDefs, which calls AddEmulatorDef once per emulator.
' AddEmulatorDef builds each CEmulatorDef, blanks out values whose verify flag is off, and
' normalizes window class names with a target helper. Callers then look entries up by position,
' key or emulator type. The type and name lookups scan in insertion order and return the first
' match. Most routines log errors through PrintDebugMessage and carry on with the next statement
' instead of raising them.
Option Strict Off
Option Explicit On

Imports GalvoTra
Imports EvlaRo
Imports FTWin32

''' <summary>
''' COM-visible collection whose items are CEmulatorDef objects; the storage, Add, ItemExists and
''' ItemByIndex/ItemByKey come from the generic base collection.
''' </summary>
<ComClass()> Public Class CEmulatorDefs
	Inherits FTCollection.CGeneric_Collection

	''' <summary>
	''' Diagnostics sink passed to every target helper that AddEmulatorDef creates; it is Nothing
	''' until a caller sets Diagnostics, so the default entries built during New get no diagnostics
	''' object.
	''' </summary>
	Private mobjDiagnostics As CDiag

	''' <summary>
	''' Forwards to the base count; the type lookup below uses it as the upper bound of its 1-based
	''' scan.
	''' </summary>
	Public Overrides ReadOnly Property Count() As Integer
		Get
			Count = MyBase.Count
		End Get
	End Property

	Public Property Diagnostics() As CDiag
		Get
			Diagnostics = mobjDiagnostics
		End Get
		Set(ByVal Value As CDiag)
			mobjDiagnostics = Value
		End Set
	End Property

	''' <summary>
	''' Returns Nothing for a position that does not exist instead of raising, so callers must test
	''' the result before using it.
	''' </summary>
	Public ReadOnly Property EmulatorDef(ByVal intPositionIndex As Integer) As CEmulatorDef
		Get
			If Me.ItemExists(intPositionIndex) Then
				EmulatorDef = DirectCast(Me.ItemByIndex(intPositionIndex), CEmulatorDef)
			Else
				EmulatorDef = Nothing
			End If

		End Get
	End Property

	''' <summary>
	''' Key lookup with the same contract: an unknown key gives Nothing rather than an error.
	''' </summary>
	Public ReadOnly Property EmulatorDef(ByVal strKey As String) As CEmulatorDef
		Get
			If Me.ItemExists(strKey) Then
				EmulatorDef = DirectCast(Me.ItemByKey(strKey), CEmulatorDef)
			Else
				EmulatorDef = Nothing
			End If

		End Get
	End Property

	''' <summary>
	''' Linear scan by emulator type; the first definition in insertion order with a matching type
	''' is returned, and an empty collection skips the loop and returns Nothing.
	''' </summary>
	Public ReadOnly Property EmulatorDef(ByVal venmEmulatorType As genmEmulatorType) As CEmulatorDef
		Get
			Dim i As Integer
			Dim intNumberOfEmulatorDefs As Integer
			Dim objTempEmulatorDef As CEmulatorDef
			Dim blnFound As Boolean

			'setup return value
			EmulatorDef = Nothing
			objTempEmulatorDef = Nothing


			'assume that the emulator definition is not found
			blnFound = False

			'find the emulator definition of the specified emulator type
			intNumberOfEmulatorDefs = Me.Count
			' Positions run from 1 to Count, so the collection is treated as 1-based here.
			For i = 1 To intNumberOfEmulatorDefs
				If Me.ItemExists(i) Then
					objTempEmulatorDef = DirectCast(Me.ItemByIndex(i), CEmulatorDef)
				End If
				If objTempEmulatorDef.EmulatorType = venmEmulatorType Then
					blnFound = True
					Exit For
				End If
			Next i

			' Without this reset, a failed search would return the last item scanned; for example,
			' with three definitions and no match, objTempEmulatorDef would still hold the third
			' one.
			If blnFound = False Then
				If Not objTempEmulatorDef Is Nothing Then
					objTempEmulatorDef = Nothing
				End If
			End If

			EmulatorDef = objTempEmulatorDef

		End Get
	End Property

	''' <summary>
	''' Default property, so objDefs(2) returns the same result as EmulatorDef(2), including Nothing
	''' for a missing position.
	''' </summary>
	Default Public ReadOnly Property Item(ByVal intPositionIndex As Integer) As CEmulatorDef
		Get
			If Me.ItemExists(intPositionIndex) Then
				Item = DirectCast(Me.ItemByIndex(intPositionIndex), CEmulatorDef)
			Else
				Item = Nothing
			End If

		End Get
	End Property

	Public Sub New()
		MyBase.New()

		On Error GoTo ErrorHandler

		' A new collection is never empty by design; it starts with the built-in emulator
		' defaults, and callers may then clear or extend it.
		Call SetupEmulatorDefs()

		Exit Sub

		'if we get here then there was an error
ErrorHandler:
		' Errors are only logged, and Resume Next lets construction finish, so the object may hold
		' only some of the defaults if one of them failed.
		PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
		Resume Next

	End Sub

	''' <summary>
	''' The value parameters take effect only when their matching verify or use flag is True; the
	''' match types, HLLAPI type and file name, alignment and coordinate settings are always stored.
	''' </summary>
	Public Sub AddEmulatorDef(ByVal strEmulatorName As String, ByVal venmEmulatorType As genmEmulatorType, ByVal blnVerifyExeFileName As Boolean, ByVal strExeFileName As String, ByVal strAlternateExeFileName As String, ByVal blnVerifyDisplayClassName As Boolean, ByVal strDisplayClassName As String, ByVal venmDisplayClassNameMatchType As genmClassNameMatchType, ByVal blnVerifyContainerClassName As Boolean, ByVal strContainerClassName As String, ByVal venmContainerClassNameMatchType As genmClassNameMatchType, ByVal venmHllapiType As genmHllapiType, ByVal strHllapiFileName As String, ByVal blnUseRelativeHllapiFilePath As Boolean, ByVal strRelativeHllapiFilePath As String, ByVal blnPComm4Default As Boolean, ByVal blnStartupFunction As Boolean, ByVal venmHorizontalAlignment As genmColumnHorizontalAlignment, ByVal venmVerticalAlignment As genmRowVerticalAlignment, ByVal venmCoordinatesReturned As genmEmulCoordinates)
		Dim objEmulatorDef As CEmulatorDef
		Dim objTargetHelper As CTarget_Helper


		On Error GoTo ErrorHandler

		objEmulatorDef = New CEmulatorDef
		' A fresh helper is created on each call; it shares the collection's current diagnostics
		' object for any messages it reports.
		objTargetHelper = New FTWin32.CTarget_Helper
		objTargetHelper.Diagnostics = mobjDiagnostics

		With objEmulatorDef
			.EmulatorName = strEmulatorName
			.EmulatorType = venmEmulatorType

			.VerifyExeFileName = blnVerifyExeFileName
			' Executable names are kept only when exe verification is on; otherwise both are
			' stored as String.Empty, so the values passed in are ignored.
			If blnVerifyExeFileName Then
				.ExeFileName = strExeFileName
				.AlternateExeFileName = strAlternateExeFileName
			Else
				.ExeFileName = String.Empty
				.AlternateExeFileName = String.Empty
			End If

			.VerifyDisplayClassName = blnVerifyDisplayClassName
			If blnVerifyDisplayClassName Then
				' The display class name is not stored as given; it goes through the helper's
				' NormalizeClassName, with the definition's DisplayClassName as the target.
				Call objTargetHelper.NormalizeClassName(strDisplayClassName, .DisplayClassName, False)
			Else
				.DisplayClassName = ""
			End If
			' The match type is stored even when class-name verification is off, although the
			' class name itself is blank in that case.
			.DisplayClassNameMatchType = venmDisplayClassNameMatchType

			.VerifyContainerClassName = blnVerifyContainerClassName
			If blnVerifyContainerClassName Then
				Call objTargetHelper.NormalizeClassName(strContainerClassName, .ContainerClassName, False)
			Else
				.ContainerClassName = ""
			End If
			.ContainerClassNameMatchType = venmContainerClassNameMatchType

			.HllapiFileName = strHllapiFileName
			.UseRelativeHllapiFilePath = blnUseRelativeHllapiFilePath
			' The relative HLLAPI path is kept only when the relative flag is True, so passing
			' False with a directory string stores String.Empty.
			If blnUseRelativeHllapiFilePath Then
				.RelativeHLLAPIFilePath = strRelativeHllapiFilePath
			Else
				.RelativeHLLAPIFilePath = String.Empty
			End If
			.HllapiType = venmHllapiType

			.PComm4Default = blnPComm4Default

			.StartupFunction = blnStartupFunction

			.ColumnHorizontalAlignment = venmHorizontalAlignment
			.RowVerticalAlignment = venmVerticalAlignment

			.CoordinatesReturned = venmCoordinatesReturned

		End With

		' The definition is added with no explicit key; lookups by key depend on how the base
		' collection assigns keys.
		Me.Add(objEmulatorDef)

		' From here on, cleanup errors are ignored so they do not reach the logging handler.
		On Error Resume Next

		'free object references
		objEmulatorDef = Nothing
		objTargetHelper = Nothing

		Exit Sub

		'if we get here then there was an error
ErrorHandler:
		PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
		' After logging, execution resumes at the statement following the failure, so a failed
		' property assignment can still let the partly filled definition be added.
		Resume Next

	End Sub

	Public Overrides Sub Clear()

		Try
			' Any exception from the base Clear is swallowed, so Clear never raises to the caller.
			MyBase.Clear()
		Catch exException As System.Exception

		End Try

	End Sub

	''' <summary>
	''' Same first-match-by-type result as the EmulatorDef(type) property, but it uses For Each
	''' enumeration rather than indexed access; it returns Nothing when no type matches.
	''' </summary>
	Public Function GetEmulatorDefFromEmulatorType(ByVal venmEmulatorType As genmEmulatorType) As CEmulatorDef
		Dim objEmulatorDef As CEmulatorDef

		On Error GoTo ErrorHandler

		GetEmulatorDefFromEmulatorType = Nothing

		For Each objEmulatorDef In Me
			If objEmulatorDef.EmulatorType = venmEmulatorType Then
				GetEmulatorDefFromEmulatorType = objEmulatorDef
				Exit For
			End If
		Next objEmulatorDef

		On Error Resume Next

		Exit Function

		'if we get here then there was an error
ErrorHandler:
		PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
		Resume Next

	End Function

	''' <summary>
	''' Returns the display name of the first definition with the given type, or an empty string
	''' when none matches.
	''' </summary>
	Public Function GetEmulatorNameFromEmulatorType(ByVal venmEmulatorType As genmEmulatorType) As String
		Dim objEmulatorDef As CEmulatorDef

		On Error GoTo ErrorHandler

		GetEmulatorNameFromEmulatorType = ""

		For Each objEmulatorDef In Me
			If objEmulatorDef.EmulatorType = venmEmulatorType Then
				GetEmulatorNameFromEmulatorType = objEmulatorDef.EmulatorName
				Exit For
			End If
		Next objEmulatorDef

		On Error Resume Next

		Exit Function

		'if we get here then there was an error
ErrorHandler:
		PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
		Resume Next

	End Function

	''' <summary>
	''' Public, so it can be called again after Clear to restore the defaults. The order of the
	''' calls matters because the type and name lookups return the first match. The arguments to
	''' each call follow the AddEmulatorDef order: name, type, exe verify flag, exe, alternate exe,
	''' display class verify flag, class and match type, container verify flag, class and match
	''' type, HLLAPI type and file, relative-path flag and path, PComm4 default, startup function,
	''' alignments, and coordinate base.
	''' </summary>
	Public Sub SetupEmulatorDefs()

		On Error GoTo ErrorHandler

		'this emulator definition sequence establishes default parameters for known emulators.
		'users are free to change definitions, and delete/add definitions, as they see fit

		'Notes:
		'      Always specify DispId/ClassName = True.
		'      The correct ClassName for BlueZone AS/400 is "BlueZone AS/400 Display".
		Call Me.AddEmulatorDef("BlueZone AS400", genmEmulatorType.genmEmulatorType_BlueZone_AS400, True, "bzad.exe", String.Empty, True, "Session Display", genmClassNameMatchType.genmClassNameMatchType_Exact, True, "BlueZone AS/400 Display", genmClassNameMatchType.genmClassNameMatchType_Begins, genmHllapiType.genmHllapiType_BlueZone, "whlapi32.dll", True, String.Empty, False, False, genmColumnHorizontalAlignment.genmColumnHorizontalAlignment_Left, genmRowVerticalAlignment.genmRowVerticalAlignment_Bottom, genmEmulCoordinates.genmEmulCoordinates_1_based)
		' This entry and the one before it pass the same HLLAPI type and file name; they differ
		' only in the emulator type, executable and container class name.
		Call Me.AddEmulatorDef("BlueZone Mainframe", genmEmulatorType.genmEmulatorType_BlueZone_Mainframe, True, "BZMD.exe", String.Empty, True, "Session Display", genmClassNameMatchType.genmClassNameMatchType_Exact, True, "BlueZone Mainframe Display", genmClassNameMatchType.genmClassNameMatchType_Begins, genmHllapiType.genmHllapiType_BlueZone, "whlapi32.dll", True, String.Empty, False, False, genmColumnHorizontalAlignment.genmColumnHorizontalAlignment_Left, genmRowVerticalAlignment.genmRowVerticalAlignment_Bottom, genmEmulCoordinates.genmEmulCoordinates_1_based)
		Call Me.AddEmulatorDef("CAIL Tandem", genmEmulatorType.genmEmulatorType_TandemT6530Win, True, "CTTW32.exe", String.Empty, True, "T6530WCLASS", genmClassNameMatchType.genmClassNameMatchType_Exact, True, "CTTWFRAME", genmClassNameMatchType.genmClassNameMatchType_Exact, genmHllapiType.genmHllapiType_Tandem6530, "THLLW3.dll", False, "", False, True, genmColumnHorizontalAlignment.genmColumnHorizontalAlignment_Left, genmRowVerticalAlignment.genmRowVerticalAlignment_Bottom, genmEmulCoordinates.genmEmulCoordinates_1_based)
		Call Me.AddEmulatorDef("EXTRA! X-treme", genmEmulatorType.genmEmulatorType_ExtraXtreme, True, "EXTRA.exe", String.Empty, True, "Afx:400000:202b:10011:6:0", genmClassNameMatchType.genmClassNameMatchType_Exact, True, "AfxMDIFrame42", genmClassNameMatchType.genmClassNameMatchType_Exact, genmHllapiType.genmHllapiType_HostData, "whlapi32.dll", True, String.Empty, False, False, genmColumnHorizontalAlignment.genmColumnHorizontalAlignment_Left, genmRowVerticalAlignment.genmRowVerticalAlignment_Bottom, genmEmulCoordinates.genmEmulCoordinates_1_based)
		Call Me.AddEmulatorDef("HostExplorer", genmEmulatorType.genmEmulatorType_INSessions, True, "hostex32.exe", String.Empty, True, "HEDR", genmClassNameMatchType.genmClassNameMatchType_Exact, True, "HETM", genmClassNameMatchType.genmClassNameMatchType_Exact, genmHllapiType.genmHllapiType_HostData, "whllap32.dll", True, String.Empty, False, False, genmColumnHorizontalAlignment.genmColumnHorizontalAlignment_Left, genmRowVerticalAlignment.genmRowVerticalAlignment_Bottom, genmEmulCoordinates.genmEmulCoordinates_1_based)
		Call Me.AddEmulatorDef("IBM iAccess", genmEmulatorType.genmEmulatorType_Client_Access, True, "pcsws.exe", String.Empty, True, "PCSWS:Pres:00400000", genmClassNameMatchType.genmClassNameMatchType_Exact, True, "PCSWS:Main:00400000", genmClassNameMatchType.genmClassNameMatchType_Exact, genmHllapiType.genmHllapiType_PComm4, "pcshll32.dll", True, String.Empty, True, False, genmColumnHorizontalAlignment.genmColumnHorizontalAlignment_Left, genmRowVerticalAlignment.genmRowVerticalAlignment_Bottom, genmEmulCoordinates.genmEmulCoordinates_1_based)
		' Passes "*" as the relative HLLAPI path with the relative flag True, so the asterisk is
		' stored as given.
		Call Me.AddEmulatorDef("INFOConnect", genmEmulatorType.genmEmulatorType_INFOConnect, True, "EXTRA.exe", String.Empty, True, "Afx:400000:202b:10011:6:0", genmClassNameMatchType.genmClassNameMatchType_Exact, True, "SDIMainFrame", genmClassNameMatchType.genmClassNameMatchType_Exact, genmHllapiType.genmHllapiType_HostData, "whlapi32.dll", True, "*", False, False, genmColumnHorizontalAlignment.genmColumnHorizontalAlignment_Left, genmRowVerticalAlignment.genmRowVerticalAlignment_Bottom, genmEmulCoordinates.genmEmulCoordinates_1_based)
		Call Me.AddEmulatorDef("QWS3270 PLUS", genmEmulatorType.genmEmulatorType_QWS3270_PLUS, True, "QWS3270p.exe", String.Empty, True, "ChildClass", genmClassNameMatchType.genmClassNameMatchType_Exact, True, "QWS3270X", genmClassNameMatchType.genmClassNameMatchType_Exact, genmHllapiType.genmHllapiType_HostData, "whllapi.dll", True, String.Empty, False, True, genmColumnHorizontalAlignment.genmColumnHorizontalAlignment_Left, genmRowVerticalAlignment.genmRowVerticalAlignment_Bottom, genmEmulCoordinates.genmEmulCoordinates_1_based)
		Call Me.AddEmulatorDef("Reflection Workspace", genmEmulatorType.genmEmulatorType_ReflectionNT_CE, True, "Attachmate.Emulation.Frame.exe", "R1win.exe", True, "AfxOleControl100s", genmClassNameMatchType.genmClassNameMatchType_Exact, True, "WindowsForms10.Window.8.app.0.141b42a_r13_ad1", genmClassNameMatchType.genmClassNameMatchType_Begins, genmHllapiType.genmHllapiType_ReflectionNT, "Thllw3.dll", True, "Act6530x", False, True, genmColumnHorizontalAlignment.genmColumnHorizontalAlignment_Middle, genmRowVerticalAlignment.genmRowVerticalAlignment_Middle, genmEmulCoordinates.genmEmulCoordinates_1_based)
		' Uses the same display name as the previous entry but a different emulator type, so
		' emulator names are not unique, and a name alone cannot identify one definition.
		Call Me.AddEmulatorDef("Reflection Workspace", genmEmulatorType.genmEmulatorType_Reflection, True, "Attachmate.Emulation.Frame.exe", "R8win.exe", True, "REFLECTION_EIGHT_DISPLAY", genmClassNameMatchType.genmClassNameMatchType_Exact, True, "REFLECTION_EIGHT", genmClassNameMatchType.genmClassNameMatchType_Exact, genmHllapiType.genmHllapiType_Reflection, "whlapi32.dll", True, String.Empty, False, True, genmColumnHorizontalAlignment.genmColumnHorizontalAlignment_Left, genmRowVerticalAlignment.genmRowVerticalAlignment_Bottom, genmEmulCoordinates.genmEmulCoordinates_1_based)
		Call Me.AddEmulatorDef("Rumba 2000 AS400", genmEmulatorType.genmEmulatorType_RumbaAS400, True, "WdDspPag.Bin", String.Empty, True, "AfxWnd40", genmClassNameMatchType.genmClassNameMatchType_Exact, True, "WdEngineWindow", genmClassNameMatchType.genmClassNameMatchType_Exact, genmHllapiType.genmHllapiType_Rumba, "ehlapi32.DLL", True, String.Empty, True, False, genmColumnHorizontalAlignment.genmColumnHorizontalAlignment_Left, genmRowVerticalAlignment.genmRowVerticalAlignment_Bottom, genmEmulCoordinates.genmEmulCoordinates_1_based)
		Call Me.AddEmulatorDef("Rumba 3270", genmEmulatorType.genmEmulatorType_Rumba3270, True, "WDDspPag.Bin", String.Empty, True, "AfxOleControl42", genmClassNameMatchType.genmClassNameMatchType_Exact, True, "WdEngineWindow", genmClassNameMatchType.genmClassNameMatchType_Exact, genmHllapiType.genmHllapiType_Rumba, "ehlapi32.DLL", True, String.Empty, True, False, genmColumnHorizontalAlignment.genmColumnHorizontalAlignment_Middle, genmRowVerticalAlignment.genmRowVerticalAlignment_Middle, genmEmulCoordinates.genmEmulCoordinates_1_based)
		Call Me.AddEmulatorDef("Rumba 5250", genmEmulatorType.genmEmulatorType_Rumba5250, True, "WdDspPag.Bin", String.Empty, True, "AfxWnd42", genmClassNameMatchType.genmClassNameMatchType_Exact, True, "AfxOleControl42", genmClassNameMatchType.genmClassNameMatchType_Exact, genmHllapiType.genmHllapiType_Rumba, "ehlapi32.DLL", True, String.Empty, True, False, genmColumnHorizontalAlignment.genmColumnHorizontalAlignment_Left, genmRowVerticalAlignment.genmRowVerticalAlignment_Bottom, genmEmulCoordinates.genmEmulCoordinates_1_based)
		' One of the entries that report 0-based coordinates; most others pass the 1-based
		' setting.
		Call Me.AddEmulatorDef("Rumba Desktop 3270", genmEmulatorType.genmEmulatorType_RumbaDesktop3270, True, "RumbaPage.exe", String.Empty, True, "AfxOleControl100", genmClassNameMatchType.genmClassNameMatchType_Exact, True, "WdEngineWindow", genmClassNameMatchType.genmClassNameMatchType_Exact, genmHllapiType.genmHllapiType_Rumba, "ehlapi32.DLL", True, String.Empty, True, False, genmColumnHorizontalAlignment.genmColumnHorizontalAlignment_Middle, genmRowVerticalAlignment.genmRowVerticalAlignment_Middle, genmEmulCoordinates.genmEmulCoordinates_0_based)
		Call Me.AddEmulatorDef("Rumba Desktop 5250", genmEmulatorType.genmEmulatorType_RumbaDesktop5250, True, "RumbaPage.exe", String.Empty, True, "AfxWnd100", genmClassNameMatchType.genmClassNameMatchType_Exact, True, "AfxOleControl100", genmClassNameMatchType.genmClassNameMatchType_Exact, genmHllapiType.genmHllapiType_Rumba, "ehlapi32.DLL", True, String.Empty, True, False, genmColumnHorizontalAlignment.genmColumnHorizontalAlignment_Left, genmRowVerticalAlignment.genmRowVerticalAlignment_Bottom, genmEmulCoordinates.genmEmulCoordinates_0_based)
		' The relative flag is False here, so AddEmulatorDef discards the directory string passed
		' after it and stores an empty relative path.
		Call Me.AddEmulatorDef("Rumba Unix", genmEmulatorType.genmEmulatorType_RumbaUnix, True, "WdDspPag.Bin", String.Empty, True, "RmbTTY", genmClassNameMatchType.genmClassNameMatchType_Exact, True, "Container", genmClassNameMatchType.genmClassNameMatchType_Exact, genmHllapiType.genmHllapiType_Rumba, "ehlapi32.DLL", False, "C:\Program Files (x86)\NetManage\RUMBA\System", True, False, genmColumnHorizontalAlignment.genmColumnHorizontalAlignment_Middle, genmRowVerticalAlignment.genmRowVerticalAlignment_Middle, genmEmulCoordinates.genmEmulCoordinates_1_based)
		Call Me.AddEmulatorDef("Rumba Unix (Beta)", genmEmulatorType.genmEmulatorType_RumbaDesktopUnix, True, "RumbaPage.exe", String.Empty, True, "RmbTTY", genmClassNameMatchType.genmClassNameMatchType_Exact, True, "Container", genmClassNameMatchType.genmClassNameMatchType_Exact, genmHllapiType.genmHllapiType_Rumba, "ehlapi32.DLL", True, String.Empty, True, False, genmColumnHorizontalAlignment.genmColumnHorizontalAlignment_Middle, genmRowVerticalAlignment.genmRowVerticalAlignment_Middle, genmEmulCoordinates.genmEmulCoordinates_0_based)
		Call Me.AddEmulatorDef("TinyTERM Plus", genmEmulatorType.genmEmulatorType_TinyTERM_Plus, True, "tt.exe", String.Empty, True, "AfxOleControl90", genmClassNameMatchType.genmClassNameMatchType_Begins, True, "cenFrame", genmClassNameMatchType.genmClassNameMatchType_Exact, genmHllapiType.genmHllapiType_BlueZone, "whlapi32.dll", True, String.Empty, False, True, genmColumnHorizontalAlignment.genmColumnHorizontalAlignment_Left, genmRowVerticalAlignment.genmRowVerticalAlignment_Bottom, genmEmulCoordinates.genmEmulCoordinates_0_based)

		Exit Sub

		'if we get here then there was an error
ErrorHandler:
		PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
		Resume Next

	End Sub

End Class
