Public Enum genmScreenshotWatermarkFontColor
   ''' <summary>
   ''' Black is 0, so an unset value gives black watermark text.
   ''' </summary>
   Black
   White
   Red
   Blue
   Green
   Orange
   ' Aliases of the members above.
   cRed = Red
End Enum
