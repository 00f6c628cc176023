' Determines the working days and weekend days for a culture's region. GetWorkweek turns the
' region code into a first and last workday through two lookup tables, then steps from one to the
' other with NextDay, so a range may wrap past Saturday; it adds Saturday for "BN". GetWeekend
' returns the days not in that list, and IsWeekend checks a date against the current culture's
' workweek. Option Compare Text makes the region code matches in Select Case ignore case.
Option Compare Text

Imports System.Globalization

''' <summary>
''' Provides cultural region.
''' </summary>
Public Module Culture
  ''' <summary>
  ''' Returns the weekend for the specified region.
  ''' </summary>
  Public Function GetWeekend(ByRef targetCulture As CultureInfo) As DayOfWeek()
    Dim week As IEnumerable(Of DayOfWeek) = [Enum].GetValues(GetType(DayOfWeek)).Cast(Of DayOfWeek)()

    ' Except removes every workday and keeps the rest. For de-DE the tables give Monday to
    ' Saturday, so only Sunday is returned.
    Return week.Except(GetWorkweek(targetCulture)).ToArray

  End Function
  ''' <summary>
  ''' Returns the workweek for the specified region.
  ''' </summary>
  Public Function GetWorkweek(ByRef targetCulture As CultureInfo) As DayOfWeek()
    Dim workdays As New List(Of DayOfWeek)
    ' Needs a specific culture such as de-DE; a neutral or invariant culture has no region and
    ' falls back to the default Monday–Friday week.
    Dim region As String = If(targetCulture.IsNeutralCulture OrElse String.IsNullOrEmpty(targetCulture.Name), String.Empty, New RegionInfo(targetCulture.Name).TwoLetterISORegionName)

    ' "BN" has no start entry, so it starts on Monday and ends on Thursday, and Saturday is added
    ' below.
    Dim firstDay As DayOfWeek = GetWorkweekStart(region)
    Dim lastDay As DayOfWeek = GetWorkweekEnd(region)

    ' The body runs before the test, so at least one day is always added, and the loop stops on
    ' the day after lastDay. For Saturday to Wednesday ("AF") it adds Saturday, Sunday, Monday,
    ' Tuesday and Wednesday.
    Do
      workdays.Add(firstDay)
      firstDay = NextDay(firstDay)

    Loop While firstDay <> NextDay(lastDay)

    Select Case region
      Case "BN"
        workdays.Add(DayOfWeek.Saturday)
    End Select

    Return workdays.ToArray
  End Function

  ''' <summary>
  ''' Ermittelt, ob ein Datum auf das Wochenende fällt.
  ''' </summary>
  Public Function IsWeekend(ByRef [date] As Date) As Boolean
    Dim currentCulture As CultureInfo = CultureInfo.CurrentCulture

    Return Not GetWorkweek(currentCulture).Contains([date].DayOfWeek)
  End Function

  ''' <summary>
  ''' A value outside Sunday to Saturday matches no case and returns Sunday, the enum's default.
  ''' </summary>
  Public Function NextDay(ByRef day As DayOfWeek) As DayOfWeek
    Dim dayno As DayOfWeek

    Select Case day
      Case DayOfWeek.Sunday
        dayno = DayOfWeek.Monday
      Case DayOfWeek.Monday
        dayno = DayOfWeek.Tuesday
      Case DayOfWeek.Tuesday
        dayno = DayOfWeek.Wednesday
      Case DayOfWeek.Wednesday
        dayno = DayOfWeek.Thursday
      Case DayOfWeek.Thursday
        dayno = DayOfWeek.Friday
      Case DayOfWeek.Friday
        dayno = DayOfWeek.Saturday
      Case DayOfWeek.Saturday
        dayno = DayOfWeek.Sunday
    End Select

    Return dayno
  End Function

  Private Function GetWorkweekStart(ByRef twoLetterISORegionName As String) As DayOfWeek
    Select Case twoLetterISORegionName
      Case "AF", "DJ", "IR", "PS", "SO"
        Return DayOfWeek.Saturday
      Case "AE", "BD", "BH", "DZ", "EG", "IL", "IQ", "JO", "KW", "LY", "MV", "NP", "OM", "QA", "SA", "SD", "SY", "YE"
        Return DayOfWeek.Sunday
      Case Else
        Return DayOfWeek.Monday
    End Select
  End Function

  Private Function GetWorkweekEnd(ByRef twoLetterISORegionName As String) As DayOfWeek
    Select Case twoLetterISORegionName
      Case "AF"
        Return DayOfWeek.Wednesday
      Case "AE", "BD", "BH", "BN", "DJ", "DZ", "EG", "IL", "IQ", "IR", "JO", "KW", "LY", "MV", "OM", "PS", "QA", "SA", "SD", "SO", "SY", "YE"
        Return DayOfWeek.Thursday
      Case "BO", "DE", "GQ", "HK", "IN", "KP"
        Return DayOfWeek.Saturday
      Case "UG"
        Return DayOfWeek.Saturday
      Case Else
        Return DayOfWeek.Friday
    End Select
  End Function
End Module
