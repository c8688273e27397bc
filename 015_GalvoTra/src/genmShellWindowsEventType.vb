Public Enum genmShellWindowsEventType
   ''' <summary>
   ''' Unknown is 0, so an unset event names neither registration nor revocation.
   ''' </summary>
   Unknown
   WindowRegistered
   WindowRevoked
End Enum
