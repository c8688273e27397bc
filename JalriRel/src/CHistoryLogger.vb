' Records application history in a DAO database. Each run gets one SessionHistory row, and each
' event gets a History row whose text is built from a template looked up by event ID.
' StartSessionHistoryRecord comes first: it stores the database path and the new row's
' SessionHistoryID in fields. LogHistory, StopSessionHistoryRecord, UpdateSessionHistoryRecord and
' PurgeHistory then read those fields. Each database method opens and closes its own connection.
' Errors are reported through PrintDebugMessage and are then either skipped or used to end the
' method.
Option Explicit On
Option Strict On
Imports DAO
Imports GalvoTra

<ComClass()> _
Public Class CHistoryLogger
    ''' <summary>
    ''' Event templates keyed by the event ID's numeric value as a string. Both
    ''' GetEventTypeFromEventID and LogHistory look definitions up here.
    ''' </summary>
    Private mobjHistoryEventDefs As New CHistoryLogger_EventDefs
    ''' <summary>
    ''' LogHistory writes only while both this flag and the allowed flag are True.
    ''' UpdateSessionHistoryRecord checks only this flag, and its caller can tell it to ignore the
    ''' flag.
    ''' </summary>
    Private mblnHistoryLoggingIsOn As Boolean = True
    Private mblnHistoryLoggingIsAllowed As Boolean = True
    Private mstrHistoryLogPath As String
        
    ''' <summary>
    ''' Zero until StartSessionHistoryRecord reads the new row's key. Stop and Update select the
    ''' session row by this value, and PurgeHistory excludes it so the running session's rows
    ''' survive. Rows logged while it is zero are the ones PurgeHistory deletes by SessionHistoryID
    ''' = 0.
    ''' </summary>
    Private mintSessionHistoryID As Integer

    Private mdatSessionStartTime As Date

    ''' <summary>
    ''' Nothing to set up beyond the field initialisers.
    ''' </summary>
    Public Sub New()
        On Error GoTo ErrorHandler

        Exit Sub
ErrorHandler:
        Call PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub


    ''' <summary>
    ''' Returns the EventType stored on the event's definition, or the enum's zero value when no
    ''' definition has that key. For example, an ID whose value is 5 is looked up under the key "5".
    ''' </summary>
    Public Function GetEventTypeFromEventID(ByVal venmHistoryEventID As genmHistoryEventID) As genmHistoryEventType

        On Error GoTo ErrorHandler

        Dim vobjHistoryEventDef As CHistoryLogger_EventDef

        Dim venmHistoryEventType As genmHistoryEventType = CType(0, genmHistoryEventType)

        vobjHistoryEventDef = CType(mobjHistoryEventDefs.ItemByKey(CStr(venmHistoryEventID)), CHistoryLogger_EventDef)

        If vobjHistoryEventDef Is Nothing = False Then
            venmHistoryEventType = vobjHistoryEventDef.EventType
        Else
            venmHistoryEventType = CType(0, genmHistoryEventType)
        End If

        On Error Resume Next

        GetEventTypeFromEventID = venmHistoryEventType

        Exit Function
ErrorHandler:
        Call PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Function


    ''' <summary>
    ''' Writes one History row for the event. Nothing is written if no path is set or logging is off
    ''' or not allowed. Each of the three texts comes from the definition's template, with %1, %2
    ''' and %3 replaced by the matching parameters. Omitted parameters default to "", so unused
    ''' placeholders disappear. Example: template "Opened %1" with strDescriptionParam1 "Report"
    ''' gives "Opened Report".
    ''' </summary>
    Public Sub LogHistory(ByVal venmHistoryEventID As genmHistoryEventID, Optional ByVal strDescriptionParam1 As String = "", Optional ByVal strDescriptionParam2 As String = "", Optional ByVal strDescriptionParam3 As String = "", Optional ByVal strDetail1Param1 As String = "", Optional ByVal strDetail1Param2 As String = "", Optional ByVal strDetail1Param3 As String = "", Optional ByVal strDetail2Param1 As String = "", Optional ByVal strDetail2Param2 As String = "", Optional ByVal strDetail2Param3 As String = "", Optional ByVal blnVerifyFile As Boolean = False, Optional ByVal strAlternatePath As String = "", Optional blnLegacyItem As Boolean = False, Optional strLegacyTimestamp As String = "", Optional intLegacySessionHistoryID As Integer = 0)

        Dim vobjDBEngine As New DAO.DBEngine
        Dim vobjDatabase As DAO.Database = Nothing
        Dim vobjRecordset As DAO.Recordset = Nothing
        ' Until the new row exists, any error abandons the write by jumping to ErrorHandler2. This
        ' includes an ID with no definition, which leaves the definition Nothing.
        On Error GoTo ErrorHandler2

        If mstrHistoryLogPath = "" Then GoTo ExitSub
        If mblnHistoryLoggingIsOn = False Or mblnHistoryLoggingIsAllowed = False Then GoTo ExitSub


        Dim vstrDescription As String
        Dim vstrDetail1 As String
        Dim vstrDetail2 As String
        Dim vobjCurrentHistoryEventDef As CHistoryLogger_EventDef

        vobjCurrentHistoryEventDef = CType(mobjHistoryEventDefs.ItemByKey(CStr(venmHistoryEventID)), CHistoryLogger_EventDef)
        vstrDescription = vobjCurrentHistoryEventDef.EventDescription
        ' The replacements run in order. A "%2" or "%3" inside an earlier parameter is therefore
        ' itself replaced by the later parameter.
        vstrDescription = Replace(vstrDescription, "%1", strDescriptionParam1)
        vstrDescription = Replace(vstrDescription, "%2", strDescriptionParam2)
        vstrDescription = Replace(vstrDescription, "%3", strDescriptionParam3)

        vstrDetail1 = vobjCurrentHistoryEventDef.Detail1Description
        vstrDetail1 = Replace(vstrDetail1, "%1", strDetail1Param1)
        vstrDetail1 = Replace(vstrDetail1, "%2", strDetail1Param2)
        vstrDetail1 = Replace(vstrDetail1, "%3", strDetail1Param3)

        vstrDetail2 = vobjCurrentHistoryEventDef.Detail2Description
        vstrDetail2 = Replace(vstrDetail2, "%1", strDetail2Param1)
        vstrDetail2 = Replace(vstrDetail2, "%2", strDetail2Param2)
        vstrDetail2 = Replace(vstrDetail2, "%3", strDetail2Param3)

        vobjDatabase = vobjDBEngine.OpenDatabase(mstrHistoryLogPath)
        vobjRecordset = vobjDatabase.OpenRecordset("History", RecordsetTypeEnum.dbOpenTable)
        With vobjRecordset
            .AddNew()

            ' After AddNew the handler switches to Resume Next. A failing field assignment is
            ' skipped, and the remaining fields and Update still run.
            On Error GoTo ErrorHandler
            ' Legacy items take their session ID and timestamp from the caller instead of the
            ' current session and the clock. strLegacyTimestamp is converted using the current
            ' culture's date rules.
            If blnLegacyItem = False Then
                .Fields("SessionHistoryID").Value = mintSessionHistoryID
            Else
                .Fields("SessionHistoryID").Value = intLegacySessionHistoryID
            End If
            .Fields("EventType").Value = vobjCurrentHistoryEventDef.EventType
            If blnLegacyItem = False Then
                .Fields("Timestamp").Value = Now
            Else
                .Fields("Timestamp").Value = CType(strLegacyTimestamp, Date)
            End If
            .Fields("EventID").Value = vobjCurrentHistoryEventDef.EventID
            .Fields("EventDescription").Value = vstrDescription
            .Fields("EventDetail1").Value = vstrDetail1
            .Fields("EventDetail2").Value = vstrDetail2


            .Update()

        End With

ExitSub:

        ' Cleanup runs on every path, including early exits where the recordset or database was
        ' never opened; that is why each object is checked for Nothing.
        On Error Resume Next


        If Not (vobjRecordset Is Nothing) Then
            vobjRecordset.Close()
            vobjRecordset = Nothing
        End If
        If Not (vobjDatabase Is Nothing) Then
            vobjDatabase.Close()
            vobjDatabase = Nothing
        End If
        If Not (vobjDBEngine Is Nothing) Then
            vobjDBEngine = Nothing
        End If

        Exit Sub

ErrorHandler:
        Call PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

ErrorHandler2:
        Call PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        GoTo ExitSub

    End Sub
    ''' <summary>
    ''' Gathers machine, domain, IP, user, OS and browser details and inserts the SessionHistory
    ''' row. It also stores strHistoryLogPath for the other database methods, so it must run before
    ''' them. Returns the new SessionHistoryID, or 0 when the path is empty. The path is stored
    ''' before the environment lookups, so LogHistory can still write even if the insert fails.
    ''' </summary>
    Public Function StartSessionHistoryRecord(ByVal strHistoryLogPath As String, ByVal strApplication As String, ByVal strVersion As String, ByVal strSessionID As String, ByVal venmLicenseType As genmLicenseType, Optional ByVal strAppUsername As String = "") As Integer

        Dim vobjDBEngine As New DAO.DBEngine
        Dim vobjDatabase As DAO.Database = Nothing
        Dim vobjRecordset As DAO.Recordset = Nothing
        Dim vobjGeneric_Environment As CGeneric_Environment = Nothing
        Dim vobjWin32Helper As FTWin32.CWin32Helper = Nothing
        On Error GoTo ErrorHandler

        ' Reset first so that a skipped or failed start leaves no key from an earlier session.
        mintSessionHistoryID = 0

        If strHistoryLogPath = "" Then GoTo ExitSub


        mstrHistoryLogPath = strHistoryLogPath

        vobjGeneric_Environment = New CGeneric_Environment
        vobjWin32Helper = New FTWin32.CWin32Helper

        Dim vstrComputerName As String
        Dim vstrDomain As String
        Dim vstrIPAddress As String
        Dim vstrWindowsUsername As String
        Dim vstrOSName As String
        Dim vstrOSVersion As String
        Dim vstrIEName As String
        Dim vstrIEVersion As String

        With vobjGeneric_Environment
            vstrComputerName = .GetLocalComputerName()
            vstrDomain = .GetDomainName()
            vstrIPAddress = vobjWin32Helper.GetLocalIPAddress(genmIPAddressTypes.gintIPAT_Private)
            vstrWindowsUsername = .GetWindowsUsername
            vstrOSName = .GetOSName
            vstrOSVersion = .GetOSVersion
            vstrIEName = .GetIEName
            vstrIEVersion = .GetIEVersion(False)


        End With

        vobjDatabase = vobjDBEngine.OpenDatabase(mstrHistoryLogPath)
        vobjRecordset = vobjDatabase.OpenRecordset("SessionHistory", RecordsetTypeEnum.dbOpenTable)
        With vobjRecordset
            .AddNew()
            ' The key is read right after AddNew, before Update, because the new row already holds
            ' it there.
            mintSessionHistoryID = CType(.Fields("SessionHistoryID").Value, Integer)
            .Fields("SessionID").Value = strSessionID
            .Fields("LicenseType").Value = venmLicenseType
            ' Workstation and domain are stored upper case, and both usernames lower case.
            .Fields("Workstation").Value = vstrComputerName.ToUpper()
            .Fields("Domain").Value = vstrDomain.ToUpper()
            .Fields("IPAddress").Value = vstrIPAddress
            .Fields("AppUsername").Value = strAppUsername.ToLower()
            .Fields("WindowsUsername").Value = vstrWindowsUsername.ToLower
            .Fields("Application").Value = strApplication
            .Fields("Version").Value = strVersion
            .Fields("OSName").Value = vstrOSName
            .Fields("OSVersion").Value = vstrOSVersion
            .Fields("BrowserName").Value = vstrIEName
            .Fields("BrowserVersion").Value = vstrIEVersion
            ' Kept in a field so that SessionStartTime returns exactly the value written to the
            ' row.
            mdatSessionStartTime = Now()
            .Fields("SessionStartTime").Value = mdatSessionStartTime
            .Update()
        End With

ExitSub:

        On Error Resume Next
        vobjGeneric_Environment = Nothing

        vobjWin32Helper = Nothing

        If Not (vobjRecordset Is Nothing) Then
            vobjRecordset.Close()
            vobjRecordset = Nothing
        End If

        If Not (vobjDatabase Is Nothing) Then
            vobjDatabase.Close()
            vobjDatabase = Nothing
        End If

        vobjDBEngine = Nothing

        ' Assigned during cleanup so the key is returned on every path, including after errors.
        StartSessionHistoryRecord = mintSessionHistoryID

        Exit Function
ErrorHandler:
        Call PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Function
    ''' <summary>
    ''' Stamps SessionEndTime on the current session's row. Does nothing when no path is set or no
    ''' row has the stored ID, for example ID 0 when StartSessionHistoryRecord never ran.
    ''' </summary>
    Public Sub StopSessionHistoryRecord()

        Dim vobjDBEngine As New DAO.DBEngine
        Dim vobjDatabase As DAO.Database = Nothing
        Dim vobjRecordset As DAO.Recordset = Nothing

        On Error GoTo ErrorHandler

        If mstrHistoryLogPath = "" Then GoTo ExitSub

        vobjDatabase = vobjDBEngine.OpenDatabase(mstrHistoryLogPath)
        vobjRecordset = vobjDatabase.OpenRecordset("SELECT * FROM SessionHistory WHERE SessionHistoryID = " & CStr(mintSessionHistoryID), RecordsetTypeEnum.dbOpenDynaset)
        If vobjRecordset Is Nothing Then GoTo ExitSub

        With vobjRecordset
            ' A dynaset's RecordCount counts only the rows visited so far. The code therefore
            ' moves to the last row before testing for an empty result, then returns to the first
            ' row to edit it.
            If .EOF = False Then .MoveLast()
            If .RecordCount < 1 Then GoTo ExitSub
            If .BOF = False Then .MoveFirst()

            .Edit()
            .Fields("SessionEndTime").Value = Now()
            .Update()
        End With


ExitSub:

        On Error Resume Next
        If Not (vobjRecordset Is Nothing) Then
            vobjRecordset.Close()
            vobjRecordset = Nothing
        End If

        If Not (vobjDatabase Is Nothing) Then
            vobjDatabase.Close()
            vobjDatabase = Nothing
        End If

        If Not (vobjDBEngine Is Nothing) Then
            vobjDBEngine = Nothing
        End If

        Exit Sub
ErrorHandler:
        Call PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' After an optional confirmation, deletes history that belongs neither to the current session
    ''' nor to any session still listed with a nonzero ID in Sessions. intDaysToKeep below 1 deletes
    ''' such rows of any age; otherwise only rows older than that many days go. Returns True only
    ''' after every delete has run. A declined prompt, an empty path or an error returns False.
    ''' </summary>
    Public Function PurgeHistory(Optional ByVal intDaysToKeep As Integer = CType(0, Integer), Optional ByVal blnShowPrompt As Boolean = True, Optional ByVal blnLogPurgeToHistoryActivity As Boolean = True) As Boolean

        Dim vobjDBEngine As New DAO.DBEngine
        Dim vobjDatabase As DAO.Database = Nothing

        On Error GoTo ErrorHandler

        PurgeHistory = False

        Dim vblnUseMaxDate As Boolean
        Dim vstrPurgeDateString As String = Nothing
        ' Example: intDaysToKeep 30 sets the cutoff to the date 30 days before today.
        If intDaysToKeep < 1 Then
            vblnUseMaxDate = True
        Else
            vblnUseMaxDate = False
            ' The cutoff is written year first, which CType reads back the same in any culture.
            vstrPurgeDateString = Format(DateAdd(Microsoft.VisualBasic.DateInterval.Day, -intDaysToKeep, Now()), "yyyy-MM-dd")
        End If

        If blnShowPrompt Then
            Dim vstrMessage As String
            If vblnUseMaxDate Then
                vstrMessage = "Purged items cannot be recovered.  Are you sure you would like to purge all history events?"
            Else
                ' IIf adds "s" for every count except 1, so 1 gives "1 day" and 7 gives "7 days".
                vstrMessage = "Purged items cannot be recovered.  Are you sure you would like to purge all history events older than " & intDaysToKeep & " day" & IIf(intDaysToKeep <> 1, "s", "").ToString & "?"
            End If

            ' DefaultButton2 makes No the default, and any answer other than Yes leaves with
            ' False.
            If (MsgBox(vstrMessage, MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, "Purge History") <> MsgBoxResult.Yes) Then GoTo ExitSub
        End If

        ' This check comes after the prompt, so a user can confirm and still have nothing purged
        ' when no path is set.
        If mstrHistoryLogPath = "" Then GoTo ExitSub

        vobjDatabase = vobjDBEngine.OpenDatabase(mstrHistoryLogPath)
        With vobjDatabase

            Dim vstrSQL As String = Nothing

            If vblnUseMaxDate = True Then
                ' Deletes History rows whose session is in SessionHistory but not referenced by a
                ' nonzero Sessions row, sparing the current session.
                vstrSQL = "DELETE FROM History WHERE History.SessionHistoryID IN (SELECT SessionHistory.SessionHistoryID FROM SessionHistory WHERE SessionHistory.SessionHistoryID NOT IN (SELECT Sessions.SessionHistoryID FROM Sessions WHERE SessionHistoryID <> 0)) AND History.SessionHistoryID <> " & mintSessionHistoryID
                Call .Execute(vstrSQL)
                ' Rows logged without a session (ID 0) are deleted as well.
                vstrSQL = "DELETE FROM History WHERE History.SessionHistoryID = 0"
                Call .Execute(vstrSQL)
                ' Session rows are deleted after their History rows, with the same exclusions.
                vstrSQL = "DELETE FROM SessionHistory WHERE SessionHistory.SessionHistoryID NOT IN (SELECT SessionHistoryID FROM Sessions WHERE SessionHistoryID <> 0) AND SessionHistoryID <> " & mintSessionHistoryID
                Call .Execute(vstrSQL)

                ' Logged after the deletes and under the current session, which every delete
                ' excludes, so this entry survives the purge.
                If blnLogPurgeToHistoryActivity Then Call LogHistory(genmHistoryEventID.gintHID_HistoryItemsPurged)

            Else
                ' Rows without a session (ID 0) that are older than the cutoff go first.
                vstrSQL = "DELETE FROM History WHERE History.SessionHistoryID = 0 AND (format(History.Timestamp, 'YYYYMMDD') < '" & Format(CType(vstrPurgeDateString, Date), "yyyMMdd") & "')"
                Call .Execute(vstrSQL)
                ' Both the timestamp and the cutoff are compared as year-month-day digit text, so
                ' string order matches date order. A row from any earlier day sorts below the
                ' cutoff.
                vstrSQL = _
                "DELETE FROM History WHERE" & _
                " (History.SessionHistoryID IN (SELECT SessionHistory.SessionHistoryID FROM SessionHistory WHERE (SessionHistory.SessionHistoryID NOT IN (SELECT Sessions.SessionHistoryID FROM Sessions WHERE SessionHistoryID <> 0))))" & _
                " AND (History.SessionHistoryID <> " & mintSessionHistoryID & ")" & _
                " AND (format(History.Timestamp, 'YYYYMMDD') < '" & Format(CType(vstrPurgeDateString, Date), "yyyyMMdd") & "')"
                Call .Execute(vstrSQL)

                ' A session row is deleted only if it started before the cutoff and no History row
                ' still references it. Running this after the History deletes lets sessions whose
                ' events were all purged go too.
                vstrSQL = "" & _
                "DELETE FROM SessionHistory WHERE" & _
                " (SessionHistory.SessionHistoryID NOT IN (SELECT History.SessionHistoryID FROM History))" & _
                " AND (SessionHistory.SessionHistoryID <> " & mintSessionHistoryID & ")" & _
                " AND (format(SessionHistory.SessionStartTime, 'YYYYMMDD') < '" & Format(CType(vstrPurgeDateString, Date), "yyyyMMdd") & "')"
                Call .Execute(vstrSQL)

                ' The cutoff date, formatted MM/dd/yy, is passed as the first Detail1 parameter.
                If blnLogPurgeToHistoryActivity Then Call LogHistory(genmHistoryEventID.gintHID_HistoryItemsPurgedOlderThan, "", "", "", Format(CDate(vstrPurgeDateString), "MM/dd/yy"))

            End If


        End With

        PurgeHistory = True

ExitSub:

        On Error Resume Next
        If Not (vobjDatabase Is Nothing) Then
            vobjDatabase.Close()
            vobjDatabase = Nothing
        End If

        If Not (vobjDBEngine Is Nothing) Then
            vobjDBEngine = Nothing
        End If

        Exit Function
ErrorHandler:
        Call PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        GoTo ExitSub

    End Function


    ''' <summary>
    ''' Overwrites the current session row's AppUsername, lower-cased as in
    ''' StartSessionHistoryRecord. Normally skipped while logging is off; blnOverrideUseMsgLog True
    ''' writes anyway. The allowed flag is not consulted.
    ''' </summary>
    Public Sub UpdateSessionHistoryRecord(ByVal strAppUsername As String, Optional ByVal blnOverrideUseMsgLog As Boolean = False)

        Dim vobjDBEngine As New DAO.DBEngine
        Dim vobjDatabase As DAO.Database = Nothing
        Dim vobjRecordset As DAO.Recordset = Nothing

        On Error GoTo ErrorHandler

        If blnOverrideUseMsgLog = False Then
            If mblnHistoryLoggingIsOn = False Then GoTo ExitSub
        End If
        vobjDatabase = vobjDBEngine.OpenDatabase(mstrHistoryLogPath)
        vobjRecordset = vobjDatabase.OpenRecordset("SELECT * FROM SessionHistory WHERE SessionHistoryID = " & CStr(mintSessionHistoryID), RecordsetTypeEnum.dbOpenDynaset)
        If vobjRecordset Is Nothing Then GoTo ExitSub

        With vobjRecordset
            ' Moves to the last row before the RecordCount test for the same dynaset reason as in
            ' StopSessionHistoryRecord.
            If .EOF = False Then .MoveLast()
            If .RecordCount < 1 Then GoTo ExitSub
            If .BOF = False Then .MoveFirst()

            .Edit()
            .Fields("AppUsername").Value = strAppUsername.ToLower()
            .Update()
        End With


ExitSub:

        On Error Resume Next
        If Not (vobjRecordset Is Nothing) Then
            vobjRecordset.Close()
            vobjRecordset = Nothing
        End If

        If Not (vobjDatabase Is Nothing) Then
            vobjDatabase.Close()
            vobjDatabase = Nothing
        End If

        If Not (vobjDBEngine Is Nothing) Then
            vobjDBEngine = Nothing
        End If

        Exit Sub
ErrorHandler:
        Call PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Setting the path here, without starting a session, lets LogHistory write rows that carry
    ''' SessionHistoryID 0.
    ''' </summary>
    Public Property HistoryLogPath() As String
        Get
            HistoryLogPath = mstrHistoryLogPath
        End Get

        Set(ByVal Value As String)
            mstrHistoryLogPath = Value
        End Set
    End Property

    Public Property IsHistoryLoggingOn() As Boolean
        Get
            IsHistoryLoggingOn = mblnHistoryLoggingIsOn
        End Get

        Set(ByVal Value As Boolean)
            mblnHistoryLoggingIsOn = Value
        End Set
    End Property

    ''' <summary>
    ''' Read only by LogHistory, where it gates writing together with IsHistoryLoggingOn.
    ''' </summary>
    Public Property IsHistoryLoggingAllowed() As Boolean
        Get
            IsHistoryLoggingAllowed = mblnHistoryLoggingIsAllowed
        End Get

        Set(ByVal Value As Boolean)
            mblnHistoryLoggingIsAllowed = Value
        End Set
    End Property

    Public ReadOnly Property SessionHistoryID() As Integer
        Get
            Return mintSessionHistoryID
        End Get
    End Property

    Public ReadOnly Property SessionStartTime() As Date
        Get
            Return mdatSessionStartTime
        End Get
    End Property
End Class
