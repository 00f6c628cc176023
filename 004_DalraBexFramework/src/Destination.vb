' Holds one location's contact details, postal address, zone, availability windows and sync
' bookkeeping, and identifies it to IBranchable through ID and Branches. Every string field but
' AccessCode starts as "", so the formatting functions can test them with
' String.IsNullOrWhiteSpace and append them without null checks. GetAvailabilityStart and
' GetAvailabilityEnd read HoursOfAvailability through its property, so they see an empty array
' rather than Nothing. The ToString overloads build a multi-line address. The GetAddress functions
' build comma-separated single lines for display or for geocoding.
Imports System.Text

<Serializable()> _
Public Class Destination
    Implements IBranchable

#Region " Events "

    Public Event Created(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event Changed(ByVal sender As Object, ByVal e As System.EventArgs)

#End Region

#Region " Properties "

    Private _ID As Guid
    Public Property ID() As Guid Implements IBranchable.ID
        Get
            Return _ID
        End Get
        Set(ByVal value As Guid)
            _ID = value
        End Set
    End Property

    ''' <summary>
    ''' Auto-implemented with no initializer, so Branches is Nothing until assigned, unlike the ""
    ''' defaults of the other string fields.
    ''' </summary>
    Property Branches As String Implements IBranchable.Branches

    Private _ContactName As String = ""
    Public Property ContactName() As String
        Get
            Return _ContactName
        End Get
        Set(ByVal value As String)
            _ContactName = value
        End Set
    End Property

    Private _CompanyName As String = ""
    Public Property CompanyName() As String
        Get
            Return _CompanyName
        End Get
        Set(ByVal value As String)
            _CompanyName = value
        End Set
    End Property

    Private _Address1 As String = ""
    Public Property Address1() As String
        Get
            Return _Address1
        End Get
        Set(ByVal value As String)
            _Address1 = value
        End Set
    End Property

    Private _Address2 As String = ""
    Public Property Address2() As String
        Get
            Return _Address2
        End Get
        Set(ByVal value As String)
            _Address2 = value
        End Set
    End Property

    Private _City As String = ""
    Public Property City() As String
        Get
            Return _City
        End Get
        Set(ByVal value As String)
            _City = value
        End Set
    End Property

    Private _State As String = ""
    Public Property State() As String
        Get
            Return _State
        End Get
        Set(ByVal value As String)
            _State = value
        End Set
    End Property

    Private _PostalCode As String = ""
    Public Property PostalCode() As String
        Get
            Return _PostalCode
        End Get
        Set(ByVal value As String)
            _PostalCode = value
        End Set
    End Property

    Private _Country As String = ""
    Public Property Country() As String
        Get
            Return _Country
        End Get
        Set(ByVal value As String)
            _Country = value
        End Set
    End Property

    Private _Comments As String = ""
    Public Property Comments() As String
        Get
            Return _Comments
        End Get
        Set(ByVal value As String)
            _Comments = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as a new Zone, so Zone members can be read without a null check unless a caller
    ''' assigns Nothing.
    ''' </summary>
    Private _Zone As New Zone
    Public Property Zone() As Zone
        Get
            Return _Zone
        End Get
        Set(ByVal value As Zone)
            _Zone = value
        End Set
    End Property

    Private _Email As String = ""
    Public Property Email() As String
        Get
            Return _Email
        End Get
        Set(ByVal value As String)
            _Email = value
        End Set
    End Property

    Private _Phone As String = ""
    Public Property Phone() As String
        Get
            Return _Phone
        End Get
        Set(ByVal value As String)
            _Phone = value
        End Set
    End Property

    ''' <summary>
    ''' The only string field here with no initializer, so AccessCode is Nothing rather than ""
    ''' until set.
    ''' </summary>
    Private _AccessCode As String
    Public Property AccessCode() As String
        Get
            Return _AccessCode
        End Get
        Set(ByVal value As String)
            _AccessCode = value
        End Set
    End Property

    Private _AddedBy As Guid
    Public Property AddedBy() As Guid
        Get
            Return _AddedBy
        End Get
        Set(ByVal value As Guid)
            _AddedBy = value
        End Set
    End Property

    Private _Category As String = ""
    Public Property Category() As String
        Get
            Return _Category
        End Get
        Set(ByVal value As String)
            _Category = value
        End Set
    End Property

    Private _LatLong As String = ""
    Public Property LatLong() As String
        Get
            Return _LatLong
        End Get
        Set(ByVal value As String)
            _LatLong = value
        End Set
    End Property

    Private _StopDuration As Integer
    Public Property StopDuration() As Integer
        Get
            Return _StopDuration
        End Get
        Set(ByVal value As Integer)
            _StopDuration = value
        End Set
    End Property

    Private _HoursOfAvailability As DestinationHoursOfAvailability()
    Public Property HoursOfAvailability() As DestinationHoursOfAvailability()
        Get
            ' Replaces a Nothing field with an empty array on first read. This covers an instance
            ' whose field was never set, so loops over this property never see Nothing.
            If _HoursOfAvailability Is Nothing Then _HoursOfAvailability = New DestinationHoursOfAvailability() {}
            Return _HoursOfAvailability
        End Get
        Set(ByVal value As DestinationHoursOfAvailability())
            ' Nothing and zero-length input both become a fresh empty array, so callers never
            ' share an empty array they passed in.
            If value Is Nothing OrElse value.Length = 0 Then
                _HoursOfAvailability = New DestinationHoursOfAvailability() {}
            Else
                _HoursOfAvailability = value
            End If
        End Set
    End Property

    Private _LastModified As DateTime
    Public Property LastModified() As DateTime
        Get
            Return _LastModified
        End Get
        Set(ByVal value As DateTime)
            _LastModified = value
        End Set
    End Property

    Private _Archived As Boolean = False
    Public Property Archived() As Boolean
        Get
            Return _Archived
        End Get
        Set(ByVal value As Boolean)
            _Archived = value
        End Set
    End Property

    Private _LastModifiedBy As Guid
    Public Property LastModifiedBy() As Guid
        Get
            Return _LastModifiedBy
        End Get
        Set(ByVal value As Guid)
            _LastModifiedBy = value
        End Set
    End Property

    Private _SyncVersion As Int64
    Public Property SyncVersion() As Int64
        Get
            Return _SyncVersion
        End Get
        Set(ByVal value As Int64)
            _SyncVersion = value
        End Set
    End Property

#End Region

#Region " Functions "

    ''' <summary>
    ''' Returns the earliest StartTime among the entries whose StartDay..EndDay range includes the
    ''' day. Example: entries Monday–Friday 08:00–17:00 and Wednesday–Wednesday 09:00–12:00 both
    ''' cover Wednesday, so Wednesday gives 08:00 and Saturday gives TimeSpan.Zero.
    ''' </summary>
    Public Function GetAvailabilityStart(ByVal dayOfWeek As DayOfWeek) As TimeSpan
        ' Days compare by DayOfWeek value, Sunday = 0 through Saturday = 6. An entry whose
        ' StartDay is greater than its EndDay, such as Friday to Monday, therefore matches no day
        ' at all.
        Dim hours = From x In Me.HoursOfAvailability Where x.StartDay <= dayOfWeek AndAlso x.EndDay >= dayOfWeek
        ' A day with no covering entry also returns TimeSpan.Zero, so callers cannot tell "no
        ' hours" apart from an entry that starts at midnight.
        If hours.Count > 0 Then
            Return hours.Min(Function(x) x.StartTime)
        Else
            Return TimeSpan.Zero
        End If
    End Function

    ''' <summary>
    ''' Uses the same day filter as GetAvailabilityStart and returns the largest EndTime among the
    ''' covering entries. With the entries above, Wednesday gives 17:00. Returns TimeSpan.Zero when
    ''' nothing covers the day.
    ''' </summary>
    Public Function GetAvailabilityEnd(ByVal dayOfWeek As DayOfWeek) As TimeSpan
        Dim hours = From x In Me.HoursOfAvailability Where x.StartDay <= dayOfWeek AndAlso x.EndDay >= dayOfWeek
        If hours.Count > 0 Then
            Return hours.Max(Function(x) x.EndTime)
        Else
            Return TimeSpan.Zero
        End If
    End Function

    ''' <summary>
    ''' Builds street lines, then a city/state/postal line, then the country, each ending in a line
    ''' break. Example: Address1 "12 Main St", City "Springfield", State "IL", PostalCode "62701",
    ''' Country "USA" gives "12 Main St", "Springfield, IL  62701", "USA" on three lines, with two
    ''' spaces before the postal code.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim sb As New StringBuilder(Me._Address1)
        If Not String.IsNullOrWhiteSpace(Me._Address2) Then
            sb.AppendLine()
            sb.Append(Me._Address2)
        End If
        ' Separates the street lines from the following lines only when a street line was written,
        ' so an address with no street starts directly with the city line.
        If sb.Length > 0 Then sb.AppendLine()
        ' One of three branches is chosen by which of City and State are filled. Both filled gives
        ' "City, State". Only one filled gives just that one. When neither is filled, the postal
        ' code is left out entirely even if it is set.
        If Not String.IsNullOrEmpty(Me._City) AndAlso Not String.IsNullOrWhiteSpace(Me._State) Then
            sb.Append(Me._City).Append(","c).Append(" "c).Append(Me._State)
            If Not String.IsNullOrEmpty(Me._PostalCode) Then
                sb.Append(" "c).Append(" "c).Append(Me._PostalCode)
            End If
            sb.AppendLine()
        ElseIf Not String.IsNullOrWhiteSpace(Me._City) AndAlso String.IsNullOrWhiteSpace(Me._State) Then
            sb.Append(Me._City)
            If Not String.IsNullOrEmpty(Me._PostalCode) Then
                sb.Append(" "c).Append(" "c).Append(Me._PostalCode)
            End If
            sb.AppendLine()
        ElseIf String.IsNullOrWhiteSpace(Me._City) AndAlso Not String.IsNullOrWhiteSpace(Me._State) Then
            sb.Append(Me._State)
            If Not String.IsNullOrEmpty(Me._PostalCode) Then
                sb.Append(" "c).Append(" "c).Append(Me._PostalCode)
            End If
            sb.AppendLine()
        End If
        ' AppendLine leaves a trailing line break after the country. The same happens after the
        ' city line when no country follows.
        If Not String.IsNullOrWhiteSpace(Me._Country) Then sb.AppendLine(Me._Country)
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Puts the company and contact names on their own lines above the address from ToString().
    ''' Each name is skipped when its flag is False or the name is blank.
    ''' </summary>
    Public Overloads Function ToString(ByVal includeCompanyName As Boolean, ByVal includeContactName As Boolean) As String
        Dim output As New StringBuilder
        If includeCompanyName AndAlso Not String.IsNullOrWhiteSpace(Me._CompanyName) Then
            output.AppendLine(Me._CompanyName)
        End If
        If includeContactName AndAlso Not String.IsNullOrWhiteSpace(Me._ContactName) Then
            output.AppendLine(Me._ContactName)
        End If
        output.Append(Me.ToString())
        Return output.ToString()
    End Function

    ''' <summary>
    ''' Joins each availability entry's storage string with "|". Two entries give "A|B", and an
    ''' empty array gives "".
    ''' </summary>
    Public Function ToAvailabilityString() As String
        Dim output As New StringBuilder
        For Each hoa In Me.HoursOfAvailability
            output.Append(DestinationHoursOfAvailabilityHelper.ToStorageString(hoa))
            output.Append("|"c)
        Next
        ' Drops the separator added after the last entry. The length check keeps an empty result
        ' from throwing.
        If output.Length > 0 Then output.Remove(output.Length - 1, 1)
        Return output.ToString()
    End Function

    ''' <summary>
    ''' Writes each non-blank part followed by ", " in the order street, street 2, city, state,
    ''' postal code, country. For example "12 Main St, Springfield, IL, 62701, USA". All-blank input
    ''' gives "".
    ''' </summary>
    Public Function GetAddressAsSingleLine() As String
        Dim output As New StringBuilder
        If Not String.IsNullOrWhiteSpace(Me._Address1) Then output.Append(Me._Address1).Append(","c).Append(" "c)
        If Not String.IsNullOrWhiteSpace(Me._Address2) Then output.Append(Me._Address2).Append(","c).Append(" "c)
        If Not String.IsNullOrWhiteSpace(Me._City) Then output.Append(Me._City).Append(","c).Append(" "c)
        If Not String.IsNullOrWhiteSpace(Me._State) Then output.Append(Me._State).Append(","c).Append(" "c)
        If Not String.IsNullOrWhiteSpace(Me._PostalCode) Then output.Append(Me._PostalCode).Append(","c).Append(" "c)
        If Not String.IsNullOrWhiteSpace(Me._Country) Then output.Append(Me._Country).Append(","c).Append(" "c)
        ' Trims the ", " left after the last part written. The length check skips this when
        ' nothing was written.
        If output.Length > 0 Then output = output.Remove(output.Length - 2, 2)
        Return output.ToString()
    End Function

    ''' <summary>
    ''' Same layout as GetAddressAsSingleLine, but the company and contact names can come first. For
    ''' example "Acme, Jo, 12 Main St, Springfield, IL, 62701, USA".
    ''' </summary>
    Public Overloads Function GetAddressAsSingleLineWithName(ByVal includeCompanyName As Boolean, ByVal includeContactName As Boolean) As String
        Dim output As New StringBuilder
        If includeCompanyName AndAlso Not String.IsNullOrWhiteSpace(Me._CompanyName) Then output.Append(Me._CompanyName).Append(","c).Append(" "c)
        If includeContactName AndAlso Not String.IsNullOrWhiteSpace(Me._ContactName) Then output.Append(Me._ContactName).Append(","c).Append(" "c)
        If Not String.IsNullOrWhiteSpace(Me._Address1) Then output.Append(Me._Address1).Append(","c).Append(" "c)
        If Not String.IsNullOrWhiteSpace(Me._Address2) Then output.Append(Me._Address2).Append(","c).Append(" "c)
        If Not String.IsNullOrWhiteSpace(Me._City) Then output.Append(Me._City).Append(","c).Append(" "c)
        If Not String.IsNullOrWhiteSpace(Me._State) Then output.Append(Me._State).Append(","c).Append(" "c)
        If Not String.IsNullOrWhiteSpace(Me._PostalCode) Then output.Append(Me._PostalCode).Append(","c).Append(" "c)
        If Not String.IsNullOrWhiteSpace(Me._Country) Then output.Append(Me._Country).Append(","c).Append(" "c)
        If output.Length > 0 Then output = output.Remove(output.Length - 2, 2)
        Return output.ToString()
    End Function

    ''' <summary>
    ''' Same as GetAddressAsSingleLine except Address2 is left out, so a suite or unit line is never
    ''' part of the text returned for geocoding.
    ''' </summary>
    Public Function GetAddressForGeocode() As String
        Dim output As New StringBuilder
        If Not String.IsNullOrWhiteSpace(Me._Address1) Then output.Append(Me._Address1).Append(","c).Append(" "c)
        If Not String.IsNullOrWhiteSpace(Me._City) Then output.Append(Me._City).Append(","c).Append(" "c)
        If Not String.IsNullOrWhiteSpace(Me._State) Then output.Append(Me._State).Append(","c).Append(" "c)
        If Not String.IsNullOrWhiteSpace(Me._PostalCode) Then output.Append(Me._PostalCode).Append(","c).Append(" "c)
        If Not String.IsNullOrWhiteSpace(Me._Country) Then output.Append(Me._Country).Append(","c).Append(" "c)
        If output.Length > 0 Then output = output.Remove(output.Length - 2, 2)
        Return output.ToString()
    End Function

#End Region

End Class
