' Resolves a script token to its current text value. The incoming text is first reduced to a
' lookup key: a "[*...]" complex token loses its wrapper, and any other text is used as it stands.
' A special-items object created for each call maps that key to an enumerated item type, and one
' large Select Case turns the type into a string. Values come from class fields (session settings,
' current user, database engine, script project, abort state, Win32 and core helpers), from
' sibling GetSpecialTokenValue_* and calendar helpers, or straight from the clock, keyboard and
' clipboard. Option Strict Off lets many branches assign Dates, Integers and Booleans to the
' String result through implicit conversion. A runtime error in a branch is traced when
' diagnostics are on and execution resumes, rather than the error passing straight to the caller.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices

Imports GalvoTra.Windows
Imports FenreBex

Partial Public Class CEngine_Tokens

#Region "Methods"

    ''' <summary>
    '''   Converts special tokens to their corresponding values
    ''' </summary>
    ''' <param name="strSpecialToken">The special token</param>
    ''' <returns>The value of the special token, if applicible</returns>
    ''' <remarks>
    ''' 1. all special tokes return a value
    ''' 2. tokens are never past as references
    ''' </remarks>
    Public Function GetSpecialTokenValue(strSpecialToken As [String]) As [String]
        ' Created at the start of each call and released in the exit block. It serves only the
        ' key-to-type lookup that picks the branch.
        Dim objSpecial As JalriRel.CSpecialItems = Nothing
        ' Result of the key lookup. It drives the single Select Case and is passed unchanged to
        ' GetLoopTokenValue by the column and current-field cases.
        Dim eItemType As GalvoTra.genmSpecialItems
        ' Scratch counter used only by the record-count cases, where it holds a clamped count
        ' before conversion to text.
        Dim lngItemCount As Integer
        ' Shared output buffer. Helpers such as GetKnownFolder, DayInMonth and MonthTotals are
        ' given it as an argument, and the branch then returns its contents. Only one Case runs
        ' per call, so it never carries a value over from another token. It starts as an empty
        ' string.
        Dim strValue As String = String.Empty
        ' Hour of day 0–23 taken from Now, reused by both 12-hour clock cases.
        Dim lngHour As Integer
        ' Candidate year that the leap-year searches walk forward or backward.
        Dim lngYear As Integer
        ' Lookup key derived from the incoming token. It stays empty if stripping the
        ' complex-token wrapper raises an error.
        Dim strToken As String = String.Empty

        ' From here on any error jumps to ErrorHandler, which traces it and resumes at the next
        ' statement, so one failing call does not abandon the whole lookup.
        On Error GoTo ErrorHandler

        ' A fresh lookup object is created for each call. The text test that follows decides
        ' whether the key is the whole token or only the inside of a "[*...]" wrapper.
        objSpecial = New JalriRel.CSpecialItems

        '- Handle complex tokens first
        If (Left(strSpecialToken, 2) = "[*") Then
            '   Complex token
            strToken = Mid(strSpecialToken, 3, Len(strSpecialToken) - 3)
        Else
            '   Simple/Looping token
            strToken = strSpecialToken
        End If

        ' For a complex token the first two characters "[*" and the last character are dropped:
        ' "[*GUID]" has length 7, so Mid(…, 3, 4) yields "GUID". A bare "[*" gives a length of -1,
        ' Mid raises an error, the handler resumes, and strToken stays empty. Any text not
        ' starting with "[*", including an empty string, becomes the key unchanged. The key is
        ' then mapped to an item type by the special-items object.
        eItemType = objSpecial.GetItemTypeFromKey(strToken)
        ' Exactly one branch runs per call. Several Case lines list both a simple and a COMPLEX_
        ' item, so either form of the token resolves the same way.
        Select Case eItemType

            '- Folder Path
            Case GalvoTra.genmSpecialItems.FTSI_APPCOMPANYDATAPATH
                ' GetKnownFolder returns a success flag and leaves the folder in strValue. On
                ' failure the buffer is forced to empty, so no partial path is returned.
                If (mobjFTWin32.GetKnownFolder(GalvoTra.genmKnownFolder.genmKnownFolder_ApplicationData,
                                                   strValue) = True) Then
                    If (Len(strValue) > 0) Then
                        ' Folder results are normalised to end in exactly one backslash, so
                        ' callers can append a file name directly: "C:\Data" becomes "C:\Data\"
                        ' and "C:\Data\" is left alone. The length check before it keeps an empty
                        ' result empty instead of turning it into a lone "\". The same pattern
                        ' repeats in every folder case below.
                        If (VB.Right(strValue, 1) <> "\") Then
                            strValue = strValue & "\"
                        End If
                    End If
                Else
                    strValue = ""
                End If
                GetSpecialTokenValue = strValue

            '- Folder Path
            Case GalvoTra.genmSpecialItems.FTSI_APPDIRECTORY,
                 GalvoTra.genmSpecialItems.FTSI_COMPLEX_APPDIRECTORY
                ' The simple and the complex application-directory items share one helper, so both
                ' spellings always give the same text.
                GetSpecialTokenValue = GetSpecialTokenValue_AppDirectory()

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_APPEXENAME
                ' Read straight from the session settings, with no separator handling or
                ' conversion.
                GetSpecialTokenValue = mobjSessionSettings.AppExeName
            Case GalvoTra.genmSpecialItems.FTSI_APPNAME
                ' A fixed literal rather than a setting, so the name returned here changes only by
                ' editing this line.
                GetSpecialTokenValue = "Foxtrot"

            '- Folder Path
            Case GalvoTra.genmSpecialItems.FTSI_APPPATH
                ' Unlike the folder cases further down, no trailing-backslash normalisation is
                ' applied here. Whatever the helper returns is passed through.
                GetSpecialTokenValue = GetSpecialTokenValue_AppPath()

            Case GalvoTra.genmSpecialItems.FTSI_APPPERMISSIONLEVEL
                ' Delegated to a sibling helper and returned as given.
                GetSpecialTokenValue = GetSpecialTokenValue_AppPermissionLevel()

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_LOGGEDINUSER,
                 GalvoTra.genmSpecialItems.FTSI_COMPLEX_LOGGEDINUSER
                ' Taken from the engine's current-user field. FTSI_WINSUSERNAME further down asks
                ' the Win32 helper for the Windows user name instead.
                GetSpecialTokenValue = mobjCurrentUser.UserName

            Case GalvoTra.genmSpecialItems.FTSI_APPVERSION,
                 GalvoTra.genmSpecialItems.FTSI_COMPLEX_APPVERSION
                ' Whole version string from the session settings. The three cases that follow
                ' expose the numeric parts separately.
                GetSpecialTokenValue = mobjSessionSettings.FoxtrotVersion

            Case GalvoTra.genmSpecialItems.FTSI_APPVERSIONMAJOR
                ' CStr renders each numeric part as plain digits, so a major version of 5 becomes
                ' "5", with no padding.
                GetSpecialTokenValue = CStr(mobjSessionSettings.ExeVersionMajor)
            Case GalvoTra.genmSpecialItems.FTSI_APPVERSIONMINOR
                GetSpecialTokenValue = CStr(mobjSessionSettings.ExeVersionMinor)
            Case GalvoTra.genmSpecialItems.FTSI_APPVERSIONREVISION
                GetSpecialTokenValue = CStr(mobjSessionSettings.ExeVersionRevision)

            Case GalvoTra.genmSpecialItems.FTSI_CALLINGTASKNAME
                ' The calling task's name is worked out entirely by the helper.
                GetSpecialTokenValue = GetSpecialTokenValue_CallingTask()

            Case GalvoTra.genmSpecialItems.FTSI_COMPUTERNAME
                ' Machine name is asked from the Win32 helper on every call, not cached here.
                GetSpecialTokenValue = mobjFTWin32.GetComputerName()

            Case GalvoTra.genmSpecialItems.FTSI_COMPUTERUPTIME
                ' Up-time text comes from the core environment helper and is returned unchanged.
                GetSpecialTokenValue = mobjCore.Generic_Environment.GetComputerUpTime()

            '- Folder Path
            Case GalvoTra.genmSpecialItems.FTSI_COMMONFILESPATH
                ' The _DotNet folder lookup returns the path directly rather than a success flag,
                ' so only the length check guards against an empty result.
                strValue = mobjFTWin32.GetSpecialFolderPath_DotNet(GalvoTra.genmSpecialFolderPath.genmSpecialFolderPath_ProgramFilesCommon)
                If (Len(strValue) > 0) Then
                    If (VB.Right(strValue, 1) <> "\") Then
                        strValue = strValue & "\"
                    End If
                End If
                GetSpecialTokenValue = strValue

            '- Folder Path
            Case GalvoTra.genmSpecialItems.FTSI_COMMONFILESPATH_x86
                ' Same as the previous case, but asks for the 32-bit Common Files folder.
                strValue = mobjFTWin32.GetSpecialFolderPath_DotNet(GalvoTra.genmSpecialFolderPath.genmSpecialFolderPath_ProgramFilesCommonX86)
                If (Len(strValue) > 0) Then
                    If (VB.Right(strValue, 1) <> "\") Then
                        strValue = strValue & "\"
                    End If
                End If
                GetSpecialTokenValue = strValue

            '- Microsoft recommended folder path
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_DOCUMENTPATH
                ' Same known-folder pattern as the application-data case, applied to the Documents
                ' folder.
                If (mobjFTWin32.GetKnownFolder(GalvoTra.genmKnownFolder.genmKnownFolder_Documents, strValue) = True) Then
                    If (Len(strValue) > 0) Then
                        If (VB.Right(strValue, 1) <> "\") Then
                            strValue = strValue & "\"
                        End If
                    End If
                Else
                    strValue = ""
                End If
                GetSpecialTokenValue = strValue

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_REGISTRATIONLEVEL
                If (mobjFTWin32.GetSystemManagementInfo(strValue, GalvoTra.genmSystemManagementInfo.genmSystemManagementInfo_OS_Major_Version) = False) Then
                    strValue = ""
                End If
                GetSpecialTokenValue = strValue

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL1
                ' All fifty column items and the three current-field items take this form: the
                ' item type itself goes to GetLoopTokenValue, which picks the column from it. A
                ' new column item would need its own Case forwarding eItemType in the same way.
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL2
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL3
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL4
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL5
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL6
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL7
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL8
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL9
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL10
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL11
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL12
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL13
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL14
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL15
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL16
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL17
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL18
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL19
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL20
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL21
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL22
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL23
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL24
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL25
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL26
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL27
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL28
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL29
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL30
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL31
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL32
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL33
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL34
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL35
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL36
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL37
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL38
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL39
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL40
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL41
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL42
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL43
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL44
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL45
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL46
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL47
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL48
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL49
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_COL50
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_CURRENTFIELD1
                ' Current-field items are resolved by the same loop-value helper as the numbered
                ' columns.
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_CURRENTFIELD2
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Column
            Case GalvoTra.genmSpecialItems.FTSI_CURRENTFIELD3
                GetSpecialTokenValue = GetLoopTokenValue(eItemType)

            '- Number Value
            Case GalvoTra.genmSpecialItems.FTSI_CURRENTRECORD
                ' CurRecPtr is turned into text implicitly, as Option Strict Off allows.
                GetSpecialTokenValue = mobjEngine_Database.CurRecPtr

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_CURRENTTASKNAME
                ' Reads through CurrentTask. If no task is set, the error goes to the
                ' trace-and-resume handler and the result stays Nothing.
                GetSpecialTokenValue = mobjScriptProject.CurrentTask.TaskName

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_CURRENTDATABASENAME
                ' Database name as held by the database engine, returned without a path.
                GetSpecialTokenValue = mobjEngine_Database.DatabaseName

            '- Folder Path
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_CURRENTDATABASEPATH
                ' The database path gets the same trailing-backslash normalisation as the system
                ' folders.
                strValue = mobjEngine_Database.DatabasePath
                If (Len(strValue) > 0) Then
                    If (VB.Right(strValue, 1) <> "\") Then
                        strValue = strValue & "\"
                    End If
                End If
                GetSpecialTokenValue = strValue

            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_CURRENTDATABASEFILE
                ' With no database name there is no file to point at, so an empty string is
                ' returned instead of a bare folder path.
                If (mobjEngine_Database.DatabaseName = "") Then
                    GetSpecialTokenValue = ""
                Else
                    ' FinishPath joins folder and file name. The folder is passed as stored,
                    ' without the normalisation used by the database-path case above.
                    GetSpecialTokenValue = mobjFTWin32.FinishPath(mobjEngine_Database.DatabasePath, mobjEngine_Database.DatabaseName)
                End If

            '- Date Value - (mm/dd/yyyy)
            Case GalvoTra.genmSpecialItems.FTSI_CURRENTDATE
                Dim dteNow As Date
                dteNow = Now
                ' .Date zeroes the time part, and VB's Date-to-String conversion leaves out a
                ' midnight time, so only the date is returned, in the current culture's short date
                ' format.
                GetSpecialTokenValue = dteNow.Date

            '- Date Value - (mm/dd/yyyy hh:mm:ss)
            Case GalvoTra.genmSpecialItems.FTSI_CURRENTDATETIME
                ' Now is converted to text implicitly, giving date and time in the current
                ' culture's format.
                GetSpecialTokenValue = Now

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_CURRENTDAY
                Dim dteNow As Date
                dteNow = Now
                ' Day of month as an unpadded number: the 7th gives "7". The _DD variant below
                ' pads it.
                GetSpecialTokenValue = dteNow.Day

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_CURRENTDAY_DD
                Dim dteNow As Date = Now
                Dim lngDay As Integer = dteNow.Day
                ' D2 zero-pads to two digits: day 7 becomes "07" and day 23 stays "23".
                GetSpecialTokenValue = String.Format("{0,2}", lngDay.ToString("D2"))

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_CURRENTDAYNAME_ABBREV
                Dim dteNow As Date
                dteNow = Now
                ' VB.Weekday numbers the day 1–7 counting from Sunday, and WeekdayName turns that
                ' number into a name, abbreviated when its second argument is True.
                GetSpecialTokenValue = VB.WeekdayName(VB.Weekday(dteNow.Date), True)

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_CURRENTDAYNAME_FULLNAME
                Dim dteNow As Date
                dteNow = Now
                ' Same as the previous case, but returns the full day name.
                GetSpecialTokenValue = VB.WeekdayName(VB.Weekday(dteNow.Date), False)

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_CURRENTDAYOFWEEK
                Dim dteNow As Date
                dteNow = Now
                ' Returns the raw weekday number, Sunday being 1 and Saturday 7, as text.
                GetSpecialTokenValue = VB.Weekday(dteNow.Date)

            '- Folder Path
            Case GalvoTra.genmSpecialItems.FTSI_CURRENTUSER_DESKTOPPATH
                ' Desktop path stored in the current user's preferences. FTSI_DESKTOPDIRECTORY
                ' further down uses the _DotNet special-folder lookup instead.
                strValue = CStr(mobjCurrentUser.FTOPrefVal(GalvoTra.genmFTO.FTO_DESKTOPPATH))
                If (Len(strValue) > 0) Then
                    If (VB.Right(strValue, 1) <> "\") Then
                        strValue = strValue & "\"
                    End If
                End If
                GetSpecialTokenValue = strValue

            '- Folder Path
            Case GalvoTra.genmSpecialItems.FTSI_CURRENTUSER_FOXTROTPATH,
                 GalvoTra.genmSpecialItems.FTSI_COMPLEX_CURRENTUSER_FOXTROTPATH
                ' The simple and complex forms share this case. The preference value is converted
                ' with CStr before normalisation, so a numeric or empty preference still gives
                ' text.
                strValue = CStr(mobjCurrentUser.FTOPrefVal(GalvoTra.genmFTO.FTO_FOXTROTPATH))
                If (Len(strValue) > 0) Then
                    If (VB.Right(strValue, 1) <> "\") Then
                        strValue = strValue & "\"
                    End If
                End If
                GetSpecialTokenValue = strValue

            '- Folder Path
            Case GalvoTra.genmSpecialItems.FTSI_CURRENTUSER_USERACCESSFILEPATH
                ' The user-preference folder cases differ only in the preference key passed to
                ' FTOPrefVal.
                strValue = CStr(mobjCurrentUser.FTOPrefVal(GalvoTra.genmFTO.FTO_USERACCESSFILEPATH))
                If (Len(strValue) > 0) Then
                    If (VB.Right(strValue, 1) <> "\") Then
                        strValue = strValue & "\"
                    End If
                End If
                GetSpecialTokenValue = strValue

            '- Folder Path
            Case GalvoTra.genmSpecialItems.FTSI_CURRENTUSER_USERPREFERENCESPATH
                strValue = CStr(mobjCurrentUser.FTOPrefVal(GalvoTra.genmFTO.FTO_USERPREFERENCESPATH))
                If (Len(strValue) > 0) Then
                    If (VB.Right(strValue, 1) <> "\") Then
                        strValue = strValue & "\"
                    End If
                End If
                GetSpecialTokenValue = strValue

            '- Folder Path
            Case GalvoTra.genmSpecialItems.FTSI_CURRENTUSER_USEROVERRIDEPATH
                strValue = CStr(mobjCurrentUser.FTOPrefVal(GalvoTra.genmFTO.FTO_USEROVERRIDEPATH))
                If (Len(strValue) > 0) Then
                    If (VB.Right(strValue, 1) <> "\") Then
                        strValue = strValue & "\"
                    End If
                End If
                GetSpecialTokenValue = strValue

            '- Folder Path
            Case GalvoTra.genmSpecialItems.FTSI_DESKTOPDIRECTORY
                ' Desktop folder from the _DotNet lookup, unlike the user-preference desktop path
                ' above.
                strValue = mobjFTWin32.GetSpecialFolderPath_DotNet(GalvoTra.genmSpecialFolderPath.genmSpecialFolderPath_Desktop)
                If (Len(strValue) > 0) Then
                    If (VB.Right(strValue, 1) <> "\") Then
                        strValue = strValue & "\"
                    End If
                End If
                GetSpecialTokenValue = strValue

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_DOMAIN
                ' Domain name comes from the core environment helper, unchanged.
                GetSpecialTokenValue = mobjCore.Generic_Environment.GetDomainName()

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_ERRORLINENO
                ' With no recorded script error the line number is reported as "0", not as an
                ' empty string, so the value always reads as a number.
                If (mobjAbort.ScriptError Is Nothing = True) Then
                    strValue = "0"
                Else
                    ' Line number of the recorded error location, converted to text by the
                    ' assignment.
                    strValue = mobjAbort.ScriptError.ErrorLocLineNo
                End If
                GetSpecialTokenValue = strValue

            '- Folder Path
            Case GalvoTra.genmSpecialItems.FTSI_FONTDIRECTORY
                ' Known-folder lookup for the Fonts folder. FTSI_FONTSPATH further down reaches
                ' fonts through the WinAPI route instead.
                If (mobjFTWin32.GetKnownFolder(GalvoTra.genmKnownFolder.genmKnownFolder_Fonts, strValue) = True) Then
                    If (Len(strValue) > 0) Then
                        If (VB.Right(strValue, 1) <> "\") Then
                            strValue = strValue & "\"
                        End If
                    End If
                Else
                    strValue = ""
                End If
                GetSpecialTokenValue = strValue

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_ERRORTASKNAME
                ' Unlike the line-number case, a missing script error gives an empty task name
                ' rather than a placeholder.
                If (mobjAbort.ScriptError Is Nothing = False) Then
                    strValue = mobjAbort.ScriptError.ErrorLocTaskName
                Else
                    strValue = ""
                End If
                GetSpecialTokenValue = strValue

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_ERRORSOURCETASKNAME
                ' Reads the script project's ErrorTask, not the abort object's error location used
                ' by FTSI_ERRORTASKNAME.
                If (mobjScriptProject.ErrorTask Is Nothing = False) Then
                    strValue = mobjScriptProject.ErrorTask.TaskName
                Else
                    strValue = ""
                End If
                GetSpecialTokenValue = strValue

            '- Folder Path
            Case GalvoTra.genmSpecialItems.FTSI_INTERNETCACHEDIRECTORY
                ' Internet cache folder from the _DotNet lookup, normalised like the others.
                strValue = mobjFTWin32.GetSpecialFolderPath_DotNet(GalvoTra.genmSpecialFolderPath.genmSpecialFolderPath_InternetCache)
                If (Len(strValue) > 0) Then
                    If (VB.Right(strValue, 1) <> "\") Then
                        strValue = strValue & "\"
                    End If
                End If
                GetSpecialTokenValue = strValue

            '- Boolean Value
            Case GalvoTra.genmSpecialItems.FTSI_ISFIRSTWEEKDAYINMONTH
                ' Calendar helpers return True on success and leave the answer in strValue. On
                ' False the token resolves to an empty string, not to whatever the buffer holds.
                ' Every calendar call in this method passes "" as its last argument.
                If (FirstWeekDayAbbreviationInMonth(strValue, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_FIRSTWEEKDAYDATEINMONTH
                ' DayDateInMonth, DayInMonth and DayNameInMonth take a genmDayInMonth selector
                ' (First, Last, FirstWeekendDay, LastWeekendDay), so the date, day and name
                ' variants differ only by helper and selector.
                If (DayDateInMonth(strValue, GalvoTra.genmDayInMonth.genmDayInMonth_First, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_FIRSTWEEKDAYINMONTH
                ' Same selector as the date case, routed to DayInMonth.
                If (DayInMonth(strValue, GalvoTra.genmDayInMonth.genmDayInMonth_First, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- Boolean Value
            Case GalvoTra.genmSpecialItems.FTSI_ISFIRSTWEEKENDDAYINMONTH
                If (FirstWeekendDayAbbreviationInMonth(strValue, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_FIRSTWEEKENDDAYDATEINMONTH
                If (DayDateInMonth(strValue, GalvoTra.genmDayInMonth.genmDayInMonth_FirstWeekendDay, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_FIRSTWEEKENDDAYINMONTH
                If (DayInMonth(strValue, GalvoTra.genmDayInMonth.genmDayInMonth_FirstWeekendDay, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_FIRSTWEEKDAYNAMEINMONTH
                ' Name variant of the first-weekday lookup, with the same success-flag handling.
                If (DayNameInMonth(strValue, GalvoTra.genmDayInMonth.genmDayInMonth_First, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_FIRSTWEEKENDDAYNAMEINMONTH
                If (DayNameInMonth(strValue, GalvoTra.genmDayInMonth.genmDayInMonth_FirstWeekendDay, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- Folder Path
            Case GalvoTra.genmSpecialItems.FTSI_FONTSPATH
                ' Uses the WinAPI lookup with a CSIDL value rather than the _DotNet or
                ' known-folder routes. The second argument is passed as given.
                strValue = mobjFTWin32.GetSpecialFolderPath_WinAPI(GalvoTra.genmCSIDL.genmCSIDL_FONTS, 100)
                If (Len(strValue) > 0) Then
                    If (VB.Right(strValue, 1) <> "\") Then
                        strValue = strValue & "\"
                    End If
                End If
                GetSpecialTokenValue = strValue

            '- String - GUID Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_GUID
                ' The three GUID items differ only in the two flags: (True, False) for the plain
                ' GUID, (True, True) for the temporary file name item and (False, True) for the
                ' temporary folder name item.
                GetSpecialTokenValue = mobjFTWin32.GenerateGUID(True, False)

            '- String - GUID Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_GUIDTEMPFILENAME
                GetSpecialTokenValue = mobjFTWin32.GenerateGUID(True, True)

            '- String - GUID Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_GUIDTEMPFOLDERNAME
                GetSpecialTokenValue = mobjFTWin32.GenerateGUID(False, True)

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_CURRENTHOUR_NUMBER12
                Dim dteNow As Date
                dteNow = Now
                lngHour = dteNow.Hour
                ' Converts the 0–23 hour to a 12-hour clock without padding: 0 gives "12", 12
                ' stays "12", 13 gives "1" and 23 gives "11". No AM/PM marker is added.
                If (lngHour = 0) Then
                    GetSpecialTokenValue = "12"
                ElseIf (lngHour > 12) Then
                    GetSpecialTokenValue = CStr((lngHour - 12))
                Else
                    GetSpecialTokenValue = CStr(lngHour)
                End If

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_CURRENTHOURMILITARY
                Dim dteNow As Date
                dteNow = Now
                ' 24-hour value, unpadded and converted implicitly: 9 gives "9".
                GetSpecialTokenValue = dteNow.Hour

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_CURRENTHOURMILITARY_HH
                Dim dteNow As Date = Now
                Dim lngHourOfDay As Integer = dteNow.Hour
                ' 24-hour value padded with D2: 9 gives "09" and 0 gives "00".
                GetSpecialTokenValue = String.Format("{0,2}", lngHourOfDay.ToString("D2"))

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_CURRENTHOUR_HH
                Dim dteNow As Date
                dteNow = Now
                lngHour = dteNow.Hour
                ' Same 12-hour mapping as above, then zero-padded: 0 gives "12", 9 gives "09" and
                ' 15 gives "03".
                If (lngHour = 0) Then
                    lngHour = 12
                ElseIf (lngHour > 12) Then
                    lngHour = lngHour - 12
                End If
                GetSpecialTokenValue = String.Format("{0,2}", lngHour.ToString("D2"))

            '- Folder Path
            Case GalvoTra.genmSpecialItems.FTSI_IMAGEDIRECTORY
                ' The image items all defer to sibling helpers and return their text unchanged.
                GetSpecialTokenValue = GetSpecialTokenValue_ImageDirectory()

            '- Value
            Case GalvoTra.genmSpecialItems.FTSI_IMAGEFILE
                GetSpecialTokenValue = GetSpecialTokenValue_ImageFile()

            '- File Extension
            Case GalvoTra.genmSpecialItems.FTSI_IMAGEFILEEXT
                GetSpecialTokenValue = GetSpecialTokenValue_ImageFileExt()

            '- Value
            Case GalvoTra.genmSpecialItems.FTSI_IMAGEHEIGHT
                GetSpecialTokenValue = GetSpecialTokenValue_ImageHeight()

            '- Value
            Case GalvoTra.genmSpecialItems.FTSI_IMAGENAME
                GetSpecialTokenValue = GetSpecialTokenValue_ImageName()

            Case GalvoTra.genmSpecialItems.FTSI_IMAGEPATH
                GetSpecialTokenValue = GetSpecialTokenValue_ImagePath()

            '- Value
            Case GalvoTra.genmSpecialItems.FTSI_IMAGEWIDTH
                GetSpecialTokenValue = GetSpecialTokenValue_ImageWidth()

            '- Boolean Value
            Case GalvoTra.genmSpecialItems.FTSI_ISCAPSLOCKDOWN
                ' The Boolean key state becomes "True" or "False" through implicit conversion.
                GetSpecialTokenValue = My.Computer.Keyboard.CapsLock

            Case GalvoTra.genmSpecialItems.FTSI_CURRENTRECORDMARKED
                ' IsCurrentRecordMarked follows the same success-flag-plus-buffer convention as
                ' the calendar helpers.
                If (IsCurrentRecordMarked(strValue) = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- Boolean Value
            Case GalvoTra.genmSpecialItems.FTSI_ISFIRSTFULLWEEKINMONTH
                ' Week-of-month checks use the same flag-and-buffer convention, with "" on
                ' failure.
                If (IsFirstFullWeekInMonth(strValue, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- Boolean Value
            Case GalvoTra.genmSpecialItems.FTSI_ISFIRSTWEEKINMONTH
                If (IsFirstWeekInMonth(strValue, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- Boolean Value
            Case GalvoTra.genmSpecialItems.FTSI_ISFIRSTWEEKDAY
                ' GetSpecialTokenValue_* helpers that take the buffer behave like the other flag
                ' helpers: True means strValue holds the answer.
                If (GetSpecialTokenValue_IsFirstWeekDayInMonth(strValue, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- Boolean Value
            Case GalvoTra.genmSpecialItems.FTSI_ISFIRSTWEEKENDDAY
                If (GetSpecialTokenValue_IsFirstWeekEndDayInMonth(strValue, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- Boolean Value
            Case GalvoTra.genmSpecialItems.FTSI_ISFRIDAY
                ' Weekday with Sunday first returns 1–7 (Sunday 1 … Saturday 7), which matches the
                ' FirstDayOfWeek enum values, so comparing with FirstDayOfWeek.Friday (6) tests
                ' for Friday. Each of these day checks returns the literal text "True" or "False".
                If (VB.Weekday(Now, FirstDayOfWeek.Sunday) = Microsoft.VisualBasic.FirstDayOfWeek.Friday) Then
                    GetSpecialTokenValue = "True"
                Else
                    GetSpecialTokenValue = "False"
                End If

            '- Boolean Value
            Case GalvoTra.genmSpecialItems.FTSI_ISFULLWEEKINMONTH
                If (IsFullWeekInMonth(strValue, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- Boolean Value
            Case GalvoTra.genmSpecialItems.FTSI_IGNOREBREAKPOINTS
                ' Breakpoint flag comes from a sibling helper and is returned unchanged.
                GetSpecialTokenValue = GetSpecialTokenValue_IsIgnoreBreakpoints()

            '- Boolean Value
            Case GalvoTra.genmSpecialItems.FTSI_ISIMAGELANDSCAPE
                GetSpecialTokenValue = GetSpecialTokenValue_IsImageLandscape()

            '- Boolean Value
            Case GalvoTra.genmSpecialItems.FTSI_ISIMAGEOPEN
                GetSpecialTokenValue = GetSpecialTokenValue_IsImageOpen()

            '- Boolean Value
            Case GalvoTra.genmSpecialItems.FTSI_ISIMAGEPORTRAIT
                GetSpecialTokenValue = GetSpecialTokenValue_IsImagePortrait()

            '- Boolean Value
            Case GalvoTra.genmSpecialItems.FTSI_ISIMAGESAVED
                GetSpecialTokenValue = GetSpecialTokenValue_IsImageSaved()

            '- Boolean Value
            Case GalvoTra.genmSpecialItems.FTSI_ISIMAGESQUARE
                GetSpecialTokenValue = GetSpecialTokenValue_IsImageSquare()

            '- Boolean Value
            Case GalvoTra.genmSpecialItems.FTSI_ISLASTFULLWEEKINMONTH
                ' Last-week checks mirror the first-week checks above, with the same empty result
                ' on failure.
                If (IsLastFullWeekInMonth(strValue, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- Boolean Value
            Case GalvoTra.genmSpecialItems.FTSI_ISLASTWEEKINMONTH
                If (IsLastWeekInMonth(strValue, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- Boolean Value
            Case GalvoTra.genmSpecialItems.FTSI_ISLASTWEEKDAY
                If (GetSpecialTokenValue_IsLastWeekDayInMonth(strValue, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- Boolean Value
            Case GalvoTra.genmSpecialItems.FTSI_ISLASTWEEKENDDAY
                If (GetSpecialTokenValue_IsLastWeekEndDayInMonth(strValue, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            Case GalvoTra.genmSpecialItems.FTSI_ISLEAPYEAR
                ' IsLeapYear's Boolean rendered with ToString, giving "True" or "False".
                GetSpecialTokenValue = DateTime.IsLeapYear(Now.Year).ToString()

            '- Boolean Value
            Case GalvoTra.genmSpecialItems.FTSI_ISMONDAY
                ' Same test as the Friday case, for Monday (2).
                If (VB.Weekday(Now, FirstDayOfWeek.Sunday) = Microsoft.VisualBasic.FirstDayOfWeek.Monday) Then
                    GetSpecialTokenValue = "True"
                Else
                    GetSpecialTokenValue = "False"
                End If

            Case GalvoTra.genmSpecialItems.FTSI_ISNUMLOCKDOWN
                ' NumLock state, converted implicitly like the CapsLock case.
                GetSpecialTokenValue = My.Computer.Keyboard.NumLock

            Case GalvoTra.genmSpecialItems.FTSI_ISRUNNING
                GetSpecialTokenValue = GetSpecialTokenValue_IsRunning()

            '- Boolean Value
            Case GalvoTra.genmSpecialItems.FTSI_ISSATURDAY
                ' Same weekday test for Saturday (7).
                If (VB.Weekday(Now, FirstDayOfWeek.Sunday) = Microsoft.VisualBasic.FirstDayOfWeek.Saturday) Then
                    GetSpecialTokenValue = "True"
                Else
                    GetSpecialTokenValue = "False"
                End If

            Case GalvoTra.genmSpecialItems.FTSI_ISSCROLLLOCKDOWN
                GetSpecialTokenValue = My.Computer.Keyboard.ScrollLock

            Case GalvoTra.genmSpecialItems.FTSI_ISSILENT
                GetSpecialTokenValue = GetSpecialTokenValue_IsSilent()

            '- Boolean Value
            Case GalvoTra.genmSpecialItems.FTSI_ISSUNDAY
                ' Same weekday test for Sunday (1).
                If (VB.Weekday(Now, FirstDayOfWeek.Sunday) = Microsoft.VisualBasic.FirstDayOfWeek.Sunday) Then
                    GetSpecialTokenValue = "True"
                Else
                    GetSpecialTokenValue = "False"
                End If

            '- Boolean Value
            Case GalvoTra.genmSpecialItems.FTSI_ISTHURSDAY
                If (VB.Weekday(Now, FirstDayOfWeek.Sunday) = Microsoft.VisualBasic.FirstDayOfWeek.Thursday) Then
                    GetSpecialTokenValue = "True"
                Else
                    GetSpecialTokenValue = "False"
                End If

            '- Boolean Value
            Case GalvoTra.genmSpecialItems.FTSI_ISTUESDAY
                If (VB.Weekday(Now, FirstDayOfWeek.Sunday) = Microsoft.VisualBasic.FirstDayOfWeek.Tuesday) Then
                    GetSpecialTokenValue = "True"
                Else
                    GetSpecialTokenValue = "False"
                End If

            '- Boolean Value
            Case GalvoTra.genmSpecialItems.FTSI_ISWEDNESDAY
                If (VB.Weekday(Now, FirstDayOfWeek.Sunday) = Microsoft.VisualBasic.FirstDayOfWeek.Wednesday) Then
                    GetSpecialTokenValue = "True"
                Else
                    GetSpecialTokenValue = "False"
                End If

            '- Boolean Value
            Case GalvoTra.genmSpecialItems.FTSI_ISWEEKDAY
                ' With Sunday as day 1, vbMonday through vbFriday are 2 to 6, so Monday–Friday
                ' give "True" and Saturday (7) and Sunday (1) give "False".
                Dim dayValue As Integer = VB.Weekday(Now, FirstDayOfWeek.Sunday)
                Select Case dayValue
                    Case vbMonday, vbTuesday, vbWednesday, vbThursday, vbFriday
                        GetSpecialTokenValue = "True"
                    Case Else
                        GetSpecialTokenValue = "False"
                End Select

            '- Boolean Value
            Case GalvoTra.genmSpecialItems.FTSI_ISWEEKDAY_NOT
                ' Exact inverse of the weekday case: Saturday and Sunday give "True".
                Dim dayValue As Integer = VB.Weekday(Now, FirstDayOfWeek.Sunday)
                Select Case dayValue
                    Case vbMonday, vbTuesday, vbWednesday, vbThursday, vbFriday
                        GetSpecialTokenValue = "False"
                    Case Else
                        GetSpecialTokenValue = "True"
                End Select

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_IEDOMAINNAME
                GetSpecialTokenValue = mobjCore.Generic_Environment.GetIEName()

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_IEVERSION
                ' The False argument is passed through unchanged to the environment helper.
                GetSpecialTokenValue = mobjCore.Generic_Environment.GetIEVersion(False)

            '- Boolean Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_ISLOCALADMIN
                ' The status variable is set to 0 before the call and not read afterwards. Only
                ' the Boolean result becomes the token value.
                Dim eUserStatus As FenreBex.genmUserStatus = 0
                GetSpecialTokenValue = mobjFTWin32.IsLocalAdmin(eUserStatus)

            '- Boolean Value
            Case GalvoTra.genmSpecialItems.FTSI_ISLOGINREQUIRED
                ' The result is negated, so an unlocked workstation reports "False".
                GetSpecialTokenValue = Not mobjFTWin32.IsWorkstationUnlocked()

            '- Boolean Value
            Case GalvoTra.genmSpecialItems.FTSI_ISLASTWEEKDAYINMONTH
                ' The last-weekday helpers mirror the first-weekday ones, using the Last and
                ' LastWeekendDay selectors.
                If (LastWeekDayAbbreviationInMonth(strValue, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_LASTWEEKDAYDATEINMONTH
                If (DayDateInMonth(strValue, GalvoTra.genmDayInMonth.genmDayInMonth_Last, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_LASTWEEKDAYINMONTH
                If (DayInMonth(strValue, GalvoTra.genmDayInMonth.genmDayInMonth_Last, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- Boolean Value
            Case GalvoTra.genmSpecialItems.FTSI_ISLASTWEEKENDDAYINMONTH
                If (LastWeekendDayAbbreviationInMonth(strValue, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_LASTWEEKENDDAYDATEINMONTH
                If (DayDateInMonth(strValue, GalvoTra.genmDayInMonth.genmDayInMonth_LastWeekendDay, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_LASTWEEKENDDAYINMONTH
                If (DayInMonth(strValue, GalvoTra.genmDayInMonth.genmDayInMonth_LastWeekendDay, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_LASTWEEKDAYNAMEINMONTH
                If (DayNameInMonth(strValue, GalvoTra.genmDayInMonth.genmDayInMonth_Last, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_LASTWEEKENDDAYNAMEINMONTH
                If (DayNameInMonth(strValue, GalvoTra.genmDayInMonth.genmDayInMonth_LastWeekendDay, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- Folder Path
            Case GalvoTra.genmSpecialItems.FTSI_LICENSEPATH
                ' License path from the session settings, normalised to a trailing backslash.
                strValue = mobjSessionSettings.LicensePath
                If (Len(strValue) > 0) Then
                    If (VB.Right(strValue, 1) <> "\") Then
                        strValue = strValue & "\"
                    End If
                End If
                GetSpecialTokenValue = strValue

            '- Folder Path
            Case GalvoTra.genmSpecialItems.FTSI_LOCALAPPPATH
                ' Known-folder lookup for local application data, forced to empty on failure.
                If (mobjFTWin32.GetKnownFolder(GalvoTra.genmKnownFolder.genmKnownFolder_LocalAppData, strValue) = True) Then
                    If (Len(strValue) > 0) Then
                        If (VB.Right(strValue, 1) <> "\") Then
                            strValue = strValue & "\"
                        End If
                    End If
                Else
                    strValue = ""
                End If
                GetSpecialTokenValue = strValue

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_LOCALIPADDRESS
                ' Address held in the session settings, not looked up at this point.
                GetSpecialTokenValue = mobjSessionSettings.LocalIPAddress

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_MONITORCOUNT
                ' Monitor count from the Win32 helper, converted to text by the assignment.
                GetSpecialTokenValue = mobjFTWin32.GetMonitorCount()

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_CURRENTMILLISECOND
                Dim dteNow As Date
                dteNow = Now
                ' Unpadded milliseconds 0–999. The _MMM variant below pads them.
                GetSpecialTokenValue = dteNow.Millisecond

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_CURRENTMILLISECOND_MMM
                Dim dteNow As Date = Now
                Dim lngMillisecond As Integer = dteNow.Millisecond
                ' D3 pads to three digits: 5 gives "005" and 45 gives "045".
                GetSpecialTokenValue = String.Format("{0,3}", lngMillisecond.ToString("D3"))

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_CURRENTMINUTE
                Dim dteNow As Date
                dteNow = Now
                ' Unpadded minute. The _MM variant below pads it.
                GetSpecialTokenValue = dteNow.Minute

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_CURRENTMINUTE_MM
                Dim dteNow As Date = Now
                Dim lngMinute As Integer = dteNow.Minute
                ' D2 padding: minute 4 gives "04".
                GetSpecialTokenValue = String.Format("{0,2}", lngMinute.ToString("D2"))

            '- Number Value
            Case GalvoTra.genmSpecialItems.FTSI_CURRENTMONTH
                Dim dteNow As Date
                dteNow = Now
                ' Month number 1–12, unpadded.
                GetSpecialTokenValue = dteNow.Month

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_CURRENTMONTH_MM
                Dim dteNow As Date = Now
                Dim lngMonth As Integer = dteNow.Month
                ' Month padded with D2: March gives "03".
                GetSpecialTokenValue = String.Format("{0,2}", lngMonth.ToString("D2"))

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_CURRENTMONTHNAME_ABBREV
                Dim dteNow As Date
                dteNow = Now
                ' MonthName with True gives the abbreviated month name of the current culture.
                GetSpecialTokenValue = VB.MonthName(dteNow.Month, True)

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_MONTHSTOTALDAY_FRIDAY
                ' MonthDayCount receives the weekday as a plain English name string, unlike
                ' MonthTotals below, which takes an enum selector.
                If (MonthDayCount(strValue, "Friday", "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_MONTHSTOTALDAY_MONDAY
                If (MonthDayCount(strValue, "Monday", "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_CURRENTMONTHNAME
                Dim dteNow As Date
                dteNow = Now
                ' MonthName without the flag gives the full month name.
                GetSpecialTokenValue = VB.MonthName(dteNow.Month)

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_MONTHSTOTALDAY_SATURDAY
                If (MonthDayCount(strValue, "Saturday", "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_MONTHSTOTALDAY_SUNDAY
                If (MonthDayCount(strValue, "Sunday", "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_MONTHSTOTALDAY_THURSDAY
                If (MonthDayCount(strValue, "Thursday", "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_MONTHSTOTALDAYS
                ' An empty second argument is used for the current month. The next- and
                ' previous-month variants pass a date string instead.
                If (GetSpecialTokenValue_MonthsTotalDays(strValue, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_MONTHSTOTALMONDAYS
                ' MonthTotals picks both the weekday and the month (current, next or previous)
                ' from a single genmMonthTotal selector.
                If (MonthTotals(strValue, GalvoTra.genmMonthTotal.genmMonthTotal_MondaysCurrentMonth, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_MONTHSTOTALSATURDAYS
                If (MonthTotals(strValue, GalvoTra.genmMonthTotal.genmMonthTotal_SaturdaysCurrentMonth, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_MONTHSTOTALSUNDAYS
                If (MonthTotals(strValue, GalvoTra.genmMonthTotal.genmMonthTotal_SundaysCurrentMonth, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_MONTHSTOTALTHURSDAYS
                If (MonthTotals(strValue, GalvoTra.genmMonthTotal.genmMonthTotal_ThursdaysCurrentMonth, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_MONTHSTOTALDAY_TUESDAY
                If (MonthDayCount(strValue, "Tuesday", "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_MONTHSTOTALDAY_WEDNESDAY
                If (MonthDayCount(strValue, "Wednesday", "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_MONTHWEEK
                ' Week-of-month number comes entirely from the sibling helper.
                GetSpecialTokenValue = GetSpecialTokenValue_MonthWeek()

            '- Folder Path
            Case GalvoTra.genmSpecialItems.FTSI_MYDOCUMENTSDIRECTORY
                ' My Documents from the _DotNet lookup, as opposed to the known-folder Documents
                ' case earlier.
                strValue = mobjFTWin32.GetSpecialFolderPath_DotNet(GalvoTra.genmSpecialFolderPath.genmSpecialFolderPath_MyDocuments)
                If (Len(strValue) > 0) Then
                    If (VB.Right(strValue, 1) <> "\") Then
                        strValue = strValue & "\"
                    End If
                End If
                GetSpecialTokenValue = strValue

            '- Microsoft recommended folder path
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_MYMUSICPATH
                ' Known-folder lookup for Music, forced to empty on failure.
                If (mobjFTWin32.GetKnownFolder(GalvoTra.genmKnownFolder.genmKnownFolder_Music, strValue) = True) Then
                    If (Len(strValue) > 0) Then
                        If (VB.Right(strValue, 1) <> "\") Then
                            strValue = strValue & "\"
                        End If
                    End If
                Else
                    strValue = ""
                End If
                GetSpecialTokenValue = strValue

            '- Microsoft recommended folder path
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_MYPICTURESPATH
                If (mobjFTWin32.GetKnownFolder(GalvoTra.genmKnownFolder.genmKnownFolder_Pictures, strValue) = True) Then
                    If (Len(strValue) > 0) Then
                        If (VB.Right(strValue, 1) <> "\") Then
                            strValue = strValue & "\"
                        End If
                    End If
                Else
                    strValue = ""
                End If
                GetSpecialTokenValue = strValue

            '- Microsoft recommended folder path
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_MYVIDEOPATH
                If (mobjFTWin32.GetKnownFolder(GalvoTra.genmKnownFolder.genmKnownFolder_Videos, strValue) = True) Then
                    If (Len(strValue) > 0) Then
                        If (VB.Right(strValue, 1) <> "\") Then
                            strValue = strValue & "\"
                        End If
                    End If
                Else
                    strValue = ""
                End If
                GetSpecialTokenValue = strValue

            '- Calculates a future year at least one year away
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_NEXTLEAPYEAR
                ' Starts one year after the current year, so the current year is never returned
                ' even when it is a leap year; the loop then steps forward until IsLeapYear is
                ' True. From a leap year it tests three non-leap years and stops on the fourth. A
                ' year divisible by 100 but not by 400 is skipped by IsLeapYear.
                lngYear = Now.Year + 1
                While (DateTime.IsLeapYear(lngYear) = False)
                    lngYear += 1
                End While
                GetSpecialTokenValue = lngYear.ToString()

            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_NEXTLEAPYEAR_YY
                lngYear = Now.Year + 1
                While (DateTime.IsLeapYear(lngYear) = False)
                    lngYear += 1
                End While
                ' Same search, then Substring(2, 2) keeps the third and fourth characters of the
                ' four-digit year, that is, its last two digits.
                GetSpecialTokenValue = lngYear.ToString().Substring(2, 2)

            '- Number Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_NEXTMONTH
                Dim dteNow As Date
                dteNow = Now
                ' AddMonths(1) wraps December to January, so month 12 gives 1. The day is clamped
                ' to the shorter month, which does not affect the month returned.
                GetSpecialTokenValue = VB.DateAndTime.Month(dteNow.AddMonths(1))

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_NEXTMONTH_MM
                Dim lngMonth As Integer = DateAndTime.Month(DateAdd(DateInterval.Month, 1, Now))
                ' Same month step through DateAdd, padded with D2, so from December the result is
                ' "01".
                GetSpecialTokenValue = String.Format("{0,2}", lngMonth.ToString("D2"))

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_NEXTMONTHNAME_ABBREV
                ' Abbreviated name of the following month. December yields January's name.
                GetSpecialTokenValue = VB.MonthName(DateAndTime.Month(DateAdd(DateInterval.Month, 1, Now)), True)

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_NEXTMONTHNAME_FULLNAME
                ' Full name of the following month, with the same December-to-January wrap.
                GetSpecialTokenValue = VB.MonthName(DateAndTime.Month(DateAdd(DateInterval.Month, 1, Now)), False)

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_NEXTMONTHTOTALSUNDAYS
                ' Next-month totals reuse MonthTotals with the NextMonth selectors.
                If (MonthTotals(strValue, GalvoTra.genmMonthTotal.genmMonthTotal_SundaysNextMonth, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_NEXTMONTHTOTALDAYS
                Dim dteNextMonth As Date
                Dim strNextMonth As String
                ' Next month's date goes to the helper as text in the current culture's date
                ' format, not as a Date.
                dteNextMonth = DateAdd(DateInterval.Month, 1, Now)
                strNextMonth = CStr(dteNextMonth)
                If (GetSpecialTokenValue_MonthsTotalDays(strValue, strNextMonth) = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_NEXTMONTHMONDAYS
                If (MonthTotals(strValue, GalvoTra.genmMonthTotal.genmMonthTotal_MondaysNextMonth, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_NEXTMONTHSATURDAYS
                If (MonthTotals(strValue, GalvoTra.genmMonthTotal.genmMonthTotal_SaturdaysNextMonth, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_NEXTMONTHTHURSDAYS
                If (MonthTotals(strValue, GalvoTra.genmMonthTotal.genmMonthTotal_ThursdaysNextMonth, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_NEXTMONTHYEAR
                ' The flag selects the year form. True is used by the _YY item.
                GetSpecialTokenValue = GetSpecialTokenValue_NextMonthYear(False)

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_NEXTMONTHYEAR_YY
                GetSpecialTokenValue = GetSpecialTokenValue_NextMonthYear(True)

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_NEXTQUARTER
                Dim dteNow As Date = Now
                ' Maps the current month to the following quarter, wrapping at year end:
                ' January–March give "2" and October–December give "1".
                Select Case dteNow.Month
                    Case 1, 2, 3
                        GetSpecialTokenValue = "2"
                    Case 4, 5, 6
                        GetSpecialTokenValue = "3"
                    Case 7, 8, 9
                        GetSpecialTokenValue = "4"
                    Case 10, 11, 12
                        GetSpecialTokenValue = "1"
                    Case Else
                        GetSpecialTokenValue = ""
                End Select

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_NEXTSUNDAY
                ' NextDay takes a genmNextDay selector naming the weekday. Like the other helpers
                ' it reports success and fills strValue.
                If (NextDay(strValue, GalvoTra.genmNextDay.genmNextDay_Sunday, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_NEXTMONDAY
                If (NextDay(strValue, GalvoTra.genmNextDay.genmNextDay_Monday, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_NEXTTUESDAY
                If (NextDay(strValue, GalvoTra.genmNextDay.genmNextDay_Tuesday, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_NEXTWEDNESDAY
                If (NextDay(strValue, GalvoTra.genmNextDay.genmNextDay_Wednesday, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_NEXTFRIDAY
                If (NextDay(strValue, GalvoTra.genmNextDay.genmNextDay_Friday, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_NEXTTHURSDAY
                If (NextDay(strValue, GalvoTra.genmNextDay.genmNextDay_Thursday, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_NEXTYEAR
                Dim dteNow As Date = Now
                ' Year plus one as four-digit text. The _YY form below keeps its last two
                ' characters with VB.Right.
                Dim lngNextYear As Integer = dteNow.Year + 1
                GetSpecialTokenValue = lngNextYear.ToString()

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_NEXTYEAR_YY
                Dim dteNow As Date = Now
                Dim lngNextYear As Integer = dteNow.Year + 1
                GetSpecialTokenValue = VB.Right(lngNextYear.ToString(), 2)

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_OSTYPE
                Dim eOS As GalvoTra.genmOperatingSystemBitness = 0
                ' Only the 32-bit and 64-bit enum values map to text. Any other result gives an
                ' empty string.
                eOS = mobjFTWin32.GetOperatingSystemBitness()
                Select Case eOS
                    Case GalvoTra.genmOperatingSystemBitness.genmWindowsBitness_32
                        GetSpecialTokenValue = "32"
                    Case GalvoTra.genmOperatingSystemBitness.genmWindowsBitness_64
                        GetSpecialTokenValue = "64"
                    Case Else
                        GetSpecialTokenValue = ""
                End Select

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_OS_SERVERNAME
                ' Operating-system name text from the environment helper.
                GetSpecialTokenValue = mobjCore.Generic_Environment.GetOSName()

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_OS_VERSION
                ' Operating-system version text from the environment helper.
                GetSpecialTokenValue = mobjCore.Generic_Environment.GetOSVersion()

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_PREVIOUSLEAPYEAR
                Dim dteNow As Date = Now
                ' Mirrors the next-leap-year search downward, starting one year back so the
                ' current year is excluded.
                lngYear = dteNow.Year - 1
                While (DateTime.IsLeapYear(lngYear) = False)
                    lngYear -= 1
                End While
                GetSpecialTokenValue = lngYear.ToString()

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_PREVIOUSLEAPYEAR_YY
                Dim dteNow As Date = Now
                lngYear = dteNow.Year - 1
                While (DateTime.IsLeapYear(lngYear) = False)
                    lngYear -= 1
                End While
                ' Same two-digit cut as the next-leap-year form.
                GetSpecialTokenValue = lngYear.ToString().Substring(2, 2)

            '- Number Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_PREVIOUSMONTH
                ' DateAdd by -1 month wraps January back to December, so month 1 gives 12.
                GetSpecialTokenValue = VB.DateAndTime.Month(DateAdd(DateInterval.Month, -1, Now))

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_PREVIOUSMONTH_MM
                Dim lngMonth As Integer = DateAndTime.Month(DateAdd(DateInterval.Month, -1, Now))
                ' Previous month padded with D2: from January the result is "12", from October
                ' "09".
                GetSpecialTokenValue = String.Format("{0,2}", lngMonth.ToString("D2"))

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_PREVIOUSMONTHNAME_ABBREV
                ' Abbreviated name of the previous month. January yields December's name.
                GetSpecialTokenValue = VB.MonthName(DateAndTime.Month(DateAdd(DateInterval.Month, -1, Now)), True)

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_PREVIOUSMONTHNAME_FULLNAME
                GetSpecialTokenValue = VB.MonthName(DateAndTime.Month(DateAdd(DateInterval.Month, -1, Now)), False)

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_PREVIOUSMONTHTOTALDAYS
                Dim dtePreviousMonth As Date
                Dim strPreviousMonth As String
                ' The previous month's date is passed as culture-formatted text, like the
                ' next-month total above.
                dtePreviousMonth = DateAdd(DateInterval.Month, -1, Now)
                strPreviousMonth = CStr(dtePreviousMonth)
                If (GetSpecialTokenValue_MonthsTotalDays(strValue, strPreviousMonth) = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_PREVIOUSMONTHTOTALMONDAYS
                ' Previous-month totals reuse MonthTotals with the PreviousMonth selectors.
                If (MonthTotals(strValue, GalvoTra.genmMonthTotal.genmMonthTotal_MondaysPreviousMonth, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_PREVIOUSMONTHTOTALSATURDAYS
                If (MonthTotals(strValue, GalvoTra.genmMonthTotal.genmMonthTotal_SaturdaysPreviousMonth, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- Number Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_PREVIOUSMONTHTOTALSUNDAYS
                If (MonthTotals(strValue, GalvoTra.genmMonthTotal.genmMonthTotal_SundaysPreviousMonth, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_PREVIOUSMONTHTOTALTHURSDAYS
                If (MonthTotals(strValue, GalvoTra.genmMonthTotal.genmMonthTotal_ThursdaysPreviousMonth, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_PREVIOUSMONTHYEAR
                ' False selects the four-digit year form. The _YY item passes True.
                GetSpecialTokenValue = GetSpecialTokenValue_PreviousMonthYear(False)

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_PREVIOUSMONTHYEAR_YY
                GetSpecialTokenValue = GetSpecialTokenValue_PreviousMonthYear(True)

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_PREVIOUSQUARTER
                Dim dteNow As Date = Now
                ' Maps to the preceding quarter, wrapping at year start: January–March give "4"
                ' and April–June give "1".
                Select Case dteNow.Month
                    Case 1, 2, 3
                        GetSpecialTokenValue = "4"
                    Case 4, 5, 6
                        GetSpecialTokenValue = "1"
                    Case 7, 8, 9
                        GetSpecialTokenValue = "2"
                    Case 10, 11, 12
                        GetSpecialTokenValue = "3"
                    Case Else
                        GetSpecialTokenValue = ""
                End Select

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_PREVIOUSSUNDAY
                ' PreviousDay mirrors NextDay with a genmPreviousDay selector.
                If (PreviousDay(strValue, GalvoTra.genmPreviousDay.genmPreviousDay_Sunday, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_PREVIOUSMONDAY
                If (PreviousDay(strValue, GalvoTra.genmPreviousDay.genmPreviousDay_Monday, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_PREVIOUSTUESDAY
                If (PreviousDay(strValue, GalvoTra.genmPreviousDay.genmPreviousDay_Tuesday, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_PREVIOUSWEDNESDAY
                If (PreviousDay(strValue, GalvoTra.genmPreviousDay.genmPreviousDay_Wednesday, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_PREVIOUSFRIDAY
                If (PreviousDay(strValue, GalvoTra.genmPreviousDay.genmPreviousDay_Friday, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_PREVIOUSTHURSDAY
                If (PreviousDay(strValue, GalvoTra.genmPreviousDay.genmPreviousDay_Thursday, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_PREVIOUSYEAR
                Dim dteNow As Date = Now
                Dim lngPreviousYear As Integer = dteNow.Year - 1
                ' Year minus one as four-digit text.
                GetSpecialTokenValue = lngPreviousYear.ToString()

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_PREVIOUSYEAR_YY
                Dim dteNow As Date = Now
                Dim lngPreviousYear As Integer = dteNow.Year - 1
                ' Right(…, 2) keeps the last two digits of the previous year.
                GetSpecialTokenValue = VB.Right(lngPreviousYear.ToString(), 2)

            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_SYSSERIALNO
                ' Serial number from the management-info helper. A failed query gives "" instead
                ' of the buffer's contents.
                If (mobjFTWin32.GetSystemManagementInfo(strValue, GalvoTra.genmSystemManagementInfo.genmSystemManagementInfo_SerialNumber) = False) Then
                    strValue = ""
                End If
                GetSpecialTokenValue = strValue

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_PRODUCTKEY
                ' Product key as held in the session settings.
                GetSpecialTokenValue = mobjSessionSettings.ProductKey

            '- Value
            Case GalvoTra.genmSpecialItems.FTSI_SCRIPTEXTENSION,
                 GalvoTra.genmSpecialItems.FTSI_COMPLEX_SCRIPTEXTENSION
                ' Project name with a fixed ".fsp" appended. The script-path case below relies on
                ' the full path ending in this same text.
                GetSpecialTokenValue = mobjScriptProject.ScriptProjectName & ".fsp"

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_SCRIPTPATH,
                 GalvoTra.genmSpecialItems.FTSI_COMPLEX_SCRIPTPATH
                ' The folder is the full path minus the length of the name plus ".fsp": for
                ' "C:\Scripts\Demo.fsp" and the name "Demo", 19 - 8 = 11 characters give
                ' "C:\Scripts\". If the full path is shorter than that suffix, the length goes
                ' negative, Mid raises an error and the handler takes over.
                strValue = Mid(mobjScriptProject.FullPath, 1, Len(mobjScriptProject.FullPath) - Len(mobjScriptProject.ScriptProjectName & ".fsp"))
                If (Len(strValue) > 0) Then
                    If (VB.Right(strValue, 1) <> "\") Then
                        strValue = strValue & "\"
                    End If
                End If
                GetSpecialTokenValue = strValue

            Case GalvoTra.genmSpecialItems.FTSI_SCRIPTPROJECTNAMEANDPATH,
                 GalvoTra.genmSpecialItems.FTSI_COMPLEX_SCRIPTPROJECTNAMEANDPATH
                ' Full project path returned as stored, with no normalisation.
                GetSpecialTokenValue = mobjScriptProject.FullPath

            '- Value
            Case GalvoTra.genmSpecialItems.FTSI_SCRIPTPROJECTNAME,
                 GalvoTra.genmSpecialItems.FTSI_COMPLEX_SCRIPTPROJECTNAME
                GetSpecialTokenValue = mobjScriptProject.ScriptProjectName

            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_QUARTER
                ' Quarter, quarter month and quarter week come from sibling helpers. Only the next
                ' and previous quarter are worked out inline above.
                GetSpecialTokenValue = GetSpecialTokenValue_Quarter()
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_QUARTERMONTH
                GetSpecialTokenValue = GetSpecialTokenValue_QuarterMonth()
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_QUARTERWEEKNO
                GetSpecialTokenValue = GetSpecialTokenValue_QuarterWeek()

            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_RANDOM_CHAR_UPPERLOWERCASE
                ' The three GenerateRandomChar flags are (True, True, True), (False, True, True)
                ' and (True, False, True) for mixed, lower and upper case. The _NO_NUM variants
                ' below pass the same first two flags with False in the third.
                GetSpecialTokenValue = mobjCore.Generic_Helpers.GenerateRandomChar(True, True, True)

            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_RANDOM_CHAR_LOWERCASE
                GetSpecialTokenValue = mobjCore.Generic_Helpers.GenerateRandomChar(False, True, True)

            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_RANDOM_CHAR_UPPERCASE
                GetSpecialTokenValue = mobjCore.Generic_Helpers.GenerateRandomChar(True, False, True)

            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_RANDOM_FIRSTNAME_ALL
                ' The gender selector alone decides which list the helper draws a first name from.
                GetSpecialTokenValue = GetSpecialTokenValue_RandomFirstName(GalvoTra.genmRandomNameGender.genmGender_All)

            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_RANDOM_FIRSTNAME_FEMALE
                GetSpecialTokenValue = GetSpecialTokenValue_RandomFirstName(GalvoTra.genmRandomNameGender.genmGender_Female)

            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_RANDOM_FIRSTNAME_MALE
                GetSpecialTokenValue = GetSpecialTokenValue_RandomFirstName(GalvoTra.genmRandomNameGender.genmGender_Male)

            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_RANDOM_GENDER
                ' False is passed for the full gender form and True for the _Abbrev item.
                GetSpecialTokenValue = GetSpecialTokenValue_RandomGender(False)

            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_RANDOM_GENDER_Abbrev
                GetSpecialTokenValue = GetSpecialTokenValue_RandomGender(True)

            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_RANDOM_LASTNAME
                GetSpecialTokenValue = GetSpecialTokenValue_RandomLastName()

            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_RANDOM_CHAR_UPPERLOWERCASE_NO_NUM
                GetSpecialTokenValue = mobjCore.Generic_Helpers.GenerateRandomChar(True, True, False)

            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_RANDOM_CHAR_LOWERCASE_NO_NUM
                GetSpecialTokenValue = mobjCore.Generic_Helpers.GenerateRandomChar(False, True, False)

            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_RANDOM_CHAR_UPPERCASE_NO_NUM
                GetSpecialTokenValue = mobjCore.Generic_Helpers.GenerateRandomChar(True, False, False)

            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_RANDOM_NUM_0_9
                ' Each RANDOM_NUM item passes its own lower and upper bound pair to
                ' GenerateRandomNumber, for example 10 and 99 for the two-digit item. The result
                ' is converted to text by the assignment.
                GetSpecialTokenValue = mobjCore.Generic_Helpers.GenerateRandomNumber(0, 9)

            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_RANDOM_NUM_0_99
                GetSpecialTokenValue = mobjCore.Generic_Helpers.GenerateRandomNumber(0, 99)

            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_RANDOM_NUM_0_999
                GetSpecialTokenValue = mobjCore.Generic_Helpers.GenerateRandomNumber(0, 999)

            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_RANDOM_NUM_0_9999
                GetSpecialTokenValue = mobjCore.Generic_Helpers.GenerateRandomNumber(0, 9999)

            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_RANDOM_NUM_0_99999
                GetSpecialTokenValue = mobjCore.Generic_Helpers.GenerateRandomNumber(0, 99999)

            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_RANDOM_NUM_1_9
                GetSpecialTokenValue = mobjCore.Generic_Helpers.GenerateRandomNumber(1, 9)

            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_RANDOM_NUM_1_99
                GetSpecialTokenValue = mobjCore.Generic_Helpers.GenerateRandomNumber(1, 99)

            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_RANDOM_NUM_1_999
                GetSpecialTokenValue = mobjCore.Generic_Helpers.GenerateRandomNumber(1, 999)

            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_RANDOM_NUM_1_9999
                GetSpecialTokenValue = mobjCore.Generic_Helpers.GenerateRandomNumber(1, 9999)

            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_RANDOM_NUM_1_99999
                GetSpecialTokenValue = mobjCore.Generic_Helpers.GenerateRandomNumber(1, 99999)

            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_RANDOM_NUM_10_99
                GetSpecialTokenValue = mobjCore.Generic_Helpers.GenerateRandomNumber(10, 99)

            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_RANDOM_NUM_100_999
                GetSpecialTokenValue = mobjCore.Generic_Helpers.GenerateRandomNumber(100, 999)

            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_RANDOM_NUM_1000_9999
                GetSpecialTokenValue = mobjCore.Generic_Helpers.GenerateRandomNumber(1000, 9999)

            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_RANDOM_NUM_10000_99999
                GetSpecialTokenValue = mobjCore.Generic_Helpers.GenerateRandomNumber(10000, 99999)

            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_RANDOM_PHONENO
                With mobjCore.Generic_Helpers
                    ' Three random numbers formatted with fixed zero padding and joined with
                    ' dashes: 7, 5 and 37 become "007-05-0037".
                    GetSpecialTokenValue = .GenerateRandomNumber(1, 999).ToString("000") & "-" & .GenerateRandomNumber(1, 99).ToString("00") & "-" & .GenerateRandomNumber(1, 9999).ToString("0000")
                End With

            '- Folder Path
            Case GalvoTra.genmSpecialItems.FTSI_RECENTDOCUMENTSDIRECTORY
                ' Recent-documents folder from the _DotNet lookup, normalised like the others.
                strValue = mobjFTWin32.GetSpecialFolderPath_DotNet(GalvoTra.genmSpecialFolderPath.genmSpecialFolderPath_Recent)
                If (Len(strValue) > 0) Then
                    If (VB.Right(strValue, 1) <> "\") Then
                        strValue = strValue & "\"
                    End If
                End If
                GetSpecialTokenValue = strValue

            '- Number Value
            Case GalvoTra.genmSpecialItems.FTSI_RECORDCOUNT
                ' With no database name the count is 0, and the record pointer is never read.
                If (mobjEngine_Database.DatabaseName = "") Then
                    lngItemCount = 0
                Else
                    lngItemCount = mobjEngine_Database.RecordCount
                    ' A negative record count is clamped to 0 before the subtraction.
                    lngItemCount = VB.IIf(lngItemCount < 0, 0, lngItemCount)
                    Dim number As Integer
                    number = mobjEngine_Database.CurRecPtr
                    ' Counts the remaining records, including the current one: 10 records with
                    ' CurRecPtr 4 give 10 - 4 + 1 = 7. A pointer past the end, such as 12, gives
                    ' -1, which the next line clamps to 0.
                    lngItemCount = lngItemCount - number + 1
                    lngItemCount = Math.Max(lngItemCount, 0)
                End If
                GetSpecialTokenValue = CStr(lngItemCount)

            '- Boolean Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_RUNSPEED
                ' Run speed text comes from the sibling helper.
                GetSpecialTokenValue = GetSpecialTokenValue_RunSpeed()

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_CURRENTSECOND
                Dim dteNow As Date
                dteNow = Now
                ' Unpadded second. The _SS variant below pads it.
                GetSpecialTokenValue = dteNow.Second

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_CURRENTSECOND_SS
                Dim dteNow As Date = Now
                Dim lngSecond As Integer = dteNow.Second
                ' D2 padding: second 3 gives "03".
                GetSpecialTokenValue = String.Format("{0,2}", lngSecond.ToString("D2"))

            '- Number Value
            Case GalvoTra.genmSpecialItems.FTSI_SESSIONID
                ' Numeric session history id rendered with CStr.
                GetSpecialTokenValue = CStr(mobjSessionSettings.SessionHistoryID)

            '- Date Value - (mm/dd/yy hh:mm:ss)
            Case GalvoTra.genmSpecialItems.FTSI_SESSIONSTARTTIME
                ' In this .NET-style pattern hh writes the hour on a 12-hour clock with no AM/PM
                ' marker, so 14:05:09 prints as 02:05:09. The "/" and ":" are replaced by the
                ' current culture's date and time separators.
                GetSpecialTokenValue = VB.Format(mobjCore.HistoryLogger.SessionStartTime, "MM/dd/yy hh:mm:ss")

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMMONAPPDATAPATH
                ' Environment.GetFolderPath returns an empty string when the folder is
                ' unavailable, and the length check keeps it empty.
                strValue = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData)
                If (Len(strValue) > 0) Then
                    If (VB.Right(strValue, 1) <> "\") Then
                        strValue = strValue & "\"
                    End If
                End If
                GetSpecialTokenValue = strValue

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMMONDESKTOPPATH
                ' Same .NET lookup for the all-users desktop folder.
                strValue = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonDesktopDirectory)
                If (Len(strValue) > 0) Then
                    If (VB.Right(strValue, 1) <> "\") Then
                        strValue = strValue & "\"
                    End If
                End If
                GetSpecialTokenValue = strValue

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_STARTUPTASKNAME
                ' Reads through StartupTask. If no startup task is set, the error goes to the
                ' trace-and-resume handler.
                GetSpecialTokenValue = mobjScriptProject.StartupTask.TaskName

            Case GalvoTra.genmSpecialItems.FTSI_SUPPORTEMAIL
                ' Support contact details come from sibling helpers and are returned unchanged.
                GetSpecialTokenValue = GetSpecialTokenValue_SupportEmail()

            Case GalvoTra.genmSpecialItems.FTSI_SUPPORTPHONE
                GetSpecialTokenValue = GetSpecialTokenValue_SupportPhone()

            Case GalvoTra.genmSpecialItems.FTSI_SUPPORTWEBSITE
                GetSpecialTokenValue = GetSpecialTokenValue_SupportWebsite()

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_TEMPLATEPATH
                ' Application templates folder from the _DotNet lookup.
                strValue = mobjFTWin32.GetSpecialFolderPath_DotNet(GalvoTra.genmSpecialFolderPath.genmSpecialFolderPath_ApplicationTemplates)
                If (Len(strValue) > 0) Then
                    If (VB.Right(strValue, 1) <> "\") Then
                        strValue = strValue & "\"
                    End If
                End If
                GetSpecialTokenValue = strValue

            '- Folder Path
            Case GalvoTra.genmSpecialItems.FTSI_TEMPPATH
                ' Result of GetTempPath, normalised to end in a backslash.
                strValue = mobjFTWin32.GetTempPath()
                If (Len(strValue) > 0) Then
                    If (VB.Right(strValue, 1) <> "\") Then
                        strValue = strValue & "\"
                    End If
                End If
                GetSpecialTokenValue = strValue

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_CURRENTTIME
                Dim dteNow As Date
                dteNow = Now
                ' Uses the current culture's long time pattern, so the layout varies by locale.
                GetSpecialTokenValue = dteNow.ToLongTimeString()

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_CURRENTTIME_LONG
                Dim dteNow As Date = Now
                ' TimeOfDay.ToString() gives "hh:mm:ss", followed by fractional seconds when they
                ' are non-zero. Left 8 keeps a 24-hour "14:05:09" whatever the locale.
                GetSpecialTokenValue = Left(dteNow.TimeOfDay.ToString(), 8)

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_TOMMMORROWDATE
                Dim dteNow As Date = Now
                ' AddDays(1) rolls across month ends, so on the 31st the result is 1. The day
                ' number is unpadded.
                GetSpecialTokenValue = VB.DateAndTime.Day(dteNow.AddDays(1))

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_TOMMMORROWDATE_DD
                Dim dteNow As Date = Now
                Dim lngDay As Integer = DateAndTime.Day(dteNow.AddDays(1))
                ' Tomorrow's day padded with D2: 1 gives "01".
                GetSpecialTokenValue = String.Format("{0,2}", lngDay.ToString("D2"))

            '- Value
            Case GalvoTra.genmSpecialItems.FTSI_TOMMMORROWDAYNAME_ABBREV
                Dim dteNow As Date = Now
                ' Tomorrow's weekday name, abbreviated. Saturday rolls over to Sunday.
                GetSpecialTokenValue = VB.WeekdayName(VB.Weekday(dteNow.AddDays(1)), True)

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_TOMORROWISNEXTSUNDAY
                ' Uses the NextDay selector that counts from tomorrow, with the usual flag
                ' handling.
                If (NextDay(strValue, GalvoTra.genmNextDay.genmNextDay_NextSundayFromTomorrow, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_TOMMMORROWDAYOFWEEK
                Dim dteNow As Date
                dteNow = Now
                ' Tomorrow's weekday number 1–7. From Saturday (7) it wraps to Sunday (1).
                GetSpecialTokenValue = VB.Weekday(dteNow.AddDays(1))

            '- Value
            Case GalvoTra.genmSpecialItems.FTSI_TOMMMORROWDAYNAME_FULLNAME
                Dim dteNow As Date = Now
                GetSpecialTokenValue = VB.WeekdayName(VB.Weekday(dteNow.AddDays(1)), False)

            '- Number Value
            Case GalvoTra.genmSpecialItems.FTSI_TOTALMARKEDRECORDS
                ' Marked-record count from the database engine, converted to text by the
                ' assignment.
                GetSpecialTokenValue = mobjEngine_Database.MarkedRecords()

            '- Number Value
            Case GalvoTra.genmSpecialItems.FTSI_TOTALRECORDS
                lngItemCount = mobjEngine_Database.RecordCount
                ' IIf returns the clamped count as an Object, converted to text under Option
                ' Strict Off. This is the total, not the remainder from the current record as in
                ' FTSI_RECORDCOUNT.
                GetSpecialTokenValue = VB.IIf(lngItemCount < 0, 0, lngItemCount)

            '- Number Value
            Case GalvoTra.genmSpecialItems.FTSI_TOTALUNMARKEDRECORDS
                ' Unmarked-record count from the database engine.
                GetSpecialTokenValue = mobjEngine_Database.UnmarkedRecords()

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_WINCLIPBOARD
                ' Clipboard text. Clipboard access needs an STA thread, and an empty string comes
                ' back when the clipboard holds no text. Any error goes to the handler.
                GetSpecialTokenValue = My.Computer.Clipboard.GetText()

            Case GalvoTra.genmSpecialItems.FTSI_WINSDIRECTORY
                ' Windows directory from the Win32 helper, normalised to a trailing backslash.
                strValue = mobjFTWin32.GetWindowsDirectory()
                If (Len(strValue) > 0) Then
                    If (VB.Right(strValue, 1) <> "\") Then
                        strValue = strValue & "\"
                    End If
                End If
                GetSpecialTokenValue = strValue

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_WINSUSERNAME
                ' Windows login name from the Win32 helper, as opposed to the engine user returned
                ' by FTSI_LOGGEDINUSER.
                GetSpecialTokenValue = mobjFTWin32.GetWindowsUserName()

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_YEAR_CCYY
                Dim dteNow As Date = Now
                ' Four-digit year. The _YY form below keeps its last two characters.
                GetSpecialTokenValue = CStr(dteNow.Year)

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_YEAR_YY
                Dim dteNow As Date = Now
                GetSpecialTokenValue = VB.Right(CStr(dteNow.Year), 2)

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_YEARQUARTER
                Dim dteNow As Date = Now
                ' Splits the year into halves: months 1–6 give "1" and months 7–12 give "2".
                Select Case dteNow.Month
                    Case 1, 2, 3, 4, 5, 6
                        GetSpecialTokenValue = "1"
                    Case 7, 8, 9, 10, 11, 12
                        GetSpecialTokenValue = "2"
                    Case Else
                        GetSpecialTokenValue = ""
                End Select

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_YEARSTART
                ' GetYearInfo returns the start date, end date or week totals according to its
                ' genmYear selector, with the usual success flag.
                If (GetYearInfo(strValue, GalvoTra.genmYear.genmYear_StartDate, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_YEAREND
                If (GetYearInfo(strValue, GalvoTra.genmYear.genmYear_EndDate, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_YEARTOTALS_WEEKNO
                If (GetYearInfo(strValue, GalvoTra.genmYear.genmYear_WeekTotals, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_YEARWEEK
                GetSpecialTokenValue = GetSpecialTokenValue_YearWeek()

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_YESTERDAYDATE
                Dim dteNow As Date = Now
                ' AddDays(-1) rolls back across month ends, so on the 1st the result is the
                ' previous month's last day, such as 31 or 30.
                GetSpecialTokenValue = VB.DateAndTime.Day(dteNow.AddDays(-1))

            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_YESTERDAYDATE_DD
                Dim dteNow As Date = Now
                ' Yesterday's day padded with D2: 9 gives "09".
                GetSpecialTokenValue = String.Format("{0,2}", VB.DateAndTime.Day(dteNow.AddDays(-1)).ToString("D2"))

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_YESTERDAYDAYNAME_ABBREV
                Dim dteNow As Date = Now
                ' Yesterday's weekday name, abbreviated. Sunday rolls back to Saturday.
                GetSpecialTokenValue = VB.WeekdayName(VB.Weekday(dteNow.AddDays(-1)), True)

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_YESTERDAYISPREVIOUSSUNDAY
                ' Uses the PreviousDay selector that counts back from yesterday.
                If (PreviousDay(strValue, GalvoTra.genmPreviousDay.genmPreviousDay_PreviousSundayFromYesterday, "") = True) Then
                    GetSpecialTokenValue = strValue
                Else
                    GetSpecialTokenValue = ""
                End If

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_YESTERDAYDAYOFWEEK
                Dim dteNow As Date = Now
                ' Yesterday's weekday number. From Sunday (1) it wraps to Saturday (7).
                GetSpecialTokenValue = VB.Weekday(dteNow.AddDays(-1))

            '- String Value
            Case GalvoTra.genmSpecialItems.FTSI_COMPLEX_YESTERDAYDAYNAME_FULLNAME
                Dim dteNow As Date = Now
                GetSpecialTokenValue = VB.WeekdayName(VB.Weekday(dteNow.AddDays(-1)), False)

            Case Else
                ' Any item type without its own Case resolves to an empty string, including
                ' whatever the lookup returns for an unrecognised key.
                GetSpecialTokenValue = ""

        End Select

        ' Switching to Resume Next before cleanup means an error while releasing the lookup object
        ' cannot jump back into ErrorHandler.
        On Error Resume Next
        objSpecial = Nothing
        ' Exit Function keeps normal flow from falling into the handler below it.
        Exit Function

ErrorHandler:
        Dim lngErrNumber As Integer
        Dim strErrDescription As String
        ' Number and description are copied first, because later statements can reset the Err
        ' object.
        lngErrNumber = Err.Number
        strErrDescription = Err.Description
        ' AndAlso skips IsTraceOn when diagnostics is Nothing. With tracing off, nothing is
        ' recorded for the error.
        If (mobjDiagnostics IsNot Nothing) AndAlso mobjDiagnostics.IsTraceOn Then
            ' Records the failing method through reflection, together with the error number and
            ' text, in red. The 0 is passed as given.
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNumber, strErrDescription, 0, GalvoTra.genmTraceLineColor.genmTraceLineColor_Red)
        End If
        ' Resumes at the statement after the one that failed, so the branch carries on, the Select
        ' ends and the normal exit releases objSpecial. The returned value is whatever the branch
        ' assigned before the error, or Nothing if it assigned nothing.
        Resume Next
    End Function

#End Region 'Methods

End Class
