Public Enum genmStopTaskMsgType '9.9.5
   ''' <summary>
   ''' Default is bracketed because it is a Visual Basic keyword; it is 0.
   ''' </summary>
   [Default]
   None
   ' Aliases of the members above.
   stkNotify = [Default]
   genmStopTaskMsgType_HIDE = None
End Enum
