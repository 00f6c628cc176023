Imports System.Runtime.CompilerServices
Imports DalraBex.Framework.Measurements
Namespace CompilerExtensions
    Public Module DateTimeExtension
        ''' <summary>
        ''' This extension method converts a timespan into the hours and minutes only in the 
        ''' format that is usually used to display road time in hours and minutes.  It will
        ''' round out any seconds.
        ''' </summary>
        ''' <param name="time"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Extension()> Public Function ToHourMinuteString(ByVal time As TimeSpan) As String
            ' Spans under one hour show only the minute part, so 45 minutes gives "0:45".
            If time.TotalHours < 1 Then
                Return "0:" & time.Minutes.ToString("00")
            Else
                ' Seconds are dropped rather than rounded: 2 h 5 min 50 s has TotalHours 2.097,
                ' which truncates to 2 and gives "2:05".
                Dim minutes As Int32 = time.Minutes
                If minutes < 0 Then minutes = minutes * -1
                Return Math.Truncate(time.TotalHours).ToString() & ":" & minutes.ToString("00")
            End If
        End Function
        ''' <summary>
        ''' This extension method renedered a timespan as the number of days, hours and minutes
        ''' in the form XX hours XX minutes.
        ''' </summary>
        ''' <param name="time"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Extension()> Public Function ToDayHourMinuteDisplayString(ByVal time As TimeSpan) As String
            Dim returnvalue As String = ""
            ' Days and hours appear only when at least 1, but minutes always appear. So 1 day 0 h
            ' 5 min gives "1 day, 5 minutes", and a zero span gives "0 minutes".
            If time.Days >= 1 Then returnvalue &= time.Days.ToString() & " " & If(time.Days = 1, "day", "days") & ", "
            If time.Hours >= 1 Then returnvalue &= time.Hours.ToString() & " " & If(time.Hours = 1, "hour", "hours") & ", "
            returnvalue &= time.Minutes.ToString() & " " & If(time.Minutes = 1, "minute", "minutes")
            Return returnvalue
        End Function
        <Extension()> Public Function ToDisplayString(ByVal dt As Date, Optional ByVal FormatString As String = "g", Optional ByVal NullDateString As String = "Unavailable") As String
            ' Nothing for a Date is Date.MinValue, so an unset date shows NullDateString instead
            ' of a formatted year-1 value.
            If dt = Nothing Then Return NullDateString
            Return dt.ToString(FormatString)
        End Function
        <Extension()> Public Function DisplayNameForToday(ByVal tz As TimeZoneInfo) As String
            ' The name is chosen by whether daylight time is in effect right now, not at any date
            ' being displayed. DisplayName is the fallback when the zone has no daylight name.
            If tz.IsDaylightSavingTime(Date.Now) Then
                If String.IsNullOrEmpty(tz.DaylightName) Then
                    Return tz.DisplayName
                Else
                    Return tz.DaylightName
                End If
            Else
                Return tz.StandardName
            End If
        End Function

    End Module
End Namespace
