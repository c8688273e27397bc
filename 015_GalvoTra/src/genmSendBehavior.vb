Public Enum genmSendBehavior
   ''' <summary>
   ''' Overwrite is 0 and so the default when unset; None is last at 3.
   ''' </summary>
   Overwrite
   Append
   InsertAtBeg
   None
   ' Meanings the parts name that the members above did not hold.
   actNoBehavior = 4
   CommonSendBehavior_Refresh = 5
   genmSendBehaviorPrepend = 6
   genmSendBehaviorReplace = 7
   genmSendBehaviorRowInsert = 8
   InsertAtBegin = 9
   SendBehaviorOptimized = 10
   ' Other names the parts use for the members above; each reads back as that member.
   genmSendBehaviorAppend = Append
End Enum
