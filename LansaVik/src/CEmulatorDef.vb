Option Strict Off
Option Explicit On

Imports GalvoTra

Partial Public Class CHllapiConnection

End Class

''' <summary>
''' ComClass exposes the public members to COM clients, so renaming a member or changing its
''' signature changes what those clients bind to.
''' </summary>
<ComClass()> _
Public Class CEmulatorDef

    Private mstrAlternateExeFileName As String
	Private mvenmHorizontalAlignment As genmColumnHorizontalAlignment
	Private mvenmVerticalAlignment As genmRowVerticalAlignment
	Private mstrContainerClassName As String
	Private mvenmContainerClassNameMatchType As genmClassNameMatchType
	Private mobjCtrlKeyDefs As CHllapiCtrlKeyDefs
	Private mstrDisplayClassName As String
	Private mvenmDisplayClassNameMatchType As genmClassNameMatchType
	Private mstrEmulatorName As String
	Private mvenmEmulatorType As genmEmulatorType
	Private mstrExeFileName As String
	Private mvenmLastTargetedHostType As genmHostType
	Private mstrLastTargetedShortName As String

    'this will identify whether or not to return coordinates relative to the entire
    'desktop (relative to top left of screen) or to the container or to the display...
	Private mvenmCoordinatesReturned As genmEmulCoordinates

	Private mstrHllapiFileName As String
	Private mvenmHllapiType As genmHllapiType
	Private mblnLastTargeted As Boolean
	Private mblnPComm4Default As Boolean
	Private mstrRelativeHllapiFilePath As String
	Private mblnStartupFunction As Boolean

    'the supported hosts for this emulator...
	Private mobjSupportedHosts As CSupportedHosts

    'this determines whether or not to save a relative HLLAPI file name or an absolute. Default is false for backward compatibility. 
	Private mblnUseRelativeHllapiFilePath As Boolean

    'if this is indicated, we will VERIFY that the ContainerClassName is correct...
	Private mblnVerifyContainerClassName As Boolean

    'if this is indicated, we will VERIFY that the DisplayClassName is correct...
	Private mblnVerifyDisplayClassName As Boolean

    'for some of the superior emulators, let us OPTIONALLY VERIFY, if present, that the user has specified the EXE file correctly...
	Private mblnVerifyExeFileName As Boolean

	''' <summary>
	''' Not assigned in the constructor, so a new instance holds the enum's default value until a
	''' client sets it.
	''' </summary>
	Public Property CoordinatesReturned() As genmEmulCoordinates
		Get
			CoordinatesReturned = mvenmCoordinatesReturned
		End Get
		Set(Value As genmEmulCoordinates)
			mvenmCoordinatesReturned = Value
		End Set
	End Property

	Public Property AlternateExeFileName() As String
		Get
			AlternateExeFileName = mstrAlternateExeFileName
		End Get
		Set(Value As String)
			mstrAlternateExeFileName = Value
		End Set
	End Property

	Public Property ColumnHorizontalAlignment() As genmColumnHorizontalAlignment		  '  set if we are using the last x coordinate within the cell or the first x coordinate of the next cell
		Get
			ColumnHorizontalAlignment = mvenmHorizontalAlignment
		End Get
		Set(Value As genmColumnHorizontalAlignment)
			mvenmHorizontalAlignment = Value
		End Set
	End Property

	Public Property ContainerClassName() As String		'  this i set when we FIRST targeted the various windows, so we can use it to verify every time we do a function to be sure the window has not been taken over by another instance...
		Get
			ContainerClassName = mstrContainerClassName
		End Get
		Set(Value As String)
			mstrContainerClassName = Value
		End Set
	End Property

	Public Property ContainerClassNameMatchType() As genmClassNameMatchType
		Get
			ContainerClassNameMatchType = mvenmContainerClassNameMatchType
		End Get
		Set(Value As genmClassNameMatchType)
			mvenmContainerClassNameMatchType = Value
		End Set
	End Property

	''' <summary>
	''' Read-only, so callers change key mappings on the returned object in place. Once created, the
	''' reference is never replaced, and later EmulatorType assignments set up this same object
	''' again.
	''' </summary>
	Public ReadOnly Property CtrlKeyDefs() As CHllapiCtrlKeyDefs
		Get
			CtrlKeyDefs = mobjCtrlKeyDefs
		End Get
	End Property

    'this is the class name for the display window that holds the text...we verify every time that this has not changed
    'since setting it initially, guarding against the chance of it having been taken over by another instance...
	Public Property DisplayClassName() As String
		Get
			DisplayClassName = mstrDisplayClassName
		End Get
		Set(Value As String)
			mstrDisplayClassName = Value
		End Set
	End Property

	Public Property DisplayClassNameMatchType() As genmClassNameMatchType
		Get
			DisplayClassNameMatchType = mvenmDisplayClassNameMatchType
		End Get
		Set(Value As genmClassNameMatchType)
			mvenmDisplayClassNameMatchType = Value
		End Set
	End Property

	Public Property EmulatorName() As String
		Get
			EmulatorName = mstrEmulatorName
		End Get
		Set(Value As String)
			mstrEmulatorName = Value
		End Set
	End Property

	''' <summary>
	''' The setter stores the field before running setup because the setup calls below are passed
	''' the field, not Value. Every assignment, even of the same value, reruns host and key setup on
	''' the objects already held.
	''' </summary>
	Public Property EmulatorType() As genmEmulatorType
		Get
			EmulatorType = mvenmEmulatorType
		End Get
		Set(Value As genmEmulatorType)
            'save the value for this property...
			mvenmEmulatorType = Value

			'+ Note, these objects should have been created when the object was INSTANTIATED in the 
			'first place and not here...putting in creation here for now just in case for backward compatibility...
			If mobjCtrlKeyDefs Is Nothing Then
				' This is the only place the key definitions object is created, so CtrlKeyDefs
				' returns Nothing until EmulatorType has been assigned at least once.
				mobjCtrlKeyDefs = New CHllapiCtrlKeyDefs
			End If
			If mobjSupportedHosts Is Nothing Then
				' The constructor already creates the hosts object, so this branch runs only if
				' that step did not complete. It keeps the SetupSupportedHosts call below from
				' running on Nothing.
				mobjSupportedHosts = New CSupportedHosts
			End If

            'setup default hosts for this emulator...
			mobjSupportedHosts.SetupSupportedHosts(mvenmEmulatorType)

            'setup control key definitions for the selected emulator...
			'+ Handle special case for Tandem's which have their own special way of sending Control Functions and other keys...
			If Value = genmEmulatorType.genmEmulatorType_Tandem6530Terminal OrElse Value = genmEmulatorType.genmEmulatorType_Tandem6520Terminal Then
                'setup special control definitions for the Tandem terminal window...
				'(THIS USES THE STANDARD SetupHllapiCtrlKeyDefs, BUT THEN LOADS THE SPECIAL, Tandem-only, CONTROL KEY DEFINITIONS ON TOP)...
				mobjCtrlKeyDefs.SetUpTandemHllapiCtrlKeyDefs(mvenmEmulatorType)
			Else
                'setup general control definitons...
				mobjCtrlKeyDefs.SetupHllapiCtrlKeyDefs(mvenmEmulatorType)
			End If
		End Set
	End Property

	''' <summary>
	''' Enum ToString gives the member name, e.g. "genmEmulatorType_Null" for a new instance. A
	''' value with no named member comes back as its digits.
	''' </summary>
	Public ReadOnly Property EmulatorTypeAsString() As String
		Get
            'return the value for this property...
			EmulatorTypeAsString = mvenmEmulatorType.ToString
		End Get
	End Property

	Public Property ExeFileName() As String
		Get
            'returns the value for this property...
			ExeFileName = mstrExeFileName
		End Get
		Set(Value As String)
            'sets the value for this property...
			mstrExeFileName = Value
		End Set
	End Property

	Public Property HllapiFileName() As String
		Get
            'returns the value for this property...
			HllapiFileName = mstrHllapiFileName
		End Get
		Set(Value As String)
            'sets the value for this property...
			mstrHllapiFileName = Value
		End Set
	End Property

	Public Property HllapiType() As genmHllapiType
		Get
            'returns the value for this property...
			HllapiType = mvenmHllapiType
		End Get
		Set(Value As genmHllapiType)
            'sets the value for this property...
			mvenmHllapiType = Value
		End Set
	End Property

	''' <summary>
	''' Same rule as EmulatorTypeAsString: a new instance returns "genmHllapiType_Null".
	''' </summary>
	Public ReadOnly Property HllapiTypeAsString() As String
		Get
            'return the value for this property...
			HllapiTypeAsString = mvenmHllapiType.ToString
		End Get
	End Property

	Public Property PComm4Default() As Boolean
		Get
            'returns the value for this property...
			PComm4Default = mblnPComm4Default
		End Get
		Set(Value As Boolean)
            'sets the value for this property...
			mblnPComm4Default = Value
		End Set
	End Property

	''' <summary>
	''' Stored apart from UseRelativeHllapiFilePath and HllapiFileName. Nothing in this class
	''' derives one of these from another, so each must be set on its own.
	''' </summary>
	Public Property RelativeHLLAPIFilePath() As String
		Get
            'returns the value for this property...
			RelativeHLLAPIFilePath = mstrRelativeHllapiFilePath
		End Get
		Set(Value As String)
            'sets the value for this property...
			mstrRelativeHllapiFilePath = Value
		End Set
	End Property

	Public Property RowVerticalAlignment() As genmRowVerticalAlignment
		Get
			RowVerticalAlignment = mvenmVerticalAlignment
		End Get
		Set(Value As genmRowVerticalAlignment)
			mvenmVerticalAlignment = Value
		End Set
	End Property

	Public Property StartupFunction() As Boolean
		Get
            'returns the value for this property...
			StartupFunction = mblnStartupFunction
		End Get
		Set(Value As Boolean)
            'sets the value for this property...
			mblnStartupFunction = Value
		End Set
	End Property

	''' <summary>
	''' Created in the constructor and never replaced. Host setup triggered by EmulatorType acts on
	''' this same object, so references a caller already holds see those changes.
	''' </summary>
	Public ReadOnly Property SupportedHosts() As CSupportedHosts
		Get
			SupportedHosts = mobjSupportedHosts
		End Get
	End Property

    'this determines whether or not to save a relative HLLAPI file name or an absolute. Default is false for backward compatibility. 
	Public Property UseRelativeHllapiFilePath() As Boolean
		Get
			UseRelativeHllapiFilePath = mblnUseRelativeHllapiFilePath
		End Get
		Set(Value As Boolean)
			mblnUseRelativeHllapiFilePath = Value
		End Set
	End Property

	Public Property VerifyContainerClassName() As Boolean
		Get
			VerifyContainerClassName = mblnVerifyContainerClassName
		End Get
		Set(Value As Boolean)
			mblnVerifyContainerClassName = Value
		End Set
	End Property

	Public Property VerifyDisplayClassName() As Boolean
		Get
			VerifyDisplayClassName = mblnVerifyDisplayClassName
		End Get
		Set(Value As Boolean)
			mblnVerifyDisplayClassName = Value
		End Set
	End Property

	Public Property VerifyExeFileName() As Boolean
		Get
            'returns the value for this property...
			VerifyExeFileName = mblnVerifyExeFileName
		End Get
		Set(Value As Boolean)
            'sets the value for this property...
			mblnVerifyExeFileName = Value
		End Set
	End Property

	Public Sub New()
		Try

            ' Strings start as String.Empty rather than Nothing, so COM clients that read them
            ' before setting them get an empty string.
            mstrAlternateExeFileName = String.Empty
			mstrContainerClassName = String.Empty
			mstrDisplayClassName = String.Empty
			mstrEmulatorName = String.Empty
			' Assigning the field directly, not the property, skips host and key setup. A new
			' instance therefore has no key definitions until EmulatorType is set.
			mvenmEmulatorType = genmEmulatorType.genmEmulatorType_Null
			mstrExeFileName = String.Empty
			mstrHllapiFileName = String.Empty
			mvenmHllapiType = genmHllapiType.genmHllapiType_Null
			' If we are using the last x coordinate within the cell or the first x coordinate of the next cell
			mvenmHorizontalAlignment = genmColumnHorizontalAlignment.genmColumnHorizontalAlignment_Null
			mblnPComm4Default = False
			mstrRelativeHllapiFilePath = String.Empty
			mblnStartupFunction = False
			' holds default hosts for that emulator
			mobjSupportedHosts = New CSupportedHosts
			mblnUseRelativeHllapiFilePath = False
			mblnVerifyContainerClassName = False
			mblnVerifyDisplayClassName = False
			' Exe name verification is the only check on by default. Both class name checks start
			' off, and both match types start as exact, so turning a check on without changing its
			' match type means an exact comparison.
			mblnVerifyExeFileName = True
			' If we are using the last y coordinate within the cell or the first y coordinate of the next cell
			mvenmVerticalAlignment = genmRowVerticalAlignment.genmRowVerticalAlignment_Null
			' Used to determine if Startup Utility needs to verify the Container Name
			mvenmContainerClassNameMatchType = genmClassNameMatchType.genmClassMatchTypeExact
			' Used to determine if Startup Utility needs to verify the Display Name
			mvenmDisplayClassNameMatchType = genmClassNameMatchType.genmClassMatchTypeExact
			' Used to determine if the Emulator definition is the one selected in the start up utility
			mblnLastTargeted = False

		Catch ex As Exception

		End Try
	End Sub

End Class
