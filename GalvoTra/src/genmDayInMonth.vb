''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmDayInMonth
    DayInMonth = 1
    FirstWeekday = 2
    LastWeekday = 3
    FirstWeekendDay = 4
    LastWeekendDay = 5
    ' Aliases of the members above.
    CompareToStringDate = DayInMonth
    Day_in_month = DayInMonth
    eWeekDay = FirstWeekday
    First_weekday_in_the_month = FirstWeekday
    FirstInMonth = FirstWeekday
    genmDayInMonth_First = FirstWeekday
    eWeekend = FirstWeekendDay
    First_weekend_day_in_the_month = FirstWeekendDay
    FirstWeekendInMonth = FirstWeekendDay
    genmDayInMonth_FirstWeekendDay = FirstWeekendDay
    genmDayInMonth_Last = LastWeekday
    LAST_DAY = LastWeekday
    Last_weekday_in_the_month = LastWeekday
    LastInMonth = LastWeekday
    genmDayInMonth_LastWeekendDay = LastWeekendDay
    genmDayInMonthLast = LastWeekendDay
    Last_weekend_day_in_the_month = LastWeekendDay
    LastWeekendInMonth = LastWeekendDay
End Enum
