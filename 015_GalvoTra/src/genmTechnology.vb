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
End Enum
