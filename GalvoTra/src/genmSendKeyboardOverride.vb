''' <summary>
''' None is 0, Auto 1 and Slowest 2, with explicit members 3 to 6 after, and
''' genmSendKeyboardOverrideDefault equals None.
''' </summary>
Public Enum genmSendKeyboardOverride
   None
   Auto
   Slowest
   ByPassKeyboard_No_SetFocus = 3
   ByPassKeyboard_Set_VK_UP = 4
   SendKeyboardOverride_Send = 5
   UseFormat = 6
   ' Aliases of the members above.
   genmSendKeyboardOverrideAuto = Auto
   genmSendKeyboardOverrideDefault = None
   genmSendKeyboardOverrideSlowest = Slowest
End Enum
