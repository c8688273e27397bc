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
End Enum
