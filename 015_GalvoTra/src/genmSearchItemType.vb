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
End Enum
