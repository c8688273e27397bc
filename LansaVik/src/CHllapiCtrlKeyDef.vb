' Describes a single HLLAPI control key: its description, key, mnemonic and name strings, a
' generic key type, and an optional Tandem-specific key type. New defaults the generic type to the
' function-key type and marks the key as non-Tandem. IsTandem is read-only and becomes True once
' TandemCtrlKeyType is assigned.
Option Strict Off
Option Explicit On

Imports GalvoTra

<ComClass()> Public Class CHllapiCtrlKeyDef
	Private mstrCtrlKeyDescription As String
	Private mstrCtrlKeyKey As String
	Private mstrCtrlKeyMnemonic As String
	Private mstrCtrlKeyName As String
	Private mvenmCtrlKeyType As genmCtrlKeyType
	Private mvenmTandemCtrlKeyType As genmTandemCtrlKeyType
	Private mblnIsTandemEmulator As Boolean

	Public Property CtrlKeyDescription() As String
		Get
			CtrlKeyDescription = mstrCtrlKeyDescription
		End Get
		Set(ByVal Value As String)
			mstrCtrlKeyDescription = Value
		End Set
	End Property

	Public Property CtrlKeyKey() As String
		Get
			CtrlKeyKey = mstrCtrlKeyKey
		End Get
		Set(ByVal Value As String)
			mstrCtrlKeyKey = Value
		End Set
	End Property

	Public Property CtrlKeyMnemonic() As String
		Get
			CtrlKeyMnemonic = mstrCtrlKeyMnemonic
		End Get
		Set(ByVal Value As String)
			mstrCtrlKeyMnemonic = Value
		End Set
	End Property

	Public Property CtrlKeyName() As String
		Get
			CtrlKeyName = mstrCtrlKeyName
		End Get
		Set(ByVal Value As String)
			mstrCtrlKeyName = Value
		End Set
	End Property

	Public Property CtrlKeyType() As genmCtrlKeyType
		Get
			CtrlKeyType = mvenmCtrlKeyType
		End Get
		Set(ByVal Value As genmCtrlKeyType)
			mvenmCtrlKeyType = Value
		End Set
	End Property

	''' <summary>
	''' Nothing in this class sets this flag back to False, so it stays True once TandemCtrlKeyType
	''' has been assigned.
	''' </summary>
	Public ReadOnly Property IsTandem() As Boolean
		Get
			IsTandem = mblnIsTandemEmulator
		End Get
	End Property

	Public Property TandemCtrlKeyType() As genmTandemCtrlKeyType
		Get
			TandemCtrlKeyType = mvenmTandemCtrlKeyType
		End Get
		Set(ByVal Value As genmTandemCtrlKeyType)
			mvenmTandemCtrlKeyType = Value
			' Assigning any Tandem key type, even the enum's default value, marks the key as
			' belonging to a Tandem emulator.
			mblnIsTandemEmulator = True
		End Set
	End Property

	Public Sub New()
		'set defaults
		Try
			mvenmCtrlKeyType = genmCtrlKeyType.genmCtrlKeyType_Function
			mblnIsTandemEmulator = False
		Catch exException As System.Exception

		End Try
	End Sub

End Class
