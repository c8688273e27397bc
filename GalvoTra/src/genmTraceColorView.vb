''' <summary>
''' Names a trace color view, from Unknown 0 through TimeGaps 3.
''' </summary>
Public Enum genmTraceColorView
   Unknown
   OriginalColors
   CustomColors
   TimeGaps
End Enum
