Public Enum genmSendKeyboardOverride
   ''' <summary>
   ''' None is 0, so an unset override names neither Auto nor Slowest.
   ''' </summary>
   None
   Auto
   Slowest
End Enum
