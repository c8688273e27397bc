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
   DataTable = 12
   EmailAccount = 13
   EmulatorConnection = 14
   EmulatorSessionSpecObjName = 15
   ExcelConnection = 16
   Log = 17
   LookupList = 18
   NWCConnection = 19
   SlackConnection = 20
   SQLConnection = 21
   TaskName = 22
End Enum
