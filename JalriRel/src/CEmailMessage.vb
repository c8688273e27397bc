' Builds and sends one SMTP email with System.Net.Mail, keeping the client, credential, message
' and addresses in fields so that several calls can work on them in turn. The required order is
' InitializeEmail, then any number of AttachFile calls, then SendEmail. AttachFile and SendEmail
' test these fields for Nothing and fail with a message if InitializeEmail has not run. SendEmail
' releases the message and client afterwards, so each further send needs a new InitializeEmail.
' Each public function returns True or False and reports failures through the ByRef strErrMsg;
' when a CDiag with tracing on is set, it also writes enter, exit and error traces.
Option Explicit On
Option Strict On

Imports System.Net
Imports System.Net.Mail

Imports GalvoTra
Imports EvlaRo.CDiag


''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
'''''''''''''''''''' CLASS DEFINITION '''''''''''''''''''''''''''''''
''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
<ComClass()> Public Class CEmailMessage

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	''' Class PROPERTIES
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private mobjDiagnostics As EvlaRo.CDiag
	
	'OTHER PROPERTIES AND OBJECTS
	Private mobjSMTPServer As System.Net.Mail.SmtpClient
	''' <summary>
	''' InitializeEmail builds this credential from the user name and password on each call and
	''' assigns it to the client; nothing else in the class reads it.
	''' </summary>
	Private mobjNetworkCredential As System.Net.NetworkCredential
	''' <summary>
	''' InitializeEmail sets this message, AttachFile adds attachments to it, and SendEmail sets it
	''' back to Nothing. That reset is how the Nothing checks in the other methods enforce the call
	''' order.
	''' </summary>
	Private mobjMailMessage As System.Net.Mail.MailMessage
    Private mobjFromAddress As System.Net.Mail.MailAddress
    Private mobjReplyToAddress As System.Net.Mail.MailAddress
	
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Property ACCESS
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Property Diagnostics() As EvlaRo.CDiag
        Get
            Return mobjDiagnostics
        End Get
        Set(ByVal Value As EvlaRo.CDiag)
            mobjDiagnostics = Value
        End Set
    End Property

	
	''''''''''''''''''''''''''''''''''''''''''''
    ''''''''' CLASS CONSTRUCTOR '''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''
    Public Sub New()
        'Constructor of the class
    End Sub


	
	''''''''''''''''''''''''''''''''''''''''''''''''
	'CLASS' INITIALIZE METHODS
	'''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function InitializeEmail(ByVal strSmtpServerName As String, _
        ByVal strSmtpUsername As String, ByVal strSmtpPassword As String, ByVal intPort As Integer, _
        ByVal blnEnableSSL As Boolean, _
        ByVal strFrom As String, ByVal strFromDisplayName As String, _
        ByVal strReplyTo As String, _
        ByVal strTo As String, ByVal strCc As String, ByVal strBcc As String, _
        ByVal venmPriority As GalvoTra.genmEmailActionPriority, _
        ByVal strSubject As String, _
        ByVal strBody As String, _
        ByVal venmFormat As GalvoTra.genmEmailActionFormat, _
        ByRef strErrMsg As String) As Boolean

		Dim blnResult As Boolean
		
        Dim lngErrNumber As Integer
        Dim strErrDesc As String

        On Error GoTo ProcError

		If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceEnter(Reflection.MethodBase.GetCurrentMethod)
        End If
		
        ' Stays False unless every step below completes, since any error jumps to ProcError before
        ' the success assignment.
        blnResult = False

        ' Calling InitializeEmail again on the same instance first disposes the previous client,
        ' attachments and message, so their resources are released before new objects replace
        ' them.
        If Not mobjSMTPServer Is Nothing Then mobjSMTPServer.Dispose()
        If Not mobjMailMessage Is Nothing Then mobjMailMessage.Attachments.Dispose()
        If Not mobjMailMessage Is Nothing Then mobjMailMessage.Dispose()
        mobjSMTPServer = New System.Net.Mail.SmtpClient(strSmtpServerName)
        ' A credential is always built, even from an empty user name and password, and the client
        ' authenticates with it rather than with default credentials.
        mobjNetworkCredential = New System.Net.NetworkCredential(strSmtpUsername, strSmtpPassword)

        With mobjSMTPServer
            .Credentials = mobjNetworkCredential
            .Port = intPort

            .EnableSsl = blnEnableSSL
        End With

        mobjMailMessage = New System.Net.Mail.MailMessage()

        With mobjMailMessage

            ' MailAddress throws on an empty or malformed sender, which sends control to ProcError
            ' and returns False with the error text. The To list is required in the same way:
            ' MailAddressCollection.Add throws on an empty string. To, CC and BCC each accept a
            ' comma-separated list of addresses.
            mobjFromAddress = New MailAddress(strFrom, strFromDisplayName)
            .From = mobjFromAddress

            '' Set the reply-to address of the mail message
            If strReplyTo <> "" Then
                ' Reply-to is optional; an empty strReplyTo adds nothing to ReplyToList.
                mobjReplyToAddress = New MailAddress(strReplyTo)
                .ReplyToList.Add(mobjReplyToAddress)
            End If

            '' Check other parameters if they are empty then assign otherwise leave
            '' Set the recepient address of the mail message
            .To.Add(strTo)
            ''Set the Carbon Copy recepient address of the mail message
            If strCc <> "" Then .CC.Add(strCc)
            ''Set the Blind Carbon Copy recepient address of the mail message
            If strBcc <> "" Then .Bcc.Add(strBcc)

            ''Set the priority of the mail message
            If venmPriority = genmEmailActionPriority.genmEmailActionPriority_High Then
                ' Only the High and Low values map to their MailPriority; any other value gives
                ' Normal.
                .Priority = MailPriority.High
            ElseIf venmPriority = genmEmailActionPriority.genmEmailActionPriority_Low Then
                .Priority = MailPriority.Low
            Else
                .Priority = MailPriority.Normal
            End If

            ''Set the subject of the mail message
            .Subject = strSubject
            ''Set the body of the mail message
            If venmFormat = genmEmailActionFormat.genmEmailActionFormat_HTML Then
                ' HTML bodies turn each CR LF pair into a <br> tag so that line breaks show when
                ' rendered. For example, "Hi" & vbNewLine & "Bye" becomes "Hi<br>Bye". A lone LF
                ' is not converted.
                .Body = strBody.Replace(vbNewLine, "<br>")
            ElseIf venmFormat = genmEmailActionFormat.genmEmailActionFormat_Text Then
                ' The text branch replaces the newline with itself, so the body is used as given.
                ' A format that is neither HTML nor Text leaves Body unset.
                .Body = strBody.Replace(vbNewLine, vbNewLine)
            End If

            ''Set the mail message body content as html or text
            .IsBodyHtml = venmFormat = genmEmailActionFormat.genmEmailActionFormat_HTML

        End With

        ' Reached only when no statement above raised an error. strErrMsg is cleared so the caller
        ' sees no old text on success.
        blnResult = True
		strErrMsg = ""
		
' ProcError jumps back here too, so the exit trace and the return value are written on every path.
ProcExit: 
		'Clean up and Exit
		On Error Resume Next

		If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceExit(Reflection.MethodBase.GetCurrentMethod)
        End If
		
		InitializeEmail = blnResult
		Exit Function
		
ProcError: 
		lngErrNumber = Err.Number
		strErrDesc = Err.Description
		
        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDesc)
        End If
		
		strErrMsg = "Error " & CStr(lngErrNumber) & ": " & strErrDesc
		
		GoTo ProcExit
	End Function
	
	
	''''''''''''''''''''''''''''''''''''''''
	'FILE PROCESSING
    'Only FILE PROCESSING 
    'NO FILE PROCESSING CODE NEEDED
    ''''''''''''''''''''''''''''''''''''''''

	
	
	
	''''''''''''''''''''''''''''''''''''''''''
	'''' SPECIFIC PROCESSING METHODS BELOW ''''
	''''''''''''''''''''''''''''''''''''''''''
	Public Function AttachFile( _
		ByVal strFilePath As String, _
		ByRef strErrMsg As String) As Boolean

        'This method attaches an incoming file to the email structure

        Dim blnResult As Boolean

        Dim lngErrNumber As Integer
        Dim strErrDesc As String
		
        Dim objAttachment As System.Net.Mail.Attachment
		
        On Error GoTo ProcError

        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceEnter(Reflection.MethodBase.GetCurrentMethod)
            mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Inbound params -> (strFilePath='" & strFilePath & "')")
        End If

        blnResult = False
		
		' Attachments can only be added between InitializeEmail and SendEmail. After a send the
		' message is Nothing again, so this branch rejects the call.
		If mobjMailMessage Is Nothing Then
            strErrMsg = "The mail message has not been initialized."
            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Problem -> " & strErrMsg)
            End If
            
		ElseIf Not Microsoft.VisualBasic.FileIO.FileSystem.FileExists(strFilePath) Then
            ' A missing path is rejected here with a readable message instead of the exception the
            ' Attachment constructor would raise.
            strErrMsg = "The specified file does not exist."
			If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Problem -> " & strErrMsg)
            End If
			
		Else ' Valid File Path -> Attach the file
			If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "BEFORE creating the Attachment object." & strErrMsg)
            End If
			
            ' The attachment's file stream is released only when the attachment is disposed, which
            ' happens in SendEmail's cleanup or in the next InitializeEmail. Other failures to
            ' read the file still go to ProcError.
            objAttachment = New System.Net.Mail.Attachment(strFilePath)
			
            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "AFTER creating the Attachment object." & strErrMsg)
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "BEFORE attaching the file." & strErrMsg)
			End If
			
			mobjMailMessage.Attachments.Add(objAttachment)
			
			If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "AFTER attaching the file." & strErrMsg)
			End If
			
			' On success strErrMsg is left as the caller passed it, unlike InitializeEmail, which
			' clears it.
			blnResult = True
		End If

ProcExit: 
        'Clean up and Exit
        On Error Resume Next
        objAttachment = Nothing

		If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Returning " & blnResult.ToString & " -> (blnResult=" & blnResult.ToString & ")")
            mobjDiagnostics.AddTraceExit(Reflection.MethodBase.GetCurrentMethod)
		End If

		AttachFile = blnResult
		Exit Function
		
ProcError: 
        lngErrNumber = Err.Number
        strErrDesc = Err.Description
		
        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDesc)
        End If
		strErrMsg = "Error " & CStr(lngErrNumber) & ": " & strErrDesc

		GoTo ProcExit
	End Function
	
	Public Function SendEmail( _
		ByRef strErrMsg As String) As Boolean

        'This function sends the initialized Email Message object

        Dim blnResult As Boolean
		
        Dim lngErrNumber As Integer
        Dim strErrDesc As String
		
        On Error GoTo ProcError

        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceEnter(Reflection.MethodBase.GetCurrentMethod)
        End If

        blnResult = False
		
		' Both fields are set only by InitializeEmail and reset after each send, so these checks
		' reject a second send without a fresh initialization.
		If mobjSMTPServer Is Nothing Then
            strErrMsg = "The SMTP server object has not been initialized."
            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Problem -> " & strErrMsg)
            End If

		ElseIf mobjMailMessage Is Nothing Then
            strErrMsg = "The Mail message object has not been initialized."
            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Problem -> " & strErrMsg)
            End If
			
		Else ' Valid mail message -> Send the email
			If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "BEFORE sending the email.")
            End If
			
            ' Send is synchronous and throws when the server cannot be reached or rejects the
            ' message. The error goes to ProcError, which fills strErrMsg, and the cleanup in
            ' ProcExit still runs.
            mobjSMTPServer.Send(mobjMailMessage)
			
			If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "AFTER sending the email.")
            End If
			
			' As in AttachFile, strErrMsg is not cleared here; CEmail.SendEmail clears it after a
			' successful send.
			blnResult = True
		End If

ProcExit: 
        'Clean up and Exit
        On Error Resume Next
        ' The message, its attachments and the client are released after every send, whether it
        ' went or not; call InitializeEmail before the next send. The attachments are disposed by
        ' name, since Mono's MailMessage.Dispose leaves them open.
        If Not mobjMailMessage Is Nothing Then mobjMailMessage.Attachments.Dispose()
        If Not mobjMailMessage Is Nothing Then mobjMailMessage.Dispose()
        mobjMailMessage = Nothing
        If Not mobjSMTPServer Is Nothing Then mobjSMTPServer.Dispose()
        mobjSMTPServer = Nothing

		If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceExit(Reflection.MethodBase.GetCurrentMethod)
		End If
		
		SendEmail = blnResult
		Exit Function
		
ProcError: 
        lngErrNumber = Err.Number
        strErrDesc = Err.Description
		
        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDesc)
		End If
		
		strErrMsg = "Error " & CStr(lngErrNumber) & ": " & strErrDesc
		
		GoTo ProcExit
	End Function

End Class
