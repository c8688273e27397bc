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
   enmTechnology_JavaAccessBridge = 26
   enmTechnology_MSTSCAPI = 27
   enumTech_DOTNET = 28
   GENM_TECHNOLOGY_ORACLEFORMS = 29
   GENM_TECHNOLOGY_WINMACRO_ATF = 30
   GENM_TECHNOLOGY_WINMACRO_FACETS = 31
   GENM_TECHNOLOGY_WINMACRO_FAITH = 32
   GENM_TECHNOLOGY_WINMACRO_SAP = 33
   None = 34
   PdfForm = 35
   PdfImage = 36
   PdfText = 37
   RenjuBrowser = 38
   Technology_Emulator3270 = 39
   Technology_Emulator5250 = 40
   Technology_EmulatorUTS = 41
   Technology_EmulatorVT = 42
   Technology_NovellNWC = 43
   Technology_Slack = 44
   Technology_SMTPPOP = 45
   Technology_SQL = 46
   TechnologyDefault = 47
   WindowsObject = 48
   ' Other names the parts use for the members above; each reads back as that member.
   enmTechnology_HTML = Browser
   enumTech_BROWSER = Browser
   GENM_TECHNOLOGY_HTML = Browser
   GENM_TECHNOLOGY_TECHBROWSER = Browser
   genmTechnHTML = Browser
   Excel = ExcelWorkbook
   genmTechnologyExcel = ExcelWorkbook
   Technology_Excel = ExcelWorkbook
   FileFolder = FileSystem
   Technology_FTP = FTP
   Emulator = HLLAPI
   Technology_Emulator = HLLAPI
   Technology_EmulatorHLLAPI = HLLAPI
   enumTech_NONE = None
   Pdf = PDFDocument
   Technology_PDF = PDFDocument
   enmTechnology_UIA_Windows = UIA
   enmTechnology_Unknown = Unknown
   enmTechnology_Win32 = Windows
   enmTechnology_Windows = Windows
   enumTech_WIN32 = Windows
   enmTechnologyAcrobat = AdobeAcrobat
   enmTechnologyEmulator = Emulator
   enmTechnologyExcel = Excel
   enmTechnologyPDF = Pdf
End Enum
