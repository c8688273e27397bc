' Builds and queries the list of host types that a given emulator type supports.
' SetupSupportedHosts clears the list and adds one CSupportedHost for each host family the
' emulator matches, and each entry gets its extra row count from SetupAdditionalRows. Entries can
' then be found by position, by key or by host type, or reduced to a display name; the first entry
' with a matching type wins. Errors in these methods are logged through PrintDebugMessage and
' execution resumes at the next statement instead of raising.
Option Strict Off
Option Explicit On

Imports EvlaRo.CDiag
Imports FTCollection.CGeneric_Collection
<ComClass()> _
Public Class CSupportedHosts
	Inherits FTCollection.CGeneric_Collection
	
	Public Overrides ReadOnly Property Count() As Integer
		Get
			Count = MyBase.Count
		End Get
	End Property
	
	Default Public ReadOnly Property [HostType](ByVal intPositionIndex As Integer) As CSupportedHost
		Get
			If ItemExists(intPositionIndex) Then
				HostType = ItemByIndex(intPositionIndex)
			Else
				HostType = Nothing
			End If
			
		End Get
	End Property
	
	Default Public ReadOnly Property [HostType](ByVal strKey As String) As CSupportedHost
		Get
			If ItemExists(strKey) Then
				HostType = ItemByKey(strKey)
			Else
				HostType = Nothing
			End If
			
		End Get
	End Property
	
	''' <summary>
	''' Scans positions 1 to Count in order and stops at the first entry whose HostType matches.
	''' With no match the result is Nothing; with an empty collection the loop body never runs.
	''' </summary>
	Default Public ReadOnly Property [HostType](ByVal venmHostType As GalvoTra.genmHostType) As CSupportedHost
		Get
			
			Dim objSupHost As CSupportedHost = Nothing
			Dim intLoop As Integer
			Dim blnFound As Boolean = False
			
			With Me
				
				For intLoop = 1 To MyBase.Count
					
					If ItemExists(intLoop) Then
						objSupHost = ItemByIndex(intLoop)
					End If
					
					If objSupHost.HostType = venmHostType Then
						blnFound = True
						Exit For
					End If
					
				Next intLoop
				
				' The loop leaves objSupHost holding the last entry it checked, so on a miss it is
				' reset here to return Nothing rather than that unrelated entry.
				If Not blnFound And Not objSupHost Is Nothing Then
					objSupHost = Nothing
				End If
				
				HostType = objSupHost
				
			End With
			
		End Get
	End Property
	
	Public ReadOnly Property Item(ByVal intPositionIndex As Integer) As CSupportedHost
		Get
			
			If ItemExists(intPositionIndex) Then
				Item = ItemByIndex(intPositionIndex)
			Else
				Item = Nothing
			End If
			
		End Get
	End Property
	
	''' <summary>
	''' Creates a new host entry, copies the four arguments onto it and appends it with the base
	''' Add. No key is passed and no check is made for an existing entry of the same type, so
	''' calling this twice stores two entries.
	''' </summary>
	Public Sub AddHostType(ByVal strHostName As String, ByVal venmHostType As GalvoTra.genmHostType, ByVal strSessionParams As String, ByVal intAdditionalRows As Integer)
		On Error GoTo ErrHandler
		
		Dim objSuppHost As CSupportedHost
		
		objSuppHost = New CSupportedHost
		
		With objSuppHost
			.AdditionalRows = intAdditionalRows
			.HostName = strHostName
			.HostType = venmHostType
			.SessionParams = strSessionParams
		End With
		
		Call Add(objSuppHost)
		
		' From here, errors are ignored rather than sent to ErrHandler.
		On Error Resume Next
		
		If Not objSuppHost Is Nothing Then
			objSuppHost = Nothing
		End If
		
		Exit Sub
		
ErrHandler: 
		Call PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
		Resume Next
		
	End Sub
	
	Public Overrides Sub Clear()
		Try
			
			MyBase.Clear()
			
		Catch objError As System.Exception
		End Try
		
	End Sub
	
	''' <summary>
	''' Preset to "Unknown", so an unmatched type or an empty collection returns that name;
	''' otherwise the first matching entry's HostName is returned.
	''' </summary>
	Public Function GetHostNameFromHostType(ByVal venmHostType As GalvoTra.genmHostType) As String
		On Error GoTo ErrHandler
		
		Dim objSupHost As CSupportedHost
		
		GetHostNameFromHostType = "Unknown"
		
		For	Each objSupHost In Me
			If objSupHost.HostType = venmHostType Then
				GetHostNameFromHostType = objSupHost.HostName
				Exit For
			End If
		Next objSupHost
		
		On Error Resume Next
		
		Exit Function
		
ErrHandler: 
		Call PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
		Resume Next
		
	End Function
	
	''' <summary>
	''' Same first-match scan as GetHostNameFromHostType, but returns the entry itself, or Nothing
	''' when no entry matches.
	''' </summary>
	Public Function GetSupportedHostFromHostType(ByVal venmHostType As GalvoTra.genmHostType) As CSupportedHost
		On Error GoTo ErrHandler
		
		Dim objSupHost As CSupportedHost
		
		GetSupportedHostFromHostType = Nothing
		
		For	Each objSupHost In Me
			If objSupHost.HostType = venmHostType Then
				GetSupportedHostFromHostType = objSupHost
				Exit For
			End If
		Next objSupHost
		
		Exit Function
		
ErrHandler: 
		Call PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
		Resume Next
		
	End Function
	
	''' <summary>
	''' Replaces the list with the host types the emulator supports. The null emulator type exits
	''' before Clear, so it leaves the current entries unchanged.
	''' </summary>
	Public Sub SetupSupportedHosts(ByVal venmEmulatorType As GalvoTra.genmEmulatorType)
		On Error GoTo ErrHandler
		
		Dim intAdditionalRows As Integer
		
		If venmEmulatorType = GalvoTra.genmEmulatorType.gintEmulatorTypeNull Then
			Exit Sub
		End If
		
		Call Clear()
		
		' The four Select blocks are independent, so one emulator can add several entries, always
		' in the order Mainframe, AS400, Tandem, Unix. For example, OpenConnect matches the first,
		' second and fourth blocks and gets three entries, while TandemVISTA gets only the Tandem
		' entry.
		Select Case venmEmulatorType
			Case GalvoTra.genmEmulatorType.gintEmulatorTypeHummingbird3270, GalvoTra.genmEmulatorType.gintEmulatorTypeComtext3270, GalvoTra.genmEmulatorType.gintEmulatorTypeTeem3270, GalvoTra.genmEmulatorType.gintEmulatorTypeWRQReflection, GalvoTra.genmEmulatorType.gintEmulatorTypeNewMoon6030, GalvoTra.genmEmulatorType.gintEmulatorTypeCbitz3270, GalvoTra.genmEmulatorType.gintEmulatorTypeNewMoon6090, GalvoTra.genmEmulatorType.gintEmulatorTypeOpenConnect, GalvoTra.genmEmulatorType.gintEmulatorTypeSmith3270
				intAdditionalRows = SetupAdditionalRows(venmEmulatorType, GalvoTra.genmHostType.gintHostTypeMainframe)
				Call AddHostType("3270 (Mainframe)", GalvoTra.genmHostType.gintHostTypeMainframe, "CONLOG,TWAIT,NOEAB,NORESET,FPAUSE,OLDOIA", intAdditionalRows)
		End Select
		
		' Hummingbird3270 appears in this list as well as the mainframe one, so it receives an
		' AS400 entry too, with 2 extra rows.
		Select Case venmEmulatorType
			Case GalvoTra.genmEmulatorType.gintEmulatorTypeHummingbird3270, GalvoTra.genmEmulatorType.gintEmulatorTypeTeem5250, GalvoTra.genmEmulatorType.gintEmulatorTypeCbitz5250, GalvoTra.genmEmulatorType.gintEmulatorTypeComtext5250, GalvoTra.genmEmulatorType.gintEmulatorTypeWRQReflectionPC, GalvoTra.genmEmulatorType.gintEmulatorTypeWRQReflection, GalvoTra.genmEmulatorType.gintEmulatorTypeNewMoon6030, GalvoTra.genmEmulatorType.gintEmulatorTypeNewMoon6040, GalvoTra.genmEmulatorType.gintEmulatorTypeOpenConnect
				intAdditionalRows = SetupAdditionalRows(venmEmulatorType, GalvoTra.genmHostType.gintHostTypeAS400)
				Call AddHostType("5250 (AS/400)", GalvoTra.genmHostType.gintHostTypeAS400, "CONLOG,TWAIT,NOEAB,NORESET,FPAUSE,OLDOIA", intAdditionalRows)
		End Select
		
		Select Case venmEmulatorType
			Case GalvoTra.genmEmulatorType.gintEmulatorTypeTandemVISTA, GalvoTra.genmEmulatorType.gintEmulatorTypeHummingbird6530
				intAdditionalRows = SetupAdditionalRows(venmEmulatorType, GalvoTra.genmHostType.gintHostTypeTandem)
				Call AddHostType("Tandem 6530", GalvoTra.genmHostType.gintHostTypeTandem, "TWAIT,NOEAB,FPAUSE", intAdditionalRows)
		End Select
		
		' For OpenConnect with Unix, SetupAdditionalRows has no Unix branch, so the row count
		' stays 0.
		Select Case venmEmulatorType
			Case GalvoTra.genmEmulatorType.gintEmulatorTypeAttachMate, GalvoTra.genmEmulatorType.gintEmulatorTypeOpenConnect, GalvoTra.genmEmulatorType.gintEmulatorTypeNetsoft3270
				intAdditionalRows = SetupAdditionalRows(venmEmulatorType, GalvoTra.genmHostType.gintHostTypeUnix)
				Call AddHostType("Unix", GalvoTra.genmHostType.gintHostTypeUnix, "CONLOG,NOEAB,FPAUSE", intAdditionalRows)
		End Select
		
		Exit Sub
		
ErrHandler: 
		Call PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
		Resume Next
		
	End Sub
	
	''' <summary>
	''' Looks up extra rows for an emulator and host pair. A pair with no matching inner Case keeps
	''' the starting value 0, and so does any emulator not listed. For example, NewMoon6030 gives 1
	''' for Mainframe and 2 for AS400, and the Unix-only emulators give 1 for Unix.
	''' </summary>
	Private Function SetupAdditionalRows(ByVal venmEmulatorType As GalvoTra.genmEmulatorType, ByVal venmHostType As GalvoTra.genmHostType) As Integer
		
		Dim lngError As Integer
		Dim strError As String
		Dim intReservedRows As Integer = 0
		
		On Error GoTo ErrHandler
		
		Select Case venmEmulatorType
			Case GalvoTra.genmEmulatorType.gintEmulatorTypeNewMoon6040
				
				Select Case venmHostType
					Case GalvoTra.genmHostType.gintHostTypeAS400
						intReservedRows = 0
				End Select
			Case GalvoTra.genmEmulatorType.gintEmulatorTypeNewMoon6090
				
				Select Case venmHostType
					Case GalvoTra.genmHostType.gintHostTypeMainframe
						intReservedRows = 0
				End Select
			Case GalvoTra.genmEmulatorType.gintEmulatorTypeTandemVISTA
				
				Select Case venmHostType
					Case GalvoTra.genmHostType.gintHostTypeTandem
						intReservedRows = 1
				End Select
			Case GalvoTra.genmEmulatorType.gintEmulatorTypeNewMoon6030
				
				Select Case venmHostType
					Case GalvoTra.genmHostType.gintHostTypeMainframe
						intReservedRows = 1
					Case GalvoTra.genmHostType.gintHostTypeAS400
						intReservedRows = 2
				End Select
			Case GalvoTra.genmEmulatorType.gintEmulatorTypeOpenConnect
				
				Select Case venmHostType
					Case GalvoTra.genmHostType.gintHostTypeMainframe
						intReservedRows = 0
					Case GalvoTra.genmHostType.gintHostTypeAS400
						intReservedRows = 0
				End Select
			Case GalvoTra.genmEmulatorType.gintEmulatorTypeCbitz5250
				
				Select Case venmHostType
					Case GalvoTra.genmHostType.gintHostTypeAS400
						intReservedRows = 0
				End Select
			Case GalvoTra.genmEmulatorType.gintEmulatorTypeWRQReflection
				
				Select Case venmHostType
					Case GalvoTra.genmHostType.gintHostTypeMainframe
						intReservedRows = 1
					Case GalvoTra.genmHostType.gintHostTypeAS400
						intReservedRows = 2
				End Select
			Case GalvoTra.genmEmulatorType.gintEmulatorTypeCbitz3270
				
				Select Case venmHostType
					Case GalvoTra.genmHostType.gintHostTypeMainframe
						intReservedRows = 0
				End Select
			Case GalvoTra.genmEmulatorType.gintEmulatorTypeHummingbird6530
				
				Select Case venmHostType
					Case GalvoTra.genmHostType.gintHostTypeTandem
						intReservedRows = 1
				End Select
			Case GalvoTra.genmEmulatorType.gintEmulatorTypeHummingbird3270
				
				Select Case venmHostType
					Case GalvoTra.genmHostType.gintHostTypeMainframe
						intReservedRows = 2
					Case GalvoTra.genmHostType.gintHostTypeAS400
						intReservedRows = 2
				End Select
			Case GalvoTra.genmEmulatorType.gintEmulatorTypeWRQReflectionPC
				
				Select Case venmHostType
					Case GalvoTra.genmHostType.gintHostTypeAS400
						intReservedRows = 1
				End Select
			Case GalvoTra.genmEmulatorType.gintEmulatorTypeTeem5250
				
				Select Case venmHostType
					Case GalvoTra.genmHostType.gintHostTypeAS400
						intReservedRows = 1
				End Select
			Case GalvoTra.genmEmulatorType.gintEmulatorTypeComtext5250
				
				Select Case venmHostType
					Case GalvoTra.genmHostType.gintHostTypeAS400
						intReservedRows = 1
				End Select
			Case GalvoTra.genmEmulatorType.gintEmulatorTypeTeem3270
				
				Select Case venmHostType
					Case GalvoTra.genmHostType.gintHostTypeMainframe
						intReservedRows = 0
				End Select
			Case GalvoTra.genmEmulatorType.gintEmulatorTypeComtext3270
				
				Select Case venmHostType
					Case GalvoTra.genmHostType.gintHostTypeMainframe
						intReservedRows = 0
				End Select
			Case GalvoTra.genmEmulatorType.gintEmulatorTypeAttachMate, GalvoTra.genmEmulatorType.gintEmulatorTypeNetsoft3270
				
				Select Case venmHostType
					Case GalvoTra.genmHostType.gintHostTypeUnix
						intReservedRows = 1
				End Select
			Case GalvoTra.genmEmulatorType.gintEmulatorTypeSmith3270
				
				Select Case venmHostType
					Case GalvoTra.genmHostType.gintHostTypeMainframe
						intReservedRows = 2
				End Select
			' Sets the same value as the initializer, so unlisted emulators return 0.
			Case Else
				intReservedRows = 0
		End Select
		
		On Error Resume Next
		
		SetupAdditionalRows = intReservedRows
		
		Exit Function
		
' Logs the error and resumes at the next statement, so the function still returns whatever
' intReservedRows holds, 0 by default.
ErrHandler: 
		lngError = Err.Number
		strError = Err.Description
		
		Call PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), lngError, strError)
		Resume Next
		
	End Function
End Class
