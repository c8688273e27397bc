' Keeps a collection of carrier definitions, each pairing a carrier enum value with a display
' name, a region and an address format that contains the "[PHONE]" token where a number goes. The
' constructor fills it by calling SetupPhoneCarrierDefs, which passes each entry to
' AddPhoneCarrierDef, and that stores it under the text of its carrier enum value. Lookups by
' position or key return Nothing for a missing entry instead of raising. Copy rebuilds entries
' from another instance and keys them the same way. Errors are swallowed, and they are traced only
' when Diagnostics is set and tracing is on.
#Region "Compiler Options..."

Option Strict On
Option Explicit On

#End Region

#Region "Imports..."

Imports FTCollection
Imports EvlaRo
Imports GalvoTra

#End Region

<ComClass()> Public Class CPhoneCarrierDefs
	Inherits CGeneric_Collection

#Region "Declarations..."

	''' <summary>
	''' Optional tracer that every error path checks for Nothing before use. It is still Nothing
	''' while the constructor runs, so errors raised during the initial setup are never traced.
	''' </summary>
	Private mobjDiagnostics As CDiag

	Public Overloads Overrides ReadOnly Property Count() As Integer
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
	''' Returns Nothing for a missing position, so callers must test the result rather than catch an
	''' error.
	''' </summary>
	Default Public ReadOnly Property PhoneCarrierDef(ByVal intPositionIndex As Integer) As CPhoneCarrierDef
		Get
			If MyBase.ItemExists(intPositionIndex) Then
				PhoneCarrierDef = CType(MyBase.ItemByIndex(intPositionIndex), CPhoneCarrierDef)
			Else
				PhoneCarrierDef = Nothing
			End If

		End Get
	End Property

	''' <summary>
	''' The key is CStr of the carrier enum value, so it is the numeric text of that value, not the
	''' carrier's display name.
	''' </summary>
	Default Public ReadOnly Property PhoneCarrierDef(ByVal strKey As String) As CPhoneCarrierDef
		Get
			If MyBase.ItemExists(strKey) Then
				PhoneCarrierDef = CType(MyBase.ItemByKey(strKey), CPhoneCarrierDef)
			Else
				PhoneCarrierDef = Nothing
			End If

		End Get
	End Property

	Public ReadOnly Property PHONE_NUMBER_TOKEN() As String
		Get
			PHONE_NUMBER_TOKEN = mstrPHONE_NUMBER_TOKEN
		End Get
	End Property

	''' <summary>
	''' Same lookup as the integer default property, for callers that cannot use a default member.
	''' </summary>
	Public ReadOnly Property Item(ByVal intPositionIndex As Integer) As CPhoneCarrierDef
		Get
			If MyBase.ItemExists(intPositionIndex) Then
				Item = CType(MyBase.ItemByIndex(intPositionIndex), CPhoneCarrierDef)
			Else
				Item = Nothing
			End If

		End Get
	End Property

	''' <summary>
	''' Same lookup as the string default property, and it also returns Nothing for an unknown key.
	''' </summary>
	Public ReadOnly Property ItemByStrKey(ByVal strKey As String) As CPhoneCarrierDef
		Get
			If MyBase.ItemExists(strKey) Then
				ItemByStrKey = CType(MyBase.ItemByKey(strKey), CPhoneCarrierDef)
			Else
				ItemByStrKey = Nothing
			End If

		End Get
	End Property

	Public ReadOnly Property ItemExistsByKey(ByVal strKey As String) As Boolean
		Get
			ItemExistsByKey = MyBase.ItemExists(strKey)
		End Get
	End Property

	Public ReadOnly Property ItemExistsByPosIndex(ByVal intPositionIndex As Integer) As Boolean
		Get
			ItemExistsByPosIndex = MyBase.ItemExists(intPositionIndex)
		End Get
	End Property

	''' <summary>
	''' Field initializers run before the body of New, so the token is already set when
	''' SetupPhoneCarrierDefs builds the formats from it.
	''' </summary>
	Private mstrPHONE_NUMBER_TOKEN As String = "[PHONE]"

#End Region

#Region "Methods..."

	Public Sub New()
		Try

			SetupPhoneCarrierDefs()

		Catch excep As Exception

		End Try
	End Sub

	Public Overloads Overrides Sub Clear()
		Try
			MyBase.Clear()

		Catch excep As Exception

		End Try
	End Sub

	''' <summary>
	''' Clones every source entry into a new CPhoneCarrierDef. If the destination is not cleared
	''' first, the entries the constructor added stay in place, and the copies are added under the
	''' same kind of keys.
	''' </summary>
	Public Sub Copy(ByRef objSourceObjects As CPhoneCarrierDefs, ByVal blnClearDestinationBefCopy As Boolean)
		On Error GoTo ErrorHandler
		Dim objDestPhoneCarrierDef As CPhoneCarrierDef

		If (objSourceObjects Is Nothing) Then
			If (Not (mobjDiagnostics) Is Nothing) Then
				If (mobjDiagnostics.IsTraceOn) Then
					mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Incoming objSourceObjects (CPhoneCarrierDefs) is NOTHING -> Exit Funct", 0, 0, False, genmTraceLineColor.genmNormalText, True, False)
				End If
			End If
			Exit Sub
		End If

		If (blnClearDestinationBefCopy) Then
			Clear()
		End If

		' An error from any Add is traced, and Resume Next then continues with the following
		' statement, so the remaining entries are still copied.
		For Each objSourcePhoneCarrierDef As CPhoneCarrierDef In objSourceObjects
			objDestPhoneCarrierDef = New CPhoneCarrierDef
			objDestPhoneCarrierDef.Copy(objSourcePhoneCarrierDef)
			MyBase.Add(objDestPhoneCarrierDef, CStr(objDestPhoneCarrierDef.PhoneCarrier))
		Next

		' Switched before cleanup so that nothing after the loop can jump back into the handler.
		On Error Resume Next

		objDestPhoneCarrierDef = Nothing

		Exit Sub

ErrorHandler:
		Dim intErrNum As Integer
		Dim strErrDesc As String

		intErrNum = Err.Number
		strErrDesc = Err.Description
		If Not (mobjDiagnostics Is Nothing) Then
			If (mobjDiagnostics.IsTraceOn) Then
				mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 0, genmTraceLineColor.genmErrorText)
			End If
		End If
		Resume Next

	End Sub

	''' <summary>
	''' Keyed by CStr of the enum value, which is the same key form that Copy and the string lookups
	''' use.
	''' </summary>
	Sub AddPhoneCarrierDef(ByVal strCarrierName As String, ByVal venmPhoneCarrier As genmPhoneCarrier, ByVal venmPhoneCarrierRegion As genmPhoneCarrierRegion, ByVal strFormat As String)

		Dim mobjPhoneCarrierDef As CPhoneCarrierDef = Nothing

		On Error GoTo ErrorHandler

		mobjPhoneCarrierDef = New CPhoneCarrierDef
		With mobjPhoneCarrierDef
			.Name = strCarrierName
			.PhoneCarrier = venmPhoneCarrier
			.Region = venmPhoneCarrierRegion
			.Format = strFormat
		End With
		MyBase.Add(mobjPhoneCarrierDef, CStr(venmPhoneCarrier))

		On Error Resume Next

		mobjPhoneCarrierDef = Nothing

		Exit Sub

ErrorHandler:
		Dim intErrNum As Integer
		Dim strErrDesc As String

		intErrNum = Err.Number
		strErrDesc = Err.Description
		If Not (mobjDiagnostics Is Nothing) Then
			If (mobjDiagnostics.IsTraceOn) Then
				mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 0, genmTraceLineColor.genmErrorText)
			End If
		End If
		Resume Next

	End Sub

	''' <summary>
	''' Runs once from the constructor. Because each Add goes through AddPhoneCarrierDef's own
	''' handler, a failing entry does not stop the entries after it.
	''' </summary>
	Public Sub SetupPhoneCarrierDefs()
		On Error GoTo ErrorHandler

		AddPhoneCarrierDef("Alltel", genmPhoneCarrier.genmPhoneCarrier_Alltel, genmPhoneCarrierRegion.genmPhoneCarrierRegion_US, mstrPHONE_NUMBER_TOKEN & "@message.alltel.com")
		AddPhoneCarrierDef("AT&T", genmPhoneCarrier.genmPhoneCarrier_ATT, genmPhoneCarrierRegion.genmPhoneCarrierRegion_US, mstrPHONE_NUMBER_TOKEN & "@txt.att.net")
		AddPhoneCarrierDef("Boost Mobile", genmPhoneCarrier.genmPhoneCarrier_BoostMobile, genmPhoneCarrierRegion.genmPhoneCarrierRegion_US, mstrPHONE_NUMBER_TOKEN & "@myboostmobile.com")
		AddPhoneCarrierDef("Cingular", genmPhoneCarrier.genmPhoneCarrier_Cingular, genmPhoneCarrierRegion.genmPhoneCarrierRegion_US, mstrPHONE_NUMBER_TOKEN & "@cingularme.com")
		AddPhoneCarrierDef("Cricket", genmPhoneCarrier.genmPhoneCarrier_Cricket, genmPhoneCarrierRegion.genmPhoneCarrierRegion_US, mstrPHONE_NUMBER_TOKEN & "@sms.mycricket.com")
		AddPhoneCarrierDef("MetroPCS", genmPhoneCarrier.genmPhoneCarrier_MetroPCS, genmPhoneCarrierRegion.genmPhoneCarrierRegion_US, mstrPHONE_NUMBER_TOKEN & "@mymetropcs.com")
		AddPhoneCarrierDef("Nextel", genmPhoneCarrier.genmPhoneCarrier_Nextel, genmPhoneCarrierRegion.genmPhoneCarrierRegion_US, mstrPHONE_NUMBER_TOKEN & "@messaging.nextel.com")
		AddPhoneCarrierDef("Sprint", genmPhoneCarrier.genmPhoneCarrier_Sprint, genmPhoneCarrierRegion.genmPhoneCarrierRegion_US, mstrPHONE_NUMBER_TOKEN & "@messaging.sprintpcs.com")
		AddPhoneCarrierDef("TracFone", genmPhoneCarrier.genmPhoneCarrier_TracFone, genmPhoneCarrierRegion.genmPhoneCarrierRegion_US, mstrPHONE_NUMBER_TOKEN & "@mmst5.tracfone.com")
		' This format puts a literal 1 before the token, so the substituted number gets a leading
		' 1.
		AddPhoneCarrierDef("T-Mobile", genmPhoneCarrier.genmPhoneCarrier_TMobile, genmPhoneCarrierRegion.genmPhoneCarrierRegion_US, "1" & mstrPHONE_NUMBER_TOKEN & "@tmomail.net")
		AddPhoneCarrierDef("US Cellular", genmPhoneCarrier.genmPhoneCarrier_USCellular, genmPhoneCarrierRegion.genmPhoneCarrierRegion_US, mstrPHONE_NUMBER_TOKEN & "@email.uscc.net")
		AddPhoneCarrierDef("Verizon", genmPhoneCarrier.genmPhoneCarrier_Verizon, genmPhoneCarrierRegion.genmPhoneCarrierRegion_US, mstrPHONE_NUMBER_TOKEN & "@vtext.com")
		AddPhoneCarrierDef("Virgin Mobile", genmPhoneCarrier.genmPhoneCarrier_VirginMobile, genmPhoneCarrierRegion.genmPhoneCarrierRegion_US, mstrPHONE_NUMBER_TOKEN & "@vmobl.com")
		' The catch-all entry's format is only the token, so substituting a number gives back the
		' bare number.
		AddPhoneCarrierDef("(Other)", genmPhoneCarrier.genmPhoneCarrier_Other, genmPhoneCarrierRegion.genmPhoneCarrierRegion_Unknown, mstrPHONE_NUMBER_TOKEN)

		On Error Resume Next

		Exit Sub

ErrorHandler:
		Dim intErrNum As Integer
		Dim strErrDesc As String

		intErrNum = Err.Number
		strErrDesc = Err.Description
		If Not (mobjDiagnostics Is Nothing) Then
			If (mobjDiagnostics.IsTraceOn) Then
				mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 0, genmTraceLineColor.genmErrorText)
			End If
		End If
		Resume Next

	End Sub

#End Region

End Class
