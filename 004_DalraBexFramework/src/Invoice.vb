' Holds one invoice's data as plain get/set properties with no validation, plus a computed total
' and two shared helpers for order identifiers. Orders are kept in two forms that this class never
' syncs: Orders is a comma-delimited string of Guids, and OrderList holds loaded Order objects.
' OrdersToDelimitedString and OrdersFromDelimitedString convert between a Guid list and the string
' form, while TotalAmount reads only OrderList. Option Compare Text makes string comparisons in
' this file case-insensitive.
Option Compare Text


''' <summary>
''' The serializable mark means every field, including OrderList and the Order objects in it, goes
''' with the instance when a formatter that honors this attribute serializes it.
''' </summary>
<Serializable()> _
Public Class Invoice

    Private _ID As System.Guid
    Private _InvoiceNumber As Int64
    Private _InvoiceDate As Date
    Private _CustomerID As Guid
    Private _DueDate As Date
    Private _Terms As Guid
    ''' <summary>
    ''' Comma-delimited Guid text in the form built by OrdersToDelimitedString, stored apart from
    ''' _OrderList.
    ''' </summary>
    Private _Orders As String

    ''' <summary>
    ''' May be Nothing; TotalAmount then treats the invoice as having no orders.
    ''' </summary>
    Private _OrderList As List(Of Order)
    Private _Paid As Boolean
    Private _Memo As String
    Private _SentToQuickBooks As Boolean
    Private _ReportTemplate As String
    Private _Locked As Boolean
    Private _AvailableOnline As Boolean
    Private _LastModified As Date
    Private _LastModifiedBy As Guid
    Private _CreationDate As Date
    Private _Archived As Boolean
    Private _SyncVersion As Int64

    Public Property ID() As System.Guid
        Get
            Return Me._ID
        End Get
        Set(ByVal value As System.Guid)
            Me._ID = value
        End Set
    End Property

    Public Property InvoiceNumber() As Int64
        Get
            Return Me._InvoiceNumber
        End Get
        Set(ByVal value As Int64)
            Me._InvoiceNumber = value
        End Set
    End Property

    Public Property InvoiceDate() As Date
        Get
            Return Me._InvoiceDate
        End Get
        Set(ByVal value As Date)
            Me._InvoiceDate = value
        End Set
    End Property

    Public Property CustomerID() As Guid
        Get
            Return Me._CustomerID
        End Get
        Set(ByVal value As Guid)
            Me._CustomerID = value
        End Set
    End Property

    Public Property DueDate() As Date
        Get
            Return Me._DueDate
        End Get
        Set(ByVal value As Date)
            Me._DueDate = value
        End Set
    End Property

    Public Property Terms() As Guid
        Get
            Return Me._Terms
        End Get
        Set(ByVal value As Guid)
            Me._Terms = value
        End Set
    End Property

    Public Property Orders() As String
        Get
            Return Me._Orders
        End Get
        Set(ByVal value As String)
            Me._Orders = value
        End Set
    End Property

    Public Property OrderList() As List(Of Order)
        Get
            Return Me._OrderList
        End Get
        Set(ByVal value As List(Of Order))
            Me._OrderList = value
        End Set
    End Property

    ''' <summary>
    ''' Recomputed on every read by adding each order's CachedTotalCost after CDec conversion; for
    ''' example, orders caching 10.50 and 4.25 give 14.75, and a Nothing or empty list gives 0.
    ''' </summary>
    Public ReadOnly Property TotalAmount() As Decimal
        Get
            ' Nothing assigned to a Decimal is its default 0, so the sum starts at zero.
            Dim total As Decimal = Nothing
            If Me._OrderList IsNot Nothing Then
                For Each ord As Order In Me._OrderList
                    total += CDec(ord.CachedTotalCost)
                Next
            End If
            Return total
        End Get
    End Property

    Public Property Paid() As Boolean
        Get
            Return Me._Paid
        End Get
        Set(ByVal value As Boolean)
            Me._Paid = value
        End Set
    End Property

    Public Property Memo() As String
        Get
            Return Me._Memo
        End Get
        Set(ByVal value As String)
            Me._Memo = value
        End Set
    End Property

    Public Property SentToQuickBooks() As Boolean
        Get
            Return Me._SentToQuickBooks
        End Get
        Set(ByVal value As Boolean)
            Me._SentToQuickBooks = value
        End Set
    End Property

    Public Property ReportTemplate() As String
        Get
            Return Me._ReportTemplate
        End Get
        Set(ByVal value As String)
            Me._ReportTemplate = value
        End Set
    End Property

    Public Property Locked() As Boolean
        Get
            Return Me._Locked
        End Get
        Set(ByVal value As Boolean)
            Me._Locked = value
        End Set
    End Property

    Public Property AvailableOnline() As Boolean
        Get
            Return Me._AvailableOnline
        End Get
        Set(ByVal value As Boolean)
            Me._AvailableOnline = value
        End Set
    End Property

    Public Property LastModified() As Date
        Get
            Return Me._LastModified
        End Get
        Set(ByVal value As Date)
            Me._LastModified = value
        End Set
    End Property

    Public Property LastModifiedBy() As Guid
        Get
            Return Me._LastModifiedBy
        End Get
        Set(ByVal value As Guid)
            Me._LastModifiedBy = value
        End Set
    End Property

    Public Property CreationDate() As Date
        Get
            Return Me._CreationDate
        End Get
        Set(ByVal value As Date)
            Me._CreationDate = value
        End Set
    End Property

    Public Property Archived() As Boolean
        Get
            Return Me._Archived
        End Get
        Set(ByVal value As Boolean)
            Me._Archived = value
        End Set
    End Property

    Public Property SyncVersion() As Int64
        Get
            Return Me._SyncVersion
        End Get
        Set(ByVal value As Int64)
            Me._SyncVersion = value
        End Set
    End Property

#Region " Conversion Functions "

    ''' <summary>
    ''' Joins the Guids as "guid,guid,..." in the default hyphenated format, keeping their order and
    ''' any duplicates; an empty list gives an empty string, and a Nothing list throws when For Each
    ''' starts.
    ''' </summary>
    Public Shared Function OrdersToDelimitedString(ByVal list As List(Of Guid)) As String
        Dim sb As New System.Text.StringBuilder
        For Each orderId As Guid In list
            sb.Append(String.Format("{0},", orderId))
        Next

        ' Without this guard, an empty builder would call Remove with index -1.
        If sb.Length > 0 Then
            'remove the trailing comma
            sb = sb.Remove(sb.Length - 1, 1)
        End If
        Return sb.ToString
    End Function


    ''' <summary>
    ''' Reverses OrdersToDelimitedString by splitting on commas and keeping each part that
    ''' Guid.TryParse accepts, in input order; parts that do not parse are dropped silently, so "x"
    ''' followed by one valid Guid yields a single-item list.
    ''' </summary>
    Public Shared Function OrdersFromDelimitedString(ByVal list As String) As List(Of Guid)

        ' In VB string comparison, Nothing equals an empty string, so both inputs return a new
        ' empty list.
        If list = Nothing Then
            'Create an empty list
            Return New List(Of Guid)

        Else
            Dim parts() As String = list.Split(","c)
            Dim g As Guid

            Dim result As New List(Of Guid)
            For Each part As String In parts
                ' g is reused on each pass, and its value is read only when TryParse returns True.
                If Guid.TryParse(part, g) Then
                    result.Add(g)
                End If
            Next
            Return result

        End If
    End Function

#End Region


End Class
