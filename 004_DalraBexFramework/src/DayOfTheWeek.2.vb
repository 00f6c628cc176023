''' <summary>
''' Days as single bits, so several combine with Or; Monday Or Friday gives 34.
''' </summary>
<Flags()>
Public Enum DayOfTheWeek
	Sunday = 1
	Monday = 2
	Tuesday = 4
	Wednesday = 8
	Thursday = 16
	Friday = 32
	Saturday = 64
End Enum
