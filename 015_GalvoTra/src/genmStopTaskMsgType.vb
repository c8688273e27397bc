Public Enum genmStopTaskMsgType '9.9.5
   ''' <summary>
   ''' Default is bracketed because it is a Visual Basic keyword; it is 0.
   ''' </summary>
   [Default]
   None
   ' Meanings the parts name that the members above did not hold.
   genmStopTaskMsgType_HIDE = 2
   stkNotify = 3
End Enum
