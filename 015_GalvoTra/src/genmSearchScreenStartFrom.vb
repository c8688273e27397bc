Public Enum genmSearchScreenStartFrom
   ''' <summary>
   ''' Unknown is 0, so an unset start point names no screen position.
   ''' </summary>
   Unknown
   TopLeftCornerOfScreen
   BottomRightCornerOfScreen
   CursorPosition
   ' Meanings the parts name that the members above did not hold.
   [End] = 4
   Home = 5
End Enum
