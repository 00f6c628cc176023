''' <summary>
''' Represents options for the DayOfTheMonth property of a RecurrencePattern
''' </summary>
Public Enum DayOfTheMonth
    ''' <summary>
    ''' Values are implicit from 0, so reordering members changes their numbers.
    ''' </summary>
    Day
    Weekday
    WeekendDay
    Sunday
    Monday
    Tuesday
    Wednesday
    Thursday
    Friday
    Saturday
End Enum
