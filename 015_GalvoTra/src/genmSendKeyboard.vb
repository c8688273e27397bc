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
End Enum
