Public Enum genmSendBehavior
   ''' <summary>
   ''' Overwrite is 0 and so the default when unset; None is last at 3.
   ''' </summary>
   Overwrite
   Append
   InsertAtBeg
   None
End Enum
