Namespace CompilerExtensions
    Public Module EnumerationExtension

        ''' <summary>
        ''' Each DayOfWeek maps to the DayOfTheWeek member of the same name. A value outside the seven
        ''' days falls through and returns the default.
        ''' </summary>
        <Runtime.CompilerServices.Extension()>
        Public Function ToDayOfTheWeek(ByRef dayOfWeek As DayOfWeek) As DayOfTheWeek
            Select Case dayOfWeek
                Case dayOfWeek.Sunday
                    Return Framework.DayOfTheWeek.Sunday
                Case dayOfWeek.Monday
                    Return Framework.DayOfTheWeek.Monday
                Case dayOfWeek.Tuesday
                    Return Framework.DayOfTheWeek.Tuesday
                Case dayOfWeek.Wednesday
                    Return Framework.DayOfTheWeek.Wednesday
                Case dayOfWeek.Thursday
                    Return Framework.DayOfTheWeek.Thursday
                Case dayOfWeek.Friday
                    Return Framework.DayOfTheWeek.Friday
                Case dayOfWeek.Saturday
                    Return Framework.DayOfTheWeek.Saturday
            End Select
        End Function


    End Module

End Namespace
