Public Enum genmSpecialItems
   ''' <summary>
   ''' Unknown is 0; each category below starts on its own multiple of 1000 and counts up by one
   ''' from there, so a member's block can be read from its thousands digit.
   ''' </summary>
   Unknown

   '   App
   AppDirectory = 1000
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
   ProductKey
   SessionID
   SessionStartTime
   SupportEmail
   SupportPhone
   SupportWebsite

   '   Computer
   ComputerName = 2000
   ComputerUpTime
   DomainName
   IEName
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
   Quarter
   QuarterMonth
   QuarterWeek
   Second
   SecondZeroFilled
   Time
   TimeMilitary
   Tomorrow
   TomorrowAbbrev
   TomorrowDate
   TomorrowDayOfWeek
   TomorrowName
   TomorrowZeroFilled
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
   YesterdayZeroFilled

   '   Files/Folders
   AppData = 4000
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
   MyDocuments
   MyMusic
   MyPictures
   MyVideos
   RecentDocumentsDirectory
   StartMenuDirectory
   StartupDirectory
   SysDir
   TempDir
   WinDir

   '   Image
   ImageDirectory = 5000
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
   CurrentRecordNo
   CurrentTaskName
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
   ProjectFolder
   ProjectFileName
   ProjectName
   ProjectFullPath
   RecordsRemaining
   RunSpeed
   StartupTaskName
   TotalMarkedRecords
   TotalRecords
   TotalUnmarkedRecords

   '   Randoms
   GUID = 7000
   GUIDNoBraces
   GUIDNoBracesOrDashes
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
   RandomSSN

   'Special
   CurrentLoopMax = 8000
   CurrentLoopMin
   CurrentLoopNumber

   '   Loops - Current Item/File/Folder/Record
   CurrentItemAccessedDate = 9000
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
   CurrentItemSize
   CurrentItemSizeBytes
   CurrentItemSizeKBs
   CurrentItemSizeMBs
   CurrentItemSizeGBs
   CurrentItemSizeTBs

   '   Loops - Text File
   CurrentLineIsFirstOnList = 10000
   CurrentLineIsLastOnList
   CurrentLineLength
   CurrentLineNumber
   CurrentLineText

   '   Script Project - Foxtrot 2.0
   DefaultScriptProjectDirectory = 11000
   FoxtrotUsername
   FoxtrotOneDirectory
   FoxtrotOneVersion
   ScriptProjectFileName
   ScriptProjectFolder
   ScriptProjectName
   ScriptProjectFullPath
End Enum
