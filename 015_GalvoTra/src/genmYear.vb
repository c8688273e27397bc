''' <summary>
''' Unknown is zero. Keep the existing numbers when adding members.
''' </summary>
Public Enum genmYear
    Unknown = 0
    Weeks = 1
    Days = 2
    FullWeeks = 3
    CurrentWeek = 4
    Months = 5
End Enum
