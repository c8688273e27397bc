''' <summary>
''' Names the key that ends input, from None 0 through NumLock 3.
''' </summary>
Public Enum genmSendInputTerminatorKey
   None
   ScrollLock
   CapsLock
   NumLock
End Enum
