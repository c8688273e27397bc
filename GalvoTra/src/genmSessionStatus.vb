''' <summary>
''' [_MinValue] and [_MaxValue] bound the statuses, from Ready 0 through Busy 3.
''' </summary>
Public Enum genmSessionStatus
   [_MinValue] = 0
   Ready = 0
   Running
   Idle
   Busy
   [_MaxValue] = 3
End Enum
