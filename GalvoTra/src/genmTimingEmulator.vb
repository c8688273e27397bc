''' <summary>
''' Names an emulator cursor wait: CursorWaitFor 0 or CursorWaitIndefinitely 1.
''' </summary>
Public Enum genmTimingEmulator
   CursorWaitFor = 0
   CursorWaitIndefinitely = 1
End Enum
