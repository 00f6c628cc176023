''' <summary>
''' Represents options for the DayOfTheWeek property of a RecurrencePattern
''' </summary>
<Flags()> _
Public Enum DayOfTheWeek
    ''' <summary>
    ''' Powers of two, so days combine with Or; Sunday Or Friday is 33.
    ''' </summary>
    Sunday = 1
    Monday = 2
    Tuesday = 4
    Wednesday = 8
    Thursday = 16
    Friday = 32
    Saturday = 64
End Enum
