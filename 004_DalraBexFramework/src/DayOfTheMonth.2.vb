''' <summary>
''' Kinds of day a choice can name: any day, weekday, weekend day or a named weekday.
''' </summary>
Public Enum DayOfTheMonth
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
