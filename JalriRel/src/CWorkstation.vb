Option Strict Off
Option Explicit On

Imports EvlaRo
Imports GalvoTra

''' <summary>
''' Holds one workstation's settings and reads and writes them as keys of the INI control file named
''' by FTSessionControlPath. The constructor does not assign that path, so it must be set before any
''' read or write method is called.
''' </summary>
<ComClass()> Public Class CWorkstation

    'local variable(s) to hold property value(s)
    Private mobjDiagnostics As CDiag  'Local copy
    ''' <summary>
    ''' Created in the constructor. Every INI read and write, and the split of the control file
    ''' path, go through this helper.
    ''' </summary>
    Private mobjFTWin32 As FTWin32.CWin32Helper

    'property variables
    Private mstrFTSessionControlPath As String
    Private mstrLicenseSvrPath As String
    Private mstrGlobalSettingsPath As String
    Private mstrUserCfgPath As String
    Private mstrMachineCfgPath As String
    Private mstrMsgLogPath As String
    Private mblnUseLocalWorkstation As Boolean
    Private mblnUseMsgLog As Boolean 'Flag indicating whether or not the Msg Log is used.
    Private mstrHLLAPILogPath As String 'Path where Session Logs are stored.
    Private mstrEventLogPath As String  'Path where Event (Trace) Logs are stored.

    Private mblnEmailNotify As Boolean 'Indicates whether or not the email option is on
    Private mblnSendOneEmail As Boolean 'Send only one email per log out
    Private mstrEmailAddress As String 'Destination email address
    Private mblnShowMsgs As Boolean 'Indicates whether or not to show success/failure dialogs
    Private mstrEmailProfileName As String 'Name of the email profile used to send email

    Private mstrAccessDSN As String    'ODBC DSN for access databases
    Private mblnUseDSNforAccess As Boolean 'Use Access DSN to open access DBs
    Private mblnUseOfficeforExcel As Boolean 'Use Office automation to open Excel files
    Private mvenmLicenseType As genmLicenseType 'License Type
    Private mblnUnlockActionEnabled As Boolean ' Indicates whether or not the CP is unlock action enabled.
    '
    Public Property AccessDSN() As String
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.AccessDSN
            AccessDSN = mstrAccessDSN
        End Get
        Set(ByVal Value As String)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.AccessDSN = 5
            mstrAccessDSN = Value
        End Set
    End Property

    ''' <summary>
    ''' May stay Nothing. Errors caught in the methods below are then not logged anywhere.
    ''' </summary>
    Public Property Diagnostics() As CDiag
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.Diagnostics
            Diagnostics = mobjDiagnostics
        End Get
        Set(ByVal Value As CDiag)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.Diagnostics = 5
            mobjDiagnostics = Value
        End Set
    End Property

    Public Property EmailAddress() As String
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.EmailAddress
            EmailAddress = mstrEmailAddress
        End Get
        Set(ByVal Value As String)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.EmailAddress = 5
            mstrEmailAddress = Value
        End Set
    End Property

    Public Property EmailNotify() As Boolean
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.EmailNotify
            EmailNotify = mblnEmailNotify
        End Get
        Set(ByVal Value As Boolean)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.EmailNotify = 5
            mblnEmailNotify = Value
        End Set
    End Property

    Public Property EmailProfileName() As String
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.EmailProfileName
            EmailProfileName = mstrEmailProfileName
        End Get
        Set(ByVal Value As String)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.EmailProfileName = 5
            mstrEmailProfileName = Value
        End Set
    End Property

    Public Property EventLogPath() As String
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.EventLogPath
            EventLogPath = mstrEventLogPath
        End Get
        Set(ByVal Value As String)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.EventLogPath = 5
            mstrEventLogPath = Value
        End Set
    End Property

    ''' <summary>
    ''' Every read and write method uses this file, so it must be set first. In single-seat mode
    ''' ReadWorkstationCFGPaths also copies it into all the data paths.
    ''' </summary>
    Public Property FTSessionControlPath() As String
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.FTSessionControlPath
            FTSessionControlPath = mstrFTSessionControlPath
        End Get
        Set(ByVal Value As String)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.FTSessionControlPath = 5
            mstrFTSessionControlPath = Value
        End Set
    End Property

    Public Property GlobalSettingsPath() As String
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.GlobalSettingsPath
            GlobalSettingsPath = mstrGlobalSettingsPath
        End Get
        Set(ByVal Value As String)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.GlobalSettingsPath = 5
            mstrGlobalSettingsPath = Value
        End Set
    End Property

    Public Property HLLAPILogPath() As String
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.HLLAPILogPath
            HLLAPILogPath = mstrHLLAPILogPath
        End Get
        Set(ByVal Value As String)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.HLLAPILogPath = 5
            mstrHLLAPILogPath = Value
        End Set
    End Property

    Public Property LicenseSvrPath() As String
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.LicenseSvrPath
            LicenseSvrPath = mstrLicenseSvrPath
        End Get
        Set(ByVal Value As String)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.LicenseSvrPath = 5
            mstrLicenseSvrPath = Value
        End Set
    End Property

    ''' <summary>
    ''' Persisted as the numeric codes 1, 2 and 3. See the mapping in ReadWorkstationCFGPaths.
    ''' </summary>
    Public Property LicenseType() As genmLicenseType
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.LicenseType
            LicenseType = mvenmLicenseType
        End Get
        Set(ByVal Value As genmLicenseType)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.LicenseType = 5
            mvenmLicenseType = Value
        End Set
    End Property

    Public Property MachineCfgPath() As String
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.MachineCfgPath
            MachineCfgPath = mstrMachineCfgPath
        End Get
        Set(ByVal Value As String)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.MachineCfgPath = 5
            mstrMachineCfgPath = Value
        End Set
    End Property

    Public Property MsgLogPath() As String
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.MsgLogPath
            MsgLogPath = mstrMsgLogPath
        End Get
        Set(ByVal Value As String)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.MsgLogPath = 5
            mstrMsgLogPath = Value
        End Set
    End Property

    Public Property SendOneEmail() As Boolean
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.SendOneEmail
            SendOneEmail = mblnSendOneEmail
        End Get
        Set(ByVal Value As Boolean)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.SendOneEmail = 5
            mblnSendOneEmail = Value
        End Set
    End Property

    Public Property ShowMsgs() As Boolean
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.ShowMsgs
            ShowMsgs = mblnShowMsgs
        End Get
        Set(ByVal Value As Boolean)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.ShowMsgs = 5
            mblnShowMsgs = Value
        End Set
    End Property

    Public Property UnlockActionEnabled() As Boolean
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.UnlockActionEnabled
            UnlockActionEnabled = mblnUnlockActionEnabled
        End Get
        Set(ByVal Value As Boolean)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.UnlockActionEnabled = 5
            mblnUnlockActionEnabled = Value
        End Set
    End Property

    Public Property UseAccessDSN() As Boolean
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.UseAccessDSN
            UseAccessDSN = mblnUseDSNforAccess
        End Get
        Set(ByVal Value As Boolean)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.UseAccessDSN = 5
            mblnUseDSNforAccess = Value
        End Set
    End Property

    Public Property UseLocalWorkstation() As Boolean
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.UseLocalWorkstation
            UseLocalWorkstation = mblnUseLocalWorkstation
        End Get
        Set(ByVal Value As Boolean)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.UseLocalWorkstation = 5
            mblnUseLocalWorkstation = Value
        End Set
    End Property

    Public Property UseMsgLog() As Boolean
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.UseMsgLog
            UseMsgLog = mblnUseMsgLog
        End Get
        Set(ByVal Value As Boolean)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.UseMsgLog = 5
            mblnUseMsgLog = Value
        End Set
    End Property

    Public Property UseOfficeforExcel() As Boolean
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.UseOfficeforExcel
            UseOfficeforExcel = mblnUseOfficeforExcel
        End Get
        Set(ByVal Value As Boolean)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.UseOfficeforExcel = 5
            mblnUseOfficeforExcel = Value
        End Set
    End Property

    Public Property UserCfgPath() As String
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.UserCfgPath
            UserCfgPath = mstrUserCfgPath
        End Get
        Set(ByVal Value As String)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.UserCfgPath = 5
            mstrUserCfgPath = Value
        End Set
    End Property

    '
    Public Sub New()
        MyBase.New()

        Try
            mobjFTWin32 = New FTWin32.CWin32Helper

            ' Defaults used until a read fills them: message log on, one email per log out,
            ' dialogs shown, local workstation used, email off and unlock action off. AccessDSN,
            ' EmailProfileName, UseAccessDSN and UseOfficeforExcel keep the type defaults.
            mvenmLicenseType = genmLicenseType.enmLicenseTypeNone
            mstrLicenseSvrPath = ""
            mstrGlobalSettingsPath = ""
            mstrUserCfgPath = ""
            mstrMachineCfgPath = ""
            mstrMsgLogPath = ""

            mblnUseMsgLog = True
            mstrHLLAPILogPath = ""
            mstrEventLogPath = ""

            mblnEmailNotify = False
            mblnSendOneEmail = True
            mblnShowMsgs = True
            mblnUseLocalWorkstation = True
            mstrEmailAddress = ""

            mblnUnlockActionEnabled = False
        Catch excpThrown As Exception
        End Try
    End Sub
    '

    Public Sub CopyWorkstation(ByRef objSource As CWorkstation)


        ' A failing assignment below is logged and skipped, so the remaining settings are still
        ' copied.
        On Error GoTo ErrHand
        ' A missing source leaves this object unchanged.
        If objSource Is Nothing Then Exit Sub

        ' Only the fields below are copied. The control file path is included, so both objects
        ' then read and write the same file. EmailProfileName, AccessDSN, UseAccessDSN,
        ' UseOfficeforExcel, UseLocalWorkstation and Diagnostics keep this object's own values.
        With objSource
            mvenmLicenseType = .LicenseType
            mstrFTSessionControlPath = .FTSessionControlPath
            mstrLicenseSvrPath = .LicenseSvrPath
            mvenmLicenseType = .LicenseType
            mstrGlobalSettingsPath = .GlobalSettingsPath
            mstrUserCfgPath = .UserCfgPath
            mstrMachineCfgPath = .MachineCfgPath
            mstrMsgLogPath = .MsgLogPath
            mstrHLLAPILogPath = .HLLAPILogPath
            mstrEventLogPath = .EventLogPath

            mblnUseMsgLog = .UseMsgLog
            mblnEmailNotify = .EmailNotify
            mblnSendOneEmail = .SendOneEmail
            mstrEmailAddress = .EmailAddress
            mblnShowMsgs = .ShowMsgs
            mblnUnlockActionEnabled = .UnlockActionEnabled
        End With

 
        On Error Resume Next
        Exit Sub

' The error is traced only when Diagnostics is set and tracing is on. Resume Next then continues
' after the failing statement instead of raising the error to the caller.
ErrHand:
        Dim lngError As Integer
        Dim strError As String
        lngError = Err.Number
        strError = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), lngError, strError, 0, genmTraceLineColor.enmTraceLineColorRed)
            End If
        End If
        Resume Next
    End Sub

    ''' <summary>
    ''' Fills the data paths and the license settings. With bSingleSeat every path points at the
    ''' control file path and the license server at strExePath, and LicenseType is left as it is.
    ''' Otherwise the values come from the control file.
    ''' </summary>
    Public Sub ReadWorkstationCFGPaths(ByVal bSingleSeat As Boolean, ByVal strExePath As String)
        Dim strFTSessionPath As String = String.Empty
        ' strFTSessionPath is filled from the control file path. It becomes the default for each
        ' path key missing from the file.
        mobjFTWin32.GetPathElements(mstrFTSessionControlPath, strFTSessionPath, "", "", "", False)
        On Error GoTo ErrHand
        If bSingleSeat Then
            mstrLicenseSvrPath = strExePath
            mstrGlobalSettingsPath = mstrFTSessionControlPath
            mstrUserCfgPath = mstrFTSessionControlPath
            mstrMachineCfgPath = mstrFTSessionControlPath
            mstrMsgLogPath = mstrFTSessionControlPath
        Else
            ' The sentinel marks a missing Server key. Trim lets it match even with surrounding
            ' spaces.
            mstrLicenseSvrPath = mobjFTWin32.GetPrivateProfileString("SessionMgr", "Server", "NO_SERVER_PATH", mstrFTSessionControlPath)
            If Trim(mstrLicenseSvrPath) = "NO_SERVER_PATH" Then
                ' Falls back to the program path and writes it back, so later reads find the key.
                mstrLicenseSvrPath = strExePath
                mobjFTWin32.WritePrivateProfileString("SessionMgr", "Server", mstrLicenseSvrPath, mstrFTSessionControlPath)
            End If

            ' Missing path keys default to strFTSessionPath, not to the control file path used in
            ' single-seat mode.
            mstrGlobalSettingsPath = mobjFTWin32.GetPrivateProfileString("SessionMgr", "GlobalPath", strFTSessionPath, mstrFTSessionControlPath)
            mstrUserCfgPath = mobjFTWin32.GetPrivateProfileString("PATHS", "UsersPath", strFTSessionPath, mstrFTSessionControlPath)
            mstrMachineCfgPath = mobjFTWin32.GetPrivateProfileString("PATHS", "MachinesPath", strFTSessionPath, mstrFTSessionControlPath)
            mstrMsgLogPath = mobjFTWin32.GetPrivateProfileString("PATHS", "MessageLogPath", strFTSessionPath, mstrFTSessionControlPath)

            Dim varLicenseType As String
            ' A missing key reads as 1, so an absent LicenseType means a single license.
            varLicenseType = mobjFTWin32.GetPrivateProfileString("PATHS", "LicenseType", 1, mstrFTSessionControlPath)
            If IsNumeric(varLicenseType) Then
                ' CInt rounds halves to even: "2.5" gives 2 (logged in) and "3.5" gives 4 (none).
                ' Any code outside 1 to 3, and any non-numeric text, gives None.
                Select Case CInt(varLicenseType)

                    Case 1
                        mvenmLicenseType = genmLicenseType.enmLicenseTypeSingle
                    Case 2
                        mvenmLicenseType = genmLicenseType.enmLicenseTypeLoggedIn
                    Case 3
                        mvenmLicenseType = genmLicenseType.enmLicenseTypeEnterprise
                    Case Else
                        mvenmLicenseType = genmLicenseType.enmLicenseTypeNone
                End Select
            Else
                mvenmLicenseType = genmLicenseType.enmLicenseTypeNone
            End If
        End If
        On Error Resume Next
        Exit Sub
ErrHand:
        Dim lngError As Integer
        Dim strError As String
        lngError = Err.Number
        strError = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), lngError, strError, 0, genmTraceLineColor.enmTraceLineColorRed)
            End If
        End If
        '
        Resume Next
    End Sub

    ''' <summary>
    ''' Reads the remaining settings. Where a key is absent, the value from objGlobals or a fixed
    ''' literal is used. If objGlobals is Nothing, each line that reads from it fails and is skipped
    ''' by the handler, so that field keeps its earlier value. The lines with literal defaults still
    ''' run.
    ''' </summary>
    Public Sub ReadWorkstationSettings(ByRef objGlobals As CGlobals)
        On Error GoTo ErrHand
        With objGlobals
            mstrHLLAPILogPath = mobjFTWin32.GetPrivateProfileString("PATHS", "HllapiLogPath", .HLLAPILogPath, mstrFTSessionControlPath)
            mstrEventLogPath = mobjFTWin32.GetPrivateProfileString("PATHS", "EventLogPath", .EventLogPath, mstrFTSessionControlPath)

            ' Booleans are stored as CInt of the value: True is -1 and False is 0. This matches
            ' these literal defaults and what WriteWorkstationCfg writes.
            mblnUseLocalWorkstation = mobjFTWin32.strBool(mobjFTWin32.GetPrivateProfileString("PATHS", "UseLocalWorkstation", "-1", mstrFTSessionControlPath))
            mblnUnlockActionEnabled = mobjFTWin32.strBool(mobjFTWin32.GetPrivateProfileString("PATHS", "UnlockActionEnabled", "0", mstrFTSessionControlPath))

            mblnUseMsgLog = mobjFTWin32.strBool(mobjFTWin32.GetPrivateProfileString("LOG", "UseMsgLog", "-1", mstrFTSessionControlPath))

            ' The default is the global value in the same form, so True becomes -1.
            mblnEmailNotify = mobjFTWin32.strBool(mobjFTWin32.GetPrivateProfileString("EMAIL", "EmailNotify", CInt(.EmailNotify), mstrFTSessionControlPath))
            mblnSendOneEmail = mobjFTWin32.strBool(mobjFTWin32.GetPrivateProfileString("EMAIL", "SendOneEmail", CInt(.SendOneEmail), mstrFTSessionControlPath))
            mstrEmailAddress = mobjFTWin32.GetPrivateProfileString("EMAIL", "EmailAddress", .EmailAddress, mstrFTSessionControlPath)
            ' The default comes from the global ShowMessages property.
            mblnShowMsgs = mobjFTWin32.strBool(mobjFTWin32.GetPrivateProfileString("EMAIL", "ShowMsgs", CInt(.ShowMessages), mstrFTSessionControlPath))
            mstrEmailProfileName = mobjFTWin32.GetPrivateProfileString("EMAIL", "ProfileName", .EmailProfileName, mstrFTSessionControlPath)

            mblnUseDSNforAccess = mobjFTWin32.strBool(mobjFTWin32.GetPrivateProfileString("ODBC", "UseAccessDSN", "0", mstrFTSessionControlPath))
            mstrAccessDSN = mobjFTWin32.GetPrivateProfileString("ODBC", "AccessDSN", "", mstrFTSessionControlPath)
            mblnUseOfficeforExcel = mobjFTWin32.strBool(mobjFTWin32.GetPrivateProfileString("ODBC", "UseOfficeforExcel", "0", mstrFTSessionControlPath))
        End With

        On Error Resume Next
        Exit Sub
ErrHand:
        Dim lngError As Integer
        Dim strError As String
        lngError = Err.Number
        strError = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), lngError, strError, 0, genmTraceLineColor.enmTraceLineColorRed)
            End If
        End If
        Resume Next
    End Sub
    '
    Public Sub WriteWorkstationCfg()
        ' Writes every setting back under the keys the read methods use; FTSessionControlPath
        ' itself is not written. An error on one key is logged and skipped, so the later keys are
        ' still written.
        On Error GoTo ErrHand
        ' After a single-seat read, the path keys here receive the control file path itself.
        mobjFTWin32.WritePrivateProfileString("SessionMgr", "GlobalPath", mstrGlobalSettingsPath, mstrFTSessionControlPath)
        mobjFTWin32.WritePrivateProfileString("SessionMgr", "Server", mstrLicenseSvrPath, mstrFTSessionControlPath)

        ' CInt turns True into -1 and False into 0, the form the read methods expect.
        mobjFTWin32.WritePrivateProfileString("LOG", "UseMsgLog", CInt(mblnUseMsgLog), mstrFTSessionControlPath)

        mobjFTWin32.WritePrivateProfileString("PATHS", "UsersPath", mstrUserCfgPath, mstrFTSessionControlPath)
        mobjFTWin32.WritePrivateProfileString("PATHS", "UseLocalWorkstation", CInt(mblnUseLocalWorkstation), mstrFTSessionControlPath)
        mobjFTWin32.WritePrivateProfileString("PATHS", "MachinesPath", mstrMachineCfgPath, mstrFTSessionControlPath)
        mobjFTWin32.WritePrivateProfileString("PATHS", "MessageLogPath", mstrMsgLogPath, mstrFTSessionControlPath)
        mobjFTWin32.WritePrivateProfileString("PATHS", "HllapiLogPath", mstrHLLAPILogPath, mstrFTSessionControlPath)
        mobjFTWin32.WritePrivateProfileString("PATHS", "EventLogPath", mstrEventLogPath, mstrFTSessionControlPath)

        ' CStr of an enum gives its numeric value. This round-trips only while the values of
        ' genmLicenseType match the codes 1 to 3 read in ReadWorkstationCFGPaths.
        mobjFTWin32.WritePrivateProfileString("PATHS", "LicenseType", CStr(mvenmLicenseType), mstrFTSessionControlPath)
        mobjFTWin32.WritePrivateProfileString("PATHS", "UnlockActionEnabled", CInt(mblnUnlockActionEnabled), mstrFTSessionControlPath)

        mobjFTWin32.WritePrivateProfileString("EMAIL", "EmailNotify", CInt(mblnEmailNotify), mstrFTSessionControlPath)
        mobjFTWin32.WritePrivateProfileString("EMAIL", "SendOneEmail", CInt(mblnSendOneEmail), mstrFTSessionControlPath)
        mobjFTWin32.WritePrivateProfileString("EMAIL", "EmailAddress", mstrEmailAddress, mstrFTSessionControlPath)
        mobjFTWin32.WritePrivateProfileString("EMAIL", "ShowMsgs", CInt(mblnShowMsgs), mstrFTSessionControlPath)
        mobjFTWin32.WritePrivateProfileString("EMAIL", "ProfileName", mstrEmailProfileName, mstrFTSessionControlPath)

        mobjFTWin32.WritePrivateProfileString("ODBC", "UseAccessDSN", CInt(mblnUseDSNforAccess), mstrFTSessionControlPath)
        mobjFTWin32.WritePrivateProfileString("ODBC", "AccessDSN", mstrAccessDSN, mstrFTSessionControlPath)

        mobjFTWin32.WritePrivateProfileString("ODBC", "UseOfficeForExcel", CInt(mblnUseOfficeforExcel), mstrFTSessionControlPath)
        On Error Resume Next
        Exit Sub
ErrHand:
        Dim lngError As Integer
        Dim strError As String
        lngError = Err.Number
        strError = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), lngError, strError, 0, genmTraceLineColor.enmTraceLineColorRed)
            End If
        End If
        Resume Next
    End Sub
    '
End Class
