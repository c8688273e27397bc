Public Enum genmSounds
   ''' <summary>
   ''' The bounds alias Alarm (1) and Warp (20); zero names no sound.
   ''' </summary>
   [_minValue] = 1
   'Do not change values of the Enum members since they are saved in the settings file.
   Alarm = 1
   Beep
   Benchmark
   Bow
   Complete
   [Error]
   Finale
   Flute
   Info
   Keys
   Problem
   Rapid
   Smooth
   Steps
   Success
   Tap
   Tick
   Tinker
   Upbeat
   Warp
   [_maxValue] = 20
   SndConnected = 21
   ' Aliases of the members above.
   genmSounds_Alarm = Alarm
   genmSounds_Beep = Beep
   genmSounds_Benchmark = Benchmark
   genmSounds_Bow = Bow
   genmSounds_Complete = Complete
   genmSounds_Error = [Error]
   genmSounds_Finale = Finale
   genmSounds_Flute = Flute
   genmSounds_Info = Info
   genmSounds_Keys = Keys
   genmSounds_Problem = Problem
   genmSounds_Rapid = Rapid
   genmSounds_Smooth = Smooth
   genmSounds_Steps = Steps
   genmSounds_Success = Success
   genmSounds_Tap = Tap
   genmSounds_Tick = Tick
   genmSounds_Tinker = Tinker
   genmSounds_Upbeat = Upbeat
   genmSounds_Warp = Warp
End Enum
