Public Enum genmTreatAsTableMode
   ''' <summary>
   ''' ControlTableHighlight is 0 and so the default when the field is unset.
   ''' </summary>
   ControlTableHighlight
   InteractWithHighlight
   ' Meanings the parts name that the members above did not hold.
   enmTreatAsTableMode_IsUnknown = 2
   None = 3
   ' Other names the parts use for the members above; each reads back as that member.
   HighlightTableItem = ControlTableHighlight
   HighlightElementInCell = InteractWithHighlight
End Enum
