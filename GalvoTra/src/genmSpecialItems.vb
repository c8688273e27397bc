''' <summary>
''' Gives each special item a fixed integer, grouped by subject into blocks, with aliases that let
''' many names read as one number. In the first ten blocks only the opening member has a written
''' value and the rest count up one per line, so each number depends on where its line sits. In the
''' last block, numbering turns explicit partway down and leaves gaps. After the primary members
''' come the aliases, each set equal to a primary by name. Code that stores, compares or switches on
''' an item therefore works with the number, and every alias of a member gives the same result as
''' the member itself.
''' </summary>
Public Enum genmSpecialItems
   ''' <summary>
   ''' Unknown is 0; each category below starts on its own multiple of 1000 and counts up by one
   ''' from there, so a member's block can be read from its thousands digit.
   ''' </summary>
   Unknown

   '   App
   AppDirectory = 1000
   ''' <summary>
   ''' Counts up from AppDirectory, so AppFile is 1001 and SupportWebsite ends the block at 1021. A
   ''' line inserted anywhere in this run renumbers every App member after it, and every alias set
   ''' to one of them moves too.
   ''' </summary>
   AppFile
   AppName
   AppPath
   AppPermissionLevel
   AppUsername
   AppVersion
   AppVersionMajor
   AppVersionMinor
   AppVersionRevision
   DefaultDatabaseDirectory
   DefaultProjectDirectory
   DefaultTemplatesDirectory
   DefaultFileFolderActionDirectory
   DefaultVBScriptFileDirectory
   LicenseDirectory
   ''' <summary>
   ''' ProductKey is 1016, and FTSI_PRODUCTKEY and PRODUCT_KEY further down are the same number. A
   ''' Select Case that lists two of these names as separate cases therefore only ever runs the
   ''' first of them.
   ''' </summary>
   ProductKey
   SessionID
   SessionStartTime
   SupportEmail
   SupportPhone
   ''' <summary>
   ''' SupportWebsite is the last App member, at 1021. ComputerName sets its 2000 explicitly, so
   ''' growing this block does not move the Computer block. Visual Basic allows duplicate enum
   ''' values, though, so an App block that grew past 1999 would silently share numbers with it.
   ''' </summary>
   SupportWebsite

   '   Computer
   ComputerName = 2000
   ''' <summary>
   ''' Counts up from ComputerName at 2000, so ComputerUpTime is 2001 and WindowsUsername ends the
   ''' block at 2019.
   ''' </summary>
   ComputerUpTime
   DomainName
   IEName
   ''' <summary>
   ''' IsCapsLockOn (2004) comes before IEVersion (2005), out of alphabetical order. Sorting these
   ''' lines would swap the two numbers, and with them what 2004 and 2005 mean.
   ''' </summary>
   IsCapsLockOn
   IEVersion
   IsLocalAdmin
   IsNumLockOn
   IsScrollLockOn
   IsWorkstationLocked
   LocalIPAddress
   MonitorCount
   NumberOfLogicalCores
   NumberOfPhysicalCores
   NumberOfPhysicalProcessors
   OSBitness
   OSName
   OSVersion
   WindowsClipboardValue
   WindowsUsername

   '   Date/Time
   [Date] = 3000
   ''' <summary>
   ''' Counts up from [Date] at 3000, one per line down to YesterdayZeroFilled at 3136. Each
   ''' member's number is 3000 plus its place after [Date]; for example, Hour, fifteenth after it,
   ''' is 3015.
   ''' </summary>
   DateTimeStamp
   Day
   DayAbbrev
   DayName
   DayOfWeek
   DayZeroFilled
   FirstWeekDayAbbrevInMonth
   FirstWeekDayDateInMonth
   FirstWeekDayInMonth
   FirstWeekDayNameInMonth
   FirstWeekendDayAbbrevInMonth
   FirstWeekendDayDateInMonth
   FirstWeekendDayInMonth
   FirstWeekendDayNameInMonth
   ''' <summary>
   ''' Hour (3015) and HourZeroFilled (3018) carry the 12-hour aliases such as HOUR_NUMBER_12.
   ''' HourMilitary (3016) and HourMilitaryZeroFilled (3017) carry the 24-hour ones.
   ''' </summary>
   Hour
   HourMilitary
   HourMilitaryZeroFilled
   HourZeroFilled
   IsFirstFullWeekInMonth
   IsFirstWeekDayInMonth
   IsFirstWeekendDayInMonth
   IsFirstWeekInMonth
   IsFriday
   IsFullWeekInMonth
   IsLastFullWeekInMonth
   IsLastWeekDayInMonth
   IsLastWeekInMonth
   IsLastWeekendDayInMonth
   IsLeapYear
   IsMonday
   IsSaturday
   IsSunday
   IsThursday
   IsTuesday
   IsWednesday
   IsWeekDay
   IsWeekendDay
   LastWeekDayAbbrevInMonth
   LastWeekDayDateInMonth
   LastWeekDayInMonth
   LastWeekDayNameInMonth
   LastWeekendDayAbbrevInMonth
   LastWeekendDayDateInMonth
   LastWeekendDayInMonth
   LastWeekendDayNameInMonth
   Millisecond
   MillisecondZeroFilled
   Minute
   MinuteZeroFilled
   ''' <summary>
   ''' Month is 3050 and MonthZeroFilled is 3066. MONTH_NUMBER and FTSI_CURRENTMONTH read as the
   ''' first; MONTH_NUMBER_ZF and FTSI_COMPLEX_CURRENTMONTH_MM read as the second.
   ''' </summary>
   Month
   MonthAbbrev
   MonthFridayCount
   MonthMondayCount
   MonthName
   MonthSaturdayCount
   MonthSundayCount
   MonthThursdayCount
   MonthTotalDays
   MonthTotalFullWeeks
   MonthTotalWeekDays
   MonthTotalWeekendDays
   MonthTotalWeeks
   MonthTuesdayCount
   MonthWednesdayCount
   MonthWeek
   MonthZeroFilled
   NextLeapYear
   NextLeapYearAbbrev
   ''' <summary>
   ''' The Next and Previous members are separate entries, not fixed offsets from the current ones.
   ''' NextMonth is 3069 and PreviousMonth is 3091, and NextQuarter (3086) sits apart from Quarter
   ''' (3111), so no arithmetic turns one into another.
   ''' </summary>
   NextMonth
   NextMonthAbbrev
   NextMonthName
   NextMonthTotalDays
   NextMonthTotalFullWeeks
   NextMonthTotalWeekDays
   NextMonthTotalWeekendDays
   NextMonthTotalWeeks
   NextMonthYear
   NextMonthYearAbbrev
   NextMonthZeroFilled
   NextWeekDayAbbrev
   NextWeekDayDate
   NextWeekDayName
   NextWeekendDayAbbrev
   NextWeekendDayDate
   NextWeekendDayName
   NextQuarter
   NextYear
   NextYearAbbrev
   PreviousLeapYear
   PreviousLeapYearAbbrev
   PreviousMonth
   PreviousMonthAbbrev
   PreviousMonthName
   PreviousMonthTotalDays
   PreviousMonthTotalFullWeeks
   PreviousMonthTotalWeekDays
   PreviousMonthTotalWeekendDays
   PreviousMonthTotalWeeks
   PreviousMonthYear
   PreviousMonthYearAbbrev
   PreviousMonthZeroFilled
   PreviousQuarter
   PreviousWeekDayAbbrev
   PreviousWeekDayDate
   PreviousWeekDayName
   PreviousWeekendDayAbbrev
   PreviousWeekendDayDate
   PreviousWeekendDayName
   PreviousYear
   PreviousYearAbbrev
   ''' <summary>
   ''' Quarter, QuarterMonth and QuarterWeek run 3111 to 3113. QUARTER_NUMBER and
   ''' FTSI_COMPLEX_QUARTER both read as 3111.
   ''' </summary>
   Quarter
   QuarterMonth
   QuarterWeek
   Second
   SecondZeroFilled
   ''' <summary>
   ''' Time (3116) and TimeMilitary (3117) are distinct. FTSI_CURRENTTIME names the first, while
   ''' TIME_MILITARY and FTSI_COMPLEX_CURRENTTIME_LONG both name the second.
   ''' </summary>
   Time
   TimeMilitary
   ''' <summary>
   ''' Tomorrow runs 3118 to 3123 and Yesterday runs 3131 to 3136, in the same order: number,
   ''' Abbrev, Date, DayOfWeek, Name, ZeroFilled. Each Yesterday member is therefore its Tomorrow
   ''' counterpart plus 13, but only while no line is added between them.
   ''' </summary>
   Tomorrow
   TomorrowAbbrev
   TomorrowDate
   TomorrowDayOfWeek
   TomorrowName
   TomorrowZeroFilled
   ''' <summary>
   ''' Year is 3124, and YEAR_NUMBER and FTSI_COMPLEX_YEAR_CCYY both resolve to it. YearAbbrev at
   ''' 3125 takes the two short-year aliases, YEAR_NUMBER_ABBREV and FTSI_COMPLEX_YEAR_YY.
   ''' </summary>
   Year
   YearAbbrev
   YearHalf
   YearTotalDays
   YearTotalFullWeeks
   YearTotalWeeks
   YearWeek
   Yesterday
   YesterdayAbbrev
   YesterdayDate
   YesterdayDayOfWeek
   YesterdayName
   ''' <summary>
   ''' Last Date/Time member, at 3136. No member of this enum uses 3137 to 3999 before AppData's
   ''' explicit 4000.
   ''' </summary>
   YesterdayZeroFilled

   '   Files/Folders
   AppData = 4000
   ''' <summary>
   ''' Counts up from AppData at 4000: CommonStartMenuDirectory is 4001 and Contacts is 4003. After
   ''' DesktopDirectory at 4004, the count carries on with Downloads at 4005.
   ''' </summary>
   CommonStartMenuDirectory
   CommonStartupDirectory
   Contacts
   ''' <summary>
   ''' DesktopDirectory here is 4004, not the 6 of genmSpecialFolderPath; members with the same
   ''' names in the two enums do not share values.
   ''' </summary>
   DesktopDirectory
   Downloads
   FavoritesDirectory
   FontsDirectory
   Links
   ''' <summary>
   ''' MyDocuments is 4009. It has three other names: MY_DOCUMENTS_DIRECTORY,
   ''' FTSI_MYDOCUMENTSDIRECTORY and FTSI_COMPLEX_DOCUMENTPATH.
   ''' </summary>
   MyDocuments
   MyMusic
   MyPictures
   MyVideos
   RecentDocumentsDirectory
   StartMenuDirectory
   StartupDirectory
   SysDir
   TempDir
   ''' <summary>
   ''' WinDir ends the block at 4018 and is named also by WINDOWS_DIRECTORY and FTSI_WINSDIRECTORY.
   ''' SysDir (4016) has only SYSTEM_DIRECTORY.
   ''' </summary>
   WinDir

   '   Image
   ImageDirectory = 5000
   ''' <summary>
   ''' Image items count up from ImageDirectory at 5000 to IsImageSquare at 5011. Each of the twelve
   ''' has both an FTSI_ alias and an IMAGE_ or IS_IMAGE_ alias.
   ''' </summary>
   ImageFile
   ImageFileExt
   ImageHeight
   ImageName
   ImagePath
   ImageWidth
   IsImageLandscape
   IsImageOpen
   IsImagePortrait
   IsImageSaved
   IsImageSquare

   '   Project
   CallingTask = 6000
   ''' <summary>
   ''' Counts up from CallingTask at 6000. CurrentRecordNo is 6001 and is named also by
   ''' FTSI_CURRENTRECORD and CUR_RECORD_NUMBER.
   ''' </summary>
   CurrentRecordNo
   CurrentTaskName
   ''' <summary>
   ''' DatabaseFolder is 6003 and DatabaseFileName is 6004. The alias
   ''' FTSI_COMPLEX_CURRENTDATABASEPATH resolves to the folder, while both
   ''' FTSI_COMPLEX_CURRENTDATABASENAME and FTSI_COMPLEX_CURRENTDATABASEFILE resolve to the file
   ''' name.
   ''' </summary>
   DatabaseFolder
   DatabaseFileName
   DatabaseFullPath
   ErrorLocLineNo
   ErrorLocTaskName
   ErrorTaskName
   IsCurrentRecordMarked
   IsIgnoreBreakpoints
   IsRunning
   IsSilent
   ''' <summary>
   ''' ProjectFolder (6013) comes before ProjectFileName (6014), ProjectName (6015) and
   ''' ProjectFullPath (6016). The alias list uses a different order, but each alias takes its
   ''' number from these lines, not from where the alias stands.
   ''' </summary>
   ProjectFolder
   ProjectFileName
   ProjectName
   ProjectFullPath
   RecordsRemaining
   RunSpeed
   StartupTaskName
   TotalMarkedRecords
   ''' <summary>
   ''' TotalRecords is 6021. It has three other names: FTSI_TOTALRECORDS, TOTAL_RECORDS and
   ''' FTSI_RECORDCOUNT.
   ''' </summary>
   TotalRecords
   TotalUnmarkedRecords

   '   Randoms
   GUID = 7000
   ''' <summary>
   ''' Counts up from GUID at 7000: GUIDNoBraces is 7001 and GUIDNoBracesOrDashes is 7002. GUID has
   ''' two aliases (GENERATE_GUID and FTSI_COMPLEX_GUID); the other two have one each.
   ''' </summary>
   GUIDNoBraces
   GUIDNoBracesOrDashes
   ''' <summary>
   ''' RandomAlphanumeric and its Lower and Upper forms (7003 to 7005) are distinct from
   ''' RandomLetter and its forms (7012 to 7014). The FTSI_COMPLEX_RANDOM_CHAR aliases ending in
   ''' _NO_NUM go to the letter members; those without _NO_NUM go to the alphanumeric ones.
   ''' </summary>
   RandomAlphanumeric
   RandomAlphanumericLower
   RandomAlphanumericUpper
   RandomFirstName
   RandomFirstNameFemale
   RandomFirstNameMale
   RandomGender
   RandomGenderAbbrev
   RandomLastName
   RandomLetter
   RandomLetterLower
   RandomLetterUpper
   ''' <summary>
   ''' The fourteen number ranges run 7015 to 7028 in declared order, not by size. The 0-based
   ''' ranges are 7015 to 7019, the 1-based ranges 7020 to 7024, and the fixed-width ranges 10to99
   ''' through 10000to99999 are 7025 to 7028.
   ''' </summary>
   RandomNumber0to9
   RandomNumber0to99
   RandomNumber0to999
   RandomNumber0to9999
   RandomNumber0to99999
   RandomNumber1to9
   RandomNumber1to99
   RandomNumber1to999
   RandomNumber1to9999
   RandomNumber1to99999
   RandomNumber10to99
   RandomNumber100to999
   RandomNumber1000to9999
   RandomNumber10000to99999
   ''' <summary>
   ''' RandomSSN closes the block at 7029; its only alias is RANDOM_SOCIAL_SECURITY.
   ''' </summary>
   RandomSSN

   'Special
   CurrentLoopMax = 8000
   ''' <summary>
   ''' CurrentLoopMax is 8000 and CurrentLoopMin is 8001, so the numbers put max before min.
   ''' LOOP_NUM_INDEX_MAX and LOOP_NUM_INDEX_MIN map by name, and CurrentLoopNumber at 8002 is
   ''' LOOP_NUM_INDEX.
   ''' </summary>
   CurrentLoopMin
   CurrentLoopNumber

   '   Loops - Current Item/File/Folder/Record
   CurrentItemAccessedDate = 9000
   ''' <summary>
   ''' Counts up from CurrentItemAccessedDate at 9000 through CurrentItemSizeTBs at 9049. Each of
   ''' these fifty members has exactly one alias, a CUR_ITEM_ name.
   ''' </summary>
   CurrentItemAccessedDateTime
   CurrentItemAccessedTime
   CurrentItemComments
   CurrentItemCompanyName
   CurrentItemCreateDate
   CurrentItemCreateDateTime
   CurrentItemCreateTime
   CurrentItemDrive
   CurrentItemDriveClean
   CurrentItemExists
   CurrentItemFileDescription
   CurrentItemFileExt
   CurrentItemFileExtClean
   CurrentItemFileNameOnly
   CurrentItemFileVersion
   ''' <summary>
   ''' The version parts run Major 9016, Minor 9017, Build 9018, Private 9019. The
   ''' CUR_ITEM_FILE_VERSION_ aliases list Build before Major but still take these numbers.
   ''' </summary>
   CurrentItemFileVersionMajor
   CurrentItemFileVersionMinor
   CurrentItemFileVersionBuild
   CurrentItemFileVersionPrivate
   CurrentItemFolderLevel
   CurrentItemFullPath
   CurrentItemIsArchived
   CurrentItemIsCompressed
   CurrentItemIsEncrypted
   CurrentItemIsFirstOnList
   CurrentItemIsFolder
   CurrentItemIsHidden
   CurrentItemIsLastOnList
   CurrentItemIsReadOnly
   CurrentItemIsReparsePoint
   CurrentItemIsSparse
   CurrentItemIsSystem
   CurrentItemIsTemp
   CurrentItemModifiedDate
   CurrentItemModifiedDateTime
   CurrentItemModifiedTime
   CurrentItemName
   CurrentItemNo
   CurrentItemOriginalFileName
   CurrentItemParentFolderName
   CurrentItemParentFolderPath
   CurrentItemProductName
   CurrentItemProductVersion
   ''' <summary>
   ''' CurrentItemSize (9044) is separate from the unit members, Bytes at 9045 through TBs at 9049,
   ''' which rise with unit size. Their aliases list GBs before KBs but keep these values.
   ''' </summary>
   CurrentItemSize
   CurrentItemSizeBytes
   CurrentItemSizeKBs
   CurrentItemSizeMBs
   CurrentItemSizeGBs
   CurrentItemSizeTBs

   '   Loops - Text File
   CurrentLineIsFirstOnList = 10000
   ''' <summary>
   ''' Text-file line members count from CurrentLineIsFirstOnList at 10000 to CurrentLineText at
   ''' 10004. Each has one CUR_LINE_ alias.
   ''' </summary>
   CurrentLineIsLastOnList
   CurrentLineLength
   CurrentLineNumber
   CurrentLineText

   '   Script Project - Foxtrot 2.0
   DefaultScriptProjectDirectory = 11000
   ''' <summary>
   ''' Counts up from DefaultScriptProjectDirectory at 11000, so this line is 11001 and
   ''' ScriptProjectFullPath is 11007. PRODUCT_USERNAME reads as this line's 11001, and
   ''' PRODUCT_VERSION as the 11003 two lines down.
   ''' </summary>
   FoxtrotUsername
   FoxtrotOneDirectory
   FoxtrotOneVersion
   ScriptProjectFileName
   ScriptProjectFolder
   ScriptProjectName
   ScriptProjectFullPath
   ''' <summary>
   ''' Actionname's explicit 11008 equals what counting from ScriptProjectFullPath would give. From
   ''' here on every value is written out, so inserting or reordering lines below changes no number.
   ''' </summary>
   Actionname = 11008
   ''' <summary>
   ''' No member of this enum holds 11009 to 11014. Values from here skip freely, leaving other
   ''' unused stretches such as 11070 to 11081 and 11190 to 11194.
   ''' </summary>
   FTSI_APPCOMPANYDATAPATH = 11015
   ''' <summary>
   ''' The column members are numbered in the text order of their names, not by column. COL1 is
   ''' 11016, COL10 is 11017, COL2 is 11027, COL3 is 11038 and COL9 is 11065, so a column's member
   ''' cannot be found by adding its number to a base.
   ''' </summary>
   FTSI_COL1 = 11016
   FTSI_COL10 = 11017
   FTSI_COL11 = 11018
   FTSI_COL12 = 11019
   FTSI_COL13 = 11020
   FTSI_COL14 = 11021
   FTSI_COL15 = 11022
   FTSI_COL16 = 11023
   FTSI_COL17 = 11024
   FTSI_COL18 = 11025
   FTSI_COL19 = 11026
   FTSI_COL2 = 11027
   FTSI_COL20 = 11028
   FTSI_COL21 = 11029
   FTSI_COL22 = 11030
   FTSI_COL23 = 11031
   FTSI_COL24 = 11032
   FTSI_COL25 = 11033
   FTSI_COL26 = 11034
   FTSI_COL27 = 11035
   FTSI_COL28 = 11036
   FTSI_COL29 = 11037
   FTSI_COL3 = 11038
   FTSI_COL30 = 11039
   FTSI_COL31 = 11040
   FTSI_COL32 = 11041
   FTSI_COL33 = 11042
   FTSI_COL34 = 11043
   FTSI_COL35 = 11044
   FTSI_COL36 = 11045
   FTSI_COL37 = 11046
   FTSI_COL38 = 11047
   FTSI_COL39 = 11048
   FTSI_COL4 = 11049
   FTSI_COL40 = 11050
   FTSI_COL41 = 11051
   FTSI_COL42 = 11052
   FTSI_COL43 = 11053
   FTSI_COL44 = 11054
   FTSI_COL45 = 11055
   FTSI_COL46 = 11056
   FTSI_COL47 = 11057
   FTSI_COL48 = 11058
   FTSI_COL49 = 11059
   FTSI_COL5 = 11060
   FTSI_COL50 = 11061
   FTSI_COL6 = 11062
   FTSI_COL7 = 11063
   FTSI_COL8 = 11064
   FTSI_COL9 = 11065
   FTSI_COMMONAPPDATAPATH = 11066
   FTSI_COMMONDESKTOPPATH = 11067
   FTSI_COMMONFILESPATH = 11068
   FTSI_COMMONFILESPATH_x86 = 11069
   FTSI_COMPLEX_CURRENTUSER_FOXTROTPATH = 11082
   FTSI_COMPLEX_GUIDTEMPFILENAME = 11084
   FTSI_COMPLEX_GUIDTEMPFOLDERNAME = 11085
   ''' <summary>
   ''' No member here holds 11083 or 11086 to 11094. Because duplicate enum values compile without
   ''' complaint, check the whole list before giving a new member a number in any gap.
   ''' </summary>
   FTSI_COMPLEX_OS_SERVERNAME = 11095
   FTSI_COMPLEX_OSTYPE = 11096
   FTSI_COMPLEX_PREVIOUSMONTHTOTALMONDAYS = 11097
   FTSI_COMPLEX_PREVIOUSMONTHTOTALSATURDAYS = 11098
   FTSI_COMPLEX_PREVIOUSMONTHTOTALSUNDAYS = 11099
   FTSI_COMPLEX_PREVIOUSMONTHTOTALTHURSDAYS = 11100
   FTSI_COMPLEX_RANDOM_PHONENO = 11107
   FTSI_COMPLEX_REGISTRATIONLEVEL = 11108
   FTSI_COMPLEX_SCRIPTEXTENSION = 11109
   FTSI_COMPLEX_SCRIPTPATH = 11110
   FTSI_COMPLEX_SYSSERIALNO = 11111
   FTSI_COMPLEX_TOMORROWISNEXTSUNDAY = 11112
   FTSI_COMPLEX_YEAREND = 11114
   FTSI_COMPLEX_YEARQUARTER = 11115
   FTSI_COMPLEX_YEARSTART = 11116
   FTSI_COMPLEX_YESTERDAYISPREVIOUSSUNDAY = 11119
   ''' <summary>
   ''' The three CURRENTFIELD members are consecutive, 11126 to 11128, unlike most of this block.
   ''' </summary>
   FTSI_CURRENTFIELD1 = 11126
   FTSI_CURRENTFIELD2 = 11127
   FTSI_CURRENTFIELD3 = 11128
   FTSI_CURRENTUSER_DESKTOPPATH = 11135
   FTSI_CURRENTUSER_FOXTROTPATH = 11136
   FTSI_CURRENTUSER_USERACCESSFILEPATH = 11137
   FTSI_CURRENTUSER_USEROVERRIDEPATH = 11138
   FTSI_CURRENTUSER_USERPREFERENCESPATH = 11139
   FTSI_IEDOMAINNAME = 11142
   FTSI_INTERNETCACHEDIRECTORY = 11143
   FTSI_ISLOGINREQUIRED = 11144
   FTSI_ISWEEKDAY_NOT = 11145
   FTSI_LOCALAPPPATH = 11147
   ''' <summary>
   ''' The next- and previous-weekday members between 11149 and 11164 include no Saturday entry. The
   ''' next-month day counts, 11151 to 11154, sit inside that run.
   ''' </summary>
   FTSI_NEXTFRIDAY = 11149
   FTSI_NEXTMONDAY = 11150
   FTSI_NEXTMONTHMONDAYS = 11151
   FTSI_NEXTMONTHSATURDAYS = 11152
   FTSI_NEXTMONTHTHURSDAYS = 11153
   FTSI_NEXTMONTHTOTALSUNDAYS = 11154
   FTSI_NEXTSUNDAY = 11155
   FTSI_NEXTTHURSDAY = 11156
   FTSI_NEXTTUESDAY = 11157
   FTSI_NEXTWEDNESDAY = 11158
   FTSI_PREVIOUSFRIDAY = 11159
   FTSI_PREVIOUSMONDAY = 11160
   FTSI_PREVIOUSSUNDAY = 11161
   FTSI_PREVIOUSTHURSDAY = 11162
   FTSI_PREVIOUSTUESDAY = 11163
   FTSI_PREVIOUSWEDNESDAY = 11164
   FTSI_SCRIPTEXTENSION = 11166
   FTSI_SCRIPTPATH = 11167
   FTSI_TEMPLATEPATH = 11168
   ''' <summary>
   ''' These loop members run 11175 to 11183. They share no value with CurrentLoopMax,
   ''' CurrentLoopMin and CurrentLoopNumber at 8000 to 8002.
   ''' </summary>
   gintSPECIAL_LOOPCURRENTLISTROW = 11175
   gintSPECIAL_LOOPCURRENTTRUEFILENAME = 11176
   gintSPECIAL_LOOPFILEWITHEXTENDEDPATH = 11177
   gintSPECIAL_LOOPFULLTRUEDESTFILE = 11178
   gintSPECIAL_LOOPISFIRSTITERATION = 11179
   gintSPECIAL_LOOPISLASTITERATION = 11180
   gintSPECIAL_LOOPITERATIONNUM = 11181
   gintSPECIAL_LOOPSTART = 11182
   gintSPECIAL_LOOPTOTALITERATIONS = 11183
   gSPEC_CLIENTID = 11184
   gSPEC_CLIENTNAME = 11185
   gSPEC_FILENAME = 11186
   gSPEC_FILEPATH = 11187
   gSPEC_LINENUMBERVALUE = 11188
   gSPEC_TASKNAME = 11189
   ''' <summary>
   ''' Values spread further apart from here: Logitem is 11195, Message 11199, ObjectName 11207,
   ''' ProcessDT 11208 and Scriptline 11216.
   ''' </summary>
   Logitem = 11195
   Message = 11199
   ObjectName = 11207
   ProcessDT = 11208
   Scriptline = 11216
   siReportsPath = 11219
   ''' <summary>
   ''' siSearchText, at 11220, is the highest value in the enum. A primary member added right after
   ''' it without a value would take 11221.
   ''' </summary>
   siSearchText = 11220
   ' Aliases of the members above.
   APPDATA_DIRECTORY = AppData
   ''' <summary>
   ''' These four names, with PRODUCT_DIRECTORY, all read as AppDirectory's 1000. Because several
   ''' names share one number, converting a value back to text gives one of its names, and which one
   ''' is not fixed.
   ''' </summary>
   APP_DIRECTORY = AppDirectory
   FTSI_APPDIRECTORY = AppDirectory
   FTSI_COMPLEX_APPDIRECTORY = AppDirectory
   PRODUCT_DIRECTORY = AppDirectory
   APP_FILE = AppFile
   FTSI_APPEXENAME = AppFile
   APP_NAME = AppName
   FTSI_APPNAME = AppName
   APP_PATH = AppPath
   FTSI_APPPATH = AppPath
   APP_PERM_LEVEL = AppPermissionLevel
   FTSI_APPPERMISSIONLEVEL = AppPermissionLevel
   APP_USERNAME = AppUsername
   ''' <summary>
   ''' AppVersion (1006) has three names besides its own. Its Major, Minor and Revision parts (1007
   ''' to 1009) have two each.
   ''' </summary>
   APP_VERSION_FULL = AppVersion
   FTSI_APPVERSION = AppVersion
   FTSI_COMPLEX_APPVERSION = AppVersion
   APP_VERSION_MAJOR = AppVersionMajor
   FTSI_APPVERSIONMAJOR = AppVersionMajor
   APP_VERSION_MINOR = AppVersionMinor
   FTSI_APPVERSIONMINOR = AppVersionMinor
   APP_VERSION_REVISION = AppVersionRevision
   FTSI_APPVERSIONREVISION = AppVersionRevision
   ''' <summary>
   ''' Aliases are set by member name, so each follows its target if that member's number changes.
   ''' Both names here move with CallingTask at 6000.
   ''' </summary>
   CALLING_TASK_NAME = CallingTask
   FTSI_CALLINGTASKNAME = CallingTask
   COMMON_START_MENU_DIRECTORY = CommonStartMenuDirectory
   COMMON_STARTUP_DIRECTORY = CommonStartupDirectory
   COMPUTER_NAME = ComputerName
   FTSI_COMPUTERNAME = ComputerName
   COMPUTER_UP_TIME = ComputerUpTime
   FTSI_COMPUTERUPTIME = ComputerUpTime
   CONTACTS_DIRECTORY = Contacts
   CUR_ITEM_ACCESSED_DATE = CurrentItemAccessedDate
   CUR_ITEM_ACCESSED_DATETIME = CurrentItemAccessedDateTime
   CUR_ITEM_ACCESSED_TIME = CurrentItemAccessedTime
   CUR_ITEM_COMMENTS = CurrentItemComments
   CUR_ITEM_COMPANY_NAME = CurrentItemCompanyName
   CUR_ITEM_CREATE_DATE = CurrentItemCreateDate
   CUR_ITEM_CREATE_DATETIME = CurrentItemCreateDateTime
   CUR_ITEM_CREATE_TIME = CurrentItemCreateTime
   CUR_ITEM_DRIVE = CurrentItemDrive
   CUR_ITEM_DRIVE_CLEAN = CurrentItemDriveClean
   CUR_ITEM_EXIST = CurrentItemExists
   CUR_ITEM_FILE_DESCRIPTION = CurrentItemFileDescription
   CUR_ITEM_FILE_EXT = CurrentItemFileExt
   CUR_ITEM_FILE_EXT_CLEAN = CurrentItemFileExtClean
   CUR_ITEM_FILE_NAME_ONLY = CurrentItemFileNameOnly
   CUR_ITEM_FILE_VERSION = CurrentItemFileVersion
   CUR_ITEM_FILE_VERSION_BUILD = CurrentItemFileVersionBuild
   CUR_ITEM_FILE_VERSION_MAJOR = CurrentItemFileVersionMajor
   CUR_ITEM_FILE_VERSION_MINOR = CurrentItemFileVersionMinor
   CUR_ITEM_FILE_VERSION_PRIVATE = CurrentItemFileVersionPrivate
   CUR_ITEM_FOLDER_LEVEL = CurrentItemFolderLevel
   CUR_ITEM_FULL_PATH = CurrentItemFullPath
   CUR_ITEM_IS_ARCHIVED = CurrentItemIsArchived
   CUR_ITEM_IS_COMPRESSED = CurrentItemIsCompressed
   CUR_ITEM_IS_ENCRYPTED = CurrentItemIsEncrypted
   CUR_ITEM_IS_FIRST = CurrentItemIsFirstOnList
   CUR_ITEM_IS_FOLDER = CurrentItemIsFolder
   CUR_ITEM_IS_HIDDEN = CurrentItemIsHidden
   CUR_ITEM_IS_LAST = CurrentItemIsLastOnList
   CUR_ITEM_IS_READONLY = CurrentItemIsReadOnly
   CUR_ITEM_IS_REPARSE_POINT = CurrentItemIsReparsePoint
   CUR_ITEM_IS_SPARSE = CurrentItemIsSparse
   CUR_ITEM_IS_SYSTEM = CurrentItemIsSystem
   CUR_ITEM_IS_TEMP = CurrentItemIsTemp
   CUR_ITEM_LAST_MODIFIED_DATE = CurrentItemModifiedDate
   CUR_ITEM_LAST_MODIFIED_DATETIME = CurrentItemModifiedDateTime
   CUR_ITEM_LAST_MODIFIED_TIME = CurrentItemModifiedTime
   CUR_ITEM_NAME = CurrentItemName
   CUR_ITEM_NO = CurrentItemNo
   CUR_ITEM_ORIG_FILE_NAME = CurrentItemOriginalFileName
   CUR_ITEM_PARENT_FOLDER_NAME = CurrentItemParentFolderName
   CUR_ITEM_PARENT_FOLDER_PATH = CurrentItemParentFolderPath
   CUR_ITEM_PRODUCT_NAME = CurrentItemProductName
   CUR_ITEM_PRODUCT_VERSION = CurrentItemProductVersion
   CUR_ITEM_SIZE = CurrentItemSize
   CUR_ITEM_SIZE_BYTES = CurrentItemSizeBytes
   CUR_ITEM_SIZE_GBS = CurrentItemSizeGBs
   CUR_ITEM_SIZE_KBS = CurrentItemSizeKBs
   CUR_ITEM_SIZE_MBS = CurrentItemSizeMBs
   CUR_ITEM_SIZE_TBS = CurrentItemSizeTBs
   CUR_LINE_IS_FIRST = CurrentLineIsFirstOnList
   CUR_LINE_IS_LAST = CurrentLineIsLastOnList
   CUR_LINE_LENGTH = CurrentLineLength
   CUR_LINE_NO = CurrentLineNumber
   CUR_LINE_TEXT = CurrentLineText
   FTSI_CURRENTRECORD = CurrentRecordNo
   FTSI_CURRENTTASKNAME = CurrentTaskName
   DATABASE_FILE = DatabaseFileName
   FTSI_COMPLEX_CURRENTDATABASENAME = DatabaseFileName
   DATABASE_DIRECTORY = DatabaseFolder
   DATABASE_PATH = DatabaseFullPath
   DATETIME_STAMP = DateTimeStamp
   DAY_NAME = DayName
   DAY_OF_WEEK = DayOfWeek
   DEFAULT_DATABASE_DIRECTORY = DefaultDatabaseDirectory
   DEFAULT_FILE_FOLDER_ACTION_DIRECTORY = DefaultFileFolderActionDirectory
   DEFAULT_PROJECT_DIRECTORY = DefaultProjectDirectory
   DEFAULT_SCRIPT_PROJECT_DIRECTORY = DefaultScriptProjectDirectory
   DEFAULT_TEMPLATES_DIRECTORY = DefaultTemplatesDirectory
   DEFAULT_VBS_FILE_DIRECTORY = DefaultVBScriptFileDirectory
   DESKTOP_DIRECTORY = DesktopDirectory
   FTSI_DESKTOPDIRECTORY = DesktopDirectory
   DOMAIN_NAME = DomainName
   DOWNLOADS_DIRECTORY = Downloads
   ERROR_LOC_LINE_NO = ErrorLocLineNo
   FTSI_ERRORLINENO = ErrorLocLineNo
   ERROR_LOC_TASK_NAME = ErrorLocTaskName
   FTSI_ERRORSOURCETASKNAME = ErrorLocTaskName
   ERROR_TASK = ErrorTaskName
   FTSI_ERRORTASKNAME = ErrorTaskName
   FAVORITES_DIRECTORY = FavoritesDirectory
   ''' <summary>
   ''' The Abbrev members of the first- and last-day-in-month group (3007, 3011, 3038, 3042) have
   ''' one alias each. Their Date, InMonth and Name siblings each also have an FTSI_COMPLEX_ name.
   ''' </summary>
   FIRST_WEEK_DAY_ABBREV_IN_MONTH = FirstWeekDayAbbrevInMonth
   FIRST_WEEK_DAY_DATE_IN_MONTH = FirstWeekDayDateInMonth
   FTSI_COMPLEX_FIRSTWEEKDAYDATEINMONTH = FirstWeekDayDateInMonth
   FIRST_WEEK_DAY_IN_MONTH = FirstWeekDayInMonth
   FTSI_COMPLEX_FIRSTWEEKDAYINMONTH = FirstWeekDayInMonth
   FIRST_WEEK_DAY_NAME_IN_MONTH = FirstWeekDayNameInMonth
   FTSI_COMPLEX_FIRSTWEEKDAYNAMEINMONTH = FirstWeekDayNameInMonth
   FIRST_WEEKEND_DAY_ABBREV_IN_MONTH = FirstWeekendDayAbbrevInMonth
   FIRST_WEEKEND_DAY_DATE_IN_MONTH = FirstWeekendDayDateInMonth
   FTSI_COMPLEX_FIRSTWEEKENDDAYDATEINMONTH = FirstWeekendDayDateInMonth
   FIRST_WEEKEND_DAY_IN_MONTH = FirstWeekendDayInMonth
   FTSI_COMPLEX_FIRSTWEEKENDDAYINMONTH = FirstWeekendDayInMonth
   FIRST_WEEKEND_DAY_NAME_IN_MONTH = FirstWeekendDayNameInMonth
   FTSI_COMPLEX_FIRSTWEEKENDDAYNAMEINMONTH = FirstWeekendDayNameInMonth
   FONTS_DIRECTORY = FontsDirectory
   FTSI_FONTDIRECTORY = FontsDirectory
   FTSI_COMPLEX_GUID = GUID
   GENERATE_GUID_NO_BRACES_OR_DASHES = GUIDNoBracesOrDashes
   IE_NAME = IEName
   FTSI_IEVERSION = IEVersion
   IE_VERSION = IEVersion
   FTSI_IMAGEDIRECTORY = ImageDirectory
   IMAGE_DIRECTORY = ImageDirectory
   FTSI_IMAGEFILE = ImageFile
   IMAGE_FILE = ImageFile
   FTSI_IMAGEFILEEXT = ImageFileExt
   IMAGE_FILE_EXT = ImageFileExt
   FTSI_IMAGEHEIGHT = ImageHeight
   IMAGE_HEIGHT = ImageHeight
   FTSI_IMAGENAME = ImageName
   IMAGE_NAME = ImageName
   FTSI_IMAGEPATH = ImagePath
   IMAGE_PATH = ImagePath
   FTSI_IMAGEWIDTH = ImageWidth
   IMAGE_WIDTH = ImageWidth
   FTSI_ISCAPSLOCKDOWN = IsCapsLockOn
   IS_CAPS_LOCK_ON = IsCapsLockOn
   FTSI_CURRENTRECORDMARKED = IsCurrentRecordMarked
   IS_CUR_RECORD_MARKED = IsCurrentRecordMarked
   FTSI_ISFIRSTFULLWEEKINMONTH = IsFirstFullWeekInMonth
   IS_FIRST_FULL_WEEK_IN_MONTH = IsFirstFullWeekInMonth
   ''' <summary>
   ''' IsFirstWeekDayInMonth (3020) has three aliases: FTSI_ISFIRSTWEEKDAY,
   ''' FTSI_ISFIRSTWEEKDAYINMONTH and IS_FIRST_WEEK_DAY_IN_MONTH. The first-weekend and both
   ''' last-day members follow the same three-name pattern.
   ''' </summary>
   FTSI_ISFIRSTWEEKDAY = IsFirstWeekDayInMonth
   FTSI_ISFIRSTWEEKDAYINMONTH = IsFirstWeekDayInMonth
   IS_FIRST_WEEK_DAY_IN_MONTH = IsFirstWeekDayInMonth
   FTSI_ISFIRSTWEEKENDDAY = IsFirstWeekendDayInMonth
   FTSI_ISFIRSTWEEKENDDAYINMONTH = IsFirstWeekendDayInMonth
   IS_FIRST_WEEKEND_DAY_IN_MONTH = IsFirstWeekendDayInMonth
   FTSI_ISFIRSTWEEKINMONTH = IsFirstWeekInMonth
   IS_FIRST_WEEK_IN_MONTH = IsFirstWeekInMonth
   FTSI_ISFRIDAY = IsFriday
   IS_FRIDAY = IsFriday
   FTSI_ISFULLWEEKINMONTH = IsFullWeekInMonth
   IS_FULL_WEEK_IN_MONTH = IsFullWeekInMonth
   FTSI_IGNOREBREAKPOINTS = IsIgnoreBreakpoints
   IS_IGNORE_BREAKPOINTS = IsIgnoreBreakpoints
   FTSI_ISIMAGELANDSCAPE = IsImageLandscape
   IS_IMAGE_LANDSCAPE = IsImageLandscape
   FTSI_ISIMAGEOPEN = IsImageOpen
   IS_IMAGE_OPEN = IsImageOpen
   FTSI_ISIMAGEPORTRAIT = IsImagePortrait
   IS_IMAGE_PORTRAIT = IsImagePortrait
   FTSI_ISIMAGESAVED = IsImageSaved
   IS_IMAGE_SAVED = IsImageSaved
   FTSI_ISIMAGESQUARE = IsImageSquare
   IS_IMAGE_SQUARE = IsImageSquare
   FTSI_ISLASTFULLWEEKINMONTH = IsLastFullWeekInMonth
   IS_LAST_FULL_WEEK_IN_MONTH = IsLastFullWeekInMonth
   FTSI_ISLASTWEEKDAY = IsLastWeekDayInMonth
   FTSI_ISLASTWEEKDAYINMONTH = IsLastWeekDayInMonth
   IS_LAST_WEEK_DAY_IN_MONTH = IsLastWeekDayInMonth
   FTSI_ISLASTWEEKENDDAY = IsLastWeekendDayInMonth
   FTSI_ISLASTWEEKENDDAYINMONTH = IsLastWeekendDayInMonth
   IS_LAST_WEEKEND_DAY_IN_MONTH = IsLastWeekendDayInMonth
   FTSI_ISLASTWEEKINMONTH = IsLastWeekInMonth
   IS_LAST_WEEK_IN_MONTH = IsLastWeekInMonth
   FTSI_ISLEAPYEAR = IsLeapYear
   IS_LEAP_YEAR = IsLeapYear
   FTSI_COMPLEX_ISLOCALADMIN = IsLocalAdmin
   IS_LOCAL_ADMIN = IsLocalAdmin
   FTSI_ISMONDAY = IsMonday
   IS_MONDAY = IsMonday
   FTSI_ISNUMLOCKDOWN = IsNumLockOn
   IS_NUM_LOCK_ON = IsNumLockOn
   FTSI_ISRUNNING = IsRunning
   IS_RUNNING = IsRunning
   FTSI_ISSATURDAY = IsSaturday
   IS_SATURDAY = IsSaturday
   FTSI_ISSCROLLLOCKDOWN = IsScrollLockOn
   IS_SCROLL_LOCK_ON = IsScrollLockOn
   FTSI_ISSILENT = IsSilent
   IS_SILENT = IsSilent
   FTSI_ISSUNDAY = IsSunday
   IS_SUNDAY = IsSunday
   FTSI_ISTHURSDAY = IsThursday
   IS_THURSDAY = IsThursday
   FTSI_ISTUESDAY = IsTuesday
   IS_TUESDAY = IsTuesday
   FTSI_ISWEDNESDAY = IsWednesday
   IS_WEDNESDAY = IsWednesday
   FTSI_ISWEEKDAY = IsWeekDay
   IS_WEEK_DAY = IsWeekDay
   ''' <summary>
   ''' IsWeekendDay (3037) has only this alias, while IsWeekDay has both FTSI_ISWEEKDAY and
   ''' IS_WEEK_DAY. FTSI_ISWEEKDAY_NOT is a separate primary member at 11145.
   ''' </summary>
   IS_WEEKEND_DAY = IsWeekendDay
   IS_WORKSTATION_LOCKED = IsWorkstationLocked
   LAST_WEEK_DAY_ABBREV_IN_MONTH = LastWeekDayAbbrevInMonth
   FTSI_COMPLEX_LASTWEEKDAYDATEINMONTH = LastWeekDayDateInMonth
   LAST_WEEK_DAY_DATE_IN_MONTH = LastWeekDayDateInMonth
   FTSI_COMPLEX_LASTWEEKDAYINMONTH = LastWeekDayInMonth
   LAST_WEEK_DAY_IN_MONTH = LastWeekDayInMonth
   FTSI_COMPLEX_LASTWEEKDAYNAMEINMONTH = LastWeekDayNameInMonth
   LAST_WEEK_DAY_NAME_IN_MONTH = LastWeekDayNameInMonth
   LAST_WEEKEND_DAY_ABBREV_IN_MONTH = LastWeekendDayAbbrevInMonth
   FTSI_COMPLEX_LASTWEEKENDDAYDATEINMONTH = LastWeekendDayDateInMonth
   LAST_WEEKEND_DAY_DATE_IN_MONTH = LastWeekendDayDateInMonth
   FTSI_COMPLEX_LASTWEEKENDDAYINMONTH = LastWeekendDayInMonth
   LAST_WEEKEND_DAY_IN_MONTH = LastWeekendDayInMonth
   FTSI_COMPLEX_LASTWEEKENDDAYNAMEINMONTH = LastWeekendDayNameInMonth
   LAST_WEEKEND_DAY_NAME_IN_MONTH = LastWeekendDayNameInMonth
   LICENSE_DIRECTORY = LicenseDirectory
   FTSI_LOCALIPADDRESS = LocalIPAddress
   LOCAL_IP_ADDRESS = LocalIPAddress
   FTSI_COMPLEX_CURRENTMINUTE_MM = MinuteZeroFilled
   FTSI_MONITORCOUNT = MonitorCount
   MONITOR_COUNT = MonitorCount
   MONTH_NUMBER = Month
   MONTH_FRIDAY_COUNT = MonthFridayCount
   FTSI_COMPLEX_MONTHSTOTALMONDAYS = MonthMondayCount
   MONTH_MONDAY_COUNT = MonthMondayCount
   MONTH_NAME = MonthName
   FTSI_COMPLEX_MONTHSTOTALSATURDAYS = MonthSaturdayCount
   MONTH_SATURDAY_COUNT = MonthSaturdayCount
   ''' <summary>
   ''' MonthSundayCount (3056) has three names here. The previous-month day counts, such as
   ''' FTSI_COMPLEX_PREVIOUSMONTHTOTALSUNDAYS, are separate primary members at 11097 to 11100.
   ''' </summary>
   FTSI_COMPLEX_MONTHSTOTALDAY_SUNDAY = MonthSundayCount
   FTSI_COMPLEX_MONTHSTOTALSUNDAYS = MonthSundayCount
   MONTH_SUNDAY_COUNT = MonthSundayCount
   FTSI_COMPLEX_MONTHSTOTALTHURSDAYS = MonthThursdayCount
   MONTH_THURSDAY_COUNT = MonthThursdayCount
   FTSI_COMPLEX_MONTHSTOTALDAYS = MonthTotalDays
   MONTH_TOTAL_DAYS = MonthTotalDays
   MONTH_TOTAL_FULL_WEEKS = MonthTotalFullWeeks
   MONTH_TOTAL_WEEK_DAYS = MonthTotalWeekDays
   MONTH_TOTAL_WEEKEND_DAYS = MonthTotalWeekendDays
   MONTH_TOTAL_WEEKS = MonthTotalWeeks
   FTSI_COMPLEX_MONTHSTOTALDAY_TUESDAY = MonthTuesdayCount
   MONTH_TUESDAY_COUNT = MonthTuesdayCount
   MONTH_WEDNESDAY_COUNT = MonthWednesdayCount
   FTSI_COMPLEX_MONTHWEEK = MonthWeek
   MONTH_WEEK = MonthWeek
   FTSI_MYDOCUMENTSDIRECTORY = MyDocuments
   MY_DOCUMENTS_DIRECTORY = MyDocuments
   MY_MUSIC_DIRECTORY = MyMusic
   FTSI_COMPLEX_MYPICTURESPATH = MyPictures
   MY_PICTURES_DIRECTORY = MyPictures
   MY_VIDEOS_DIRECTORY = MyVideos
   FTSI_COMPLEX_NEXTLEAPYEAR = NextLeapYear
   NEXT_LEAP_YEAR_NUMBER = NextLeapYear
   FTSI_COMPLEX_NEXTLEAPYEAR_YY = NextLeapYearAbbrev
   NEXT_LEAP_YEAR_NUMBER_ABBREV = NextLeapYearAbbrev
   FTSI_COMPLEX_NEXTMONTH = NextMonth
   NEXT_MONTH_NUMBER = NextMonth
   FTSI_COMPLEX_NEXTMONTHNAME_ABBREV = NextMonthAbbrev
   NEXT_MONTH_NUMBER_ABBREV = NextMonthAbbrev
   NEXT_MONTH_NAME = NextMonthName
   FTSI_NEXTMONTHTOTALDAYS = NextMonthTotalDays
   NEXT_MONTH_TOTAL_DAYS = NextMonthTotalDays
   NEXT_MONTH_TOTAL_FULL_WEEKS = NextMonthTotalFullWeeks
   NEXT_MONTH_TOTAL_WEEK_DAYS = NextMonthTotalWeekDays
   NEXT_MONTH_TOTAL_WEEKEND_DAYS = NextMonthTotalWeekendDays
   NEXT_MONTH_TOTAL_WEEKS = NextMonthTotalWeeks
   FTSI_COMPLEX_NEXTMONTHYEAR = NextMonthYear
   NEXT_MONTH_YEAR = NextMonthYear
   FTSI_COMPLEX_NEXTMONTHYEAR_YY = NextMonthYearAbbrev
   NEXT_MONTH_YEAR_ABBREV = NextMonthYearAbbrev
   FTSI_COMPLEX_NEXTMONTH_MM = NextMonthZeroFilled
   NEXT_MONTH_NUMBER_ZF = NextMonthZeroFilled
   FTSI_COMPLEX_NEXTQUARTER = NextQuarter
   NEXT_QUARTER = NextQuarter
   NEXT_WEEK_DAY_NUMBER_ABBREV = NextWeekDayAbbrev
   NEXT_WEEK_DAY_DATE = NextWeekDayDate
   NEXT_WEEK_DAY_NAME = NextWeekDayName
   NEXT_WEEKEND_DAY_NUMBER_ABBREV = NextWeekendDayAbbrev
   NEXT_WEEKEND_DAY_DATE = NextWeekendDayDate
   NEXT_WEEKEND_DAY_NAME = NextWeekendDayName
   ''' <summary>
   ''' NextYear (3087) is named here and by NEXT_YEAR_NUMBER near the end. NextYearAbbrev (3088) has
   ''' FTSI_COMPLEX_NEXTYEAR_YY and NEXT_YEAR_NUMBER_ABBREV.
   ''' </summary>
   FTSI_COMPLEX_NEXTYEAR = NextYear
   FTSI_COMPLEX_NEXTYEAR_YY = NextYearAbbrev
   NEXT_YEAR_NUMBER_ABBREV = NextYearAbbrev
   OS_BITNESS = OSBitness
   OS_NAME = OSName
   FTSI_COMPLEX_OS_VERSION = OSVersion
   OS_VERSION = OSVersion
   FTSI_COMPLEX_PREVIOUSLEAPYEAR = PreviousLeapYear
   PREVIOUS_LEAP_YEAR_NUMBER = PreviousLeapYear
   FTSI_COMPLEX_PREVIOUSLEAPYEAR_YY = PreviousLeapYearAbbrev
   PREVIOUS_LEAP_YEAR_NUMBER_ABBREV = PreviousLeapYearAbbrev
   FTSI_COMPLEX_PREVIOUSMONTH = PreviousMonth
   PREVIOUS_MONTH_NUMBER = PreviousMonth
   FTSI_COMPLEX_PREVIOUSMONTHNAME_ABBREV = PreviousMonthAbbrev
   PREVIOUS_MONTH_NUMBER_ABBREV = PreviousMonthAbbrev
   FTSI_COMPLEX_PREVIOUSMONTHNAME_FULLNAME = PreviousMonthName
   PREVIOUS_MONTH_NAME = PreviousMonthName
   FTSI_COMPLEX_PREVIOUSMONTHTOTALDAYS = PreviousMonthTotalDays
   PREVIOUS_MONTH_TOTAL_DAYS = PreviousMonthTotalDays
   PREVIOUS_MONTH_TOTAL_FULL_WEEKS = PreviousMonthTotalFullWeeks
   PREVIOUS_MONTH_TOTAL_WEEK_DAYS = PreviousMonthTotalWeekDays
   PREVIOUS_MONTH_TOTAL_WEEKEND_DAYS = PreviousMonthTotalWeekendDays
   PREVIOUS_MONTH_TOTAL_WEEKS = PreviousMonthTotalWeeks
   FTSI_COMPLEX_PREVIOUSMONTHYEAR = PreviousMonthYear
   PREVIOUS_MONTH_YEAR = PreviousMonthYear
   FTSI_COMPLEX_PREVIOUSMONTHYEAR_YY = PreviousMonthYearAbbrev
   PREVIOUS_MONTH_YEAR_ABBREV = PreviousMonthYearAbbrev
   FTSI_COMPLEX_PREVIOUSMONTH_MM = PreviousMonthZeroFilled
   PREVIOUS_MONTH_NUMBER_ZF = PreviousMonthZeroFilled
   FTSI_COMPLEX_PREVIOUSQUARTER = PreviousQuarter
   PREVIOUS_QUARTER = PreviousQuarter
   PREVIOUS_WEEK_DAY_NUMBER_ABBREV = PreviousWeekDayAbbrev
   PREVIOUS_WEEK_DAY_DATE = PreviousWeekDayDate
   PREVIOUS_WEEK_DAY_NAME = PreviousWeekDayName
   PREVIOUS_WEEKEND_DAY_NUMBER_ABBREV = PreviousWeekendDayAbbrev
   PREVIOUS_WEEKEND_DAY_DATE = PreviousWeekendDayDate
   PREVIOUS_WEEKEND_DAY_NAME = PreviousWeekendDayName
   FTSI_COMPLEX_PREVIOUSYEAR = PreviousYear
   PREVIOUS_YEAR_NUMBER = PreviousYear
   FTSI_COMPLEX_PREVIOUSYEAR_YY = PreviousYearAbbrev
   PREVIOUS_YEAR_NUMBER_ABBREV = PreviousYearAbbrev
   FTSI_PRODUCTKEY = ProductKey
   PRODUCT_KEY = ProductKey
   PROJECT_FILE = ProjectFileName
   PROJECT_DIRECTORY = ProjectFolder
   PROJECT_PATH = ProjectFullPath
   PROJECT_NAME = ProjectName
   FTSI_COMPLEX_QUARTER = Quarter
   FTSI_COMPLEX_QUARTERMONTH = QuarterMonth
   QUARTER_MONTH_NUMBER = QuarterMonth
   FTSI_COMPLEX_QUARTERWEEKNO = QuarterWeek
   RANDOM_ALPHANUMERIC_RANDOM = RandomAlphanumeric
   RANDOM_ALPHANUMERIC_LOWER = RandomAlphanumericLower
   RANDOM_ALPHANUMERIC_UPPER = RandomAlphanumericUpper
   FTSI_COMPLEX_RANDOM_FIRSTNAME_ALL = RandomFirstName
   RANDOM_FIRST_NAME = RandomFirstName
   FTSI_COMPLEX_RANDOM_FIRSTNAME_FEMALE = RandomFirstNameFemale
   RANDOM_FIRST_NAME_FEMALE = RandomFirstNameFemale
   FTSI_COMPLEX_RANDOM_FIRSTNAME_MALE = RandomFirstNameMale
   RANDOM_FIRST_NAME_MALE = RandomFirstNameMale
   FTSI_COMPLEX_RANDOM_GENDER = RandomGender
   RANDOM_GENDER = RandomGender
   FTSI_COMPLEX_RANDOM_GENDER_Abbrev = RandomGenderAbbrev
   RANDOM_GENDER_ABBREV = RandomGenderAbbrev
   FTSI_COMPLEX_RANDOM_LASTNAME = RandomLastName
   RANDOM_LAST_NAME = RandomLastName
   RANDOM_LETTER_RANDOM = RandomLetter
   RANDOM_LETTER_LOWER = RandomLetterLower
   RANDOM_LETTER_UPPER = RandomLetterUpper
   ''' <summary>
   ''' Each of the fourteen number ranges has one FTSI_COMPLEX_RANDOM_NUM_ alias and one RAND_NUM_
   ''' alias. Each alias takes the number of the member it names, whatever order the alias lines are
   ''' in.
   ''' </summary>
   FTSI_COMPLEX_RANDOM_NUM_0_9 = RandomNumber0to9
   RAND_NUM_0TO9 = RandomNumber0to9
   FTSI_COMPLEX_RANDOM_NUM_0_99 = RandomNumber0to99
   RAND_NUM_0TO99 = RandomNumber0to99
   FTSI_COMPLEX_RANDOM_NUM_0_999 = RandomNumber0to999
   RAND_NUM_0TO999 = RandomNumber0to999
   FTSI_COMPLEX_RANDOM_NUM_0_9999 = RandomNumber0to9999
   RAND_NUM_0TO9999 = RandomNumber0to9999
   FTSI_COMPLEX_RANDOM_NUM_0_99999 = RandomNumber0to99999
   RAND_NUM_0TO99999 = RandomNumber0to99999
   FTSI_COMPLEX_RANDOM_NUM_10000_99999 = RandomNumber10000to99999
   RAND_NUM_10000TO99999 = RandomNumber10000to99999
   FTSI_COMPLEX_RANDOM_NUM_1000_9999 = RandomNumber1000to9999
   RAND_NUM_1000TO9999 = RandomNumber1000to9999
   FTSI_COMPLEX_RANDOM_NUM_100_999 = RandomNumber100to999
   RAND_NUM_100TO999 = RandomNumber100to999
   FTSI_COMPLEX_RANDOM_NUM_10_99 = RandomNumber10to99
   RAND_NUM_10TO99 = RandomNumber10to99
   FTSI_COMPLEX_RANDOM_NUM_1_9 = RandomNumber1to9
   RAND_NUM_1TO9 = RandomNumber1to9
   FTSI_COMPLEX_RANDOM_NUM_1_99 = RandomNumber1to99
   RAND_NUM_1TO99 = RandomNumber1to99
   FTSI_COMPLEX_RANDOM_NUM_1_999 = RandomNumber1to999
   RAND_NUM_1TO999 = RandomNumber1to999
   FTSI_COMPLEX_RANDOM_NUM_1_9999 = RandomNumber1to9999
   RAND_NUM_1TO9999 = RandomNumber1to9999
   FTSI_COMPLEX_RANDOM_NUM_1_99999 = RandomNumber1to99999
   RAND_NUM_1TO99999 = RandomNumber1to99999
   FTSI_RECENTDOCUMENTSDIRECTORY = RecentDocumentsDirectory
   RECORDS_REMAINING = RecordsRemaining
   FTSI_COMPLEX_RUNSPEED = RunSpeed
   RUN_SPEED = RunSpeed
   SCRIPT_PROJECT_FILE = ScriptProjectFileName
   SCRIPT_PROJECT_DIRECTORY = ScriptProjectFolder
   ''' <summary>
   ''' ScriptProjectFullPath (11007) and ScriptProjectName (11006) each have three aliases. By
   ''' contrast, FTSI_SCRIPTPATH (11167) and FTSI_COMPLEX_SCRIPTPATH (11110) are two separate
   ''' primary members, not aliases of each other.
   ''' </summary>
   FTSI_COMPLEX_SCRIPTPROJECTNAMEANDPATH = ScriptProjectFullPath
   FTSI_SCRIPTPROJECTNAMEANDPATH = ScriptProjectFullPath
   SCRIPT_PROJECT_PATH = ScriptProjectFullPath
   FTSI_COMPLEX_SCRIPTPROJECTNAME = ScriptProjectName
   FTSI_SCRIPTPROJECTNAME = ScriptProjectName
   SCRIPT_PROJECT_NAME = ScriptProjectName
   FTSI_SESSIONID = SessionID
   SESSION_ID = SessionID
   FTSI_SESSIONSTARTTIME = SessionStartTime
   SESSION_START_TIME = SessionStartTime
   START_MENU_DIRECTORY = StartMenuDirectory
   STARTUP_DIRECTORY = StartupDirectory
   FTSI_COMPLEX_STARTUPTASKNAME = StartupTaskName
   STARTUP_TASK_NAME = StartupTaskName
   FTSI_SUPPORTEMAIL = SupportEmail
   SUPPORT_EMAIL = SupportEmail
   FTSI_SUPPORTPHONE = SupportPhone
   SUPPORT_PHONE = SupportPhone
   FTSI_SUPPORTWEBSITE = SupportWebsite
   SUPPORT_WEBSITE = SupportWebsite
   SYSTEM_DIRECTORY = SysDir
   TEMP_DIRECTORY = TempDir
   TIME_MILITARY = TimeMilitary
   TOMORROW_NUMBER = Tomorrow
   TOMORROW_NUMBER_ABBREV = TomorrowAbbrev
   FTSI_COMPLEX_TOMMMORROWDATE = TomorrowDate
   TOMORROW_DATE = TomorrowDate
   FTSI_COMPLEX_TOMMMORROWDAYOFWEEK = TomorrowDayOfWeek
   ''' <summary>
   ''' TOMORROW_NAME names TomorrowName (3122). The day-of-week member at 3121 is reached by
   ''' FTSI_COMPLEX_TOMMMORROWDAYOFWEEK and TOMORROW_WEEK_DAY_NUMBER.
   ''' </summary>
   TOMORROW_NAME = TomorrowName
   FTSI_COMPLEX_TOMMMORROWDATE_DD = TomorrowZeroFilled
   FTSI_TOTALMARKEDRECORDS = TotalMarkedRecords
   TOTAL_MARKED_RECORDS = TotalMarkedRecords
   FTSI_TOTALRECORDS = TotalRecords
   TOTAL_RECORDS = TotalRecords
   FTSI_TOTALUNMARKEDRECORDS = TotalUnmarkedRecords
   TOTAL_UNMARKED_RECORDS = TotalUnmarkedRecords
   FTSI_WINSDIRECTORY = WinDir
   WIN_CLIPBOARD_VALUE = WindowsClipboardValue
   FTSI_WINSUSERNAME = WindowsUsername
   WIN_USERNAME = WindowsUsername
   FTSI_COMPLEX_YEAR_YY = YearAbbrev
   YEAR_HALF = YearHalf
   YEAR_TOTAL_DAYS = YearTotalDays
   YEAR_TOTAL_FULL_WEEKS = YearTotalFullWeeks
   YEAR_TOTAL_WEEKS = YearTotalWeeks
   FTSI_COMPLEX_YEARWEEK = YearWeek
   YEAR_WEEK = YearWeek
   YESTERDAY_NUMBER = Yesterday
   FTSI_COMPLEX_YESTERDAYDAYNAME_ABBREV = YesterdayAbbrev
   YESTERDAY_NUMBER_ABBREV = YesterdayAbbrev
   FTSI_COMPLEX_YESTERDAYDATE = YesterdayDate
   YESTERDAY_DATE = YesterdayDate
   FTSI_COMPLEX_YESTERDAYDAYOFWEEK = YesterdayDayOfWeek
   YESTERDAY_NAME = YesterdayName
   FTSI_COMPLEX_YESTERDAYDATE_DD = YesterdayZeroFilled
   ''' <summary>
   ''' YesterdayZeroFilled, the last Date/Time member at 3136, has this name and
   ''' FTSI_COMPLEX_YESTERDAYDATE_DD.
   ''' </summary>
   YESTERDAY_NUMBER_ZF = YesterdayZeroFilled
   ' The names the special items list (CSpecialItems) and the token engine (MeltaRia) use for the
   ' members above; each reads back as that member.
   CORE_COUNT = NumberOfLogicalCores
   CUR_RECORD_NUMBER = CurrentRecordNo
   CUR_TASK = CurrentTaskName
   DAY_NUMBER = Day
   DAY_NUMBER_ABBREV = DayAbbrev
   DAY_NUMBER_ZF = DayZeroFilled
   FTSI_COMPLEX_CURRENTDATABASEFILE = DatabaseFileName
   FTSI_COMPLEX_CURRENTDATABASEPATH = DatabaseFolder
   FTSI_COMPLEX_CURRENTDAY_DD = DayZeroFilled
   FTSI_COMPLEX_CURRENTHOUR_HH = HourZeroFilled
   FTSI_COMPLEX_CURRENTHOUR_NUMBER12 = Hour
   FTSI_COMPLEX_CURRENTHOURMILITARY = HourMilitary
   FTSI_COMPLEX_CURRENTHOURMILITARY_HH = HourMilitaryZeroFilled
   FTSI_COMPLEX_CURRENTMILLISECOND_MMM = MillisecondZeroFilled
   FTSI_COMPLEX_CURRENTMONTH_MM = MonthZeroFilled
   FTSI_COMPLEX_CURRENTMONTHNAME_ABBREV = MonthAbbrev
   FTSI_COMPLEX_CURRENTSECOND_SS = SecondZeroFilled
   FTSI_COMPLEX_CURRENTTIME_LONG = TimeMilitary
   FTSI_COMPLEX_DOCUMENTPATH = MyDocuments
   FTSI_COMPLEX_LOGGEDINUSER = AppUsername
   FTSI_COMPLEX_MONTHSTOTALDAY_FRIDAY = MonthFridayCount
   FTSI_COMPLEX_MONTHSTOTALDAY_MONDAY = MonthMondayCount
   FTSI_COMPLEX_MONTHSTOTALDAY_SATURDAY = MonthSaturdayCount
   FTSI_COMPLEX_MONTHSTOTALDAY_THURSDAY = MonthThursdayCount
   FTSI_COMPLEX_MONTHSTOTALDAY_WEDNESDAY = MonthWednesdayCount
   FTSI_COMPLEX_MYMUSICPATH = MyMusic
   FTSI_COMPLEX_MYVIDEOPATH = MyVideos
   FTSI_COMPLEX_NEXTMONTHNAME_FULLNAME = NextMonthName
   FTSI_COMPLEX_RANDOM_CHAR_LOWERCASE = RandomAlphanumericLower
   FTSI_COMPLEX_RANDOM_CHAR_LOWERCASE_NO_NUM = RandomLetterLower
   FTSI_COMPLEX_RANDOM_CHAR_UPPERCASE = RandomAlphanumericUpper
   FTSI_COMPLEX_RANDOM_CHAR_UPPERCASE_NO_NUM = RandomLetterUpper
   FTSI_COMPLEX_RANDOM_CHAR_UPPERLOWERCASE = RandomAlphanumeric
   FTSI_COMPLEX_RANDOM_CHAR_UPPERLOWERCASE_NO_NUM = RandomLetter
   FTSI_COMPLEX_YEAR_CCYY = Year
   FTSI_COMPLEX_YEARTOTALS_WEEKNO = YearTotalWeeks
   FTSI_COMPLEX_YESTERDAYDAYNAME_FULLNAME = YesterdayName
   ''' <summary>
   ''' The brackets around Date are needed because Date is a Visual Basic keyword; this alias reads
   ''' as 3000.
   ''' </summary>
   FTSI_CURRENTDATE = [Date]
   FTSI_CURRENTDATETIME = DateTimeStamp
   FTSI_CURRENTDAY = Day
   FTSI_CURRENTDAYNAME_ABBREV = DayAbbrev
   FTSI_CURRENTDAYNAME_FULLNAME = DayName
   FTSI_CURRENTDAYOFWEEK = DayOfWeek
   FTSI_CURRENTMILLISECOND = Millisecond
   FTSI_CURRENTMINUTE = Minute
   FTSI_CURRENTMONTH = Month
   FTSI_CURRENTMONTHNAME = MonthName
   FTSI_CURRENTSECOND = Second
   FTSI_CURRENTTIME = Time
   FTSI_DOMAIN = DomainName
   FTSI_FONTSPATH = FontsDirectory
   FTSI_LICENSEPATH = LicenseDirectory
   ''' <summary>
   ''' FTSI_LOGGEDINUSER and FTSI_COMPLEX_LOGGEDINUSER both resolve to AppUsername (1005), not to
   ''' WindowsUsername (2019). WindowsUsername has its own aliases, FTSI_WINSUSERNAME and
   ''' WIN_USERNAME.
   ''' </summary>
   FTSI_LOGGEDINUSER = AppUsername
   FTSI_RECORDCOUNT = TotalRecords
   FTSI_TEMPPATH = TempDir
   FTSI_TOMMMORROWDAYNAME_ABBREV = TomorrowAbbrev
   FTSI_TOMMMORROWDAYNAME_FULLNAME = TomorrowName
   FTSI_WINCLIPBOARD = WindowsClipboardValue
   GENERATE_GUID = GUID
   GENERATE_GUID_NO_BRACES = GUIDNoBraces
   HOUR_NUMBER_12 = Hour
   HOUR_NUMBER_12_ZF = HourZeroFilled
   HOUR_NUMBER_24 = HourMilitary
   HOUR_NUMBER_24_ZF = HourMilitaryZeroFilled
   LINKS_DIRECTORY = Links
   LOOP_NUM_INDEX = CurrentLoopNumber
   LOOP_NUM_INDEX_MAX = CurrentLoopMax
   LOOP_NUM_INDEX_MIN = CurrentLoopMin
   MILLISECOND_NUMBER = Millisecond
   MILLISECOND_NUMBER_ZF = MillisecondZeroFilled
   MINUTE_NUMBER = Minute
   MINUTE_NUMBER_ZF = MinuteZeroFilled
   MONTH_NUMBER_ABBREV = MonthAbbrev
   MONTH_NUMBER_ZF = MonthZeroFilled
   NEXT_YEAR_NUMBER = NextYear
   PROCESSOR_COUNT = NumberOfPhysicalProcessors
   PRODUCT_USERNAME = FoxtrotUsername
   PRODUCT_VERSION = FoxtrotOneVersion
   QUARTER_NUMBER = Quarter
   QUARTER_WEEK_NUMBER = QuarterWeek
   RANDOM_SOCIAL_SECURITY = RandomSSN
   RECENT_DIRECTORY = RecentDocumentsDirectory
   SECOND_NUMBER = Second
   SECOND_NUMBER_ZF = SecondZeroFilled
   TOMORROW_NUMBER_ZF = TomorrowZeroFilled
   TOMORROW_WEEK_DAY_NUMBER = TomorrowDayOfWeek
   WINDOWS_DIRECTORY = WinDir
   YEAR_NUMBER = Year
   YEAR_NUMBER_ABBREV = YearAbbrev
   ''' <summary>
   ''' The aliases end here. A member appended after this line with no value would take 3135, one
   ''' more than YesterdayDayOfWeek, and collide with YesterdayName, so give any new member an
   ''' explicit number.
   ''' </summary>
   YESTERDAY_WEEK_DAY_NUMBER = YesterdayDayOfWeek
End Enum
