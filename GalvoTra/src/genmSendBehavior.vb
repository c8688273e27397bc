Public Enum genmSendBehavior
   ''' <summary>
   ''' Overwrite is 0 and so the default when unset; None is last at 3.
   ''' </summary>
   Overwrite
   Append
   InsertAtBeg
   None
   ' Meanings the parts name that the members above did not hold.
   CommonSendBehavior_Refresh = 4
   genmSendBehaviorRowInsert = 5
   SendBehaviorOptimized = 6
   ' Other names the parts use for the members above; each reads back as that member.
   genmSendBehaviorAppend = Append
   genmSendBehaviorPrepend = InsertAtBeg
   InsertAtBegin = InsertAtBeg
   actNoBehavior = None
   genmSendBehaviorReplace = Overwrite
End Enum
