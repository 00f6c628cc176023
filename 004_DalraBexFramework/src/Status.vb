''' <summary>
''' Serializable record of a named status with a decimal level, a change date and audit fields such
''' as LastModified, LastModifiedBy, Created and SyncVersion. Each property only reads or writes its
''' private backing field. ToString returns the name, so the object displays as its Name. The nested
''' OrderStatusBase enum and the shared GetDisplayText turn numeric order-status codes into the
''' labels shown to users, independent of any Status instance.
''' </summary>
<Serializable()> _
Public Class Status
    ''' <summary>
    ''' Backing fields for the properties below; the setters store values unchanged with no
    ''' validation or change notification, so any value, including Nothing for the strings, is
    ''' accepted.
    ''' </summary>
    Private _ID As Guid
    Private _Name As String
    Private _Description As String
    Private _Level As Decimal
    Private _ChangeDate As Date
    Private _Archived As Boolean
    Private _LastModified As Date
    Private _LastModifiedBy As Guid
    Private _SyncVersion As Long
    Private _Created As Date

    Public Property ID As Guid
        Get
            Return _ID
        End Get
        Set(value As Guid)
            _ID = value
        End Set
    End Property

    Public Property Name As String
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
        End Set
    End Property

    Public Property Description As String
        Get
            Return _Description
        End Get
        Set(value As String)
            _Description = value
        End Set
    End Property

    Public Property Level As Decimal
        Get
            Return _Level
        End Get
        Set(value As Decimal)
            _Level = value
        End Set
    End Property

    Public Property ChangeDate As Date
        Get
            Return _ChangeDate
        End Get
        Set(value As Date)
            _ChangeDate = value
        End Set
    End Property

    Public Property Archived As Boolean
        Get
            Return _Archived
        End Get
        Set(value As Boolean)
            _Archived = value
        End Set
    End Property

    Public Property LastModified As Date
        Get
            Return _LastModified
        End Get
        Set(value As Date)
            _LastModified = value
        End Set
    End Property

    Public Property Created As Date
        Get
            Return _Created
        End Get
        Set(value As Date)
            _Created = value
        End Set
    End Property

    Public Property LastModifiedBy As Guid
        Get
            Return _LastModifiedBy
        End Get
        Set(value As Guid)
            _LastModifiedBy = value
        End Set
    End Property

    Public Property SyncVersion As Long
        Get
            Return _SyncVersion
        End Get
        Set(value As Long)
            _SyncVersion = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the bare name, so lists and bound controls show Name; it is Nothing when Name was
    ''' never set.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return _Name
    End Function

    ''' <summary>
    ''' The numeric values are fixed from 0 to 9, and GetDisplayText keys on them, so renumbering
    ''' changes which label a given number maps to.
    ''' </summary>
    Public Enum OrderStatusBase
        None = 0
        Dispatched = 1
        AssignedInRoute = 2
        Delivered = 3
        Cancelled = 4
        CancelledBillable = 5
        Assigned = 6
        Stored = 7
        UnassignedStored = 8
        Quoted = 9
        ''' <summary>
        ''' Entered and waiting to be submitted: the same as None.
        ''' </summary>
        Waiting = None
    End Enum

    ''' <summary>
    ''' Maps each status to a label that often differs from the member name; for example, Dispatched
    ''' shows Submitted and Delivered shows Completed. Waiting equals None, so it shows Entered, and
    ''' any number outside 0 to 9 cast to the enum falls to Not Available.
    ''' </summary>
    Public Shared Function GetDisplayText(ByVal Status As OrderStatusBase) As String
        Select Case Status
            Case OrderStatusBase.None
                Return "Entered"
            Case OrderStatusBase.Dispatched
                Return "Submitted"
            Case OrderStatusBase.AssignedInRoute
                Return "In Transit"
            Case OrderStatusBase.Delivered
                Return "Completed"
            Case OrderStatusBase.Cancelled
                Return "Canceled"
            Case OrderStatusBase.CancelledBillable
                Return "Canceled (Billable)"
            Case OrderStatusBase.Assigned
                Return "Assigned"
            Case OrderStatusBase.Stored
                Return "In Storage"
            Case OrderStatusBase.UnassignedStored
                Return "In Storage (Unassigned)"
            Case OrderStatusBase.Quoted
                Return "Quoted"
            Case Else
                Return "Not Available"
        End Select
    End Function

End Class
