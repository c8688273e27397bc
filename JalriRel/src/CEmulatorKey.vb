' Holds a machine name paired with an emulator key as two string properties, and Copy fills one
' instance from another. Errors in the constructor and in Copy are passed to PrintDebugMessage
' rather than raised to the caller.
Option Strict On
Option Explicit On

'##ModelId=4A3A648C031C
<ComClass()> Public Class CEmulatorKey

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''' CLASS VARIABLE DECLARATIONS '''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Private mstrMachineName As String
	Private mstrEmulatorKey As String

    '''''''''''''''''''''''''''''''''''''''
    '''''''''' CLASS CONSTRUCTOR '''''''''
    '''''''''''''''''''''''''''''''''''''''
	Public Sub New()
		'Constructor of the class
		
		On Error GoTo ProcError
		
		' Both fields start as empty strings, so a new instance returns "" rather than Nothing
		' until a value is assigned.
		mstrMachineName = ""
		mstrEmulatorKey = ""
		
ProcExit: 
		Exit Sub
		
ProcError: 
		Call PrintDebugMessage(Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
		Resume Next
	End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''' COPY METHOD  '''''''''''''''''''''''
    '''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function Copy(ByVal objSourceEmulKey As CEmulatorKey) As Boolean

        'This funcion copies the incoming EmulatorKey structure into the class

        Dim blnResult As Boolean

        On Error GoTo ProcError

        blnResult = False

        ' A Nothing source leaves this instance untouched and makes Copy return False.
        If objSourceEmulKey Is Nothing Then
        Else
            With objSourceEmulKey

                ' Values are assigned through the property setters. Because strings are immutable,
                ' later changes to the source's properties do not affect this copy.
                EmulatorKey = .EmulatorKey
                MachineName = .MachineName

            End With

            blnResult = True
        End If

ProcExit:
        'clean up and exit
        On Error Resume Next
        Copy = blnResult
        Exit Function

ProcError:
        Call PrintDebugMessage(Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        GoTo ProcExit
    End Function
	
	Public Property EmulatorKey() As String
		Get
			EmulatorKey = mstrEmulatorKey
		End Get
		Set(ByVal Value As String)
			mstrEmulatorKey = Value
		End Set
	End Property
	
	Public Property MachineName() As String
		Get
			MachineName = mstrMachineName
		End Get
		Set(ByVal Value As String)
			mstrMachineName = Value
		End Set
	End Property
	
End Class
