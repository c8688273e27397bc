Public Enum genmSearchItemType
   ''' <summary>
   ''' Counting from Task = 1, PDFConnection is 11, and 0 names no item type.
   ''' </summary>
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
   ' Meanings the parts name that the members above did not hold.
   EmailAccount = 12
   EmulatorSessionSpecObjName = 13
   Log = 14
   NWCConnection = 15
   SlackConnection = 16
   SQLConnection = 17
   ' Other names the parts use for the members above; each reads back as that member.
   DataTable = Data
   EmulatorConnection = Emulator
   ExcelConnection = ExcelWorkbook
   LookupList = List
   TaskName = Task
End Enum
