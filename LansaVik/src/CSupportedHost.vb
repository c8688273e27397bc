' Holds one host entry: display name, host type, session parameter string and extra row count, all
' as plain read/write properties. The constructor sets the name "Unknown", the null host type,
' empty parameters and zero rows. CSupportedHosts.AddHostType then overwrites all four.
Option Strict Off
Option Explicit On
<ComClass()> _
Public Class CSupportedHost
	
	Private mintAdditionalRows As Integer
	Private mstrHostName As String
	Private mvenmHostType As GalvoTra.genmHostType
	Private mstrSessionParams As String
	
	Public Property AdditionalRows() As Integer
		Get
			AdditionalRows = mintAdditionalRows
		End Get
		Set(ByVal Value As Integer)
			mintAdditionalRows = Value
		End Set
	End Property
	
	
	Public Property HostName() As String
		Get
			HostName = mstrHostName
		End Get
		Set(ByVal Value As String)
			mstrHostName = Value
		End Set
	End Property
	
	
	Public Property HostType() As GalvoTra.genmHostType
		Get
			HostType = mvenmHostType
		End Get
		Set(ByVal Value As GalvoTra.genmHostType)
			mvenmHostType = Value
		End Set
	End Property
	
	
	Public Property SessionParams() As String
		Get
			SessionParams = mstrSessionParams
		End Get
		Set(ByVal Value As String)
			mstrSessionParams = Value
		End Set
	End Property
	
	Public Sub New()
		On Error GoTo ErrHandler
		
		mstrHostName = "Unknown"
		mvenmHostType = GalvoTra.genmHostType.gintHostTypeNull
		mstrSessionParams = ""
		
		Exit Sub
		
' Logs the error and resumes at the next statement, so the constructor still finishes and the
' later defaults are still set.
ErrHandler: 
		Call PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
		Resume Next
		
	End Sub
End Class
