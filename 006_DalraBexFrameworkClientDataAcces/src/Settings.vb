' Reads per-machine settings from LocalSettings and converts them to typed values. Each failure
' falls back to a caller-supplied default. OrderEntryRecentCustomers builds on that: it reads a
' comma-separated GUID list and keeps only customers that are active and visible under the current
' branch selection.
Imports System.ComponentModel
Imports System.Text

Public Module Settings
    <Description("EnableSmoothScrolling")>
    Public ReadOnly Property EnableSmoothScrolling As Boolean
        Get
            ' Defaults to True when the setting is missing, blank or not parseable as a Boolean.
            Return GetLocalSetting("EnableSmoothScrolling", True)
        End Get
    End Property

    <Description("OrderEntryRecentCustomers")>
    Public ReadOnly Property OrderEntryRecentCustomers As List(Of Guid)
        Get
            Dim customerID As Guid
            Dim recentCustomers As New List(Of Guid)
            ' The stored form is GUIDs joined by commas, and an empty string means no recent
            ' customers.
            Dim recentCustomersString As String = GetLocalSetting("OrderEntryRecentCustomers", String.Empty)

            If Not String.IsNullOrEmpty(recentCustomersString) Then
                ' Get a list of recent customers and skip any non-guids
                Dim rawList As String() = recentCustomersString.Split(New String() {","}, StringSplitOptions.RemoveEmptyEntries)

                For Each currentString In rawList
                    ' An entry that is not a GUID, such as "junk", is skipped silently rather than
                    ' ending the read.
                    If Guid.TryParse(currentString, customerID) Then
                        If Not Customers.IsCustomerActive(customerID) Then Continue For

                        ' If branching is turned on, filter out customers not assigned to the current active branch
                        If Branches.IsInitialized AndAlso Branches.ActiveBranches.Count > 0 AndAlso
                                Not Branches.IsGlobalBranchActive AndAlso Not Branches.IsAllBranchesActive() Then

                            Dim activeBranchIDs As List(Of Guid) = Branches.ActiveBranches.Select(Function(x) x.ID).ToList
                            Dim customerBranchIDs As List(Of Guid) = Branches.GetAssignedBranches(Branch.RecordType.Customer, customerID).Select(Function(x) x.ID).ToList

                            ' A customer is kept if it shares at least one branch with the active
                            ' set. A customer with no assigned branches is dropped while this
                            ' filter applies.
                            If customerBranchIDs.Intersect(activeBranchIDs).Count = 0 Then Continue For
                        End If

                        recentCustomers.Add(customerID)
                    End If
                Next
            End If

            Return recentCustomers
        End Get
    End Property

#Region "Utility Methods"
    ''' <summary>
    ''' Any blank value or any exception from loading or parsing returns defaultValue. Parsing uses
    ''' the current culture. Example: "1" requested as Boolean makes Boolean.Parse throw, so the
    ''' default is returned.
    ''' </summary>
    Friend Function GetLocalSetting(Of T)(key As String, defaultValue As T) As T
        Try
            Dim stringValue As String = LocalSettings.LoadSetting(key)

            If Not String.IsNullOrWhiteSpace(stringValue) Then
                Dim result As T
                Dim resultType As Type = GetType(T)

                If resultType Is GetType(String) Then
                    result = DirectCast(CObj(stringValue), T)
                ElseIf resultType Is GetType(Boolean) Then
                    result = DirectCast(CObj(Boolean.Parse(stringValue)), T)
                ElseIf resultType Is GetType(Byte()) Then
                    result = DirectCast(CObj(Encoding.UTF8.GetBytes(stringValue)), T)
                ElseIf resultType Is GetType(Decimal) Then
                    result = DirectCast(CObj(Decimal.Parse(stringValue)), T)
                ElseIf resultType Is GetType(Double) Then
                    result = DirectCast(CObj(Double.Parse(stringValue)), T)
                ElseIf resultType Is GetType(DateTime) Then
                    result = DirectCast(CObj(DateTime.Parse(stringValue)), T)
                ElseIf resultType Is GetType(Integer) Then
                    result = DirectCast(CObj(Integer.Parse(stringValue)), T)
                ElseIf resultType Is GetType(Long) Then
                    result = DirectCast(CObj(Long.Parse(stringValue)), T)
                ElseIf resultType Is GetType(Single) Then
                    result = DirectCast(CObj(Single.Parse(stringValue)), T)
                ElseIf resultType Is GetType(Short) Then
                    result = DirectCast(CObj(Short.Parse(stringValue)), T)
                ElseIf resultType Is GetType(Guid) Then
                    result = DirectCast(CObj(Guid.Parse(stringValue)), T)
                ElseIf resultType Is GetType(Drawing.Color) Then
                    ' Colors are stored as their integer ARGB value.
                    result = DirectCast(CObj(Drawing.Color.FromArgb(Integer.Parse(stringValue))), T)
                Else
                    ' For a T with no case above, casting the string fails unless T accepts a
                    ' String. The exception is then caught and the default returned.
                    result = DirectCast(CObj(stringValue), T)
                End If

                Return result
            End If
        Catch
        End Try

        Return defaultValue
    End Function
#End Region

End Module
