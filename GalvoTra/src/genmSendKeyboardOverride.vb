Public Enum genmSendKeyboardOverride
   ''' <summary>
   ''' None is 0, so an unset override names neither Auto nor Slowest.
   ''' </summary>
   None
   Auto
   Slowest
   ' Meanings the parts name that the members above did not hold.
   ByPassKeyboard_No_SetFocus = 3
   ByPassKeyboard_Set_VK_UP = 4
   SendKeyboardOverride_Send = 5
   UseFormat = 6
   ' Other names the parts use for the members above; each reads back as that member.
   genmSendKeyboardOverrideAuto = Auto
   genmSendKeyboardOverrideDefault = None
   genmSendKeyboardOverrideSlowest = Slowest
End Enum
