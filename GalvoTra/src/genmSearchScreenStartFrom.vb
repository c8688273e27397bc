Public Enum genmSearchScreenStartFrom
   ''' <summary>
   ''' Unknown is 0, so an unset start point names no screen position.
   ''' </summary>
   Unknown
   TopLeftCornerOfScreen
   BottomRightCornerOfScreen
   CursorPosition
   ' Other names the parts use for the members above; each reads back as that member.
   [End] = BottomRightCornerOfScreen
   Home = TopLeftCornerOfScreen
End Enum
