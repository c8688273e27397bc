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
   ' Meanings the parts name that the members above did not hold.
   genmSpecialItemsCategoryNone = 14
   SPCAT_APPLICATION = 15
   SPCAT_COMPUTER = 16
   SPCAT_CURRENT_ITEM = 17
   SPCAT_DATETIME = 18
   SPCAT_FILE = 19
   SPCAT_GENERATORS = 20
   SPCAT_IMAGE = 21
   SPCAT_LOOP = 22
   SPCAT_OS_FOLDER = 23
   SPCAT_PROJECT = 24
   SPCAT_SCRIPT = 25
End Enum
