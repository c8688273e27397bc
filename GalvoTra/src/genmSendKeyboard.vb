Public Enum genmSendKeyboard
   ''' <summary>
   ''' Values rise from BypassKeyboard at 0 to VerySlow at 5.
   ''' </summary>
   BypassKeyboard
   VeryFast
   Fast
   Medium
   Slow
   VerySlow
   ' Meanings the parts name that the members above did not hold.
   Backspaces = 6
   ControlViaKey = 7
   NoBackspaces = 8
   NotUsed = 9
   SendKeyboard_Simple = 10
   USEnglish = 11
   ' Other names the parts use for the members above; each reads back as that member.
   genmSendKeyboardBypass = BypassKeyboard
   genmSendKeyboardFast = Fast
   genmKeyboardDefault = Medium
   genmSendKeyboardMedium = Medium
   genmSendKeyboardSlow = Slow
   SpeedSlow = Slow
   genmSendKeyboardVeryFast = VeryFast
   genmSendKeyboardVerySlow = VerySlow
End Enum
