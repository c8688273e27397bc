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
   ' Other names the parts use for the members above; each reads back as that member.
   cRed = Red
End Enum
