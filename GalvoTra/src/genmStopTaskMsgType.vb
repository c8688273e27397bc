Public Enum genmStopTaskMsgType '9.9.5
   ''' <summary>
   ''' Default is bracketed because it is a Visual Basic keyword; it is 0.
   ''' </summary>
   [Default]
   None
   ' Other names the parts use for the members above; each reads back as that member.
   stkNotify = [Default]
   genmStopTaskMsgType_HIDE = None
End Enum
