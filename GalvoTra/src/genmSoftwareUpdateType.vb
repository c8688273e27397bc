''' <summary>
''' Names the update allowance: none 0, unlimited 1, limited days 2.
''' </summary>
Public Enum genmSoftwareUpdateType
   NoUpdates = 0
   Unlimited
   LimitedDays
End Enum
