' Builds, in its constructor, the table of every history event definition. Each AddDef call makes
' one CHistoryLogger_EventDef with its ID, type, category and text templates, and adds it to the
' inherited collection under the ID's decimal text. Fixed events get one call each. Configuration
' and global-setting events come from pairs of parallel arrays, and license events from a loop
' that derives a block of IDs per product. The table is complete when New returns, and nothing in
' the class adds or removes definitions afterwards.
Option Explicit On
Option Strict On
Imports GalvoTra

''' <summary>
''' The definitions of every history event, keyed by the text CStr gives for the event ID (its
''' number). Descriptions and details are templates: LogHistory fills %1..%3 with the caller's
''' parameters. The callers pass the user name, path or project as the first Detail1 parameter and
''' the login attempt, access level or error text as the first Detail2 parameter.
''' </summary>
<ComClass()>
Public Class CHistoryLogger_EventDefs
    Inherits FTCollection.CGeneric_Collection

    ''' <summary>
    ''' The definitions are added in ID groups: 1000s core and legacy, 2000s settings, licenses and
    ''' users, 3000s license use, 4000s login, 5000s to 8000s application, project, data and run
    ''' state, 9000s core files. Each ID occurs only once in these calls, so every key is distinct.
    ''' </summary>
    Public Sub New()
        ' Shared detail templates, so that every user and login event words its details the same
        ' way.
        Const strUSER As String = "Username: %1"
        Const strATTEMPT As String = "Login attempt: %1"
        Const strLEVEL As String = "Access level: %1"

        ' Short local names for the event types, used throughout the calls below; the legacy event
        ' passes its type directly.
        Dim enmInfo As genmHistoryEventType = genmHistoryEventType.Information
        Dim enmWarn As genmHistoryEventType = genmHistoryEventType.Warning
        Dim enmAlert As genmHistoryEventType = genmHistoryEventType.Alert
        Dim enmError As genmHistoryEventType = genmHistoryEventType.Error
        Dim enmConfig As genmHistoryEventType = genmHistoryEventType.Configuration

        'Misc, purge and legacy
        AddDef(1001, enmInfo, genmHistoryEventCategory.Core, "History exported", "File: %1")
        ' Purging everything has no detail, so both details stay at the empty default.
        AddDef(1002, enmInfo, genmHistoryEventCategory.Core, "All history purged")
        AddDef(1003, enmInfo, genmHistoryEventCategory.Core, "Expired history purged", "Older than: %1")
        AddDef(1201, enmInfo, genmHistoryEventCategory.Legacy, "Legacy history converted", "%1")
        ' The legacy event's templates are nothing but %1, so its description and both details are
        ' the caller's text unchanged; it is the only call here with the Legacy event type.
        AddDef(1202, genmHistoryEventType.Legacy, genmHistoryEventCategory.Legacy, "%1", "%1", "%1")

        'Preferences (configuration changes): the old and the new value
        Dim intConfigIDs As Integer() = {2001, 2002, 2003, 2004, 2005, 2006, 2007, 2008, 2009,
                                         2051, 2052, 2053, 2101, 2102, 2103, 2104, 2105, 2151, 2152, 2201, 2202}
        ' There must be one name per ID in intConfigIDs, at the same index; both arrays hold 21
        ' entries. A shorter name array throws an index error in the loop below, and a longer one
        ' leaves its extra names unused.
        Dim strConfigNames As String() = {"Local setup path", "License path", "Security path", "Global defaults path", "Activity log path", "Store local setup path locally", "Log history", "License type", "Unlock action",
                                          "Use Office automation", "Use Access DSN", "Access DSN setting", "Enable email notifications", "Notification email address", "Notification frequency", "Continue to show messages", "Email profile name", "Trace file path", "Event log path", "Require logins", "Authentication type"}
        For intIndex As Integer = 0 To intConfigIDs.Length - 1
            ' Each setting event records the old value as Detail1 and the new value as Detail2;
            ' for example, index 8 gives ID 2009, "Configuration changed: Unlock action".
            AddDef(intConfigIDs(intIndex), enmConfig, genmHistoryEventCategory.Admin, "Configuration changed: " & strConfigNames(intIndex), "Old value: %1", "New value: %1")
        Next

        'Global settings
        Dim intGlobalIDs As Integer() = {2251, 2252, 2253, 2254, 2255, 2256, 2257, 2258, 2259, 2260}
        ' Parallel to intGlobalIDs, with ten entries each, under the same rule as the
        ' configuration arrays.
        Dim strGlobalNames As String() = {"Enable email notifications", "Notification email address", "Notification frequency", "Continue to show messages", "Trace file path", "Event log path", "Delete history after days", "Block email action", "Block text message action", "Block unlock action"}
        For intIndex As Integer = 0 To intGlobalIDs.Length - 1
            ' Same shape as the configuration events; only the description prefix differs. For
            ' example, index 6 gives 2257, "Global setting changed: Delete history after days".
            AddDef(intGlobalIDs(intIndex), enmConfig, genmHistoryEventCategory.Admin, "Global setting changed: " & strGlobalNames(intIndex), "Old value: %1", "New value: %1")
        Next

        'Licenses activated and deactivated
        Dim strProducts As String() = {"Suite", "FTX", "FoxBot", "Botflow"}
        For intIndex As Integer = 0 To strProducts.Length - 1
            ' Each product gets a block of four IDs: index 0 gives 2601 to 2604, 1 gives 2605 to
            ' 2608, 2 gives 2609 to 2612, and 3 starts at 2613.
            Dim intBase As Integer = 2601 + intIndex * 4
            AddDef(intBase, enmInfo, genmHistoryEventCategory.License, strProducts(intIndex) & " licenses activated by user", "Licenses: %1")
            AddDef(intBase + 1, enmInfo, genmHistoryEventCategory.License, strProducts(intIndex) & " licenses deactivated by user", "Licenses: %1")
            ' Only the first three products have vendor events; Botflow (index 3) defines just
            ' 2613 and 2614, so 2615 and 2616 have no definition.
            If intIndex < 3 Then
                AddDef(intBase + 2, enmInfo, genmHistoryEventCategory.License, strProducts(intIndex) & " licenses activated by vendor", "Licenses: %1")
                AddDef(intBase + 3, enmInfo, genmHistoryEventCategory.License, strProducts(intIndex) & " licenses deactivated by vendor", "Licenses: %1")
            End If
        Next

        'Security users
        AddDef(2801, enmInfo, genmHistoryEventCategory.Security, "User added", strUSER, strLEVEL)
        AddDef(2802, enmInfo, genmHistoryEventCategory.Security, "User deleted", strUSER, strLEVEL)
        ' Standard users (281x) and directory users (285x) get their own add and delete events,
        ' with the same two details.
        AddDef(2811, enmInfo, genmHistoryEventCategory.Security, "Standard user added", strUSER, strLEVEL)
        AddDef(2812, enmInfo, genmHistoryEventCategory.Security, "Standard user deleted", strUSER, strLEVEL)
        AddDef(2851, enmInfo, genmHistoryEventCategory.Security, "Directory user added", strUSER, strLEVEL)
        AddDef(2852, enmInfo, genmHistoryEventCategory.Security, "Directory user deleted", strUSER, strLEVEL)
        AddDef(2900, enmInfo, genmHistoryEventCategory.Security, "User list exported", "File: %1")

        'Licenses obtained and released
        AddDef(3001, enmInfo, genmHistoryEventCategory.License, "License obtained", "%1")
        AddDef(3002, enmInfo, genmHistoryEventCategory.License, "License released", "%1")
        ' Both unavailable cases are warnings, while a missing or invalid license file is an
        ' error.
        AddDef(3003, enmWarn, genmHistoryEventCategory.License, "License unavailable: no licenses found", "%1")
        AddDef(3004, enmWarn, genmHistoryEventCategory.License, "License unavailable: all licenses in use", "%1")
        AddDef(3005, enmError, genmHistoryEventCategory.License, "License file missing", "File: %1")
        AddDef(3006, enmError, genmHistoryEventCategory.License, "License file invalid", "File: %1")

        'Login
        AddDef(4001, enmInfo, genmHistoryEventCategory.Security, "Login successful", strUSER, strATTEMPT)
        ' Logout records only the user name; its Detail2 stays empty.
        AddDef(4002, enmInfo, genmHistoryEventCategory.Security, "Logged out", strUSER)
        ' Exceeding the login attempts is the only login event raised as an alert.
        AddDef(4003, enmAlert, genmHistoryEventCategory.Security, "Login attempts exceeded", strUSER, strATTEMPT)
        AddDef(4004, enmWarn, genmHistoryEventCategory.Security, "Login failed: invalid username", strUSER, strATTEMPT)
        AddDef(4005, enmWarn, genmHistoryEventCategory.Security, "Login failed: invalid password", strUSER, strATTEMPT)
        AddDef(4006, enmWarn, genmHistoryEventCategory.Security, "Login failed: account disabled", strUSER, strATTEMPT)
        AddDef(4007, enmWarn, genmHistoryEventCategory.Security, "Login failed: account locked", strUSER, strATTEMPT)
        AddDef(4008, enmWarn, genmHistoryEventCategory.Security, "Login failed: insufficient privileges", strUSER, strATTEMPT)
        AddDef(4009, enmError, genmHistoryEventCategory.Security, "Login failed: user profile corrupt", strUSER, strATTEMPT)
        AddDef(4010, enmWarn, genmHistoryEventCategory.Security, "Login failed: directory password expired", strUSER, strATTEMPT)
        ' The unexpected directory error is the one login failure whose second detail is the error
        ' text rather than the attempt.
        AddDef(4011, enmError, genmHistoryEventCategory.Security, "Login failed: unexpected directory error", strUSER, "Error: %1")
        AddDef(4012, enmWarn, genmHistoryEventCategory.Security, "Login failed: account disabled on the directory server", strUSER, strATTEMPT)
        AddDef(4013, enmWarn, genmHistoryEventCategory.Security, "Login failed: account locked on the directory server", strUSER, strATTEMPT)

        'Application, web sites, projects, data and run status
        AddDef(5001, enmInfo, genmHistoryEventCategory.Application, "Application started", "Path: %1")
        ' Startup is logged either with the path or with the command line, as two separate events.
        AddDef(5002, enmInfo, genmHistoryEventCategory.Application, "Application started with parameters", "Command line: %1")
        AddDef(5003, enmInfo, genmHistoryEventCategory.Application, "Application closed", "%1")
        AddDef(5101, enmInfo, genmHistoryEventCategory.Application, "Web site declared", "Site: %1")
        AddDef(5102, enmInfo, genmHistoryEventCategory.Application, "Web site deleted", "Site: %1")
        AddDef(6001, enmInfo, genmHistoryEventCategory.Project, "Project opened", "Project: %1")
        AddDef(6002, enmInfo, genmHistoryEventCategory.Project, "Project closed", "Project: %1")
        AddDef(6003, enmInfo, genmHistoryEventCategory.Project, "Project saved", "Project: %1")
        AddDef(7001, enmInfo, genmHistoryEventCategory.Database, "Data opened", "Database: %1")
        AddDef(7002, enmInfo, genmHistoryEventCategory.Database, "Data closed", "Database: %1")
        AddDef(8001, enmInfo, genmHistoryEventCategory.RunStatus, "Run state changed: not running", "%1")
        AddDef(8002, enmInfo, genmHistoryEventCategory.RunStatus, "Run state changed: running", "%1")

        'Core files and system accounts
        AddDef(9001, enmError, genmHistoryEventCategory.Core, "Core file corrupt", "File: %1")
        ' Each system account has a corrupt event as an error and a recovered event as an alert,
        ' in the ID pairs 9101/9102 and 9201/9202.
        AddDef(9101, enmError, genmHistoryEventCategory.Core, "Default user account corrupt", "%1")
        AddDef(9102, enmAlert, genmHistoryEventCategory.Core, "Default user account recovered", "%1")
        AddDef(9201, enmError, genmHistoryEventCategory.Core, "Admin account corrupt", "%1")
        AddDef(9202, enmAlert, genmHistoryEventCategory.Core, "Admin account recovered", "%1")
    End Sub

    ''' <summary>
    ''' Builds one definition and adds it under the key CStr(intEventID), so 4001 is stored under
    ''' "4001" and a lookup must use that text form. The integer is cast to genmHistoryEventID
    ''' without a range check, so a number outside the enum still becomes a definition. Details left
    ''' out stay empty strings.
    ''' </summary>
    Private Sub AddDef(ByVal intEventID As Integer, ByVal venmEventType As genmHistoryEventType, ByVal venmEventCategory As genmHistoryEventCategory, ByVal strDescription As String, Optional ByVal strDetail1 As String = "", Optional ByVal strDetail2 As String = "")
        Dim objDef As New CHistoryLogger_EventDef
        With objDef
            .EventID = CType(intEventID, genmHistoryEventID)
            .EventType = venmEventType
            .EventCategory = venmEventCategory
            .EventDescription = strDescription
            .Detail1Description = strDetail1
            .Detail2Description = strDetail2
        End With
        MyBase.Add(objDef, CStr(intEventID))
    End Sub

End Class
