''' <summary>
''' Five positions within a month, First to Fourth plus Last, valued 0 to 4.
''' </summary>
Public Enum DayNumber
	First
	Second
	Third
	Fourth
	Last
End Enum
