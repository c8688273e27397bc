''' <summary>
''' Names a shell window event: Unknown 0, WindowRegistered 1, WindowRevoked 2, each of the last two
''' with two aliases.
''' </summary>
Public Enum genmShellWindowsEventType
   Unknown
   WindowRegistered
   WindowRevoked
   ' Aliases of the members above.
   cWINDOWREGISTERED = WindowRegistered
   mcenmWINDOW_REGISTERED = WindowRegistered
   cWINDOWREVOKED = WindowRevoked
   mcenmWINDOW_REVOKED = WindowRevoked
End Enum
