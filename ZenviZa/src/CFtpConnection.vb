Imports EvlaRo
Imports GalvoTra
Imports JalriRel

''' <summary>
''' Exposing the class to COM needs the public parameterless constructor below.
''' </summary>
<ComClass()>
Public Class CFtpConnection

	' FTP must have an exclusive connection.  If we were to utilize multiple sessions, the files
	' would be mangled while transferring.  So we open a session, do whatever we want with the files,
	' the close the session.
	Private mobjDiagnostics As EvlaRo.CDiag
	Private mobjRunSettings As JalriRel.CRunSettings
	''' <summary>
	''' WithEvents ties the engine's ConnectionStatusChanged to the handler below. Setting this
	''' field to Nothing detaches that handler.
	''' </summary>
	Private WithEvents mobjFtpEngine As CFtpEngine

	Private mstrHost As String
	Private mblnLastTargeted As Boolean
	Private mstrLetter As String
	Private mvenmLoginType As GalvoTra.genmFtpLoginType
	Private mstrNote As String
	Private mstrPassword As String
	Private mstrPort As String
	Private mstrUsername As String

	' These are the events provided by this DLL
	Public Delegate Sub ConnectionStatusChangedHandler(sender As Object)
	Public Event ConnectionStatusChanged As ConnectionStatusChangedHandler


	''' <summary>
	''' Returns "" when there is no engine or when reading the directory raises an error.
	''' </summary>
	Public ReadOnly Property CurrentFolder As String
		Get
			' Returns the current folder on the FTP target
			Dim strResult As String = ""
			On Error Resume Next
			If mobjFtpEngine Is Nothing Then
				' Error?
			Else
				' Return the current directory on the FTP target
				strResult = mobjFtpEngine.CurrentDirectory
			End If
			On Error GoTo 0
			Return strResult
		End Get
	End Property


	Public Property Diagnostics As CDiag
		Get
			Return mobjDiagnostics
		End Get
		Set(value As CDiag)
			mobjDiagnostics = value
		End Set
	End Property


	Public Property Host As String
		Get
			Return mstrHost
		End Get
		Set(value As String)
			mstrHost = value
		End Set
	End Property

	''' <summary>
	''' This only tells whether an engine object exists. It is True from the moment LogOn creates
	''' the engine until LogOff, whatever FtpLogOn returned.
	''' </summary>
	Public ReadOnly Property IsConnected As Boolean
		Get
			If mobjFtpEngine Is Nothing Then
				Return False
			Else
				Return True
			End If
		End Get
	End Property

	Public Property LastTargeted As Boolean
		Get
			Return mblnLastTargeted
		End Get
		Set(ByVal value As Boolean)
			mblnLastTargeted = value
		End Set
	End Property

	Public Property RunSettings As CRunSettings
        Get
            Return mobjRunSettings
        End Get
        Set(ByVal value As CRunSettings)
            mobjRunSettings = value
        End Set
    End Property


	Public Property Letter As String
		Get
			' Returns the letter assigned to this connection
			Letter = UCase(Trim(mstrLetter))
		End Get
		Set(value As String)

			' Validate the passed value as a letter A-Z
			value = Trim(UCase(value))	' Remove whitespace and make all chars UPPERCASE 
			' Only a single letter A-Z is kept. For example "  c " is stored as "C", while "CD" or
			' "1" is stored as "".
			Select Case value
				Case "A", "B", "C", "D", "E", "F", "G", "H", "I", "J", "K", "L", "M",
					 "N", "O", "P", "Q", "R", "S", "T", "U", "V", "W", "X", "Y", "Z"
					' Do nothing

				Case Else
					' Invalid
					value = ""	' Bad
			End Select
			mstrLetter = value

		End Set
	End Property


	Public Property LoginType As GalvoTra.genmFtpLoginType
		Get
			Return mvenmLoginType
		End Get
		Set(value As GalvoTra.genmFtpLoginType)
			mvenmLoginType = value
		End Set
	End Property

	Public Property Note As String
		Get
			Return mstrNote
		End Get
		Set(value As String)
			mstrNote = value
		End Set
	End Property

	Public Property Password As String
		Get
			Return mstrPassword
		End Get
		Set(value As String)
			mstrPassword = value
		End Set
	End Property

	Public Property Port As String
		Get
			Return mstrPort
		End Get
		Set(value As String)
			mstrPort = value
		End Set
	End Property


	Public Property Username As String
		Get
			Return mstrUsername
		End Get
		Set(value As String)
			mstrUsername = value
		End Set
	End Property


	Public Sub New()
		Try
			' When a new instance of this class is created, all values will be set to their "defaults"
			mstrHost = ""
			mblnLastTargeted = False
			mstrLetter = ""
			mvenmLoginType = 0	' None
			mstrNote = ""
			mstrPassword = ""
			mstrPort = ""
			mstrUsername = ""
		Catch EX As Exception
			' Unhandled error
		End Try
	End Sub


	''' <summary>
	''' LastTargeted, Diagnostics and RunSettings are not copied. Letter passes through its setter,
	''' so an invalid letter becomes "". Returns False when objSource is Nothing.
	''' </summary>
	Public Function CopyFromFtpConnectionObject(objSource As CFtpConnection) As Boolean
		' Automatically copy all values from one object to another
		On Error GoTo PROC_ERR

		Dim blnResult As Boolean = False	' Assume failure

		If objSource Is Nothing Then
			' Error?
		Else
			With objSource
				Host = .Host
				Letter = .Letter
				LoginType = .LoginType
				Note = .Note
				Password = .Password
				Port = .Port
				Username = .Username
			End With

			blnResult = True
		End If

PROC_EXIT:
		Return blnResult

PROC_ERR:
		' An error leaves blnResult False, though properties set before the error stay copied.
		' Nothing is logged unless tracing is on.
		If mobjDiagnostics Is Nothing OrElse mobjDiagnostics.IsTraceOn = False Then
			' Leave quietly if an error occurs and tracing is disabled
		Else
			Dim intErrNumber As Integer = Err.Number
			Dim strErrDescription As String = Err.Description
			mobjDiagnostics.AddTraceErr(Reflection.MethodInfo.GetCurrentMethod, intErrNumber, strErrDescription)
		End If

		GoTo PROC_EXIT

	End Function

	Public Function CreateFolder(ByVal strNewFolderName As String, ByRef strErrMsg As String) As Boolean
		' Creates a new folder under the current folder on the FTP target
		Dim blnResult As Boolean = False	' Assume failure
		Dim strTargetPath As String = ""

		' Any error is swallowed, leaving the result False. It is logged only when tracing is on.
		On Error Resume Next

		If Not Me.IsConnected Then
			' Error?
		Else
			' Build the fully qualified folder path
			strTargetPath = Me.CurrentFolder
			' Exactly one slash joins the parts, so "/pub" and "new" give "/pub/new", and "/"
			' gives "/new".
			If Not strTargetPath.EndsWith("/") Then strTargetPath &= "/"
			strTargetPath &= strNewFolderName

			' Pass request to FTP engine
			blnResult = mobjFtpEngine.FtpCreateFolder(strTargetPath, strErrMsg, 2)
		End If

		With Err()
			If .Number <> 0 AndAlso mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceItem(
					Reflection.MethodInfo.GetCurrentMethod,
					"Error " & .Number & ": '" & .Description
				)
			End If
		End With

		On Error GoTo 0
		Return blnResult
	End Function

	Public Function DeleteFile(
		ByVal strFileToDelete As String,
		ByRef strErrMsg As String,
		Optional intTRACE_INDENT As Integer = 2
	) As Boolean

		' Deletes the specified file on the FTP target
		Dim blnResult As Boolean = False
		On Error Resume Next
		If Not Me.IsConnected Then
			' Error?
		Else
			' Issue the command to the FTP engine
			blnResult = mobjFtpEngine.FtpDeleteFile(strFileToDelete, strErrMsg, intTRACE_INDENT)
		End If

		With Err()
			If .Number <> 0 AndAlso mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceItem(
					Reflection.MethodInfo.GetCurrentMethod,
					"Error " & .Number & ": '" & .Description
				)
			End If
		End With

		On Error GoTo 0
		Return blnResult
	End Function

	Public Function DownloadFile(
		ByVal strFileToDownload As String,
		ByVal strTargetFile As String,
		ByVal blnOverwrite As Boolean,
		ByRef strErrMsg As String,
		Optional intTRACE_INDENT As Integer = 2
	) As Boolean
		' Downloads the specified file from the FTP target
		Dim blnResult As Boolean = False
		On Error Resume Next
		If Not Me.IsConnected Then
			' Error?
		Else
			' Issue the command to the FTP engine
			blnResult = mobjFtpEngine.FtpDownload(strFileToDownload, strTargetFile, blnOverwrite, strErrMsg, intTRACE_INDENT)
		End If


		With Err()
			If .Number <> 0 AndAlso mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceItem(
					Reflection.MethodInfo.GetCurrentMethod,
					"Error " & .Number & ": '" & .Description
				)
			End If
		End With

		On Error GoTo 0
		Return blnResult
	End Function

	Public Function GoToFolder(ByVal strFolderPath As String, ByRef strErrMsg As String) As Boolean
		' Navigates to the specified folder on the remote FTP server

		Dim blnResult As Boolean = False
		On Error Resume Next
		If Not Me.IsConnected Then
			' Error?
		Else
			' Issue the command to the FTP engine
			blnResult = mobjFtpEngine.FtpGoToFolder(strFolderPath, strErrMsg, 2)
		End If


		With Err()
			If .Number <> 0 AndAlso mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceItem(
					Reflection.MethodInfo.GetCurrentMethod,
					"Error " & .Number & ": '" & .Description
				)
			End If
		End With

		On Error GoTo 0
		Return blnResult
	End Function

	Public Sub LogOff()
		' Log off of the FTP server
		On Error Resume Next
		' Clearing the engine also stops its events from reaching this object. The status event
		' below is raised on every call, even when no engine existed.
		mobjFtpEngine = Nothing
		RaiseEvent ConnectionStatusChanged(Me)
		On Error GoTo 0
	End Sub

	Public Function LogOn(intTRACE_INDENT As Integer) As Boolean
		' Establishes an FTP connection to the target server
		Dim blnResult As Boolean = False
		On Error Resume Next
		If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
			mobjDiagnostics.AddTraceEnter(Reflection.MethodInfo.GetCurrentMethod, intTRACE_INDENT)

		' The engine is created only once. Later calls reuse it, so changes to Host, Port,
		' Username or Password made after the first LogOn reach the engine only after LogOff
		' clears it and LogOn runs again.
		If mobjFtpEngine Is Nothing Then
			If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceItem(
					Reflection.MethodInfo.GetCurrentMethod,
					"mobjFtpEngine is Nothing.",
					intTRACE_INDENT
				)
				mobjDiagnostics.AddTraceItem(
					Reflection.MethodInfo.GetCurrentMethod,
					"BEFORE newing mobjFtpEngine.",
					intTRACE_INDENT
				)
			End If

			' To save on overhead, we'll create the FTP engine only when needed
			mobjFtpEngine = New CFtpEngine
			' Ensure Ftp Engine uses same settings
			mobjFtpEngine.RunSettings = mobjRunSettings
			' The indent is raised by one so setup trace lines nest under LogOn.
			Call SetupFtpEngine(mobjFtpEngine, Me, intTRACE_INDENT + 1)

			If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceItem(
					Reflection.MethodInfo.GetCurrentMethod,
					"AFTER newing mobjFtpEngine.",
					intTRACE_INDENT
				)
				mobjDiagnostics.AddTraceItem(
					Reflection.MethodInfo.GetCurrentMethod,
					"BEFORE passing mobjFtpEngine a reference to Diagnostics.",
					intTRACE_INDENT
				)
			End If

			' Ensure that the mobjFtpEngine class has access to the host application's Diagnostics class object
			mobjFtpEngine.Diagnostics = mobjDiagnostics

			If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceItem(
					Reflection.MethodInfo.GetCurrentMethod,
					"AFTER passing mobjFtpEngine a reference to Diagnostics.",
					intTRACE_INDENT
				)
			End If
		Else
			If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceItem(
					Reflection.MethodInfo.GetCurrentMethod,
					"mobjFtpEngine is NOT Nothing.",
					intTRACE_INDENT
				)
			End If
		End If

		If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
			mobjDiagnostics.AddTraceItem(
				Reflection.MethodInfo.GetCurrentMethod,
				"BEFORE calling mobjFtpEngine.LogOn()",
				intTRACE_INDENT
			)
		End If

		' We maintain a single FTP connection to the target at all times
		blnResult = mobjFtpEngine.FtpLogOn(intTRACE_INDENT + 1)

		If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
			mobjDiagnostics.AddTraceItem(
				Reflection.MethodInfo.GetCurrentMethod,
				"AFTER calling mobjFtpEngine.LogOn()",
				intTRACE_INDENT
			)
		End If

		On Error Resume Next
		With Err()
			' The result is returned through the function name, since there is no Return
			' statement.
			LogOn = blnResult
			If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceItem(
					Reflection.MethodInfo.GetCurrentMethod,
					"Returning -> (blnResult=" & blnResult.ToString & ")",
					intTRACE_INDENT
				)
				mobjDiagnostics.AddTraceExit(Reflection.MethodInfo.GetCurrentMethod, intTRACE_INDENT)
			End If

			If .Number <> 0 AndAlso mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceItem(
					Reflection.MethodInfo.GetCurrentMethod,
					"Error " & .Number & ": '" & .Description
				)
			End If
		End With

		On Error GoTo 0
	End Function

	Public Function RenameFile(
		ByVal strFileToRename As String,
		ByVal strNewFileName As String,
		ByRef strErrMsg As String,
		Optional intTRACE_INDENT As Integer = 2
	) As Boolean
		' Renames the specified file on the FTP target
		Dim blnResult As Boolean = False
		On Error Resume Next
		If Not Me.IsConnected Then
			' Error?
		Else
			' Issue the command to the FTP engine
			blnResult = mobjFtpEngine.FtpRenameFile(strFileToRename, strNewFileName, strErrMsg, intTRACE_INDENT)
		End If

		With Err()
			If .Number <> 0 AndAlso mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceItem(
					Reflection.MethodInfo.GetCurrentMethod,
					"Error " & .Number & ": '" & .Description
				)
			End If
		End With

		On Error GoTo 0
		Return blnResult
	End Function

	Public Function UploadFile(
		ByVal strSourceFilePath As String,
		ByVal strTargetFileName As String,
		ByVal blnOverwriteFile As Boolean,
		ByRef strErrMsg As String,
		Optional intTRACE_INDENT As Integer = 2
	) As Boolean

		' Uploads the specified file to the FTP target
		Dim blnResult As Boolean = False
		On Error Resume Next
		If Not Me.IsConnected Then
			' Error?
		Else
			' Issue the command to the FTP engine
			blnResult = mobjFtpEngine.FtpUploadFile(
				strSourceFilePath,
				strTargetFileName,
				blnOverwriteFile,
				strErrMsg,
				intTRACE_INDENT
			)
		End If

		With Err()
			If .Number <> 0 AndAlso mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceItem(
					Reflection.MethodInfo.GetCurrentMethod,
					"Error " & .Number & ": '" & .Description
				)
			End If
		End With

		On Error GoTo 0
		Return blnResult
	End Function


	''' <summary>
	''' Port translation uses this instance's RunSettings, not objFtpConnection's.
	''' </summary>
	Private Sub SetupFtpEngine(
		ByRef objFtpEngine As CFtpEngine,
		ByRef objFtpConnection As CFtpConnection,
		intTRACE_INDENT As Integer
	)

		' Sets up the properties of the objFtpEngine as specified in objFtpConnection
		On Error Resume Next
		If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
			mobjDiagnostics.AddTraceEnter(Reflection.MethodInfo.GetCurrentMethod, intTRACE_INDENT, genmTraceLineColor.clBlue)

		If objFtpEngine Is Nothing Then
			If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceItem(
					Reflection.MethodInfo.GetCurrentMethod, "objFtpEngine is Nothing!",
					0, intTRACE_INDENT, False, genmTraceLineColor.clBlue, True
				)
			End If
		Else
			If objFtpConnection Is Nothing Then
				If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
					mobjDiagnostics.AddTraceItem(
						Reflection.MethodInfo.GetCurrentMethod, "objFtpConnection is Nothing!",
						0, intTRACE_INDENT, False, genmTraceLineColor.clBlue, True
				)
			Else
				' Set the properties for the objFtpEngine
				With objFtpEngine
					' Populate the FtpEngine's host - needs to include domain and port
					.Host = objFtpConnection.Host
					' Add port to Host if needed
					Dim Port As String = RunSettings.Core.TranslateEntireString(objFtpConnection.Port)
					If Port <> "" Then .Host &= ":" & Port

					' Also need to populate username and password settings
					.Username = objFtpConnection.Username
					.Password = objFtpConnection.Password

					If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
						mobjDiagnostics.AddTraceItem(
							Reflection.MethodInfo.GetCurrentMethod, "objFtpEngine has been setup as follows:",
							intTRACE_INDENT, 0, False, genmTraceLineColor.clBlue, True
						)
						mobjDiagnostics.AddTraceItem(
							Reflection.MethodInfo.GetCurrentMethod, "   .Host='" & .Host & "'",
							intTRACE_INDENT, 0, False, genmTraceLineColor.clBlue, True
						)
						mobjDiagnostics.AddTraceItem(
							Reflection.MethodInfo.GetCurrentMethod, "   .Username='" & .Username & "'",
							intTRACE_INDENT, 0, False, genmTraceLineColor.clBlue, True
						)
						' The password is never written to the trace, only a mask.
						mobjDiagnostics.AddTraceItem(
							Reflection.MethodInfo.GetCurrentMethod, "   .Password=[***HIDDEN***]",
							intTRACE_INDENT, 0, False, genmTraceLineColor.clBlue, True
						)
					End If

				End With

			End If
		End If

		On Error Resume Next
		If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then _
			mobjDiagnostics.AddTraceExit(Reflection.MethodInfo.GetCurrentMethod, intTRACE_INDENT, genmTraceLineColor.clBlue)

		With Err()
			If .Number <> 0 AndAlso mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceItem(
					Reflection.MethodInfo.GetCurrentMethod,
					"Error " & .Number & ": '" & .Description
				)
			End If
		End With

	End Sub

	''' <summary>
	''' The engine's event is relayed with this connection as sender, so listeners see the profile
	''' rather than the engine.
	''' </summary>
	Private Sub mobjFtpEngine_ConnectionStatusChanged() Handles mobjFtpEngine.ConnectionStatusChanged
		On Error Resume Next
		RaiseEvent ConnectionStatusChanged(Me)
		On Error GoTo 0
	End Sub

End Class
