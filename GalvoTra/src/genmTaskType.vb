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
   sttFile = 6
   TemporaryTask = 7
   ' Aliases of the members above.
   ' A task's stored type is 0..2 (CTask.TaskType); reading a project maps Startup..Cursor, and
   ' AddTask accepts Process..Function, so these are the bounds' names.
   Cursor = MouseSequence
   genmTaskType_Function = MouseSequence
   genmTaskType_Process = Startup
   genmTaskTypeFunction = genmTaskType_Function
   genmTaskType_MouseSequence = MouseSequence
   MouseRecorderAction = MouseSequence
   TASK_MSE_SEQ = MouseSequence
   ttMouseSeq = MouseSequence
   ftTaskStandard = Secondary
   genmMainTask = Secondary
   gintTASK_STANDARD = Secondary
   Regular = Secondary
   ScriptTask = Secondary
   Task = Secondary
   TASK_RUNNABLE = Secondary
   ttGeneral = Startup
   ftTaskStartup = Startup
   genmStart = Startup
   TASK_STARTUP = Startup
End Enum
