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
   ' Meanings the parts name that the members above did not hold.
   enmTrimBasedOnPercentual = 106
   genmTrimImageBasedOnType_BOTTOM_LEFT_PIXEL = 107
   genmTrimImageBasedOnType_BOTTOM_RIGHT_PIXEL = 108
   genmTrimImageBasedOnType_TOP_LEFT_PIXEL = 109
   genmTrimImageBasedOnType_TOP_RIGHT_PIXEL = 110
   genmTrimImageBasedOnTypeBlack = 111
   genmTrimImageBasedOnTypeBottomLeftCorner = 112
   genmTrimImageBasedOnTypeBottomRightCorner = 113
   genmTrimImageBasedOnTypeTopLeftCorner = 114
   genmTrimImageBasedOnTypeTopRightCorner = 115
   genmTrimImageBasedOnTypeWhite = 116
   itby100Pct = 117
   ' Other names the parts use for the members above; each reads back as that member.
   genmTrimImageBasedOnType_BLACK = genmTrimImageBasedOnTypeBlack
   genmTrimImageBasedOnType_WHITE = genmTrimImageBasedOnTypeWhite
End Enum
