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
   genmKeyboardDefault = 8
   genmSendKeyboardBypass = 9
   NoBackspaces = 10
   NotUsed = 11
   SendKeyboard_Simple = 12
   SpeedSlow = 13
   USEnglish = 14
   ' Other names the parts use for the members above; each reads back as that member.
   genmSendKeyboardFast = Fast
   genmSendKeyboardMedium = Medium
   genmSendKeyboardSlow = Slow
   genmSendKeyboardVeryFast = VeryFast
   genmSendKeyboardVerySlow = VerySlow
End Enum
