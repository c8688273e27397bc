''' <summary>
''' Speeds run from BypassKeyboard 0 and VeryFast 1 to VerySlow 5, and the explicit values 6 to 11
''' continue after them. genmKeyboardDefault shares Medium's value, 3.
''' </summary>
Public Enum genmSendKeyboard
   BypassKeyboard
   VeryFast
   Fast
   Medium
   Slow
   VerySlow
   Backspaces = 6
   ControlViaKey = 7
   NoBackspaces = 8
   NotUsed = 9
   SendKeyboard_Simple = 10
   USEnglish = 11
   ' Aliases of the members above.
   genmSendKeyboardBypass = BypassKeyboard
   genmSendKeyboardFast = Fast
   genmKeyboardDefault = Medium
   genmSendKeyboardMedium = Medium
   genmSendKeyboardSlow = Slow
   SpeedSlow = Slow
   genmSendKeyboardVeryFast = VeryFast
   genmSendKeyboardVerySlow = VerySlow
End Enum
