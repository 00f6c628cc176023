' Holds one recurring schedule definition and expands it into dated ScheduleInstance objects. The
' definition covers a daily, weekly, weekday, numeric-monthly or symbolic-monthly pattern,
' optional pickup and due-by times, an optional date range and a list of per-instance exceptions.
' NextOccurence picks a local starting point from an explicit start, from StartRange or from
' LastRunDate, converted through TimeZoneData. It then walks candidate dates for the pattern until
' it has enough, and turns them into instances with any matching exception applied.
' LastDayInCurrentCycle calls NextOccurence repeatedly with a growing count, and ToString builds
' an English description whose leading verb is kept on the object between calls.
Option Compare Text

Imports System.Xml.Serialization

''' <summary>
''' Binary serialization copies the private fields, TimeZoneData included. XML serialization goes
''' through the public read/write properties instead, so the time zone travels as TimeZoneDataString
''' and the pickup time travels as PickupTimeMinutes.
''' </summary>
<Serializable()> _
Public Class Schedule

#Region "Declarations"
    Private _ID As Guid
    Private _IsNew As Boolean
    ''' <summary>
    ''' Every UTC-to-local conversion in NextOccurence uses this zone. It starts as the machine's
    ''' local zone until TimeZoneDataString is assigned.
    ''' </summary>
    Private TimeZoneData As TimeZoneInfo = TimeZoneInfo.Local
    Private _TimeZoneDataString As String
    Private _RecurrencePattern As RecurrencePatternType
    Private _Frequency As Integer
    Private _MonthFrequency As Integer
    Private _SymbolicDayNumber As DayNumber
    Private _NumericDayNumber As Integer
    Private _DayOfTheMonth As DayOfTheMonth
    Private _ScheduledDays As DayOfTheWeek
    Private _UsePickupTime As Boolean
    Private _PickupTime As TimeSpan
    ''' <summary>
    ''' Minutes since midnight. This is the only stored form of the pickup time, and PickupTime is
    ''' computed from it.
    ''' </summary>
    Private _PickupTimeMinutes As Integer
    Private _UseDateRange As Boolean
    Private _StartRange As Date
    Private _EndRange As Date
    Private _UseDueByTime As Boolean
    Private _DueByTime As TimeSpan
    Private _DueByTimeMinutes As Integer
    ''' <summary>
    ''' When this has no value or holds Date.MinValue, NextOccurence starts from StartRange instead
    ''' of from the last run.
    ''' </summary>
    Private _LastRunDate As Date?
    ''' <summary>
    ''' Exceptions are matched to generated instances by comparing their OriginalPickupTime with the
    ''' instance's generated pickup time.
    ''' </summary>
    Private _ScheduleExceptions As List(Of Framework.ScheduleInstance)
    Private _LastModified As Date
    Private _LastModifiedBy As Guid
    Private _SyncVersion As Long

#End Region

    ''' <summary>
    ''' Assigning Nothing to a Guid gives Guid.Empty. The exceptions list is created here so that
    ''' the Find calls in NextOccurence and IsDeletedInstance have a list to search.
    ''' </summary>
    Public Sub New()
        ID = Nothing
        ScheduleExceptions = New List(Of ScheduleInstance)
    End Sub

#Region "Properties"
    Public Property ID() As Guid
        Get
            Return _ID
        End Get
        Set(ByVal value As Guid)
            _ID = value
        End Set
    End Property

    Public Property IsNew As Boolean
        Get
            Return _IsNew
        End Get
        Set(ByVal value As Boolean)
            _IsNew = value
        End Set
    End Property

    ''' <summary>
    ''' The getter serializes whatever zone TimeZoneData currently holds, so it never returns a
    ''' stale copy. The setter parses the string back into a zone and raises an exception if the
    ''' string does not parse.
    ''' </summary>
    Public Property TimeZoneDataString() As String
        Get
            Return TimeZoneData.ToSerializedString()
        End Get
        Set(ByVal Value As String)
            TimeZoneData = TimeZoneInfo.FromSerializedString(Value)
        End Set
    End Property
    Public Property LastRunDate() As Date?
        Get
            Return _LastRunDate
        End Get
        Set(ByVal value As Date?)
            _LastRunDate = value
        End Set
    End Property
    Public Property RecurrencePattern() As RecurrencePatternType
        Get
            Return _RecurrencePattern
        End Get
        Set(ByVal Value As RecurrencePatternType)
            _RecurrencePattern = Value
        End Set
    End Property
    Public Property Frequency() As Integer
        Get
            Return _Frequency
        End Get
        Set(ByVal Value As Integer)
            _Frequency = Value
        End Set
    End Property
    Public Property MonthFrequency() As Integer
        Get
            Return _MonthFrequency
        End Get
        Set(ByVal Value As Integer)
            _MonthFrequency = Value
        End Set
    End Property
    Public Property SymbolicDayNumber() As DayNumber
        Get
            Return _SymbolicDayNumber
        End Get
        Set(ByVal Value As DayNumber)
            _SymbolicDayNumber = Value
        End Set
    End Property
    ''' <summary>
    ''' A stored zero is treated as day 1. The getter writes that 1 back into the field, so merely
    ''' reading the property changes the object's state.
    ''' </summary>
    Public Property NumericDayNumber() As Integer
        Get
            If _NumericDayNumber = 0 Then _NumericDayNumber = 1
            Return _NumericDayNumber
        End Get
        Set(ByVal Value As Integer)
            _NumericDayNumber = Value
        End Set
    End Property
    Public Property DayOfTheMonth() As DayOfTheMonth
        Get
            Return _DayOfTheMonth
        End Get
        Set(ByVal Value As DayOfTheMonth)
            _DayOfTheMonth = Value
        End Set
    End Property
    Public Property ScheduledDays() As DayOfTheWeek
        Get
            Return _ScheduledDays
        End Get
        Set(ByVal Value As DayOfTheWeek)
            _ScheduledDays = Value
        End Set
    End Property
    Public Property UsePickupTime() As Boolean
        Get
            Return _UsePickupTime
        End Get
        Set(ByVal Value As Boolean)
            _UsePickupTime = Value
        End Set
    End Property
    ''' <summary>
    ''' Excluded from XML because PickupTimeMinutes already carries the value. The setter rounds
    ''' TotalMinutes to a whole number, so seconds are lost: 8:30:40 is 510.67 minutes, which is
    ''' stored as 511 and read back as 8:31.
    ''' </summary>
    <XmlIgnore()> _
    Public Property PickupTime() As TimeSpan
        Get
            Dim temp As New TimeSpan(0, PickupTimeMinutes, 0)
            Return temp
        End Get
        Set(ByVal value As TimeSpan)
            PickupTimeMinutes = Convert.ToInt32(value.TotalMinutes)
        End Set
    End Property
    Public Property PickupTimeMinutes() As Integer
        Get
            Return _PickupTimeMinutes
        End Get
        Set(ByVal value As Integer)
            _PickupTimeMinutes = value
        End Set
    End Property
    Public Property UseDateRange() As Boolean
        Get
            Return _UseDateRange
        End Get
        Set(ByVal Value As Boolean)
            _UseDateRange = Value
        End Set
    End Property
    Public Property StartRange() As Date
        Get
            Return _StartRange
        End Get
        Set(ByVal Value As Date)
            _StartRange = Value
        End Set
    End Property
    Public Property EndRange() As Date
        Get
            Return _EndRange
        End Get
        Set(ByVal Value As Date)
            _EndRange = Value
        End Set
    End Property
    Public Property UseDueByTime() As Boolean
        Get
            Return _UseDueByTime
        End Get
        Set(ByVal Value As Boolean)
            _UseDueByTime = Value
        End Set
    End Property
    ''' <summary>
    ''' Uses the same whole-minute round trip through DueByTimeMinutes as PickupTime, so any seconds
    ''' in the assigned value are rounded away.
    ''' </summary>
    Public Property DueByTime() As TimeSpan
        Get
            Dim temp As New TimeSpan(0, DueByTimeMinutes, 0)
            Return temp
        End Get
        Set(ByVal value As TimeSpan)
            DueByTimeMinutes = Convert.ToInt32(value.TotalMinutes)
        End Set
    End Property
    Public Property DueByTimeMinutes() As Integer
        Get
            Return _DueByTimeMinutes
        End Get
        Set(ByVal value As Integer)
            _DueByTimeMinutes = value
        End Set
    End Property
    Public Property ScheduleExceptions As List(Of Framework.ScheduleInstance)
        Get
            Return _ScheduleExceptions
        End Get
        Set(value As List(Of Framework.ScheduleInstance))
            _ScheduleExceptions = value
        End Set
    End Property
    Public Property LastModified() As Date
        Get
            Return _LastModified
        End Get
        Set(ByVal Value As Date)
            _LastModified = Value
        End Set
    End Property
    Public Property LastModifiedBy() As Guid
        Get
            Return _LastModifiedBy
        End Get
        Set(ByVal Value As Guid)
            _LastModifiedBy = Value
        End Set
    End Property
    Public Property SyncVersion() As Long
        Get
            Return _SyncVersion
        End Get
        Set(ByVal Value As Long)
            _SyncVersion = Value
        End Set
    End Property
#End Region

#Region "Methods"
    ''' <summary>
    ''' Set by the ToString overload and kept afterwards, so a later plain ToString call reuses the
    ''' last verb supplied.
    ''' </summary>
    Private descriptionStartingVerb As String
    ''' <summary>
    ''' Set at the start of each NextOccurence call and used as "now" for every today or past test
    ''' in that call.
    ''' </summary>
    Private utcNow As DateTime
    Private localNow As DateTime
    ''' <summary>
    ''' Returns up to NumberOfInstances future instances, built from StartDateRange when it is given
    ''' and otherwise from StartRange or LastRunDate. StartDateRange is treated as UTC.
    ''' StartDateAbsolute makes the computed start act as "now", so occurrences before it are
    ''' dropped rather than occurrences before the real clock. A non-empty EndDateRange stops
    ''' generation at the first candidate later than it. A NumberOfInstances of zero or less returns
    ''' an empty list.
    ''' </summary>
    Public Function NextOccurence(ByVal StartDateRange As Date?, ByVal NumberOfInstances As Integer, Optional ByVal StartDateAbsolute As Boolean = False, Optional ByVal EndDateRange As Date? = Nothing) As List(Of ScheduleInstance)
        ' The ScheduleExceptions setter accepts Nothing, so the list is rebuilt here before the
        ' exception lookup near the end of this method.
        If ScheduleExceptions Is Nothing Then ScheduleExceptions = New List(Of ScheduleInstance)

        Dim StartDate As Date
        Dim nInstances As New List(Of Date)
        Dim nextDate As Date

        ' SpecifyKind only relabels the value as UTC without shifting it, so any Kind the caller
        ' supplied is ignored before the conversion into the schedule's zone.
        If StartDateRange.HasValue AndAlso StartDateRange.Value <> Date.MinValue Then
            StartDateRange = Date.SpecifyKind(StartDateRange.Value, DateTimeKind.Utc)
            StartDate = TimeZoneInfo.ConvertTimeFromUtc(StartDateRange.Value, TimeZoneData)
        ElseIf (Not LastRunDate.HasValue) Or (LastRunDate.HasValue AndAlso LastRunDate.Value = Date.MinValue) Then
            _StartRange = Date.SpecifyKind(_StartRange, DateTimeKind.Utc)
            StartDate = TimeZoneInfo.ConvertTimeFromUtc(StartRange.AddDays(-1), TimeZoneData)
            If UsePickupTime Then
                ' The start keeps the pickup time of day when one is used, and midnight otherwise.
                ' Later today-comparisons look at dates only.
                StartDate = New DateTime(StartDate.Year, StartDate.Month, StartDate.Day, PickupTime.Hours, PickupTime.Minutes, PickupTime.Seconds, PickupTime.Milliseconds)
            Else
                StartDate = New DateTime(StartDate.Year, StartDate.Month, StartDate.Day, 0, 0, 0, 0)
            End If
        Else
            ' Only a LastRunDate marked as UTC is converted. Local or Unspecified values are taken
            ' as already being in the schedule's zone.
            If LastRunDate.Value.Kind = DateTimeKind.Utc Then
                StartDate = TimeZoneInfo.ConvertTimeFromUtc(LastRunDate.Value, TimeZoneData)
            Else
                StartDate = LastRunDate.Value
            End If
        End If

        'Used the utc start date when passed in
        If StartDateAbsolute Then
            ' LastDayInCurrentCycle relies on this branch to enumerate occurrences that lie in the
            ' past relative to the real clock.
            utcNow = StartDate
            localNow = StartDate
        Else
            utcNow = Date.UtcNow
            localNow = TimeZoneInfo.ConvertTimeFromUtc(utcNow, TimeZoneData)
        End If

        ' A zero Frequency is replaced by 1 and stored, because stepping by zero days would never
        ' advance nextDate.
        If RecurrencePattern = RecurrencePatternType.Daily Then
            If _Frequency = 0 Then _Frequency = 1

            ' Daily candidates count from StartDate's local date. With a Frequency of 2, the days
            ' are StartDate+2, StartDate+4, and so on.
            nextDate = StartDate.Date

            ' The loop ends when enough dates are collected, when the date range has ended, when
            ' EndDateRange is passed, or when the date arithmetic overflows.
            Do Until nInstances.Count >= NumberOfInstances

                ' StartDate does not change inside the daily loop, so this test either ends the
                ' loop on its first pass or never fires.
                If UseDateRange AndAlso (StartDate.Date >= EndRange.Date) Then Exit Do

                Dim CanAdd As Boolean = False

                ' On the first pass nextDate equals StartDate's date, so only dates strictly after
                ' StartDate are candidates. With a pickup time, today's date qualifies only while
                ' the current local time is still before the pickup time.
                If StartDate.Date < nextDate Then
                    If UsePickupTime Then
                        If Not nextDate < StartRange.Date Then
                            If nextDate > localNow.Date OrElse localNow.TimeOfDay < PickupTime Then
                                If Not nInstances.Contains(StartDate.Date) Then CanAdd = True
                            End If
                        End If
                    Else
                        If Not nextDate < StartRange.Date Then
                            If Not nInstances.Contains(StartDate.Date) Then CanAdd = True
                        End If
                    End If
                End If

                If CanAdd Then
                    ' Past candidates are skipped, but the loop keeps stepping until it reaches
                    ' today.
                    If nextDate.Date >= localNow.Date Then
                        ' EndDateRange is compared with the candidate's midnight. The first
                        ' candidate beyond it ends the whole loop, because every later candidate
                        ' would be beyond it as well.
                        If EndDateRange.HasValue AndAlso EndDateRange.Value <> Date.MinValue AndAlso EndDateRange.Value < nextDate Then Exit Do
                        nInstances.Add(nextDate)
                    End If
                End If
                ' AddDays throws once a step passes Date.MaxValue. The catch ends the loop and
                ' keeps whatever dates were already gathered.
                Try
                    nextDate = nextDate.AddDays(Frequency)
                Catch
                    Exit Do
                End Try
            Loop
        ElseIf RecurrencePattern = RecurrencePatternType.Weekly Then
            Dim freqVal As Integer
            ' Parsing an Integer's own text always succeeds, so in effect only the zero case
            ' changes freqVal. Frequency itself is left untouched.
            If Not Integer.TryParse(Frequency.ToString, freqVal) Then freqVal = 1
            If freqVal = 0 Then freqVal = 1
            Dim valueDate As Date = StartDate

            ' Any exception in the weekly scan, such as date overflow, ends the scan quietly, and
            ' the dates already added are still returned.
            Try
                Do Until nInstances.Count >= NumberOfInstances

                    ' Unlike the daily branch, valueDate advances on every pass, so this range
                    ' test can stop the loop once the walk reaches EndRange.
                    If UseDateRange AndAlso (valueDate.Date >= EndRange.Date) Then Exit Do

                    Dim day As Date = Date.MinValue

                    ' Scans from valueDate up to, but not including, the next Sunday. Starting on
                    ' a Wednesday, counters 0 to 3 cover Wednesday to Saturday, and counter 4
                    ' lands on Sunday and exits.
                    For counter As Integer = 0 To 6
                        'If we are processing SUN (greater than first loop) then increment by the frequency
                        If counter > 0 And valueDate.AddDays(counter).DayOfWeek = DayOfWeek.Sunday Then Exit For

                        Dim CanAdd As Boolean = False
                        'If selected day
                        If DayOfWeekValue(valueDate.AddDays(counter).DayOfWeek, ScheduledDays) Then
                            If nInstances.Count >= NumberOfInstances Then Exit For
                            day = valueDate.AddDays(counter)

                            ' Days before today are ignored. Today counts only while the pickup
                            ' time has not passed, when a pickup time is used. Neither today nor a
                            ' future day may be StartDate's own date, which is the origin of the
                            ' walk.
                            Select Case day.Date.CompareTo(localNow.Date)
                                Case Is < 0
                                Case 0
                                    If StartDate.Date <> day.Date Then
                                        If UsePickupTime Then
                                            If localNow.TimeOfDay < PickupTime Then
                                                If Not day.Date < StartRange.Date Then
                                                    If Not nInstances.Contains(day.Date) Then
                                                        CanAdd = True
                                                        nextDate = day.Date
                                                    End If
                                                End If
                                            End If
                                        Else
                                            If Not day.Date < StartRange.Date Then
                                                If Not nInstances.Contains(day.Date) Then
                                                    CanAdd = True
                                                    nextDate = day.Date
                                                End If
                                            End If
                                        End If
                                    End If
                                Case Is > 0
                                    If StartDate.Date <> day.Date Then
                                        If Not day.Date < StartRange.Date Then
                                            If Not nInstances.Contains(day.Date) Then
                                                CanAdd = True
                                                nextDate = day.Date
                                            End If
                                        End If
                                    End If
                            End Select
                        End If

                        If CanAdd Then

                            ' Applies the same today filter and EndDateRange cut-off as the daily
                            ' branch.
                            If nextDate.Date >= localNow.Date Then
                                If EndDateRange.HasValue AndAlso EndDateRange.Value <> Date.MinValue AndAlso EndDateRange.Value < nextDate Then
                                    Exit Do
                                End If
                                nInstances.Add(nextDate)
                            End If
                        End If
                    Next
                    ' Subtracting DayOfWeek moves back to the current week's Sunday, and 7 times
                    ' freqVal jumps ahead from there. From a Wednesday (3) with freqVal 2 that is
                    ' 14 - 3 = 11 days, which is the Sunday two weeks on. After the first pass
                    ' valueDate is always a Sunday, so each later step is exactly 7 times freqVal
                    ' days.
                    valueDate = valueDate.AddDays(7 * freqVal - valueDate.DayOfWeek)
                Loop
            Catch ex As Exception

            End Try
            nextDate = valueDate
        ElseIf RecurrencePattern = RecurrencePatternType.Weekdays Then
            ' Steps one day at a time from StartDate, and Frequency plays no part in this pattern.
            Dim nextDay As Date = StartDate
            Do Until nInstances.Count >= NumberOfInstances

                ' StartDate is not changed in this loop, so the range test acts only on the first
                ' pass.
                If UseDateRange AndAlso (StartDate.Date >= EndRange.Date) Then Exit Do

                Dim CanAdd As Boolean = False

                ' Weekend days are passed over without any test, so only Monday to Friday can be
                ' collected.
                If nextDay.DayOfWeek = DayOfWeek.Saturday Or nextDay.DayOfWeek = DayOfWeek.Sunday Then
                    nextDay = nextDay.AddDays(1)
                Else
                    ' Uses the same today, pickup-time, StartDate and StartRange filters as the
                    ' weekly branch.
                    Select Case nextDay.Date.CompareTo(localNow.Date)
                        Case Is < 0
                        Case 0
                            If StartDate.Date <> nextDay.Date Then
                                If UsePickupTime Then
                                    If Not nextDay.Date < StartRange.Date Then
                                        If localNow.TimeOfDay < PickupTime Then
                                            If Not nInstances.Contains(nextDay.Date) Then
                                                CanAdd = True
                                                nextDate = nextDay.Date
                                            End If
                                        End If
                                    End If
                                Else
                                    If Not nextDay.Date < StartRange.Date Then
                                        If Not nInstances.Contains(nextDay.Date) Then
                                            CanAdd = True
                                            nextDate = nextDay.Date
                                        End If
                                    End If
                                End If
                            End If
                        Case Is > 0
                            If StartDate.Date <> nextDay.Date Then
                                If Not nextDay.Date < StartRange.Date Then
                                    If Not nInstances.Contains(nextDay.Date) Then
                                        CanAdd = True
                                        nextDate = nextDay.Date
                                    End If
                                End If
                            End If
                    End Select

                    If CanAdd Then
                        If nextDate.Date >= localNow.Date Then
                            If EndDateRange.HasValue AndAlso EndDateRange.Value <> Date.MinValue AndAlso EndDateRange.Value < nextDate Then Exit Do
                            nInstances.Add(nextDate)
                        End If
                    End If
                    ' Increment the day for the next evaluation
                    nextDay = nextDay.AddDays(1)
                End If
            Loop
        ElseIf RecurrencePattern = RecurrencePatternType.NumericMonthly Then
            ' A zero month step is replaced by 1 and stored, because AddMonths(0) would never
            ' advance the walk.
            If _MonthFrequency = 0 Then _MonthFrequency = 1

            Do Until nInstances.Count >= NumberOfInstances
                If UseDateRange AndAlso (StartDate.Date >= EndRange.Date) Then Exit Do

                Dim CanAdd As Boolean = False

                If NumericDayNumber > Date.DaysInMonth(StartDate.Year, StartDate.Month) Then
                    StartDate = New DateTime(StartDate.Year, StartDate.Month, Date.DaysInMonth(StartDate.Year, StartDate.Month))
                Else
                    StartDate = New DateTime(StartDate.Year, StartDate.Month, NumericDayNumber)
                End If

                ' Unlike the daily and weekly branches, StartDate's own date may be emitted here.
                ' A candidate on today's date still needs the pickup time not to have passed.
                If StartDate.Date = localNow.Date Then
                    If UsePickupTime Then
                        If localNow.TimeOfDay < PickupTime Then
                            If Not StartDate.Date < StartRange.Date Then
                                If Not nInstances.Contains(StartDate.Date) Then
                                    CanAdd = True
                                    nextDate = StartDate.Date
                                End If
                            End If
                        End If
                    Else
                        If Not StartDate.Date < StartRange.Date Then
                            If Not nInstances.Contains(StartDate.Date) Then
                                CanAdd = True
                                nextDate = StartDate.Date
                            End If
                        End If
                    End If
                Else
                    If Not StartDate.Date < StartRange.Date Then
                        If Not nInstances.Contains(StartDate.Date) Then
                            CanAdd = True
                            nextDate = StartDate.Date
                        End If
                    End If
                End If

                If CanAdd Then

                    If nextDate.Date >= localNow.Date Then
                        ' The empty Then branch skips any candidate on or before the last run
                        ' date, so a month that has already run is not produced again.
                        If LastRunDate.HasValue AndAlso LastRunDate.Value.Date >= nextDate.Date Then
                        Else
                            If EndDateRange.HasValue AndAlso EndDateRange.Value <> Date.MinValue AndAlso EndDateRange.Value < nextDate Then
                                Exit Do
                            End If
                            nInstances.Add(nextDate)
                        End If
                    End If
                End If
                ' There is no Try in this branch, so an AddMonths past Date.MaxValue raises an
                ' exception out of NextOccurence.
                StartDate = StartDate.AddMonths(MonthFrequency)
            Loop
        ElseIf RecurrencePattern = RecurrencePatternType.SymbolicMonthly Then
            ' Goes through the property, so a zero month step is stored as 1 just as in the
            ' numeric branch.
            If MonthFrequency = 0 Then MonthFrequency = 1
            Try
                Do Until nInstances.Count >= NumberOfInstances
                    If UseDateRange AndAlso (StartDate.Date >= EndRange.Date) Then Exit Do

                    ' GetRelativeDay returns, in date order, every day of StartDate's month that
                    ' matches DayOfTheMonth.
                    Dim list As List(Of Date) = GetRelativeDay(StartDate) ' Days in current month of StartDate
                    ' A month with no match jumps to the label below, which moves on one step and
                    ' starts the loop again.
                    If list.Count = 0 Then GoTo Hack
                    Dim day As Date
                    ' The ordinal picks from the month's list. Last takes the final entry. With
                    ' DayOfTheMonth.Day the list holds days 1 to 4 plus the month's last day, so
                    ' First to Fourth mean days 1 to 4. If an index is beyond the list, the
                    ' exception ends the loop through the outer catch.
                    Select Case SymbolicDayNumber
                        Case DayNumber.First
                            day = list(0)
                        Case DayNumber.Second
                            day = list(1)
                        Case DayNumber.Third
                            day = list(2)
                        Case DayNumber.Fourth
                            day = list(3)
                        Case DayNumber.Last
                            day = list(list.Count - 1)
                    End Select
                    ' Day is now set with the actual symbolic instance in the target month
                    If day.Date < StartRange.Date Then  ' Check for early iteration
' Months whose chosen day is still before StartRange are skipped by advancing StartDate and
' re-evaluating.
Hack:
                        StartDate = StartDate.AddMonths(MonthFrequency)
                        Continue Do
                    End If

                    Dim CanAdd As Boolean = False
                    ' StartDate is advanced in every path below before CanAdd is tested, so each
                    ' pass examines exactly one month. When today's pickup time has already
                    ' passed, that month is abandoned.
                    If day.Date = localNow.Date Then   ' Check for instance being today
                        If UsePickupTime Then
                            If localNow.TimeOfDay < PickupTime Then
                                If Not nInstances.Contains(day.Date) Then
                                    CanAdd = True
                                    nextDate = day.Date
                                End If
                                StartDate = StartDate.AddMonths(MonthFrequency)
                            Else
                                StartDate = StartDate.AddMonths(MonthFrequency)
                                Continue Do ' go to next iteration of loop
                            End If
                        Else
                            If Not day.Date < StartRange.Date Then
                                If Not nInstances.Contains(day.Date) Then
                                    CanAdd = True
                                    nextDate = day.Date
                                End If
                            End If
                            StartDate = StartDate.AddMonths(MonthFrequency)
                        End If
                    Else
                        ' Instance date is not today
                        If Not nInstances.Contains(day.Date) Then
                            If Not day.Date < StartRange.Date Then
                                CanAdd = True
                                nextDate = day.Date
                            End If
                        End If
                        StartDate = StartDate.AddMonths(MonthFrequency)
                    End If
                    If CanAdd Then

                        ' Applies the same LastRunDate and EndDateRange rules as the numeric
                        ' monthly branch.
                        If nextDate.Date >= localNow.Date Then
                            If LastRunDate.HasValue AndAlso LastRunDate.Value.Date >= nextDate.Date Then
                            Else
                                If EndDateRange.HasValue AndAlso EndDateRange.Value <> Date.MinValue AndAlso EndDateRange.Value < nextDate Then
                                    Exit Do
                                End If
                                nInstances.Add(nextDate)
                            End If
                        End If
                    End If
                Loop
            Catch ex As Exception

            End Try

        End If

        'Schedule Local Instances
        Dim tempList As List(Of ScheduleInstance) = New List(Of ScheduleInstance)
        ' Each collected date becomes a new instance with a fresh ID, owned by this schedule's ID.
        For Each instance As Date In nInstances
            If instance.Date >= localNow.Date Then
                Dim tempInstance As New ScheduleInstance
                tempInstance.ID = Guid.NewGuid
                tempInstance.ScheduleID = ID
                tempInstance.InstanceType = ScheduleItemType.Normal
                tempInstance.InstanceDate = instance

                tempInstance.UsePickupTime = UsePickupTime
                tempInstance.UseDueByTime = UseDueByTime
                ' A zero due-by time leaves the due time at the instance's midnight. Otherwise the
                ' date is combined with the time of day and marked Local. The pickup time is built
                ' below in the same way.
                If DueByTime = New TimeSpan Then
                    tempInstance.DueByTime = instance.Date
                Else
                    tempInstance.DueByTime = New DateTime(instance.Date.Year, instance.Date.Month, instance.Date.Day, DueByTime.Hours, DueByTime.Minutes, DueByTime.Seconds, DateTimeKind.Local)
                End If
                If PickupTime = New TimeSpan Then
                    tempInstance.PickupTime = instance.Date
                Else
                    tempInstance.PickupTime = New DateTime(instance.Date.Year, instance.Date.Month, instance.Date.Day, PickupTime.Hours, PickupTime.Minutes, PickupTime.Seconds, DateTimeKind.Local)
                End If

                ' Compares against today's midnight, so only instances on earlier days are
                ' dropped, and one later today is kept.
                If tempInstance.PickupTime < localNow.Date Then Continue For

                ' The originals are recorded before exceptions are applied, which keeps matching
                ' stable: an exception saved with OriginalPickupTime 08:00 on a given day still
                ' matches that day's generated 08:00 instance.
                tempInstance.OriginalDueByTime = tempInstance.DueByTime
                tempInstance.OriginalPickupTime = tempInstance.PickupTime
                ' Find returns the first match only, and DateTime equality compares ticks whatever
                ' the Kind. Deleted drops the instance. Modified replaces both times but keeps
                ' InstanceDate. Any other type leaves the instance as generated.
                Dim Exception As ScheduleInstance = ScheduleExceptions.Find(Function(c As ScheduleInstance) c.OriginalPickupTime = tempInstance.PickupTime)
                If Exception IsNot Nothing Then
                    If Exception.InstanceType = ScheduleItemType.Deleted Then Continue For

                    If Exception.InstanceType = ScheduleItemType.Modified Then
                        tempInstance.DueByTime = Exception.DueByTime
                        tempInstance.PickupTime = Exception.PickupTime
                    End If
                End If

                ' EndRange is inclusive: an instance dated on EndRange is kept, and one on the
                ' next day is dropped.
                If UseDateRange AndAlso instance.Date > EndRange.Date Then Continue For

                tempList.Add(tempInstance)
            End If
        Next

        Return tempList
    End Function
    ''' <summary>
    ''' Starting from LastRunDate, or from StartRange when there has been no run, asks for 1, then
    ''' 2, then 3 instances and so on, with an absolute start. It stops when the last instance falls
    ''' on or after the system's Today, or when fewer come back than were asked for. With
    ''' occurrences at D+1, D+3 and D+5, where only D+5 is not in the past, the counts 1, 2 and 3
    ''' return D+1, D+3 and finally D+5. The result is Date.MinValue if no instance is returned.
    ''' </summary>
    Public Function LastDayInCurrentCycle() As Date
        Dim valueDate As Date
        If LastRunDate.HasValue Then
            valueDate = LastRunDate.Value
        Else
            valueDate = StartRange
        End If
        Dim instances As List(Of ScheduleInstance)
        Dim day As Date
        Dim instanceCount As Integer = 1
        Do
            ' The start is passed as StartDateRange, so NextOccurence relabels it as UTC before
            ' converting it into the schedule's zone.
            instances = Me.NextOccurence(valueDate, instanceCount, True)
            If instances.Count = 0 Then Exit Do
            day = instances(instances.Count - 1).InstanceDate

            If day >= Today Or instances.Count < instanceCount Then
                Exit Do
            Else
                instanceCount += 1
            End If
        Loop

        Return day

    End Function
    ''' <summary>
    ''' Matches on exact OriginalPickupTime ticks against the first matching exception, and reports
    ''' True only when that exception has type Deleted.
    ''' </summary>
    Public Function IsDeletedInstance(ByVal PickupTime As Date) As Boolean
        Dim Excep As ScheduleInstance = ScheduleExceptions.Find(Function(c As ScheduleInstance) c.OriginalPickupTime = PickupTime)
        If Excep IsNot Nothing Then
            If Excep.InstanceType = ScheduleItemType.Deleted Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    Private Function GetRelativeDay(ByVal localLastDate As Date) As List(Of Date)
        ' Starts at the 1st of the month and keeps the input's time of day, so the returned dates
        ' carry that time as well.
        Dim tempDate As New Date(localLastDate.Year, localLastDate.Month, 1, localLastDate.Hour, localLastDate.Minute, localLastDate.Second, localLastDate.Millisecond)
        Dim days As List(Of Date) = New List(Of Date)
        While tempDate.Day <= Date.DaysInMonth(localLastDate.Year, localLastDate.Month)
            Select Case Me.DayOfTheMonth
                Case DayOfTheMonth.Day
                    ' For the Day setting the list holds days 1 to 4 plus the last day: a 30-day
                    ' month gives 1, 2, 3, 4 and 30.
                    If tempDate.Day <= 4 Then
                        days.Add(tempDate)
                    ElseIf tempDate.Day = Date.DaysInMonth(tempDate.Year, tempDate.Month) Then
                        days.Add(tempDate)
                    End If
                Case DayOfTheMonth.Weekday
                    If tempDate.DayOfWeek <> DayOfWeek.Saturday And tempDate.DayOfWeek <> DayOfWeek.Sunday Then days.Add(tempDate)
                Case DayOfTheMonth.WeekendDay
                    If tempDate.DayOfWeek = DayOfWeek.Saturday Or tempDate.DayOfWeek = DayOfWeek.Sunday Then days.Add(tempDate)
                Case DayOfTheMonth.Sunday
                    If tempDate.DayOfWeek = DayOfWeek.Sunday Then days.Add(tempDate)
                Case DayOfTheMonth.Monday
                    If tempDate.DayOfWeek = DayOfWeek.Monday Then days.Add(tempDate)
                Case DayOfTheMonth.Tuesday
                    If tempDate.DayOfWeek = DayOfWeek.Tuesday Then days.Add(tempDate)
                Case DayOfTheMonth.Wednesday
                    If tempDate.DayOfWeek = DayOfWeek.Wednesday Then days.Add(tempDate)
                Case DayOfTheMonth.Thursday
                    If tempDate.DayOfWeek = DayOfWeek.Thursday Then days.Add(tempDate)
                Case DayOfTheMonth.Friday
                    If tempDate.DayOfWeek = DayOfWeek.Friday Then days.Add(tempDate)
                Case DayOfTheMonth.Saturday
                    If tempDate.DayOfWeek = DayOfWeek.Saturday Then days.Add(tempDate)
            End Select
            ' This exit must come before AddDays. Stepping past the last day would land on the
            ' next month's 1st, which still passes the While test and would make the walk run
            ' without end.
            If tempDate.Day = Date.DaysInMonth(localLastDate.Year, localLastDate.Month) Then Exit While
            tempDate = tempDate.AddDays(1)
        End While
        Return days
    End Function
    ''' <summary>
    ''' Maps a System.DayOfWeek value onto the DayOfTheWeek flags and tests it with a bitwise And.
    ''' With ScheduledDays set to Monday Or Wednesday, Wednesday gives True and Tuesday gives False.
    ''' </summary>
    Private Function DayOfWeekValue(ByVal DayVal As DayOfWeek, ByVal Days As DayOfTheWeek) As Boolean
        Dim TempValue As DayOfTheWeek
        Select Case DayVal
            Case DayOfWeek.Sunday
                TempValue = DayOfTheWeek.Sunday
            Case DayOfWeek.Monday
                TempValue = DayOfTheWeek.Monday
            Case DayOfWeek.Tuesday
                TempValue = DayOfTheWeek.Tuesday
            Case DayOfWeek.Wednesday
                TempValue = DayOfTheWeek.Wednesday
            Case DayOfWeek.Thursday
                TempValue = DayOfTheWeek.Thursday
            Case DayOfWeek.Friday
                TempValue = DayOfTheWeek.Friday
            Case DayOfWeek.Saturday
                TempValue = DayOfTheWeek.Saturday
        End Select
        Return ((Days And TempValue) = TempValue)
    End Function
    Public Overloads Function ToString(ByVal startingVerb As String) As String
        ' The verb stays in the field, so later plain ToString calls keep using it until another
        ' verb is supplied.
        descriptionStartingVerb = startingVerb
        Return Me.ToString
    End Function
    Public Overrides Function ToString() As String
        ' VB string equality treats Nothing as empty, so an unset verb also falls back to
        ' "Occurs", and that default is stored.
        If descriptionStartingVerb = String.Empty Then descriptionStartingVerb = "Occurs"
        Dim descriptionFormatted As String = ""

        ' Pattern
        Dim frequencyString As String = ""
        Dim every As String = ""
        If RecurrencePattern = RecurrencePatternType.Daily Then
            ' Gives "every day" for a Frequency of 1 and "every 3 days " for 3. Stray doubled
            ' spaces are collapsed at the end of the method.
            If Frequency = 1 Then
                frequencyString += "day"
            Else
                frequencyString += CStr(Frequency) + " days "
            End If
            every = " every "
        ElseIf RecurrencePattern = RecurrencePatternType.Weekly Then
            If Frequency = 1 Then
                Dim tmpArray() As String
                Dim days As DayOfTheWeek = ScheduledDays
                ' The enum's general format names the set days as a comma-separated list. A single
                ' day name is at most 9 characters long, so a longer string means more than one
                ' day.
                frequencyString = CType(days, [Enum]).ToString("G")
                tmpArray = frequencyString.Split(","c)
                If frequencyString.Length > 9 Then
                    If tmpArray.Length > 2 Then
                        ' With three or more days, " and" goes after the last comma, as in
                        ' "Monday, Wednesday, and Friday". With two days, the single comma becomes
                        ' " and", as in "Monday and Friday".
                        frequencyString = frequencyString.Insert(frequencyString.LastIndexOf(",") + 1, " and")
                    Else
                        frequencyString = frequencyString.Replace(frequencyString.Substring(frequencyString.LastIndexOf(","), 1), " and")
                    End If
                End If
            Else
                Dim days As DayOfTheWeek = ScheduledDays
                frequencyString = CType(days, [Enum]).ToString("G")
                If frequencyString.Length > 9 Then
                    frequencyString = frequencyString.Insert(frequencyString.LastIndexOf(",") + 1, " and")
                End If
                ' For multi-week schedules " and" is always placed after the last comma, whatever
                ' the day count, before the week count is prefixed.
                frequencyString = CStr(Frequency) + " weeks on " + frequencyString
            End If
            every = " every "
        ElseIf RecurrencePattern = RecurrencePatternType.Weekdays Then
            frequencyString = " weekday"
            every = " every "
        ElseIf RecurrencePattern = RecurrencePatternType.NumericMonthly Then
            ' Reads as, for example, "day 15 of every 2 month". NumericDayNumber reports a stored
            ' zero as 1.
            frequencyString = " day " + NumericDayNumber.ToString + " of every " + CStr(MonthFrequency) + " month"
        ElseIf RecurrencePattern = RecurrencePatternType.SymbolicMonthly Then
            frequencyString = GetDayNumberString(SymbolicDayNumber) + " " + GetDayOfTheMonthString(DayOfTheMonth) + " of every " + CStr(MonthFrequency) + " month"
            every = " the "
        End If

        ' Effective Start and End dates
        Dim isExpired As String = ""
        ' Short dates use the current culture's format. The expiry note compares EndRange with the
        ' system's local Today.
        Dim effectiveDate As String = StartRange.ToShortDateString
        If UseDateRange Then
            effectiveDate = effectiveDate + " through " + EndRange.ToShortDateString + " "
            If EndRange.Date < Today.Date Then isExpired = " (Expired on " + EndRange.ToShortDateString + ")"
        End If

        Dim formattedPickupTime As String = ""
        Dim period As String
        Dim stringHour As Integer

        ' Pickup Time
        If UsePickupTime Then
            ' Converts to a 12-hour clock: hour 0 becomes 12 AM, 12 stays 12 PM and 13 becomes 1
            ' PM, so 13:05 prints as "1:05 PM".
            stringHour = PickupTime.Hours
            period = "AM"
            If stringHour > 11 Then period = "PM"
            If stringHour > 12 Then stringHour = stringHour - 12
            If stringHour = 0 Then stringHour = 12
            formattedPickupTime = String.Format("{0:D}:{1:0#} {2}", stringHour, PickupTime.Minutes, period)
        End If
        Dim includePickupTime As String
        If UsePickupTime Then
            includePickupTime = " picked up by " + formattedPickupTime
        Else
            includePickupTime = ""
        End If

        ' Due by Time
        If UseDueByTime Then
            stringHour = DueByTime.Hours
            period = "AM"
            If stringHour > 11 Then period = "PM"
            If stringHour > 12 Then stringHour = stringHour - 12
            If stringHour = 0 Then stringHour = 12
            ' Reusing formattedPickupTime for the due time is harmless, because the pickup wording
            ' was already copied into includePickupTime above.
            formattedPickupTime = String.Format("{0:D}:{1:0#} {2}", stringHour, DueByTime.Minutes, period)
        End If
        Dim includeDueTime As String = ""
        If UseDueByTime Then
            If UsePickupTime Then
                includeDueTime = " and delivered by " + formattedPickupTime
            Else
                includeDueTime = " delivered by " + formattedPickupTime
            End If
        End If


        descriptionFormatted = descriptionStartingVerb + every + frequencyString + " effective " + effectiveDate + includePickupTime + includeDueTime + isExpired

        ' A single pass joins the doubled spaces left where pieces meet, such as "2 days "
        ' followed by " effective".
        descriptionFormatted = descriptionFormatted.Replace("  ", " ")

        Return descriptionFormatted
    End Function
    ''' <summary>
    ''' Any DayNumber value without a case gives an empty string.
    ''' </summary>
    Public Function GetDayNumberString(ByVal day As DayNumber) As String
        Dim tmpString As String = ""
        Select Case day
            Case DayNumber.First
                tmpString = "first"
            Case DayNumber.Second
                tmpString = "second"
            Case DayNumber.Third
                tmpString = "third"
            Case DayNumber.Fourth
                tmpString = "fourth"
            Case DayNumber.Last
                tmpString = "last"
        End Select
        Return tmpString
    End Function
    ''' <summary>
    ''' Any DayOfTheMonth value without a case gives an empty string, which leaves a gap in the
    ''' symbolic monthly description.
    ''' </summary>
    Public Function GetDayOfTheMonthString(ByVal day As DayOfTheMonth) As String
        Dim tmpString As String = ""
        Select Case day
            Case DayOfTheMonth.Day
                tmpString = "day"
            Case DayOfTheMonth.Weekday
                tmpString = "weekday"
            Case DayOfTheMonth.WeekendDay
                tmpString = "weekend day"
            Case DayOfTheMonth.Sunday
                tmpString = "Sunday"
            Case DayOfTheMonth.Monday
                tmpString = "Monday"
            Case DayOfTheMonth.Tuesday
                tmpString = "Tuesday"
            Case DayOfTheMonth.Wednesday
                tmpString = "Wednesday"
            Case DayOfTheMonth.Thursday
                tmpString = "Thursday"
            Case DayOfTheMonth.Friday
                tmpString = "Friday"
            Case DayOfTheMonth.Saturday
                tmpString = "Saturday"
        End Select
        Return tmpString
    End Function

#End Region

End Class
