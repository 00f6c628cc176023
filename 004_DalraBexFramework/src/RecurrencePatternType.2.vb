''' <summary>
''' Five recurrence pattern kinds, valued 0 to 4 in declared order.
''' </summary>
Public Enum RecurrencePatternType
	Daily
	Weekly
	Weekdays
	NumericMonthly
	SymbolicMonthly
End Enum
