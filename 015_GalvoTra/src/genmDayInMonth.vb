''' <summary>
''' Values of the day in month setting, as the parts name them.
''' </summary>
Public Enum genmDayInMonth
    CompareToStringDate = 1
    Day_in_month = 2
    eWeekDay = 3
    eWeekend = 4
    First_weekday_in_the_month = 5
    First_weekend_day_in_the_month = 6
    FirstInMonth = 7
    FirstWeekendInMonth = 8
    genmDayInMonth_First = 9
    genmDayInMonth_FirstWeekendDay = 10
    genmDayInMonth_Last = 11
    genmDayInMonth_LastWeekendDay = 12
    LAST_DAY = 13
    Last_weekday_in_the_month = 14
    Last_weekend_day_in_the_month = 15
    LastInMonth = 16
    LastWeekendInMonth = 17
    ' Other names the parts use for the members above; each reads back as that member.
    genmDayInMonthLast = genmDayInMonth_Last
End Enum
