Public Enum genmShellWindowsEventType
   ''' <summary>
   ''' Unknown is 0, so an unset event names neither registration nor revocation.
   ''' </summary>
   Unknown
   WindowRegistered
   WindowRevoked
   ' Other names the parts use for the members above; each reads back as that member.
   cWINDOWREGISTERED = WindowRegistered
   mcenmWINDOW_REGISTERED = WindowRegistered
   cWINDOWREVOKED = WindowRevoked
   mcenmWINDOW_REVOKED = WindowRevoked
End Enum
