' Reads and writes a weekly availability table held as a TimeSpan(,) whose first index is the
' DayOfWeek value and whose second index is 0 for the start time and 1 for the end time. The
' getters and setters only index into that table, so the caller must allocate it with at least
' seven rows (Sunday = 0 through Saturday = 6) and two columns, or an IndexOutOfRangeException is
' thrown.
Namespace CompilerExtensions
    Public Module FrameworkExtension

        <Runtime.CompilerServices.Extension()>
        Public Function GetAvailability(ByRef availability As TimeSpan(,), ByVal dayOfWeek As DayOfWeek) As TimeSpan()
            ' Builds a new two-element array {start, end}, so changing the returned array does not
            ' change the table.
            Return {availability(dayOfWeek, 0), availability(dayOfWeek, 1)}
        End Function

        <Runtime.CompilerServices.Extension()>
        Public Function GetAvailabilityStart(ByRef availability As TimeSpan(,), ByVal dayOfWeek As DayOfWeek) As TimeSpan
            Return availability(dayOfWeek, 0)
        End Function

        <Runtime.CompilerServices.Extension()>
        Public Function GetAvailabilityEnd(ByRef availability As TimeSpan(,), ByVal dayOfWeek As DayOfWeek) As TimeSpan
            Return availability(dayOfWeek, 1)
        End Function

        <Runtime.CompilerServices.Extension()>
        Public Sub SetAvailability(ByRef availability As TimeSpan(,), ByVal dayOfWeek As DayOfWeek, ByVal startTime As TimeSpan, endTime As TimeSpan)
            availability(dayOfWeek, 0) = startTime
            availability(dayOfWeek, 1) = endTime
        End Sub

        <Runtime.CompilerServices.Extension()>
        Public Sub SetAvailabilityStart(ByRef availability As TimeSpan(,), ByVal dayOfWeek As DayOfWeek, ByVal startTime As TimeSpan)
            availability(dayOfWeek, 0) = startTime
        End Sub

        <Runtime.CompilerServices.Extension()>
        Public Sub SetAvailabilityEnd(ByRef availability As TimeSpan(,), ByVal dayOfWeek As DayOfWeek, ByVal endTime As TimeSpan)
            availability(dayOfWeek, 1) = endTime
        End Sub

    End Module

End Namespace
