' Holds the global option values in memory, starting from defaults set in the constructor.
' ReadGlobals loads them from the first row of the Globals table in FTGlobals.mdb, and
' WriteGlobals writes them back with one UPDATE per column, adding a row first if the table is
' empty. GlobalPath must be set before either call; while it is empty, both return without opening
' anything. UpdateDateLastMessagesDelete keeps the history-deleted date in step with
' FTSESSIONMGR.CFG in the same folder. Errors are traced only when Diagnostics is set and tracing
' is on, and WriteGlobals also raises FTError for errors it does not expect.
Option Strict Off
Option Explicit On

Imports EvlaRo
Imports MiraRex
Imports FTWin32
Imports GalvoTra
Imports FTCollection
Imports FTEncryption
Imports System.Runtime.InteropServices

'*****************************************************************
'Name:       CGlobals class
'Function:
'   This class encapsulates all FTApplicaiton variables
'******************************************************************
''' <summary>
''' Holds the global options in memory. ReadGlobals and WriteGlobals move them to and from the
''' Globals table in FTGlobals.mdb under GlobalPath.
''' </summary>
<ComClass()> Public Class CGlobals

#Region "Private Variables"
	' Message box flags passed with FTError: OK button, warning icon.
	Private Const MB_OK As Integer = &H0
	Private Const MB_ICONWARNING As Integer = &H30
	''' <summary>
	''' Optional. Every error handler checks for Nothing and for IsTraceOn first, so errors are
	''' traced only when a caller has set Diagnostics and tracing is on.
	''' </summary>
	Private mobjDiagnostics As CDiag
	Private mobjConst As CConstants
	Private mobjCore As CCore
	''' <summary>
	''' Created in the constructor and used to join GlobalPath with file names and to read and write
	''' the session manager ini file.
	''' </summary>
	Private mobjFTWin32 As CWin32Helper

	Private mvenmAuthMethod As genmAuthenticationMethods
	Private mintDaysMsgs As Integer
	Private mstrEmailAddress As String
	Private mblnEmailNotify As Boolean
	Private mstrEmailProfileName As String
	Private mstrEventLogPath As String
	Private mstrGlobalPath As String
	Private mstrHLLAPILogPath As String
	''' <summary>
	''' Keeps the default Date value until it is set, or until ReadGlobals finds a valid date in the
	''' table.
	''' </summary>
	Private mdatHistoryLastDeleted As Date
	Private mblnRequireLogins As Boolean
	Private mblnSendOneEmail As Boolean
	Private mblnShowMessages As Boolean
	''' <summary>
	''' The BlockedFeatures getter hands out this same instance, so callers change the flags in
	''' place and WriteGlobals reads them from here.
	''' </summary>
	Private mobjBlockedFeatures As CBlockedFeatures

#End Region

#Region "Public Classes"

	''' <summary>
	''' Blocked Feature Class.
	''' </summary>
	''' <remarks></remarks>
	Public Class CBlockedFeatures

		''' <summary>
		''' Each flag maps to the matching BlockedFeature_* column in the Globals table.
		''' </summary>
		Public EmailAction As Boolean
		Public TextMessageAction As Boolean
		Public UnlockAction As Boolean

	End Class


#End Region

#Region "Public Methods"

	''' <summary>
	''' Sets the defaults used when no database is read: 15 days of messages, one email, messages
	''' shown, logins not required and the authentication value 0.
	''' </summary>
	Public Sub New()

		Try

			mobjConst = New CConstants
			mobjFTWin32 = New CWin32helper
			mvenmAuthMethod = CType(0, genmAuthenticationMethods)
			mintDaysMsgs = 15
			mstrEmailAddress = ""
			mblnEmailNotify = False
			mstrEmailProfileName = ""
			mstrEventLogPath = ""
			mstrGlobalPath = ""
			mstrHLLAPILogPath = ""
			mblnRequireLogins = False
			mblnSendOneEmail = True
			mblnShowMessages = True
			mobjBlockedFeatures = New CBlockedFeatures

		Catch ex As System.Exception
			' The exception is stored in a local and dropped, so a failed construction leaves any
			' fields that were not yet assigned unset.
			Dim excError As System.Exception

			excError = ex

		End Try

	End Sub

	''' <summary>
	''' Read FTGlobals.mdb
	''' </summary>
	''' <remarks></remarks>
	Public Function ReadGlobals() As Boolean

		'This function reads all of the global values associated with
		'FT.

		On Error GoTo ErrorHandler

		Dim strPath As String

		Dim objDB As DAO.Database = Nothing
		Dim objRS As DAO.Recordset = Nothing
		Dim strWrk As String = String.Empty
		Dim objGeneralDAO As CGeneric_AccessDatabase = Nothing

		' Stays False until every step up to the end of the With block has run.
		ReadGlobals = False

		' Without a global folder there is no database to open, so the method returns False and
		' the in-memory values stay as they are.
		If mstrGlobalPath = "" Then
			Exit Function
		End If

		strPath = mobjFTWin32.FinishPath(mstrGlobalPath, "FTGlobals.mdb")

		objGeneralDAO = New CGeneric_AccessDatabase()

		objDB = objGeneralDAO.OpenAccessDatabase(strPath, False, True, gstrCORE_DB_PASSWORD, True)

		strWrk = "SELECT * FROM Globals"
		objRS = objDB.OpenRecordset(strWrk, DAO.RecordsetTypeEnum.dbOpenDynaset)

		If Not (objRS Is Nothing) Then
			With objRS

				' A DAO dynaset only counts the records it has visited, so the recordset moves to
				' the last row before RecordCount is checked.
				If Not .EOF Then .MoveLast()

				' An empty table goes to cleanup with the result still False, and the constructor
				' defaults stay in place.
				If .RecordCount < 1 Then GoTo ExitFunction

				' Only the first row is read; any other rows are ignored.
				If Not .EOF Then .MoveFirst()

				mstrHLLAPILogPath = CStr(objRS.Fields("HLLAPILogPath").Value)
				mstrEventLogPath = CStr(objRS.Fields("EventLogPath").Value)
				mblnRequireLogins = CBool(objRS.Fields("RequireLogins").Value)
				mintDaysMsgs = CInt(objRS.Fields("DaysMessages").Value)

				' An empty or non-date value leaves the current in-memory date unchanged.
				If IsDate(objRS.Fields("DateLastMessageDeleted").Value) = True Then
					mdatHistoryLastDeleted = CDate(objRS.Fields("DateLastMessageDeleted").Value)
				End If

				mblnEmailNotify = CBool(objRS.Fields("EmailNotify").Value)
				mblnSendOneEmail = CBool(objRS.Fields("SendOneEmail").Value)
				mstrEmailAddress = CStr(objRS.Fields("EmailAddress").Value)
				mblnShowMessages = CBool(objRS.Fields("ShowMsgs").Value)

				mstrEmailProfileName = CStr(objRS.Fields("EmailProfile").Value)

				mobjBlockedFeatures.EmailAction = CBool(objRS.Fields("BlockedFeature_EmailAction").Value)
				mobjBlockedFeatures.TextMessageAction = CBool(objRS.Fields("BlockedFeature_TextMessageAction").Value)
				mobjBlockedFeatures.UnlockAction = CBool(objRS.Fields("BlockedFeature_UnlockAction").Value)

				' Assigned without an explicit conversion; Option Strict Off lets the stored
				' number convert to the enumeration.
				mvenmAuthMethod = objRS.Fields("AuthMethod").Value

			End With

		End If

		' Also reached after the handler resumed past a failing field read, so True does not prove
		' that every column was loaded.
		ReadGlobals = True

' Cleanup is reached on success, on an empty table and from the error handler. Errors are ignored
' here so that a failed Close cannot re-enter the handler.
ExitFunction: 
		'Close the Access database.
        On Error Resume Next

		If Not (objRS Is Nothing) Then
			objRS.Close()
			objRS = Nothing
		End If

		If Not (objDB Is Nothing) Then
			objDB.Close()
			objDB = Nothing
		End If

		objGeneralDAO = Nothing

        Exit Function

ErrorHandler:
		Dim lngSaveNum As Integer, strSaveDesc As String
		lngSaveNum = Err.Number
		strSaveDesc = Err.Description

		' Errors 3420 and 94 resume at the next statement, so a failing field read is skipped and
		' that member keeps its earlier value. 3024, 3044, 3078 and every other error are traced
		' and then go to cleanup with the result False.
		Select Case Err.Number

			Case 3420, 94
                Resume Next

            Case 3024, 3044, 3078
				If Not mobjDiagnostics Is Nothing Then
					If mobjDiagnostics.IsTraceOn Then
						mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngSaveNum, strSaveDesc, 0, genmTraceLineColor.clrErr)
					End If
				End If
                ReadGlobals = False
                GoTo ExitFunction

            Case Else
				If Not mobjDiagnostics Is Nothing Then
					If mobjDiagnostics.IsTraceOn Then
						mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngSaveNum, strSaveDesc, 0, genmTraceLineColor.clrErr)
					End If
				End If
                GoTo ExitFunction

        End Select

    End Function

	''' <summary>
	''' Update Date Last Message in FTSESSIONMGR.CFG
	''' </summary>
	''' <remarks></remarks>
	Public Sub UpdateDateLastMessagesDelete()

		On Error GoTo ErrorHandler

		Dim dat As Date
		Dim strIniFile As String
		Dim strWrk As String

		' The ini file sits in the same global folder as FTGlobals.mdb.
		strIniFile = mobjFTWin32.FinishPath(mstrGlobalPath, "FTSESSIONMGR.CFG")

		'Get the value

		strWrk = mobjFTWin32.GetPrivateProfileString("SESSIONMGR", "DateLastMessageDeletes", "", strIniFile)
		' A missing key returns an empty string, which CDate cannot convert. The handler resumes
		' at the comparison with dat still at the minimum Date, so the in-memory date is then
		' written to the file.
		dat = CDate(strWrk)

		' The later date wins on both sides: if the file is older than memory, the file is
		' updated; otherwise memory takes the file's date.
		If dat < mdatHistoryLastDeleted Then

			strWrk = CStr(mdatHistoryLastDeleted)

			mobjFTWin32.WritePrivateProfileString("SESSIONMGR", "DateLastMessageDeletes", strWrk, strIniFile)


		Else
			mdatHistoryLastDeleted = dat
		End If

        Exit Sub

ErrorHandler:
		Dim lngSaveNum As Integer, strSaveDesc As String
		lngSaveNum = Err.Number
		strSaveDesc = Err.Description

		If Not mobjDiagnostics Is Nothing Then
			If mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngSaveNum, strSaveDesc, 0, genmTraceLineColor.clrErr)
			End If
		End If

		' Execution continues after the failing statement, so a failed read still reaches the
		' comparison.
		Resume Next

	End Sub

	''' <summary>
	''' Write to FTGlobals.mdb
	''' </summary>
	''' <remarks></remarks>
	Public Sub WriteGlobals()

		On Error GoTo ErrorHandler

		Dim strPath As String
		Dim objDB As DAO.Database = Nothing
		Dim objRS As DAO.Recordset = Nothing
		Dim strSQL As String = String.Empty
		Dim objGeneralDAO As CGeneric_AccessDatabase = Nothing

		' Nothing is written and no error is raised while GlobalPath is empty.
		If mstrGlobalPath = "" Then
			Exit Sub
		End If

		strPath = mobjFTWin32.FinishPath(mstrGlobalPath, "FTGlobals.mdb")

		objGeneralDAO = New CGeneric_AccessDatabase()

		objDB = objGeneralDAO.OpenAccessDatabase(strPath, False, True, gstrCORE_DB_PASSWORD, True)

		strSQL = "SELECT * FROM Globals"
		objRS = objDB.OpenRecordset(strSQL, DAO.RecordsetTypeEnum.dbOpenDynaset)

		If Not (objRS Is Nothing) Then
			With objRS
				' Moves to the last row so that RecordCount reflects the real number of rows
				' before the insert decision.
				If Not .EOF Then .MoveLast()
				If .RecordCount > 0 Then
					GoTo AddField
				End If
			End With
		End If

		' An empty table gets one row here so that the UPDATE statements below have a row to
		' change.
		strSQL = "INSERT INTO Globals (RequireLogins) VALUES (False)"
		objDB.Execute(strSQL)

AddField: 
        ' From here on, a failing UPDATE, for example on a missing column, is skipped through
        ' AddFieldError and the remaining columns are still written.
        On Error GoTo AddFieldError
		' The UPDATEs have no WHERE clause, so each one sets the column in every row. Apostrophes
		' are doubled to stay inside the literal: O'Brien becomes 'O''Brien'.
		strSQL = "UPDATE Globals SET HLLAPILogPath = '" & Replace(mstrHLLAPILogPath, "'", "''") & "'"
		objDB.Execute(strSQL)

		strSQL = "UPDATE Globals SET EventLogPath = '" & Replace(mstrEventLogPath, "'", "''") & "'"
		objDB.Execute(strSQL)

		' Concatenating a Boolean gives True or False, which Access SQL reads as Boolean literals.
		strSQL = "UPDATE Globals SET RequireLogins = " & mblnRequireLogins
		objDB.Execute(strSQL)

		strSQL = "UPDATE Globals SET DaysMessages = " & mintDaysMsgs
		objDB.Execute(strSQL)

		' The date goes in as its string form inside single quotes.
		strSQL = "UPDATE Globals SET DateLastMessageDeleted = '" & mdatHistoryLastDeleted & "'"
		objDB.Execute(strSQL)

		strSQL = "UPDATE Globals SET EmailNotify = " & mblnEmailNotify
		objDB.Execute(strSQL)

		strSQL = "UPDATE Globals SET SendOneEmail = " & mblnSendOneEmail
		objDB.Execute(strSQL)

		strSQL = "UPDATE Globals SET EmailAddress = '" & Replace(mstrEmailAddress, "'", "''") & "'"
		objDB.Execute(strSQL)

		strSQL = "UPDATE Globals SET ShowMsgs = " & mblnShowMessages
		objDB.Execute(strSQL)

		strSQL = "UPDATE Globals SET EmailProfile = '" & Replace(mstrEmailProfileName, "'", "''") & "'"
		objDB.Execute(strSQL)

		' The enumeration is stored as its integer value, which ReadGlobals assigns straight back.
		strSQL = "UPDATE Globals SET AuthMethod = " & CType(mvenmAuthMethod, Integer)
		objDB.Execute(strSQL)

		strSQL = "UPDATE Globals SET BlockedFeature_EmailAction = " & mobjBlockedFeatures.EmailAction
		objDB.Execute(strSQL)

		strSQL = "UPDATE Globals SET BlockedFeature_TextMessageAction = " & mobjBlockedFeatures.TextMessageAction
		objDB.Execute(strSQL)

		strSQL = "UPDATE Globals SET BlockedFeature_UnlockAction=" & mobjBlockedFeatures.UnlockAction
		objDB.Execute(strSQL)

		' Jumps over the AddFieldError label into cleanup.
		GoTo AddField2

AddFieldError:
		Resume Next

AddField2: 
        ' Cleanup runs on success and after ErrorHandler. Errors are ignored so that Close
        ' failures do not loop back into the handler.
        On Error Resume Next

		'Close the Access database.
		If Not (objRS Is Nothing) Then
			objRS.Close()
			objRS = Nothing
		End If

		If Not (objDB Is Nothing) Then
			objDB.Close()
			objDB = Nothing
		End If

		objGeneralDAO = Nothing

        Exit Sub

ErrorHandler:
		Dim lngSaveNum As Integer, strSaveDesc As String
		lngSaveNum = Err.Number
		strSaveDesc = Err.Description

		' 3021, 3420 and 94 resume at the next statement. 3024, 3044 and 3078 go to cleanup
		' without notice. Any other error is traced, reported through FTError and then goes to
		' cleanup.
		Select Case Err.Number

			Case 3021
				Resume Next

			Case 3420, 94
				Resume Next

			Case 3024, 3044, 3078
				'Do not notify user

			Case Else
				If Not mobjDiagnostics Is Nothing Then
					If mobjDiagnostics.IsTraceOn Then
						mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngSaveNum, strSaveDesc, 0, genmTraceLineColor.clrErr)
					End If
				End If


				' Passes the description, the method name as title, the error number and the
				' OK-plus-warning-icon flags.
				RaiseEvent FTError(strSaveDesc, System.Reflection.MethodBase.GetCurrentMethod().ToString, lngSaveNum, MB_OK Or MB_ICONWARNING)


		End Select


		' Every case that does not resume ends here, so the database is always closed.
		GoTo AddField2


	End Sub

#End Region

#Region "Properties"

	Public Property AuthMethod As genmAuthenticationMethods
		Get

			AuthMethod = mvenmAuthMethod

		End Get
		Set(ByVal Value As genmAuthenticationMethods)

			mvenmAuthMethod = Value

		End Set
	End Property

    Public WriteOnly Property Core As CCore
        Set(value As CCore)
            mobjCore = value
        End Set
    End Property

    ''' <summary>
    ''' Setting this turns on error tracing in ReadGlobals, WriteGlobals and
    ''' UpdateDateLastMessagesDelete whenever IsTraceOn is true.
    ''' </summary>
    Public Property Diagnostics As CDiag
		Get

			Diagnostics = mobjDiagnostics

		End Get
		Set(ByVal Value As CDiag)

            mobjDiagnostics = Value

        End Set
	End Property

	'******************************************************************************
	'Name:       Number of days messages saved.
	'Parameters: Integer
	'******************************************************************************
    Public Property DaysMessages As Integer
		Get

            DaysMessages = mintDaysMsgs

        End Get
		Set(ByVal Value As Integer)

            mintDaysMsgs = Value
            ' Replaces the raw assignment above with a value clamped to 1 through 365: 0 becomes 1
            ' and 400 becomes 365. ReadGlobals writes the field directly and skips this clamp.
            mintDaysMsgs = Math.Max(Math.Min(Value, 365), 1)

        End Set
	End Property

	''' <summary>
	''' The getter returns the live instance, so changes to its flags are saved by the next
	''' WriteGlobals.
	''' </summary>
	Public Property BlockedFeatures As CBlockedFeatures
		Get

			BlockedFeatures = mobjBlockedFeatures

		End Get
		Set(ByVal Value As CBlockedFeatures)

			mobjBlockedFeatures = Value

		End Set
	End Property

	'******************************************************************************
	'Name:       Email Address
	'Parameters: String
	'******************************************************************************
    Public Property EmailAddress As String
		Get

            EmailAddress = mstrEmailAddress

        End Get
		Set(ByVal Value As String)

            mstrEmailAddress = Value

        End Set
	End Property

	'******************************************************************************
	'Name:       Notify Via Email
	'Parameters: Boolean
	'******************************************************************************
    Public Property EmailNotify As Boolean
		Get

            EmailNotify = mblnEmailNotify

        End Get
		Set(ByVal Value As Boolean)

            mblnEmailNotify = Value

        End Set
	End Property

	'******************************************************************************
	'Name:       EmailProfileName
	'Parameters: String
	'******************************************************************************
    Public Property EmailProfileName As String
		Get

            EmailProfileName = mstrEmailProfileName

        End Get
		Set(ByVal Value As String)

            mstrEmailProfileName = Value

        End Set
	End Property

	'******************************************************************************
	'Name:       Path to the global Event Log file
	'Parameters: String
	'******************************************************************************
    Property EventLogPath As String
		Get

            EventLogPath = mstrEventLogPath

        End Get
		Set(ByVal Value As String)

            mstrEventLogPath = Value

        End Set
	End Property

	'******************************************************************************
	'Name:       Path to the global logs, messages, login profiles, etc.
	'Parameters: String
	'******************************************************************************
    Property GlobalPath As String
		Get

            GlobalPath = mstrGlobalPath

        End Get
		Set(ByVal Value As String)

            mstrGlobalPath = Value

        End Set
	End Property

	'******************************************************************************
	'Name:       Get/Set Date History Last Deleted
	'Parameters: Date
	'******************************************************************************
    Public Property HistoryLastDeleted As Date
		Get

            HistoryLastDeleted = mdatHistoryLastDeleted

        End Get
		Set(ByVal Value As Date)

            mdatHistoryLastDeleted = Value

        End Set
	End Property

	'******************************************************************************
	'Name:       Path to the HLLAPI Log Files.
	'Parameters: String
	'******************************************************************************
    Public Property HLLAPILogPath As String
		Get

            HLLAPILogPath = mstrHLLAPILogPath

        End Get
		Set(ByVal Value As String)

            mstrHLLAPILogPath = Value

        End Set
	End Property

	'******************************************************************************
	'Name:       Require Logins?
	'Parameters: Boolean: Yes or No.
	'******************************************************************************
    Public Property RequireLogins As Boolean
		Get

            RequireLogins = mblnRequireLogins

        End Get
		Set(ByVal Value As Boolean)

            mblnRequireLogins = Value

        End Set
	End Property

	'******************************************************************************
	'Name:       Send Email Notifications? True-Send one Email, False-Send many emails.
	'Parameters: Boolean
	'******************************************************************************
    Public Property SendOneEmail As Boolean
		Get

            SendOneEmail = mblnSendOneEmail

        End Get
		Set(ByVal Value As Boolean)

            mblnSendOneEmail = Value

        End Set
	End Property

	'******************************************************************************
	'Name:       Show Messages?
	'Parameters: Boolean
	'******************************************************************************
    Property ShowMessages As Boolean
		Get

            ShowMessages = mblnShowMessages

        End Get
		Set(ByVal Value As Boolean)

            mblnShowMessages = Value

        End Set
	End Property
#End Region

	''' <summary>
	''' Raised only from WriteGlobals, for errors outside the codes it resumes or ignores. intFlags
	''' carries the message box button and icon bits.
	''' </summary>
	Public Event FTError(ByVal strMsg As String, ByVal strMsgTitle As String, ByVal intErrNum As Integer,
						 ByVal intFlags As Integer)

End Class
