Public Enum genmTreatAsTableMode
   ''' <summary>
   ''' ControlTableHighlight is 0 and so the default when the field is unset.
   ''' </summary>
   ControlTableHighlight
   InteractWithHighlight
End Enum
