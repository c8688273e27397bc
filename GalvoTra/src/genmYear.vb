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
    ' Meanings the parts name that the members above did not hold.
    EmptyStringValue = 6
    genmYear_EndDate = 7
    genmYear_StartDate = 8
    ' Other names the parts use for the members above; each reads back as that member.
    WeekOfTheYear = CurrentWeek
    DaysInTheYear = Days
    FullWeeksInTheMonths = FullWeeks
    MonthsInTheYear = Months
    genmYear_WeekTotals = Weeks
    WeeksInTheYear = Weeks
End Enum
