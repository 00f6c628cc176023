''' <summary>
''' Decides whether a moment falls within an availability schedule and computes a due date from a
''' starting time. IsAvailable switches on Availability. Never and Anytime answer at once, Weekly
''' tests the nested WeeklyTime windows and SpecificDates tests the date ranges, and it answers True
''' when any one entry covers the moment. DueDateOffset holds an Offset whose CalculateOffsetDate
''' either adds minutes or moves to a time of day some days later, optionally skipping weekends.
''' </summary>
<Serializable()> _
Public Class PriceSetSchedule
    Public Enum AvailabilityType
        Never = 0
        Anytime = 1
        Weekly = 2
        SpecificDates = 3
    End Enum

    Public Property Availability() As AvailabilityType
        Get
            Return _Availability
        End Get
        Set(ByVal value As AvailabilityType)
            _Availability = value
        End Set
    End Property
    ''' <summary>
    ''' Anytime by default, so a schedule that is never configured makes IsAvailable return True for
    ''' every moment.
    ''' </summary>
    Private _Availability As AvailabilityType = AvailabilityType.Anytime


    Public Property WeeklyAvailability() As List(Of WeeklyTime)
        Get
            Return _WeeklyAvailability
        End Get
        Set(ByVal value As List(Of WeeklyTime))
            _WeeklyAvailability = value
        End Set
    End Property
    Private _WeeklyAvailability As New List(Of WeeklyTime)


    Public Property SpecificDatesAvailability() As List(Of SpecificDates)
        Get
            Return _SpecificDatesAvailability
        End Get
        Set(ByVal value As List(Of SpecificDates))
            _SpecificDatesAvailability = value
        End Set
    End Property
    Private _SpecificDatesAvailability As New List(Of SpecificDates)


    ''' <summary>
    ''' Returns False when no entry matches, including when the relevant list is empty; the loops do
    ''' not stop at the first match, but a later non-matching entry never resets res.
    ''' </summary>
    Public Function IsAvailable(DateTimeToCheck As DateTime) As Boolean
        Dim res As Boolean = False

        Select Case _Availability
            Case AvailabilityType.Never
                res = False
            Case AvailabilityType.Anytime
                res = True
            Case AvailabilityType.Weekly
                ' Days compare as DayOfWeek numbers, Sunday 0 through Saturday 6, and both day and
                ' time bounds are inclusive. Example: Wednesday 10:30 against Monday to Friday,
                ' 08:00 to 17:00, matches. A window from Friday to Monday (5 to 1) matches no day,
                ' and a time range ending before it starts matches no time.
                For Each WeeklyTime As WeeklyTime In _WeeklyAvailability

                    'check day of week
                    If DateTimeToCheck.DayOfWeek >= WeeklyTime.StartDay And DateTimeToCheck.DayOfWeek <= WeeklyTime.EndDay Then
                        'check time
                        If DateTimeToCheck.TimeOfDay >= WeeklyTime.StartTime And DateTimeToCheck.TimeOfDay <= WeeklyTime.EndTime Then
                            res = True
                        End If
                    End If
                Next
            Case AvailabilityType.SpecificDates
                For Each SpecificDatesAvailibility As SpecificDates In _SpecificDatesAvailability
                    ' The full DateTime is compared, time included, with both ends inclusive, so
                    ' an EndDate at 00:00 excludes the rest of that day.
                    If DateTimeToCheck >= SpecificDatesAvailibility.StartDate And DateTimeToCheck <= SpecificDatesAvailibility.EndDate Then
                        res = True
                    End If
                Next
        End Select
        Return res
    End Function

    ''' <summary>
    ''' Computes a due moment from a starting DateTime; Type selects which of the other settings
    ''' take part.
    ''' </summary>
    <Serializable()> _
    Public Class Offset
        Public Enum OffsetType
            ByMinutes = 1
            ToSpecificTime = 2
        End Enum

        Public Property Type() As OffsetType
            Get
                Return _Type
            End Get
            Set(ByVal value As OffsetType)
                _Type = value
            End Set
        End Property
        ''' <summary>
        ''' The default value 0 is neither ByMinutes nor ToSpecificTime, so a fresh Offset makes
        ''' CalculateOffsetDate return its input unchanged.
        ''' </summary>
        Private _Type As OffsetType


        Public Property InMinutes() As Integer
            Get
                Return _InMinutes
            End Get
            Set(ByVal value As Integer)
                _InMinutes = value
            End Set
        End Property
        Private _InMinutes As Integer


        Public Property ByTime() As TimeSpan
            Get
                Return _ByTime
            End Get
            Set(ByVal value As TimeSpan)
                _ByTime = value
            End Set
        End Property
        Private _ByTime As TimeSpan


        Public Property ByDays() As Integer
            Get
                Return _ByDays
            End Get
            Set(ByVal value As Integer)
                _ByDays = value
            End Set
        End Property
        Private _ByDays As Integer


        Public Property IncludeWeekends() As Boolean
            Get
                Return _IncludeWeekends
            End Get
            Set(ByVal value As Boolean)
                _IncludeWeekends = value
            End Set
        End Property
        Private _IncludeWeekends As Boolean


        ''' <summary>
        ''' ByMinutes uses only InMinutes; ToSpecificTime uses ByDays, ByTime and IncludeWeekends
        ''' and discards the input's time of day.
        ''' </summary>
        Public Function CalculateOffsetDate(DateTimeToCheck As DateTime) As DateTime
            Dim FilterDate As DateTime = DateTimeToCheck
            Select Case _Type
                Case OffsetType.ByMinutes
                    FilterDate = DateTimeToCheck.AddMinutes(_InMinutes)
                Case OffsetType.ToSpecificTime
                    ' Starts from midnight of the input date, adds ByDays, then ByTime. Example:
                    ' Friday 15:00 with ByDays 1 and ByTime 09:00 gives Saturday 09:00, which
                    ' becomes Monday 09:00 when weekends are excluded.
                    Dim calculatedDate As DateTime = DateTimeToCheck.Date.AddDays(_ByDays).Add(_ByTime)
                    If _IncludeWeekends = False Then
                        If calculatedDate.DayOfWeek = DayOfWeek.Saturday Then
                            calculatedDate = calculatedDate.AddDays(2)
                        End If
                        ' This check runs after the Saturday step, so a Saturday result already
                        ' moved to Monday is not moved again; a Sunday result moves one day to
                        ' Monday.
                        If calculatedDate.DayOfWeek = DayOfWeek.Sunday Then
                            calculatedDate = calculatedDate.AddDays(1)
                        End If
                    End If
                    FilterDate = calculatedDate
            End Select

            Return FilterDate
        End Function
    End Class

    ''' <summary>
    ''' One weekly window: an inclusive day range combined with an inclusive time-of-day range that
    ''' applies on each of those days.
    ''' </summary>
    <Serializable()> _
    Public Class WeeklyTime
        Public Sub New()

        End Sub

        Public Property StartDay() As DayOfWeek
            Get
                Return _StartDay
            End Get
            Set(ByVal value As DayOfWeek)
                _StartDay = value
            End Set
        End Property
        Private _StartDay As DayOfWeek


        Public Property EndDay() As DayOfWeek
            Get
                Return _EndDay
            End Get
            Set(ByVal value As DayOfWeek)
                _EndDay = value
            End Set
        End Property
        Private _EndDay As DayOfWeek


        Public Property StartTime() As TimeSpan
            Get
                Return _StartTime
            End Get
            Set(ByVal value As TimeSpan)
                _StartTime = value
            End Set
        End Property
        Private _StartTime As TimeSpan


        Public Property EndTime() As TimeSpan
            Get
                Return _EndTime
            End Get
            Set(ByVal value As TimeSpan)
                _EndTime = value
            End Set
        End Property
        Private _EndTime As TimeSpan

    End Class

    ''' <summary>
    ''' One inclusive range of full date-times, used when Availability is SpecificDates.
    ''' </summary>
    <Serializable()> _
    Public Class SpecificDates
        Public Sub New()

        End Sub

        Public Property StartDate() As DateTime
            Get
                Return _StartDate
            End Get
            Set(ByVal value As DateTime)
                _StartDate = value
            End Set
        End Property
        Private _StartDate As DateTime


        Public Property EndDate() As DateTime
            Get
                Return _EndDate
            End Get
            Set(ByVal value As DateTime)
                _EndDate = value
            End Set
        End Property
        Private _EndDate As DateTime


    End Class


    Public Property DueDateOffset() As Offset
        Get
            Return _DueDateOffset
        End Get
        Set(ByVal value As Offset)
            _DueDateOffset = value
        End Set
    End Property
    ''' <summary>
    ''' Created up front, so DueDateOffset is not Nothing on a new schedule unless a caller assigns
    ''' Nothing.
    ''' </summary>
    Private _DueDateOffset As Offset = New Offset
End Class
