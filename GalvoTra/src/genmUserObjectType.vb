''' <summary>
''' Names a user object type: Unknown 0, User 1, FTORecentDocs 2.
''' </summary>
Public Enum genmUserObjectType
   Unknown
   User
   FTORecentDocs
End Enum
