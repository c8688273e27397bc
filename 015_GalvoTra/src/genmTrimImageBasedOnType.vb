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
End Enum
