Public Enum genmShellWindowsEventType
   ''' <summary>
   ''' Unknown is 0, so an unset event names neither registration nor revocation.
   ''' </summary>
   Unknown
   WindowRegistered
   WindowRevoked
   ' Meanings the parts name that the members above did not hold.
   mcenmWINDOW_REGISTERED = 3
   mcenmWINDOW_REVOKED = 4
   ' Other names the parts use for the members above; each reads back as that member.
   cWINDOWREGISTERED = WindowRegistered
   cWINDOWREVOKED = WindowRevoked
End Enum
