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
    DaysInTheYear = 6
    EmptyStringValue = 7
    FullWeeksInTheMonths = 8
    genmYear_EndDate = 9
    genmYear_StartDate = 10
    genmYear_WeekTotals = 11
    MonthsInTheYear = 12
    WeekOfTheYear = 13
    WeeksInTheYear = 14
End Enum
