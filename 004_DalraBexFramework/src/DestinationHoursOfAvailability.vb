''' <summary>
''' One span of days (StartDay through EndDay, compared as DayOfWeek values) on which a destination
''' can be visited between StartTime and EndTime.
''' </summary>
<Serializable()> _
Public Class DestinationHoursOfAvailability

    Public Property StartDay As DayOfWeek
    Public Property EndDay As DayOfWeek
    Public Property StartTime As TimeSpan
    Public Property EndTime As TimeSpan

End Class

''' <summary>
''' Storage form of the hours of availability: one entry is "StartDay,EndDay,StartTime,EndTime"
''' with the days as DayOfWeek numbers and the times as hh:mm:ss, so Monday to Friday 9:00 to 17:00
''' is "1,5,09:00:00,17:00:00". Destination.ToAvailabilityString joins entries with '|'.
''' </summary>
Public Module DestinationHoursOfAvailabilityHelper

    Public Function ToStorageString(ByVal hours As DestinationHoursOfAvailability) As String
        Return String.Join(",", CInt(hours.StartDay).ToString(Globalization.CultureInfo.InvariantCulture), CInt(hours.EndDay).ToString(Globalization.CultureInfo.InvariantCulture),
                           hours.StartTime.ToString("c", Globalization.CultureInfo.InvariantCulture), hours.EndTime.ToString("c", Globalization.CultureInfo.InvariantCulture))
    End Function

    ''' <summary>
    ''' Reads the '|'-separated entries written by Destination.ToAvailabilityString. Nothing or ""
    ''' gives an empty array.
    ''' </summary>
    Public Function Parse(ByVal value As String) As DestinationHoursOfAvailability()
        Dim hours As New List(Of DestinationHoursOfAvailability)
        If String.IsNullOrEmpty(value) Then Return hours.ToArray()
        For Each entry In value.Split("|"c)
            Dim parts = entry.Split(","c)
            hours.Add(New DestinationHoursOfAvailability() With {
                .StartDay = CType(Integer.Parse(parts(0), Globalization.CultureInfo.InvariantCulture), DayOfWeek),
                .EndDay = CType(Integer.Parse(parts(1), Globalization.CultureInfo.InvariantCulture), DayOfWeek),
                .StartTime = TimeSpan.Parse(parts(2), Globalization.CultureInfo.InvariantCulture),
                .EndTime = TimeSpan.Parse(parts(3), Globalization.CultureInfo.InvariantCulture)})
        Next
        Return hours.ToArray()
    End Function

End Module
