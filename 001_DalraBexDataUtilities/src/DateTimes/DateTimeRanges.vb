Namespace DalraBex.DataUtilities.DateTimes

  Public Module DateTimeRanges

    ''' <summary>
    ''' Both endpoints come from a single read of Date.Now, so the span is exactly the stated length
    ''' ending at the call instant; Last15Minutes through Last4Hours below follow the same pattern
    ''' with larger offsets.
    ''' </summary>
    Public Sub Last5Minutes(ByRef startDate As Date, ByRef endDate As Date)
      endDate = Date.Now
      startDate = endDate.AddMinutes(-5)
    End Sub

    Public Sub Last15Minutes(ByRef startDate As Date, ByRef endDate As Date)
      endDate = Date.Now
      startDate = endDate.AddMinutes(-15)
    End Sub

    Public Sub Last30Minutes(ByRef startDate As Date, ByRef endDate As Date)
      endDate = Date.Now
      startDate = endDate.AddMinutes(-30)
    End Sub

    Public Sub LastHour(ByRef startDate As Date, ByRef endDate As Date)
      endDate = Date.Now
      startDate = endDate.AddHours(-1)
    End Sub

    Public Sub Last4Hours(ByRef startDate As Date, ByRef endDate As Date)
      endDate = Date.Now
      startDate = endDate.AddHours(-4)
    End Sub

    ''' <summary>
    ''' Day-based ranges start at midnight and end one tick before the next boundary, so the end is
    ''' inclusive and a "&lt;= endDate" test covers the whole final day.
    ''' </summary>
    Public Sub Today(ByRef startDate As Date, ByRef endDate As Date)
      startDate = Now.Date
      endDate = Now.Date.AddDays(1).AddTicks(-1)
    End Sub

    ''' <summary>
    ''' Runs from yesterday's midnight to the last tick before today's midnight.
    ''' </summary>
    Public Sub Yesterday(ByRef startDate As Date, ByRef endDate As Date)
      startDate = Now.Date.AddDays(-1)
      endDate = Now.Date.AddTicks(-1)
    End Sub

    Public Sub ThisWeek(ByRef startDate As Date, ByRef endDate As Date)
      ' Weeks run Sunday to Saturday because DayOfWeek counts Sunday as 0: on a Wednesday (3) it
      ' adds 4 days to reach next Sunday's midnight, and subtracting a tick gives Saturday's end;
      ' on a Sunday it adds 7, so today starts the week.
      endDate = Now.Date.AddDays(7 - Now.DayOfWeek).AddTicks(-1)
      startDate = endDate.Date.AddDays(-6)
    End Sub

    Public Sub LastWeek(ByRef startDate As Date, ByRef endDate As Date)
      ' Subtracting DayOfWeek lands on this week's Sunday midnight, and one tick earlier is the
      ' end of last Saturday; the start is the Sunday six days before that.
      endDate = Now.Date.AddDays(-Now.DayOfWeek).AddTicks(-1)
      startDate = endDate.Date.AddDays(-6)
    End Sub

    Public Sub ThisMonth(ByRef startDate As Date, ByRef endDate As Date)
      ' On day 10 of a 30-day month this adds 30 - 10 + 1 = 21 days to reach the 1st of next
      ' month, then steps back one tick; the start subtracts 9 days to reach the 1st.
      endDate = Now.Date.AddDays(Date.DaysInMonth(Now.Year, Now.Month) - Now.Day + 1).AddTicks(-1)
      startDate = Now.Date.AddDays(-Now.Day + 1)
    End Sub

    Public Sub LastMonth(ByRef startDate As Date, ByRef endDate As Date)
      ' The end is one tick before this month's 1st, i.e. the close of the previous month; the
      ' start then steps back that month's own length minus one, e.g. 28 - 1 = 27 days from the
      ' 28th of a 28-day month to reach its 1st.
      endDate = Now.Date.AddDays(-Now.Day + 1).AddTicks(-1)
      startDate = endDate.Date.AddDays(-Date.DaysInMonth(endDate.Year, endDate.Month) + 1)
    End Sub

    Public Sub Last3Months(ByRef startDate As Date, ByRef endDate As Date)
      endDate = Now.Date.AddDays(-Now.Day + 1).AddTicks(-1)
      ' Covers the three whole months before the current one: the start is this month's 1st moved
      ' back 3 months, so in the fifth month it runs from the 1st of the second month to the end
      ' of the fourth.
      startDate = endDate.Date.AddDays(1).AddMonths(-3)
    End Sub

    Public Sub ThisQuarter(ByRef startDate As Date, ByRef endDate As Date)
      ' Integer division maps months 1-3, 4-6, 7-9 and 10-12 to quarters 1-4, e.g. month 5 gives 4
      ' \ 3 + 1 = 2.
      Select Case (Now.Month - 1) \ 3 + 1
        Case 1
          startDate = New Date(Now.Year, 1, 1)
        Case 2
          startDate = New Date(Now.Year, 4, 1)
        Case 3
          startDate = New Date(Now.Year, 7, 1)
        Case 4
          startDate = New Date(Now.Year, 10, 1)
      End Select
      ' Adding three months to the quarter's first day and stepping back one tick gives the
      ' quarter's inclusive end.
      endDate = startDate.AddMonths(3).AddTicks(-1)
    End Sub

    Public Sub LastQuarter(ByRef startDate As Date, ByRef endDate As Date)
      Select Case (Now.Month - 1) \ 3 + 1
        Case 1
          ' In the first quarter the previous quarter is October to December of the prior year.
          startDate = New Date(Now.Year - 1, 10, 1)
        Case 2
          startDate = New Date(Now.Year, 1, 1)
        Case 3
          startDate = New Date(Now.Year, 4, 1)
        Case 4
          startDate = New Date(Now.Year, 7, 1)
      End Select
      endDate = startDate.AddMonths(3).AddTicks(-1)
    End Sub

    Public Sub ThisYear(ByRef startDate As Date, ByRef endDate As Date)
      ' The day count reaches the next January 1st, e.g. day 32 of a 365-day year adds 334 days,
      ' then one tick is removed; the start takes the year from endDate.
      endDate = Now.Date.AddDays(If(Date.IsLeapYear(Now.Year), 366, 365) - Now.DayOfYear + 1).AddTicks(-1)
      startDate = New Date(endDate.Year, 1, 1)
    End Sub

    Public Sub LastYear(ByRef startDate As Date, ByRef endDate As Date)
      ' Moving back DayOfYear - 1 days reaches this year's January 1st, and one tick earlier is
      ' the end of last year, whose January 1st becomes the start.
      endDate = Now.Date.AddDays(-Now.DayOfYear + 1).AddTicks(-1)
      startDate = New Date(endDate.Year, 1, 1)
    End Sub

    ''' <summary>
    ''' Only day-based and longer selections are dispatched; for the minute and hour values and for
    ''' Custom no Case matches, so startDate and endDate keep whatever the caller passed in.
    ''' </summary>
    Public Sub DateRangeFromSelection(ByVal dateRangeSelection As DateRangeSelection, ByRef startDate As Date, ByRef endDate As Date)
      Select Case dateRangeSelection
        Case DateRangeSelection.Today
          Today(startDate, endDate)
        Case DateRangeSelection.Yesterday
          Yesterday(startDate, endDate)
        Case DateRangeSelection.ThisWeek
          ThisWeek(startDate, endDate)
        Case DateRangeSelection.LastWeek
          LastWeek(startDate, endDate)
        Case DateRangeSelection.ThisMonth
          ThisMonth(startDate, endDate)
        Case DateRangeSelection.LastMonth
          LastMonth(startDate, endDate)
        Case DateRangeSelection.Last3Months
          Last3Months(startDate, endDate)
        Case DateRangeSelection.ThisQuarter
          ThisQuarter(startDate, endDate)
        Case DateRangeSelection.LastQuarter
          LastQuarter(startDate, endDate)
        Case DateRangeSelection.ThisYear
          ThisYear(startDate, endDate)
        Case DateRangeSelection.LastYear
          LastYear(startDate, endDate)
      End Select
    End Sub

    ''' <summary>
    ''' Computes the range for the current time and formats it, so the text reflects the moment of
    ''' the call.
    ''' </summary>
    Public Function DateRangeStringFromSelection(ByVal dateRangeSelection As DateRangeSelection, Optional ByVal includeDescription As Boolean = False) As String
      Dim startDate, endDate As Date
      DateRangeFromSelection(dateRangeSelection, startDate, endDate)
      Return DateRangeToString(dateRangeSelection, startDate, endDate, includeDescription)
    End Function

    Public Function DateRangeToString(ByVal dateRangeSelection As DateRangeSelection, ByVal startDate As Date, ByVal endDate As Date, Optional ByVal includeDescription As Boolean = False) As String
      Dim rangeText As String = String.Empty
      ' With includeDescription off the label stays empty and only the dates are returned.
      If includeDescription Then
        Select Case dateRangeSelection
          Case DateRangeSelection.Today
            rangeText = "Today"
          Case DateRangeSelection.Yesterday
            rangeText = "Yesterday"
          Case DateRangeSelection.ThisWeek
            rangeText = "This Week"
          Case DateRangeSelection.LastWeek
            rangeText = "Last Week"
          Case DateRangeSelection.ThisMonth
            rangeText = "This Month"
          Case DateRangeSelection.LastMonth
            rangeText = "Last Month"
          Case DateRangeSelection.ThisQuarter
            rangeText = "This Quarter"
          Case DateRangeSelection.Last3Months
            rangeText = "Last 3 Months"
          Case DateRangeSelection.LastQuarter
            rangeText = "Last Quarter"
          Case DateRangeSelection.ThisYear
            rangeText = "This Year"
          Case DateRangeSelection.LastYear
            rangeText = "Last Year"
          Case DateRangeSelection.Custom
            rangeText = "Custom"
        End Select
        rangeText &= ": "
      End If
      ' Single-day selections show one short date; every other selection shows "start - end", both
      ' formatted with the current culture's short date pattern "d".
      If dateRangeSelection = DateRangeSelection.Today OrElse dateRangeSelection = DateRangeSelection.Yesterday Then
        rangeText &= startDate.ToString("d")
      Else
        rangeText = rangeText & startDate.ToString("d") & " - " & endDate.ToString("d")
      End If
      Return rangeText
    End Function

    ''' <summary>
    ''' Values are explicit, so each member keeps its integer regardless of order; Last3Months is 15
    ''' although it is listed after ThisMonth, and Custom sits apart at 100.
    ''' </summary>
    Public Enum DateRangeSelection As Integer
      Last5Minutes = 0
      Last15Minutes = 1
      Last30Minutes = 2
      LastHour = 3
      Last4Hours = 4
      Today = 5
      Yesterday = 6
      ThisWeek = 7
      LastWeek = 8
      ThisMonth = 9
      LastMonth = 10
      ThisQuarter = 11
      LastQuarter = 12
      ThisYear = 13
      LastYear = 14
      Last3Months = 15
      Custom = 100
    End Enum

  End Module

End Namespace
