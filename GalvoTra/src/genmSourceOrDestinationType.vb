''' <summary>
''' Values run from 0 to 12 between the bounds but skip 3 and 4, which name no member.
''' </summary>
Public Enum genmSourceOrDestinationType
   [_minAccessType] = 0
   UnknownType = 0
   DBF = 1
   Variable = 2
   LiteralTxt = 5
   CurrentCurPos = 6
   ScrnCurPos = 7
   RecNav = 8
   Screen = 9
   Expression = 10
   Numeric = 11
   [Null] = 12
   [_maxAccessType] = 12
End Enum
