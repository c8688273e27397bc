''' <summary>
''' Categories run from Unknown 0 through Image 13, and the explicit SPCAT_ members take 14 to 16.
''' The other SPCAT_ names alias earlier members; for example, SPCAT_GENERATORS equals Special at
''' 12.
''' </summary>
Public Enum genmSpecialItemsCategory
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
   SPCAT_CURRENT_ITEM = 14
   SPCAT_OS_FOLDER = 15
   SPCAT_SCRIPT = 16
   ' Aliases of the members above.
   SPCAT_APPLICATION = Application
   SPCAT_COMPUTER = Computer
   SPCAT_DATETIME = DateTime
   SPCAT_FILE = FilesFolders
   SPCAT_IMAGE = Image
   SPCAT_LOOP = Loops_Common
   SPCAT_PROJECT = Project
   SPCAT_GENERATORS = Special
   genmSpecialItemsCategoryNone = Unknown
End Enum
