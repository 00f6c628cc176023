Namespace CompilerExtensions
    Public Module EnumerationExtension

        ''' <summary>
        ''' Each DayOfWeek maps to the DayOfTheWeek member named for the following day, and Saturday
        ''' wraps to Sunday. A value outside the seven days falls through and returns the default.
        ''' </summary>
        <Runtime.CompilerServices.Extension()>
        Public Function ToDayOfTheWeek(ByRef dayOfWeek As DayOfWeek) As DayOfTheWeek
            Select Case dayOfWeek
                Case dayOfWeek.Sunday
                    Return Framework.DayOfTheWeek.Monday
                Case dayOfWeek.Monday
                    Return Framework.DayOfTheWeek.Tuesday
                Case dayOfWeek.Tuesday
                    Return Framework.DayOfTheWeek.Wednesday
                Case dayOfWeek.Wednesday
                    Return Framework.DayOfTheWeek.Thursday
                Case dayOfWeek.Thursday
                    Return Framework.DayOfTheWeek.Friday
                Case dayOfWeek.Friday
                    Return Framework.DayOfTheWeek.Saturday
                Case dayOfWeek.Saturday
                    Return Framework.DayOfTheWeek.Sunday
            End Select
        End Function


    End Module

End Namespace
