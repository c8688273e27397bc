''' <summary>
''' Numbers members from Unknown 0 to genmYear_StartDate 8; the aliases reuse values 1 to 5, so
''' WeeksInTheYear and genmYear_WeekTotals both equal Weeks (1).
''' </summary>
Public Enum genmYear
    Unknown = 0
    Weeks = 1
    Days = 2
    FullWeeks = 3
    CurrentWeek = 4
    Months = 5
    EmptyStringValue = 6
    genmYear_EndDate = 7
    genmYear_StartDate = 8
    ' Aliases of the members above.
    WeekOfTheYear = CurrentWeek
    DaysInTheYear = Days
    FullWeeksInTheMonths = FullWeeks
    MonthsInTheYear = Months
    genmYear_WeekTotals = Weeks
    WeeksInTheYear = Weeks
End Enum
