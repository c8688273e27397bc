''' <summary>
''' Overwrite is 0 through None at 3, then the explicit members 4 to 6 follow, and the aliases reuse
''' these numbers.
''' </summary>
Public Enum genmSendBehavior
   Overwrite
   Append
   InsertAtBeg
   None
   CommonSendBehavior_Refresh = 4
   genmSendBehaviorRowInsert = 5
   SendBehaviorOptimized = 6
   ' Aliases of the members above.
   genmSendBehaviorAppend = Append
   genmSendBehaviorPrepend = InsertAtBeg
   InsertAtBegin = InsertAtBeg
   actNoBehavior = None
   genmSendBehaviorReplace = Overwrite
End Enum
