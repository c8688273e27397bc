Public Enum genmTreatAsTableMode
   ''' <summary>
   ''' ControlTableHighlight is 0 and so the default when the field is unset.
   ''' </summary>
   ControlTableHighlight
   InteractWithHighlight
   enmTreatAsTableMode_IsUnknown = 2
   None = 3
   ' Aliases of the members above.
   HighlightTableItem = ControlTableHighlight
   HighlightElementInCell = InteractWithHighlight
End Enum
