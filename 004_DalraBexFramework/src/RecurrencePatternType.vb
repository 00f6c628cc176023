''' <summary>
''' Specifies different types of recurring patterns. Based on Outlook's pattern types
''' </summary>
Public Enum RecurrencePatternType
    ''' <summary>
    ''' Daily is 0, so an unset field reads as Daily.
    ''' </summary>
    Daily = 0
    Weekly = 1
    Weekdays = 2
    NumericMonthly = 3
    SymbolicMonthly = 4
End Enum
