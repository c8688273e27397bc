Public Enum genmTreatAsTableMode
   ''' <summary>
   ''' ControlTableHighlight is 0 and so the default when the field is unset.
   ''' </summary>
   ControlTableHighlight
   InteractWithHighlight
   ' Meanings the parts name that the members above did not hold.
   enmTreatAsTableMode_IsUnknown = 2
   HighlightElementInCell = 3
   HighlightTableItem = 4
   None = 5
End Enum
