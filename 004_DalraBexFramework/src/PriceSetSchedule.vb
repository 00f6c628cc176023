' Decides when a price set may be used and how its due date is offset. Availability picks one
' rule: never, always, inside any weekly day-and-time window, or inside any specific date range.
' IsAvailable applies that rule to one moment. Offset moves a date either by a number of minutes
' or to a fixed time some days later, optionally skipping weekend days. Both classes build
' readable summaries in ToString, and the schedule's summary ends with its DueDateOffset text.
Imports System.Collections.Generic, System.Text

<Serializable> Public Class PriceSetSchedule

    Public Enum AvailabilityType
        Never
        Anytime
        Weekly
        SpecificDates

    End Enum

#Region "  Construction and private stuff  "

    Public Sub New()

    End Sub

    <Serializable> Public Class WeeklyTime

        Public Sub New()

        End Sub

        Public Property StartDay As DayOfWeek
        Public Property EndDay As DayOfWeek
        Public Property StartTime As TimeSpan
        Public Property EndTime As TimeSpan

    End Class

    <Serializable> Public Class SpecificDates

        Public Sub New()
        End Sub

        Public Property StartDate As DateTime
        Public Property EndDate As DateTime
    End Class

    <Serializable> Public Class Offset

        Public Enum OffsetType
            NotSpecified
            ByMinutes
            ToSpecificTime
            ''' <summary>
            ''' Alias of ByMinutes with the same underlying value, so the two compare equal.
            ''' </summary>
            Minutes = ByMinutes
        End Enum

        Public Sub New()

        End Sub

        ''' <summary>
        ''' New offsets default to ByMinutes with InMinutes 0, which adds nothing in
        ''' CalculateOffsetDate.
        ''' </summary>
        Public Property Type As OffsetType = OffsetType.ByMinutes
        Public Property InMinutes As Integer 'Holds the minutes for offsets
        Public Property ByTime As TimeSpan
        Public Property ByDays As Integer
        Public Property IncludeWeekends As Boolean

        ''' <summary>
        ''' ToSpecificTime drops the time of day, then adds ByDays and then ByTime. Every other
        ''' type, NotSpecified included, adds InMinutes to the input. Example: Friday 15:00 with
        ''' ByDays 1 and ByTime 09:00 gives Saturday 09:00. If weekends are excluded and
        ''' Culture.IsWeekend reports Saturday and Sunday, the loop moves this to Monday 09:00. For
        ''' minutes, 90 adds 1 hour 30 minutes.
        ''' </summary>
        Public Function CalculateOffsetDate(dateTimeToCheck As DateTime) As DateTime

            Select Case _Type

                Case OffsetType.ToSpecificTime
                    Dim returnDate As DateTime = dateTimeToCheck.Date
                    returnDate = returnDate.AddDays(_ByDays)
                    returnDate = returnDate.Add(_ByTime)

                    'Skip weekend days if necessary
                    If _IncludeWeekends = False Then
                        While Culture.IsWeekend(returnDate)
                            returnDate = returnDate.AddDays(1)
                        End While
                    End If


                    Return returnDate


            End Select

            Return dateTimeToCheck.AddMinutes(_InMinutes)

        End Function

        ''' <summary>
        ''' Example: InMinutes 1500 becomes 1 day and 1 hour. The zero minutes part is skipped and
        ''' the final ", " is trimmed, giving "Offset due date by 1 day(s), 1 hour(s)". Zero or
        ''' negative minutes give an empty string.
        ''' </summary>
        Public Overrides Function ToString() As String

            Select Case Type

                Case OffsetType.ToSpecificTime
                    Dim sString As String = "Offset due date to {0:t}, {1} day(s) out {2}"

                    ' ByTime is added to today's date only so that {0:t} formats it as a short
                    ' time of day.
                    Return String.Format(sString, Date.Now.Date.Add(Me.ByTime), Me.ByDays, If(Me.IncludeWeekends, "including weekends", "excluding weekends"))

            End Select

            Dim sDescription As String = "Offset due date by "
            Dim offsetSpan As TimeSpan = TimeSpan.FromMinutes(InMinutes)

            If offsetSpan.TotalMinutes > 0 Then
                If offsetSpan.Days > 0 Then sDescription &= String.Format("{0} day(s), ", offsetSpan.Days)
                If offsetSpan.Hours > 0 Then sDescription &= String.Format("{0} hour(s), ", offsetSpan.Hours)
                If offsetSpan.Minutes > 0 Then sDescription &= String.Format("{0} minute(s), ", offsetSpan.Minutes)
                sDescription = sDescription.Substring(0, sDescription.Length - 2)
            Else
                sDescription = ""
            End If

            Return sDescription

        End Function


    End Class

#End Region

#Region "  Public interface  "

    Public Property Availability As AvailabilityType = AvailabilityType.Anytime
    Public Property WeeklyAvailability As List(Of WeeklyTime) = New List(Of WeeklyTime)
    Public Property SpecificDatesAvailability As List(Of SpecificDates) = New List(Of SpecificDates)

    ''' <summary>
    ''' Each part ends in ", ". The offset text is appended straight after, and one trailing ", " is
    ''' trimmed. Example: Anytime with the default zero-minute offset gives "Anytime"; with 30
    ''' minutes it gives "Anytime, Offset due date by 30 minute(s)". Weekly or SpecificDates with
    ''' empty lists contribute nothing.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim sString As String = ""

        Select Case Availability

            Case AvailabilityType.Never

                sString = "Never, "

            Case AvailabilityType.Anytime

                sString = "Anytime, "

            Case AvailabilityType.Weekly

                For Each weeklyItem As WeeklyTime In WeeklyAvailability

                    sString &= String.Format("Weekly: {0} - {1} {2:t} to {3:t}, ", weeklyItem.StartDay, weeklyItem.EndDay, Date.Now.Date.Add(weeklyItem.StartTime), Date.Now.Date.Add(weeklyItem.EndTime))

                Next

            Case AvailabilityType.SpecificDates
                For Each dateRange As SpecificDates In SpecificDatesAvailability

                    sString &= String.Format("Between {0:d} and {1:d}, ", dateRange.StartDate, dateRange.EndDate)
                Next


            ' Reached only for values outside the four defined members.
            Case Else

                sString = "Not available, "

        End Select

        If Me.DueDateOffset Is Nothing = False Then sString &= Me.DueDateOffset.ToString()

        If sString.EndsWith(", ") Then sString = sString.Substring(0, sString.Length - 2)

        Return sString


    End Function

    ''' <summary>
    ''' True when any listed window or range contains the moment; empty lists give False.
    ''' </summary>
    Public Function IsAvailable(dateTimeToCheck As DateTime) As Boolean
        Dim bIsAvailable As Boolean = False

        Select Case _Availability

            Case AvailabilityType.Never

                bIsAvailable = False

            Case AvailabilityType.Anytime

                bIsAvailable = True

            Case AvailabilityType.Weekly
                For Each weeklyItem As WeeklyTime In _WeeklyAvailability

                    ' Days compare by DayOfWeek number, Sunday 0 to Saturday 6, inclusive. The
                    ' time window is checked separately for each day in range. Example: Wednesday
                    ' 12:00 matches Monday–Friday 08:00–17:00. A window whose StartDay is
                    ' numerically after EndDay matches no day.
                    If dateTimeToCheck.DayOfWeek >= weeklyItem.StartDay And dateTimeToCheck.DayOfWeek <= weeklyItem.EndDay Then
                        If dateTimeToCheck.TimeOfDay >= weeklyItem.StartTime And dateTimeToCheck.TimeOfDay <= weeklyItem.EndTime Then
                            bIsAvailable = True
                        End If
                    End If

                Next

            Case AvailabilityType.SpecificDates
                For Each dateRange As SpecificDates In _SpecificDatesAvailability

                    ' Whole DateTime values compare inclusively, so an EndDate at midnight
                    ' excludes later times on that day.
                    If dateTimeToCheck >= dateRange.StartDate And dateTimeToCheck <= dateRange.EndDate Then bIsAvailable = True

                Next

        End Select

        Return bIsAvailable
    End Function

    ''' <summary>
    ''' Starts as a zero-minute ByMinutes Offset; ToString skips it only when it is set to Nothing.
    ''' </summary>
    Property DueDateOffset As Offset = New Offset


#End Region

End Class
