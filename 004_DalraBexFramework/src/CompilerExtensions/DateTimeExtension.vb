' Extension methods that turn TimeSpan and DateTime values into display text: hour-and-minute
' clock strings, spelled-out day/hour/minute durations, formatted dates with a fallback for the
' default value, a time zone name for the current moment, and a greeting by hour of day. Each
' method works alone and keeps no state.
Namespace CompilerExtensions
    Public Module DateTimeExtension

        <Runtime.CompilerServices.Extension()>
        Public Function ToHourMinuteString(ByVal time As TimeSpan) As String
            ' Spans under one hour get a zero hour part, so 45 minutes gives "0:45".
            If time.TotalHours < 1 Then
                Return "0:" & time.Minutes.ToString("00")
            Else
                Dim minutes As Int32 = time.Minutes
                If minutes < 0 Then minutes = -minutes
                ' Truncating TotalHours folds whole days into the hour count, so 1 day 2 hours 5
                ' minutes gives "26:05".
                Return Math.Truncate(time.TotalHours).ToString & ":" & minutes.ToString("00")
            End If
        End Function

        <Runtime.CompilerServices.Extension()>
        Public Function ToDayHourMinuteDisplayString(ByVal time As TimeSpan) As String
            Dim result As String = ""
            ' Days and hours appear only when at least one, each followed by a comma, while
            ' minutes always appear, so 1 day 0 hours 5 minutes gives "1 day, 5 minutes".
            If time.Days >= 1 Then result &= time.Days.ToString & " " & If(time.Days = 1, "day", "days") & ", "
            If time.Hours >= 1 Then result &= time.Hours.ToString & " " & If(time.Hours = 1, "hour", "hours") & ", "
            result &= time.Minutes.ToString & " " & If(time.Minutes = 1, "minute", "minutes")
            Return result
        End Function


        <Runtime.CompilerServices.Extension()>
        Public Function ToDisplayString(dt As DateTime, Optional formatString As String = "g", Optional nullDateString As String = "Unavailable") As String
            ' Comparing with Nothing tests for the default DateTime (DateTime.MinValue), which is
            ' shown as nullDateString.
            If dt = Nothing Then
                Return nullDateString
            Else
                Return dt.ToString(formatString)
            End If
        End Function


        ''' <summary>
        ''' Returns Daylight Savings Time or Standard Time Name depending on Daylight Savings Time.
        ''' </summary>
        <Runtime.CompilerServices.Extension()>
        Public Function DisplayNameForToday(tz As TimeZoneInfo) As String
            ' Falls back to DisplayName when the zone has no daylight name.
            If tz.IsDaylightSavingTime(DateTime.Now) Then
                Return If(String.IsNullOrEmpty(tz.DaylightName), tz.DisplayName, tz.DaylightName)
            Else
                Return tz.StandardName
            End If
        End Function


        <Runtime.CompilerServices.Extension()>
        Public Function ToGreeting(ByVal dt As DateTime) As String
            If dt.Hour < 12 Then
                Return "Good Morning"
            ElseIf dt.Hour <= 17 Then
                Return "Good Afternoon"
            Else
                Return "Good Evening"
            End If
        End Function


    End Module

End Namespace
