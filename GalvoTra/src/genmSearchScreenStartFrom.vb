Public Enum genmSearchScreenStartFrom
   ''' <summary>
   ''' Unknown is 0, so an unset start point names no screen position.
   ''' </summary>
   Unknown
   TopLeftCornerOfScreen
   BottomRightCornerOfScreen
   CursorPosition
   ' Aliases of the members above.
   [End] = BottomRightCornerOfScreen
   Home = TopLeftCornerOfScreen
End Enum
