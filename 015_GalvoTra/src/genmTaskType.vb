Public Enum genmTaskType
   Invalid = -1
   ''' <summary>
   ''' Invalid (-1) lies outside the bounds, which alias Startup (0) and MouseSequence (2).
   ''' </summary>
   [MIN_VALID] = 0
   Startup = 0
   Secondary = 1
   MouseSequence = 2
   [MAX_VALID] = 2
   ' Meanings the parts name that the members above did not hold.
   Cursor = 3
   ftTaskStandard = 4
   genmMainTask = 5
   genmStart = 6
   genmTaskType_Function = 7
   genmTaskType_Process = 8
   MouseRecorderAction = 9
   Regular = 10
   ScriptTask = 11
   sttFile = 12
   Task = 13
   TASK_MSE_SEQ = 14
   TASK_RUNNABLE = 15
   TemporaryTask = 16
   ttGeneral = 17
   ttMouseSeq = 18
   ' Other names the parts use for the members above; each reads back as that member.
   gintTASK_STANDARD = ftTaskStandard
   genmTaskTypeFunction = genmTaskType_Function
   genmTaskType_MouseSequence = MouseSequence
   ftTaskStartup = Startup
   TASK_STARTUP = Startup
End Enum
