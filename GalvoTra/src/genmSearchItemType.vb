''' <summary>
''' Item types start at Task = 1, so Action is 2 and PDFConnection is 11. The explicit values from
''' EmailAccount 12 to SQLConnection 17 continue that run without gaps.
''' </summary>
Public Enum genmSearchItemType
   Task = 1
   Action
   Variable
   Data
   FileTemplate
   List
   Deployment
   ExcelWorkbook
   Emulator
   FTPConnection
   PDFConnection
   EmailAccount = 12
   EmulatorSessionSpecObjName = 13
   Log = 14
   NWCConnection = 15
   SlackConnection = 16
   SQLConnection = 17
   ' Aliases of the members above.
   DataTable = Data
   EmulatorConnection = Emulator
   ExcelConnection = ExcelWorkbook
   LookupList = List
   TaskName = Task
End Enum
