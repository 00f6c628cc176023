''' <summary>
''' One recurring schedule: its pattern, date range, times of day and exceptions, with the code that
''' expands it into dated instances and describes it in English. Occurrence dates are worked out in
''' the zone held by TimeZoneData. Being Serializable also carries private working fields such as
''' the description verb and the last computed "now".
''' </summary>
<Serializable>
Public Class Schedule
#Region " Primary Properties "
	Public Property ID() As Guid
	Public Property IsNew() As Boolean
	Private TimeZoneData As TimeZoneInfo
	Public Property TimeZoneDataString() As String
		Get
			' XML serialization reaches the time zone only through this string, since TimeZoneData
			' is private. FromSerializedString throws on text it cannot parse.
			Return TimeZoneData.ToSerializedString
		End Get
		Set
			TimeZoneData = TimeZoneInfo.FromSerializedString(Value)
		End Set
	End Property

	Public Property LastRunDate() As Nullable(Of DateTime)
    Public Property RecurrencePattern() As RecurrencePatternType
    Public Property Frequency() As Integer
    Public Property MonthFrequency() As Integer
    Public Property SymbolicDayNumber() As DayNumber
    Public Property NumericDayNumber() As Integer
        Get
            ' Zero reads as day 1, and the getter stores that value, so reading the property
            ' changes the field.
            If _NumericDayNumber = 0 Then
                _NumericDayNumber = 1
            End If
            Return _NumericDayNumber
        End Get
        Set
            _NumericDayNumber = Value
        End Set
    End Property
    Public Property DayOfTheMonth() As DayOfTheMonth
    Public Property ScheduledDays() As DayOfTheWeek

    Public Property UsePickupTime() As Boolean

    ''' <summary>
    ''' XmlIgnore leaves PickupTimeMinutes as the only serialized form of this value.
    ''' </summary>
    <Xml.Serialization.XmlIgnore>
    Public Property PickupTime() As TimeSpan
        Get
            Return New TimeSpan(0, PickupTimeMinutes, 0)
        End Get
        Set
            ' Only whole minutes are kept. 8:30:40 is 510.67 minutes, stored as 511, and reads
            ' back as 8:31. Convert.ToInt32 rounds halves to even, so 8:30:30 becomes 510 while
            ' 8:31:30 becomes 512.
            PickupTimeMinutes = Convert.ToInt32(Value.TotalMinutes)
        End Set
    End Property

    Public Property PickupTimeMinutes() As Integer
    Public Property UseDateRange() As Boolean
    Public Property StartRange() As DateTime
    Public Property EndRange() As DateTime
    Public Property UseDueByTime() As Boolean

    Public Property DueByTime() As TimeSpan
        Get
            Return New TimeSpan(0, DueByTimeMinutes, 0)
        End Get
        Set
            ' Uses the same whole-minute rounding as PickupTime.
            DueByTimeMinutes = Convert.ToInt32(Value.TotalMinutes)
        End Set
	End Property

	Public Property DueByTimeMinutes() As Integer

	Public Property ScheduleExceptions() As List(Of ScheduleInstance)
    Public Property LastModified() As DateTime
	Public Property LastModifiedBy() As Guid
	Public Property SyncVersion As Long
#End Region

#Region " Methods "
    ''' <summary>
    ''' Returns up to numberOfInstances instances in ascending date order, with dates in the
    ''' schedule's zone. A supplied startDateRange overrides LastRunDate. Without one, the search
    ''' starts from LastRunDate or, if the schedule has never run, from StartRange. Deleted
    ''' exceptions are removed, and Modified ones replace the pickup and due-by times.
    ''' </summary>
    Public Function NextOccurence(startDateRange As DateTime?, numberOfInstances As Integer, Optional ByVal startDateAbsolute As Boolean = False, Optional endDateRange As DateTime? = Nothing) As List(Of ScheduleInstance)
        Dim searchStartDate As DateTime
        Dim nominalStartDate As DateTime
        Dim theFutureDate As DateTime
        Dim returnDate As DateTime
        Dim nominalNextInstance As DateTime

        ' Restores an empty list if the property was set to Nothing, so the exception lookups
        ' below always have a list to search.
        If ScheduleExceptions Is Nothing Then
            ScheduleExceptions = New List(Of ScheduleInstance)
        End If

        Dim returnList As New List(Of DateTime)
        If startDateRange.HasValue AndAlso startDateRange.Value <> New DateTime() Then
            ' SpecifyKind only relabels the value, so a local time passed in is read as if it were
            ' UTC.
            startDateRange = DateTime.SpecifyKind(startDateRange.Value, DateTimeKind.Utc)
            ' this is a request for the next scheduled instance after the supplied date regardless of the last run date
            ' calculate the next scheduled day after StartDateRange
            searchStartDate = TimeZoneInfo.ConvertTimeFromUtc(startDateRange.Value, TimeZoneData)
        Else
            ' A LastRunDate equal to DateTime's default value counts as never run.
            If Not LastRunDate.HasValue Or (LastRunDate.HasValue AndAlso LastRunDate.Value = New DateTime()) Then
                ' never run
                ' calculate the next scheduled day after the start date
                StartRange = DateTime.SpecifyKind(StartRange, DateTimeKind.Utc)
                ' Searching from the day before StartRange lets StartRange itself qualify, because
                ' the daily, weekly and weekday patterns reject the date equal to searchStartDate.
                ' The SpecifyKind call above also rewrites the Kind of the StartRange property
                ' itself.
                searchStartDate = TimeZoneInfo.ConvertTimeFromUtc(StartRange.AddDays(-1), TimeZoneData)
                If UsePickupTime Then
                    searchStartDate = New DateTime(searchStartDate.Year, searchStartDate.Month, searchStartDate.Day, PickupTime.Hours, PickupTime.Minutes, PickupTime.Seconds, PickupTime.Milliseconds)
                Else
                    searchStartDate = New DateTime(searchStartDate.Year, searchStartDate.Month, searchStartDate.Day, 0, 0, 0, 0)
                End If
            Else
                ' The historical way
                If LastRunDate.Value.Kind = DateTimeKind.Utc Then
                    searchStartDate = TimeZoneInfo.ConvertTimeFromUtc(LastRunDate.Value, TimeZoneData)
                Else
                    ' A non-UTC LastRunDate is taken to be already in the schedule's zone and is
                    ' used unconverted.
                    searchStartDate = LastRunDate.Value
                End If
            End If
        End If
        If Not startDateAbsolute Then
            ' utcNow and localNow are instance fields, not locals, so each call overwrites the
            ' values the previous call left.
            utcNow = DateTime.UtcNow
            localNow = TimeZoneInfo.ConvertTimeFromUtc(utcNow, TimeZoneData)
        Else
            ' With startDateAbsolute, "now" becomes the search start, so dates between it and the
            ' real clock are still returned. LastDayInCurrentCycle relies on this to walk through
            ' past cycles.
            utcNow = searchStartDate
            localNow = searchStartDate
        End If
        If RecurrencePattern = RecurrencePatternType.Daily Then
            ' Zero is read as every day, and the property itself is overwritten, so computing
            ' dates changes the object.
            If Frequency = 0 Then
                Frequency = 1
            End If
            ' The daily cadence is counted from the search start's local date. With Frequency 2
            ' the candidates are start + 2, start + 4, and so on, subject to the checks below.
            Dim currentDailyDate As Date = searchStartDate.Date
            While returnList.Count < numberOfInstances
                ' Check that we haven't passed the end of the schedule range
                If UseDateRange AndAlso searchStartDate.Date >= EndRange.Date Then
                    Exit While
                End If

                Dim includeVal As Boolean = False
                If searchStartDate.Date < currentDailyDate Then
                    If UsePickupTime Then
                        If currentDailyDate >= StartRange.Date AndAlso (currentDailyDate > localNow.Date OrElse localNow.TimeOfDay < PickupTime) Then
                            ' searchstartdate is before daily date
                            ' StartRange is before daily date
                            ' localnow is before pickuptime
                            ' therefore should be included unless already on list
                            If Not returnList.Contains(searchStartDate.Date) Then
                                includeVal = True
                            End If
                        End If
                    Else
                        If currentDailyDate >= StartRange.Date Then
                            If Not returnList.Contains(searchStartDate.Date) Then
                                includeVal = True
                            End If
                        End If
                    End If
                End If
                If includeVal Then
                    nominalNextInstance = currentDailyDate
                    If nominalNextInstance.Date >= localNow.Date Then
                        ' A default DateTime in endDateRange means no upper limit. Otherwise the
                        ' first candidate past it ends the search, because candidates arrive in
                        ' ascending order.
                        If endDateRange.HasValue AndAlso endDateRange.Value <> New DateTime() Then
                            If endDateRange.Value < currentDailyDate Then
                                Exit While
                            End If
                        End If
                        returnList.Add(currentDailyDate)
                    End If
                End If
                ' AddDays throws once the date would pass DateTime.MaxValue; the catch ends the
                ' loop with the dates already gathered.
                Try
                    currentDailyDate = currentDailyDate.AddDays(Frequency)
                Catch
                    Exit While
                End Try
            End While

        ElseIf RecurrencePattern = RecurrencePatternType.Weekly Then
            Dim wkFreq As Integer
            If Integer.TryParse(Frequency.ToString(), wkFreq) = False Then wkFreq = 1
            ' Zero is read as every week. Unlike the daily and monthly patterns, the Frequency
            ' property is left unchanged here.
            If wkFreq = 0 Then wkFreq = 1
            Dim currentDate As DateTime = searchStartDate
            ' Any exception inside the weekly loop, including AddDays overflow, is swallowed, and
            ' the dates found so far are kept.
            Try
                While returnList.Count < numberOfInstances
                    'check that we haven't passed the end of the schedule range
                    If Me.UseDateRange AndAlso currentDate.Date >= Me.EndRange.Date Then
                        Exit While
                    End If

                    returnDate = New DateTime
                    Dim weekCounter As Integer

                    For weekCounter = 0 To 6
                        'we start looking in the current week
                        If weekCounter > 0 And currentDate.AddDays(weekCounter).DayOfWeek = DayOfWeek.Sunday Then
                            'week goes from sunday-saturday, so if we get to sunday or past (if a day is deleted) give up
                            Exit For
                        End If
                        Dim includeCurrentScheduleDate As Boolean = False
                        'check if the weekday selected by this value is enabled in the schedule
                        If DayOfWeekValue(currentDate.AddDays(weekCounter).DayOfWeek, ScheduledDays) Then
                            'if the next instance has been hit, stop generating future days
                            If returnList.Count >= numberOfInstances Then
                                Exit For
                            End If

                            'check if it's time to do it yet. If not skip it
                            Select Case currentDate.AddDays(weekCounter).Date.CompareTo(localNow.Date)
                                Case Is < 0
                                    'the day is before now incrementing the week will allow the loop to continue checking forward
                                Case 0
                                    returnDate = currentDate.AddDays(weekCounter)
                                    If searchStartDate.Date <> returnDate.Date Then
                                        ' On today's date the instance counts only while the
                                        ' pickup time is still ahead in the schedule's zone.
                                        If UsePickupTime Then
                                            ' Is the past pickup time
                                            If localNow.TimeOfDay < PickupTime Then
                                                ' Not old news because pickup time is still in the future
                                                If returnDate.Date >= StartRange.Date Then
                                                    ' the range of per-day actions hasn't ended
                                                    If Not returnList.Contains(returnDate.Date) Then
                                                        ' not already in the list
                                                        includeCurrentScheduleDate = True
                                                        nominalNextInstance = returnDate.Date
                                                    End If
                                                End If
                                            End If
                                        Else
                                            ' if before pickup time and StartRange then skip over to the next day in the week
                                            ' This is situation when we have presumably already run this instance
                                            If returnDate.Date >= StartRange.Date Then
                                                ' the range of per-day actions hasn't ended
                                                If Not returnList.Contains(returnDate.Date) Then
                                                    ' not already in the list
                                                    includeCurrentScheduleDate = True
                                                    nominalNextInstance = returnDate.Date
                                                End If
                                            End If
                                        End If
                                    End If
                                Case Is > 0
                                    returnDate = currentDate.AddDays(weekCounter)
                                    If searchStartDate.Date <> returnDate.Date Then
                                        If returnDate.Date >= StartRange.Date Then
                                            ' the range of per-day actions hasn't ended
                                            If Not returnList.Contains(returnDate.Date) Then
                                                ' not already in the list
                                                includeCurrentScheduleDate = True
                                                nominalNextInstance = returnDate.Date
                                            End If
                                        End If
                                    End If
                            End Select
                        End If
                        If includeCurrentScheduleDate Then
                            If nominalNextInstance.Date >= localNow.Date Then
                                If endDateRange.HasValue AndAlso endDateRange.Value <> New DateTime() Then
                                    ' this value is supplied to limit the date range for determining
                                    ' when actions should be run
                                    If endDateRange.Value < nominalNextInstance Then
                                        ' we've determined all actions that have occurred so far, but
                                        ' not all actions that might have occurred, because this runDate
                                        ' given must process in order to establish the end of the time
                                        ' range that it defines. Otherwise, the executor will hit all
                                        ' the days in the past and never the current one
                                        Exit While
                                    End If
                                End If
                                returnList.Add(nominalNextInstance)
                            End If
                        End If
                    Next
                    'now increase the week to the next time the inner loop should start;
                    currentDate = currentDate.AddDays((7 * wkFreq) - currentDate.DayOfWeek)
                End While
            Catch ex As Exception

            End Try
            theFutureDate = currentDate
        ElseIf RecurrencePattern = RecurrencePatternType.Weekdays Then
            'shortcut for weekdays
            'if it's a weekday set it to occur next on the next day
            'if the next day is a weekend shift it to the next workday
            Dim currentDate As DateTime = searchStartDate
            While returnList.Count < numberOfInstances
                'check that we haven't passed the end of the schedule range
                If UseDateRange AndAlso searchStartDate.Date >= EndRange.Date Then
                    Exit While
                End If
                Dim includeCurrentScheduleDate As Boolean = False
                'check if iteration ran into a weekend, and fix it
                If Culture.IsWeekend(currentDate) Then
                    'if it's a weekend, shift the currentDate to Monday, regardless
                    currentDate = currentDate.AddDays(1)
                    ' Continue skips the increment at the bottom of the loop, so the date advances
                    ' exactly once per weekend day. Weekend days never count toward
                    ' numberOfInstances.
                    Continue While
                Else
                    ' As in the weekly pattern, today counts only if the pickup time is still
                    ' ahead, and later dates count from StartRange onward.
                    If Date.Compare(currentDate.Date, localNow.Date) = 0 Then
                        If searchStartDate.Date <> currentDate.Date Then
                            If UsePickupTime Then
                                ' Is the past pickup time
                                If currentDate.Date >= StartRange.Date Then
                                    ' the range of per-day actions hasn't ended
                                    If localNow.TimeOfDay < PickupTime Then
                                        ' Not old news because pickup time is still in the future
                                        If Not returnList.Contains(currentDate.Date) Then
                                            ' not already in the list
                                            includeCurrentScheduleDate = True
                                            nominalStartDate = currentDate.Date
                                        End If
                                    End If
                                End If
                            Else
                                ' if before pickup time and StartRange then skip over to the next day in the week
                                ' This is situation when we have presumably already run this instance
                                If currentDate.Date >= StartRange.Date Then
                                    ' the range of per-day actions hasn't ended
                                    If Not returnList.Contains(currentDate.Date) Then
                                        ' not already in the list
                                        includeCurrentScheduleDate = True
                                        nominalStartDate = currentDate.Date
                                    End If
                                End If
                            End If
                        End If
                    Else
                        If searchStartDate.Date <> currentDate.Date Then
                            If currentDate.Date >= StartRange.Date Then
                                ' the range of per-day actions hasn't ended
                                If Not returnList.Contains(currentDate.Date) Then
                                    ' not already in the list
                                    includeCurrentScheduleDate = True
                                    nominalStartDate = currentDate.Date
                                End If
                            End If
                        End If
                    End If
                    If includeCurrentScheduleDate Then
                        If nominalStartDate.Date >= localNow.Date Then
                            If endDateRange.HasValue AndAlso endDateRange.Value <> New DateTime() Then
                                ' this value is supplied to limit the date range for determining
                                ' when actions should be run
                                If endDateRange.Value < nominalStartDate Then
                                    ' we've determined all actions that have occurred so far, but
                                    ' not all actions that might have occurred, because this runDate
                                    ' given must process in order to establish the end of the time
                                    ' range that it defines. Otherwise, the executor will hit all
                                    ' the days in the past and never the current one
                                    Exit While
                                End If
                            End If
                            returnList.Add(nominalStartDate)
                        End If
                    End If
                End If
                'increment the current date
                currentDate = currentDate.AddDays(1)
            End While
        ElseIf RecurrencePattern = RecurrencePatternType.NumericMonthly Then
            ' Zero becomes 1 and is written back to the property.
            If MonthFrequency = 0 Then
                MonthFrequency = 1
            End If
            While returnList.Count < numberOfInstances
                'check that we haven't passed the end of the schedule range
                If UseDateRange AndAlso searchStartDate.Date >= EndRange.Date Then
                    Exit While
                End If
                Dim includeCurrentScheduleDate = False
                'check if day exceeds day range of month
                If NumericDayNumber > DateTime.DaysInMonth(searchStartDate.Year, searchStartDate.Month) Then
                    searchStartDate = New DateTime(searchStartDate.Year, searchStartDate.Month, DateTime.DaysInMonth(searchStartDate.Year, searchStartDate.Month))
                Else
                    searchStartDate = New DateTime(searchStartDate.Year, searchStartDate.Month, NumericDayNumber)
                End If
                If searchStartDate.Date = localNow.Date Then
                    If UsePickupTime Then
                        If localNow.TimeOfDay < PickupTime Then
                            If searchStartDate.Date >= StartRange.Date Then
                                If Not returnList.Contains(searchStartDate.Date) Then
                                    includeCurrentScheduleDate = True
                                    returnDate = searchStartDate.Date
                                End If
                            End If
                        End If
                    Else
                        If searchStartDate.Date >= StartRange.Date Then
                            If Not returnList.Contains(searchStartDate.Date) Then
                                includeCurrentScheduleDate = True
                                returnDate = searchStartDate.Date
                            End If
                        End If
                    End If
                Else
                    If searchStartDate.Date >= StartRange.Date Then
                        If Not returnList.Contains(searchStartDate.Date) Then
                            includeCurrentScheduleDate = True
                            returnDate = searchStartDate.Date
                        End If
                    End If
                End If
                If includeCurrentScheduleDate Then
                    If returnDate.Date >= localNow.Date Then
                        ' Dates on or before LastRunDate's date are dropped even when an explicit
                        ' start was supplied, so a run already made is not offered again.
                        If LastRunDate.HasValue AndAlso LastRunDate.Value.Date >= returnDate.Date Then
                            'for DST already run
                        Else
                            If endDateRange.HasValue AndAlso endDateRange.Value <> New DateTime() Then
                                ' this value is supplied to limit the date range for determining
                                ' when actions should be run
                                If endDateRange.Value < returnDate Then
                                    ' we've determined all actions that have occurred so far, but
                                    ' not all actions that might have occurred, because this runDate
                                    ' given must process in order to establish the end of the time
                                    ' range that it defines. Otherwise, the executor will hit all
                                    ' the days in the past and never the current one
                                    Exit While
                                End If
                            End If
                            returnList.Add(returnDate)
                        End If
                    End If
                End If
                Try
                    ' AddMonths throws when the result would fall outside DateTime's range.
                    searchStartDate = searchStartDate.AddMonths(MonthFrequency)
                Catch ex As Exception
                    'prevents the loop from stalling when an erroneous frequency is selected
                    Exit While
                End Try
            End While
        ElseIf RecurrencePattern = RecurrencePatternType.SymbolicMonthly Then
            'this is a monthly setting where the day of the month is determined by 
            'a setting which applicable each occurrence of that day in the month

            'this setting runs during the first response to match the
            'the relative date. On the first Monday, on the last Tuesday, for example
            'how it works:
            'take the next month (or this month if necessary), and check for the occurrence(first, second, third, fourth, last)
            'of a day in the month that matches the relative day(Monday, Tuesday, Wednesday, etc.)
            'check if we're on or after the first day, and if we're at the end of the month, use the last day
            If MonthFrequency = 0 Then
                MonthFrequency = 1
            End If
            Try
                While returnList.Count < numberOfInstances
                    'check that we haven't passed the end of the schedule range
                    If UseDateRange AndAlso searchStartDate.Date >= EndRange.Date Then
                        Exit While
                    End If

                    'get a day and increase the month value to the next time the inner loop should start;
                    Dim daysofthismonth As List(Of DateTime) = GetRelativeDay(searchStartDate)
                    ' An empty list means no day in the month fits DayOfTheMonth. The pass moves
                    ' on one cycle instead of indexing into the empty list.
                    If daysofthismonth.Count = 0 Then
                        searchStartDate = searchStartDate.AddMonths(MonthFrequency)
                        Continue While
                    End If
                    Select Case SymbolicDayNumber
                        Case DayNumber.First
                            ' For DayOfTheMonth.Day the list holds days 1 to 4 plus the month's
                            ' last day. First through Fourth therefore pick days 1 to 4, and Last
                            ' picks the final day; February 2023 gives 1, 2, 3, 4, 28.
                            nominalNextInstance = daysofthismonth(0)
                        Case DayNumber.Second
                            nominalNextInstance = daysofthismonth(1)
                        Case DayNumber.Third
                            nominalNextInstance = daysofthismonth(2)
                        Case DayNumber.Fourth
                            nominalNextInstance = daysofthismonth(3)
                        Case DayNumber.Last
                            nominalNextInstance = daysofthismonth(daysofthismonth.Count - 1)
                    End Select

                    'check if the selected day this month is before the start of the range
                    If nominalNextInstance.Date < StartRange.Date Then
                        searchStartDate = searchStartDate.AddMonths(MonthFrequency)
                        Continue While
                    End If

                    Dim includeCurrentScheduleDate = False
                    ' run if the days are the same.
                    If nominalNextInstance.Date = localNow.Date Then
                        If UsePickupTime Then
                            ' Is the past pickup time
                            If localNow.TimeOfDay < PickupTime Then
                                ' Not old news because pickup time is still in the future
                                If Not returnList.Contains(nominalNextInstance.Date) Then
                                    includeCurrentScheduleDate = True

                                    theFutureDate = nominalNextInstance.Date
                                End If
                                searchStartDate = searchStartDate.AddMonths(MonthFrequency)
                            Else
                                searchStartDate = searchStartDate.AddMonths(MonthFrequency)
                                Continue While
                            End If
                        Else
                            'if it's past due and not before pickup time, don't consider the item
                            If nominalNextInstance.Date >= StartRange.Date Then
                                ' adding this condition because in some cancel cases we get eaten 
                                if not returnList.Contains(nominalNextInstance.Date) Then
                                    includeCurrentScheduleDate = True
                                    theFutureDate = nominalNextInstance.Date
                                End If
                            End If
                            searchStartDate = searchStartDate.AddMonths(MonthFrequency)
                        End If
                    Else
                        If Not returnList.Contains(nominalNextInstance.Date) Then
                            If nominalNextInstance.Date >= StartRange.Date Then
                                includeCurrentScheduleDate = True
                                theFutureDate = nominalNextInstance.Date
                            End If
                        End If
                        searchStartDate = searchStartDate.AddMonths(MonthFrequency)
                    End If
                    If includeCurrentScheduleDate Then
                        If theFutureDate.Date >= localNow.Date Then
                            ' As in the numeric monthly case, dates on or before LastRunDate's
                            ' date are not returned.
                            If LastRunDate.HasValue AndAlso LastRunDate.Value.Date >= theFutureDate.Date Then
                                ' already run
                            Else
                                If endDateRange.HasValue AndAlso endDateRange.Value <> New DateTime() Then
                                    ' this value is supplied to limit the date range for determining
                                    ' when actions should be run
                                    If endDateRange.Value < theFutureDate Then
                                        ' we've determined all actions that have occurred so far, but
                                        ' not all actions that might have occurred, because this runDate
                                        ' given must process in order to establish the end of the time
                                        ' range that it defines. Otherwise, the executor will hit all
                                        ' the days in the past and never the current one
                                        Exit While
                                    End If
                                End If
                                returnList.Add(theFutureDate)
                            End If
                        End If
                    End If
                End While
            Catch ex As Exception

            End Try
        End If
        Dim returnListOfInstances As New List(Of ScheduleInstance)
        For Each scheduledDate In returnList
            ' Dates before the schedule zone's current date are dropped. Together with deletions
            ' and the EndRange cut, this can return fewer instances than requested.
            If scheduledDate.Date < localNow.Date Then
                'if trying to add an earlier date than the current date, skip it
                Continue For
            End If
            Dim instance As New ScheduleInstance
            ' A fresh Guid is issued on every call. Only instances matched to an exception keep a
            ' stable ID across calls.
            instance.ID = Guid.NewGuid
            instance.ScheduleID = ID
            instance.InstanceType = ScheduleItemType.Normal
            instance.InstanceDate = scheduledDate

            instance.UsePickupTime = UsePickupTime
            instance.UseDueByTime = UseDueByTime
            ' A zero DueByTime stands for midnight of the date. Otherwise the time is built on
            ' that date and marked Local.
            If DueByTime = New TimeSpan Then
                instance.DueByTime = scheduledDate.Date
            Else
                instance.DueByTime = New DateTime(scheduledDate.Date.Year, scheduledDate.Date.Month, scheduledDate.Date.Day, DueByTime.Hours, DueByTime.Minutes, DueByTime.Seconds, DateTimeKind.Local)
            End If
            If PickupTime = New TimeSpan Then
                instance.PickupTime = scheduledDate.Date
            Else
                instance.PickupTime = New DateTime(scheduledDate.Date.Year, scheduledDate.Date.Month, scheduledDate.Date.Day, PickupTime.Hours, PickupTime.Minutes, PickupTime.Seconds, DateTimeKind.Local)
            End If
            If instance.PickupTime >= localNow.Date Then
                'check for exceptions
                instance.OriginalPickupTime = instance.PickupTime
                instance.OriginalDueByTime = instance.DueByTime
                Dim exceptionInstance As ScheduleInstance = ScheduleExceptions.Find(Function(nextInstance)
                                                                                        ' Exceptions are matched on the exact date and time
                                                                                        ' of the generated pickup, so changing PickupTime
                                                                                        ' leaves existing exceptions unmatched. DateTime
                                                                                        ' equality compares ticks only and ignores Kind.
                                                                                        Return nextInstance.OriginalPickupTime = instance.PickupTime

                                                                                    End Function)
                If exceptionInstance IsNot Nothing Then
                    ' Any matched exception lends its ID. When its type is neither Deleted nor
                    ' Modified, the ID is the only thing that changes.
                    instance.ID = exceptionInstance.ID
                    ' A Deleted exception removes the date entirely.
                    If exceptionInstance.InstanceType = ScheduleItemType.Deleted Then
                        instance.InstanceType = ScheduleItemType.Deleted

                        'handle deleted exceptions
                        Continue For
                    ElseIf exceptionInstance.InstanceType = ScheduleItemType.Modified Then
                        instance.InstanceType = ScheduleItemType.Modified

                        instance.PickupTime = exceptionInstance.PickupTime
                        instance.DueByTime = exceptionInstance.DueByTime
                    End If
                End If
                ' Instances after EndRange are dropped here even when the loops above let them
                ' through.
                If UseDateRange AndAlso scheduledDate.Date > EndRange.Date Then
                    Continue For
                End If
                returnListOfInstances.Add(instance)
            End If
        Next
        Return returnListOfInstances
    End Function

    ''' <summary>
    ''' Returns the first occurrence on or after the machine's local date, counted from LastRunDate
    ''' or, if never run, from StartRange. It asks NextOccurence for 1, 2, 3 and more instances
    ''' until the last one reaches today. Each pass recomputes from scratch, so n passes generate
    ''' about n squared dates.
    ''' </summary>
    Public Function LastDayInCurrentCycle() As DateTime
        Dim startDate As DateTime
        If LastRunDate.HasValue Then
            startDate = LastRunDate.Value
        Else
            startDate = StartRange
        End If
        Dim instanceCount As Integer = 1
        Dim lastInstanceDate As DateTime
        Do
            Dim occurrences As List(Of ScheduleInstance) = NextOccurence(startDate, instanceCount, True, Nothing)
            ' A schedule with no instance left ends the walk with the last date found.
            If occurrences.Count = 0 Then Exit Do
            lastInstanceDate = occurrences.Item(occurrences.Count - 1).InstanceDate
            ' Getting fewer instances than asked means the schedule has ended. This also happens
            ' when a deleted exception or the date range drops one, which stops the walk early.
            If lastInstanceDate >= Today Or occurrences.Count < instanceCount Then
                Exit Do
            End If
            instanceCount += 1
        Loop
        Return lastInstanceDate

    End Function

    ''' <summary>
    ''' Inside this method the parameter shadows the PickupTime property. It matches on exact date
    ''' and time, the same key NextOccurence uses. ScheduleExceptions must not be Nothing here.
    ''' </summary>
    Public Function IsDeletedInstance(PickupTime As DateTime) As Boolean
        Dim exceptionInstance As ScheduleInstance = ScheduleExceptions.Find(Function(nextInstance)
                                                                                Return nextInstance.OriginalPickupTime = PickupTime
                                                                            End Function)
        If exceptionInstance IsNot Nothing Then
            If exceptionInstance.InstanceType = ScheduleItemType.Deleted Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    Private utcNow As DateTime
    Private localNow As DateTime

    ''' <summary>
    ''' Lists, in ascending order, every date in localLastDate's month that fits DayOfTheMonth. Each
    ''' date carries the input's time of day. The Day setting keeps days 1 to 4 and the last day, so
    ''' ordinal picks map directly to day numbers.
    ''' </summary>
    Private Function GetRelativeDay(localLastDate As DateTime) As List(Of DateTime)
        'creates a list of nominal days using the combination of DayOfTheMonth and Specified Date
        Dim currentDateInMonth As New DateTime(localLastDate.Year, localLastDate.Month, 1, localLastDate.Hour, localLastDate.Minute, localLastDate.Second, localLastDate.Millisecond)
        Dim nominalInstances As New List(Of DateTime)
        Do Until (currentDateInMonth.Day > DateTime.DaysInMonth(localLastDate.Year, localLastDate.Month))
            Select Case DayOfTheMonth
                Case DayOfTheMonth.Day
                    If currentDateInMonth.Day <= 4 Then
                        nominalInstances.Add(currentDateInMonth)
                    ElseIf currentDateInMonth.Day = DateTime.DaysInMonth(currentDateInMonth.Year, currentDateInMonth.Month) Then
                        nominalInstances.Add(currentDateInMonth)
                    End If
                Case DayOfTheMonth.Weekday
                    If Not Culture.IsWeekend(currentDateInMonth) Then
                        nominalInstances.Add(currentDateInMonth)
                    End If
                Case DayOfTheMonth.WeekendDay
                    If Culture.IsWeekend(currentDateInMonth) Then
                        nominalInstances.Add(currentDateInMonth)
                    End If
                Case DayOfTheMonth.Sunday
                    If currentDateInMonth.DayOfWeek = DayOfWeek.Sunday Then
                        nominalInstances.Add(currentDateInMonth)
                    End If
                Case DayOfTheMonth.Monday
                    If currentDateInMonth.DayOfWeek = DayOfWeek.Monday Then
                        nominalInstances.Add(currentDateInMonth)
                    End If
                Case DayOfTheMonth.Tuesday
                    If currentDateInMonth.DayOfWeek = DayOfWeek.Tuesday Then
                        nominalInstances.Add(currentDateInMonth)
                    End If
                Case DayOfTheMonth.Wednesday
                    If currentDateInMonth.DayOfWeek = DayOfWeek.Wednesday Then
                        nominalInstances.Add(currentDateInMonth)
                    End If
                Case DayOfTheMonth.Thursday
                    If currentDateInMonth.DayOfWeek = DayOfWeek.Thursday Then
                        nominalInstances.Add(currentDateInMonth)
                    End If
                Case DayOfTheMonth.Friday
                    If currentDateInMonth.DayOfWeek = DayOfWeek.Friday Then
                        nominalInstances.Add(currentDateInMonth)
                    End If
                Case DayOfTheMonth.Saturday
                    If currentDateInMonth.DayOfWeek = DayOfWeek.Saturday Then
                        nominalInstances.Add(currentDateInMonth)
                    End If
            End Select
            ' The loop exits here, on the last day, before AddDays could roll into the next month.
            If currentDateInMonth.Day = DateTime.DaysInMonth(localLastDate.Year, localLastDate.Month) Then
                Exit Do
            End If
            currentDateInMonth = currentDateInMonth.AddDays(1)
        Loop
        Return nominalInstances
    End Function

    Private Shared Function DayOfWeekValue(dayVal As DayOfWeek, days As DayOfTheWeek) As Boolean
        Dim dayNum As DayOfTheWeek
        Select Case dayVal
            Case DayOfWeek.Sunday
                dayNum = DayOfTheWeek.Sunday
            Case DayOfWeek.Monday
                dayNum = DayOfTheWeek.Monday
            Case DayOfWeek.Tuesday
                dayNum = DayOfTheWeek.Tuesday
            Case DayOfWeek.Wednesday
                dayNum = DayOfTheWeek.Wednesday
            Case DayOfWeek.Thursday
                dayNum = DayOfTheWeek.Thursday
            Case DayOfWeek.Friday
                dayNum = DayOfTheWeek.Friday
            Case DayOfWeek.Saturday
                dayNum = DayOfTheWeek.Saturday
        End Select
        ' True only when every bit of that day's flag is set in days.
        Return (days And dayNum) = dayNum
    End Function

    ''' <summary>
    ''' The verb is kept in a field, so later calls to the parameterless ToString reuse it until
    ''' another verb is set.
    ''' </summary>
    Public Overloads Function ToString(startingVerb As String) As String
        descriptionStartingVerb = startingVerb
        Return ToString()
    End Function
    Private descriptionStartingVerb As String
	Public Overrides Function ToString() As String
        ' The default verb is also written into the field.
        If String.IsNullOrEmpty(descriptionStartingVerb) Then
            descriptionStartingVerb = "Occurs"
        End If

        Dim recurrence As String = ""
        Dim middleString As String = ""

        If RecurrencePattern = RecurrencePatternType.Daily Then
            If Frequency = 1 Then
                recurrence &= "day"
            Else
                recurrence &= Frequency & " days "
            End If
			middleString = " every "
        ElseIf RecurrencePattern = RecurrencePatternType.Weekly Then
            If Frequency = 1 Then
                recurrence = ScheduledDays.ToString("G")
                ' With two days, the Replace below turns "Monday, Friday" into "Monday and
                ' Friday". Replace swaps every comma, so the count check keeps that branch to a
                ' single comma.
                Dim commaSep() As String = recurrence.Split(",")
                If recurrence.Length > 9 Then
                    ' legth of "Wedneday" is 9
                    'replace the last comma with and
                    If commaSep.Length > 2 Then
                        ' Three days: "Monday, Wednesday, Friday" becomes "Monday, Wednesday, and
                        ' Friday".
                        recurrence = recurrence.Insert(recurrence.LastIndexOf(",") + 1, " and")
                    Else
                        'two days selected
                        recurrence = recurrence.Replace(recurrence.Substring(recurrence.LastIndexOf(","), 1), " and")
                    End If
                End If
            Else
                recurrence = ScheduledDays.ToString("G")
                If recurrence.Length > 9 Then
                    ' Here the comma is kept even for two days, so "Monday, Friday" every 2 weeks
                    ' reads "2 weeks on Monday, and Friday".
                    recurrence = recurrence.Insert(recurrence.LastIndexOf(",") + 1, " and")
                End If
                recurrence = Frequency & " weeks on " & recurrence
            End If
			middleString = " every "
        ElseIf RecurrencePattern = RecurrencePatternType.Weekdays Then
            recurrence = " weekday"
			middleString = " every "
		ElseIf RecurrencePattern = RecurrencePatternType.NumericMonthly Then
            ' NumericDayNumber 15 with MonthFrequency 1 reads "Occurs day 15 of every 1 month
            ' effective", followed by StartRange.
            recurrence = " day " & NumericDayNumber.ToString & " of every " & MonthFrequency & " month"
        ElseIf RecurrencePattern = RecurrencePatternType.SymbolicMonthly Then
            recurrence = GetDayNumberString(SymbolicDayNumber) & " " & GetDayOfTheMonthString(DayOfTheMonth) & " of every " & MonthFrequency & " month"
            middleString = " the "
        End If
        Dim expiredWarning As String = ""

        ' Dates use the current culture's short date pattern.
        Dim effectiveDate As String = StartRange.ToShortDateString


        If UseDateRange Then
            effectiveDate &= " through " & EndRange.ToShortDateString & " "
            ' This compares against the machine's local date, not the schedule's time zone.
            If EndRange.Date < Today.Date Then
                expiredWarning = " (Expired on " & EndRange.ToShortDateString & ")"
            End If
        End If

        Dim time As String = ""
        Dim pickupString As String
        Dim deliverString As String
        If UsePickupTime Then
            Dim pickupHour As Integer = PickupTime.Hours
            Dim ampm = "AM"
            If pickupHour > 11 Then
                ampm = "PM"
            End If
            If pickupHour > 12 Then
                pickupHour -= 12
            End If
            If pickupHour = 0 Then pickupHour = 12
            ' 13:05 prints "1:05 PM", 12:30 prints "12:30 PM", and hour 0 prints as "12:xx AM".
            time = String.Format("{0:D}:{1:0#} {2}", pickupHour, PickupTime.Minutes, ampm)
        End If

        If UsePickupTime Then
            pickupString = " picked up by " & time
        Else
            'if use pickup time is unchecked, there is no pickup time
            pickupString = ""
        End If
        If UseDueByTime Then
            Dim deliverHour As Integer = DueByTime.Hours
            Dim deliverAmpm = "AM"
            If deliverHour > 11 Then
                deliverAmpm = "PM"
            End If
            If deliverHour > 12 Then
                deliverHour -= 12
            End If
            If deliverHour = 0 Then deliverHour = 12
            ' time is reused, so pickupString must be built before this line overwrites it.
            time = String.Format("{0:D}:{1:0#} {2}", deliverHour, DueByTime.Minutes, deliverAmpm)
        End If

        deliverString = ""
        If UseDueByTime Then
            If UsePickupTime Then
                deliverString = " and delivered by " & time
            Else
                deliverString = " delivered by " & time
            End If
        End If

        Dim returnString As String = descriptionStartingVerb & middleString & recurrence & " effective " & effectiveDate & pickupString & deliverString & expiredWarning
        ' Collapses the doubled spaces left by pieces such as "3 days " and " weekday". A single
        ' pass turns three spaces into two.
        returnString = returnString.Replace("  ", " ")
        Return returnString
    End Function

    ''' <summary>
    ''' Any value outside these cases returns an empty string, as in GetDayOfTheMonthString.
    ''' </summary>
    Public Shared Function GetDayNumberString(day As DayNumber) As String
        Dim returnString As String = ""
        Select Case day
            Case DayNumber.First
                returnString = "first"
            Case DayNumber.Second
                returnString = "second"
            Case DayNumber.Third
                returnString = "third"
            Case DayNumber.Fourth
                returnString = "fourth"
            Case DayNumber.Last
                returnString = "last"
        End Select
        Return returnString
    End Function

    Public Shared Function GetDayOfTheMonthString(day As DayOfTheMonth) As String
        Dim returnString As String = ""
        Select Case day
            Case DayOfTheMonth.Day
                returnString = "day"
            Case DayOfTheMonth.Weekday
                returnString = "weekday"
            Case DayOfTheMonth.WeekendDay
                returnString = "weekend day"
            Case DayOfTheMonth.Sunday
                returnString = "Sunday"
            Case DayOfTheMonth.Monday
                returnString = "Monday"
            Case DayOfTheMonth.Tuesday
                returnString = "Tuesday"
            Case DayOfTheMonth.Wednesday
                returnString = "Wednesday"
            Case DayOfTheMonth.Thursday
                returnString = "Thursday"
            Case DayOfTheMonth.Friday
                returnString = "Friday"
            Case DayOfTheMonth.Saturday
                returnString = "Saturday"
        End Select
        Return returnString
    End Function
#End Region

#Region " Fields "
    Private _NumericDayNumber As Integer
#End Region

    Public Sub New()
		' New schedules work in the machine's local zone until TimeZoneDataString is set.
		TimeZoneData = TimeZoneInfo.Local
		Me.ID = New Guid
        Me.ScheduleExceptions = New List(Of ScheduleInstance)
    End Sub
End Class
