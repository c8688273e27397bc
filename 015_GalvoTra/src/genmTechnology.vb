Public Enum genmTechnology
   ''' <summary>
   ''' Every value is explicit and runs 0 to 24 with no gaps, so reordering the lines changes
   ''' nothing stored.
   ''' </summary>
   Unknown = 0
   NoTarget = 1
   Windows = 2
   WindowsMenus = 3
   Browser = 4
   HLLAPI = 5
   Accessibility = 6
   Java = 7
   Flash = 8
   Console = 9
   FileSystem = 10
   AttachmateReflection = 11
   UIA = 12
   ExcelWorkbook = 13
   ExcelApplication = 14
   AttachmateReflectionApp = 15
   '<8.1>
   AttachmateReflection_3270 = 16
   AttachmateReflection_5250 = 17
   AttachmateReflection_VT = 18
   'Loops
   Loops = 19
   FTP = 20
   AdobeAcrobat = 21
   AdobeReader = 22
   PDFDocument = 23
   Images = 24
   ' Meanings the parts name that the members above did not hold.
   Csv = 25
   Emulator = 26
   enmTechnology_JavaAccessBridge = 27
   enmTechnology_MSTSCAPI = 28
   enmTechnology_UIA_Windows = 29
   enumTech_DOTNET = 30
   enumTech_WIN32 = 31
   Excel = 32
   FileFolder = 33
   GENM_TECHNOLOGY_ORACLEFORMS = 34
   GENM_TECHNOLOGY_TECHBROWSER = 35
   GENM_TECHNOLOGY_WINMACRO_ATF = 36
   GENM_TECHNOLOGY_WINMACRO_FACETS = 37
   GENM_TECHNOLOGY_WINMACRO_FAITH = 38
   GENM_TECHNOLOGY_WINMACRO_SAP = 39
   genmTechnHTML = 40
   None = 41
   Pdf = 42
   PdfForm = 43
   PdfImage = 44
   PdfText = 45
   RenjuBrowser = 46
   Technology_Emulator3270 = 47
   Technology_Emulator5250 = 48
   Technology_EmulatorHLLAPI = 49
   Technology_EmulatorUTS = 50
   Technology_EmulatorVT = 51
   Technology_NovellNWC = 52
   Technology_Slack = 53
   Technology_SMTPPOP = 54
   Technology_SQL = 55
   TechnologyDefault = 56
   WindowsObject = 57
   ' Other names the parts use for the members above; each reads back as that member.
   enumTech_BROWSER = Browser
   Technology_Emulator = Emulator
   enmTechnology_Win32 = enumTech_WIN32
   genmTechnologyExcel = Excel
   Technology_Excel = Excel
   Technology_FTP = FTP
   enmTechnology_HTML = genmTechnHTML
   GENM_TECHNOLOGY_HTML = genmTechnHTML
   enumTech_NONE = None
   Technology_PDF = Pdf
   enmTechnology_Unknown = Unknown
   enmTechnology_Windows = Windows
End Enum
