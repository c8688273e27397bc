' Time units for a countdown, with Unknown as the default zero.
Option Explicit On
Option Strict On

Public Enum genmQuestionActionCountdownUnit
    Unknown = 0
    Milliseconds = 1
    Seconds = 2
    Minutes = 3
End Enum
