Public Enum genmSpecialItemsCategory
   ''' <summary>
   ''' Category numbers do not track the genmSpecialItems blocks: Image is 13 here, while its items
   ''' start at 5000.
   ''' </summary>
   Unknown
   Application
   Computer
   DateTime
   FilesFolders
   Loops_Common
   Loops_NonList
   Loops_List
   Loops_FilesFoldersList
   Loops_ExcelList
   Loops_TextFile
   Project
   Special
   Image
End Enum
