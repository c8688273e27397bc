' Sends a single email in one call by creating a CEmailMessage, passing it the caller's settings
' and then asking it to send. The CDiag set on this object is handed to the message, so both write
' to the same diagnostics trace. The result is True only when initialization and sending both
' succeed; otherwise strErrMsg carries the reason.
Option Explicit On
Option Strict On

Imports EvlaRo.CDiag



'##ModelId=4A3A648C031C
<ComClass()> _
Public Class CEmail

	Private mobjDiagnostics As EvlaRo.CDiag
	
	' --- Property ------------------------------------------------------------
    Public Property Diagnostics() As EvlaRo.CDiag
        Get
            Return mobjDiagnostics
        End Get
        Set(ByVal Value As EvlaRo.CDiag)
            mobjDiagnostics = Value
        End Set
    End Property

    ' --- Function ------------------------------------------------------------
    Public Function SendEmail( _
        ByVal strSmtpServerName As String, ByVal strSmtpUsername As String, ByVal strSmtpPassword As String, _
        ByVal intPort As Integer, ByVal blnEnableSSL As Boolean, _
        ByVal strFrom As String, ByVal strFromDisplayName As String, _
        ByVal strReplyTo As String, _
        ByVal strTo As String, ByVal strCc As String, ByVal strBcc As String, _
        ByVal venmPriority As GalvoTra.genmEmailActionPriority, _
        ByVal strSubject As String, _
        ByVal strBody As String, _
        ByVal venmFormat As GalvoTra.genmEmailActionFormat, _
        ByRef strErrMsg As String) As Boolean

        Dim objEmailMessage As CEmailMessage = Nothing
		Dim blnResult As Boolean
		Dim lngErrNumber As Int32
		Dim strErrDesc As String
		
        On Error GoTo ProcError
		
		If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceEnter(Reflection.MethodBase.GetCurrentMethod)
        End If
		
        blnResult = False
		
        objEmailMessage = New CEmailMessage
        objEmailMessage.Diagnostics = mobjDiagnostics
		
        ' The empty branches stop the chain at the first failure. Because strErrMsg is passed
        ' ByRef to both calls, the text they set reaches the caller unchanged. No attachments are
        ' added on this path.
        If Not objEmailMessage.InitializeEmail(strSmtpServerName, strSmtpUsername, strSmtpPassword, intPort, blnEnableSSL, strFrom, strFromDisplayName, strReplyTo, strTo, strCc, strBcc, venmPriority, strSubject, strBody, venmFormat, strErrMsg) Then
        ElseIf Not objEmailMessage.SendEmail(strErrMsg) Then
        Else
            blnResult = True
            ' Clearing the message here matters because CEmailMessage.SendEmail leaves strErrMsg
            ' as it was on success.
            strErrMsg = ""
        End If
        
ProcExit: 
		'Clean up and Exit
		On Error Resume Next
        objEmailMessage = Nothing

        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceExit(Reflection.MethodBase.GetCurrentMethod)
        End If
		
		SendEmail = blnResult
		Exit Function
		
ProcError: 
		lngErrNumber = Err.Number
		strErrDesc = Err.Description
		
		' Errors raised in this method rather than inside CEmailMessage, such as one while
		' creating it, overwrite strErrMsg with the Err number and description.
		strErrMsg = "Error " & CStr(lngErrNumber) & ": " & strErrDesc
		
        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDesc)
        End If

		GoTo ProcExit
	End Function

End Class
