''' <summary>
''' Represents options for the DayNumber property of a RecurrencePattern
''' </summary>
Public Enum DayNumber
    ''' <summary>
    ''' Implicit values run 0 to 4; Last is 4.
    ''' </summary>
    First
    Second
    Third
    Fourth
    Last
End Enum
