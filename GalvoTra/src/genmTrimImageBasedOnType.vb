Public Enum genmTrimImageBasedOnType 'V11.6
   ''' <summary>
   ''' Unknown is 0, well apart from the stored values 100 to 105.
   ''' </summary>
   Unknown
   'The following Enum members are saved in the script and have numeric values - Do not change the values.
   TopLeftPixelColor = 100
   TopRightPixelColor = 101
   BottomLeftPixelColor = 102
   BottomRightPixelColor = 103
   WhitePixels = 104
   BlackPixels = 105
   enmTrimBasedOnPercentual = 106
   itby100Pct = 107
   ' Aliases of the members above.
   genmTrimImageBasedOnType_BLACK = BlackPixels
   genmTrimImageBasedOnTypeBlack = BlackPixels
   genmTrimImageBasedOnType_BOTTOM_LEFT_PIXEL = BottomLeftPixelColor
   genmTrimImageBasedOnTypeBottomLeftCorner = BottomLeftPixelColor
   genmTrimImageBasedOnType_BOTTOM_RIGHT_PIXEL = BottomRightPixelColor
   genmTrimImageBasedOnTypeBottomRightCorner = BottomRightPixelColor
   genmTrimImageBasedOnType_TOP_LEFT_PIXEL = TopLeftPixelColor
   genmTrimImageBasedOnTypeTopLeftCorner = TopLeftPixelColor
   genmTrimImageBasedOnType_TOP_RIGHT_PIXEL = TopRightPixelColor
   genmTrimImageBasedOnTypeTopRightCorner = TopRightPixelColor
   genmTrimImageBasedOnType_WHITE = WhitePixels
   genmTrimImageBasedOnTypeWhite = WhitePixels
End Enum
